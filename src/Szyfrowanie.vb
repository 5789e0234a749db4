Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the passwords kept in the registry: AES with a key derived from the application's
''' name and a fresh IV in front, written as Base64. "" stays "", and text that was not made here
''' throws.
''' </summary>
Public Class Szyfrowanie
    Private Const Znacznik As String = "EtD:"

    Private Function DajAes() As Aes
        Dim AesAlg As Aes = Aes.Create()
        Using Klucz As New Rfc2898DeriveBytes(NazwaApl, Encoding.UTF8.GetBytes("PELRIMEX Konfiguracja"), 1000)
            AesAlg.Key = Klucz.GetBytes(32)
        End Using
        Return AesAlg
    End Function

    Public Function Encrypt(Tekst As String) As String
        If Tekst = "" Then Return ""
        Using AesAlg As Aes = DajAes()
            AesAlg.GenerateIV()
            Dim Dane As Byte() = Encoding.UTF8.GetBytes(Znacznik & Tekst)
            Dim Szyfr As Byte() = AesAlg.CreateEncryptor().TransformFinalBlock(Dane, 0, Dane.Length)
            Return Convert.ToBase64String(AesAlg.IV.Concat(Szyfr).ToArray)
        End Using
    End Function

    Public Function Decrypt(Tekst As String) As String
        If Tekst = "" Then Return ""
        Using AesAlg As Aes = DajAes()
            Dim Dane As Byte() = Convert.FromBase64String(Tekst)
            If Dane.Length < 32 Then Throw New CryptographicException("Nieznany format hasła")
            AesAlg.IV = Dane.Take(16).ToArray
            Dim Wynik As String = Encoding.UTF8.GetString(AesAlg.CreateDecryptor().TransformFinalBlock(Dane, 16, Dane.Length - 16))
            If Not Wynik.StartsWith(Znacznik) Then Throw New CryptographicException("Nieznany format hasła")
            Return Wynik.Substring(Znacznik.Length)
        End Using
    End Function
End Class
