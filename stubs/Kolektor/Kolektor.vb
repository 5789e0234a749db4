' STAND-IN: plays the data collector running the EtDruk Android app, which can't be had here.
' Written from the commands that src/FormWeWy.vb and src/KomunikacjaTCP.vb send:
' it connects to the program, keeps its products in memory by code, keeps the database date it is
' sent and serves the documents read from a JSON file until they are cleared.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Public Class Kolektor
    Public ReadOnly Towary As New Dictionary(Of String, JsonElement)
    Public Dokumenty As New List(Of JsonElement)
    Public DataBazy As String = "(brak)"
    Public NumerSeryjny As String = "EDA-0001"
    Public Nazwa As String = "Kolektor"
    Public Const WersjaAplikacji As String = "1.0 (stand-in)"
    Private Zatrzymany As Boolean = False
    Private Klient As TcpClient = Nothing

    ''' <summary>Documents file in the shape {"Documents":[...]}; none means no documents.</summary>
    Public Sub New(Optional PlikDokumentow As String = "")
        If PlikDokumentow <> "" Then
            Using Dok As JsonDocument = JsonDocument.Parse(File.ReadAllText(PlikDokumentow))
                Dokumenty = Dok.RootElement.GetProperty("Documents").EnumerateArray().Select(Function(d) d.Clone()).ToList()
            End Using
        End If
    End Sub

    ''' <summary>Connects, trying again while refused or after being dropped, until Zatrzymaj.</summary>
    Public Sub Pracuj(Adres As String, Port As Integer)
        Do Until Zatrzymany
            Try
                Klient = New TcpClient(Adres, Port)
                Obsluguj(Klient.GetStream())
            Catch ex As Exception
            End Try
            Klient?.Close()
            If Not Zatrzymany Then Thread.Sleep(500)
        Loop
    End Sub

    ''' <summary>Leaves the program: closes the link and connects no more.</summary>
    Public Sub Zatrzymaj()
        Zatrzymany = True
        Klient?.Close()
    End Sub

    ' Commands come one after another with no terminator: each is one JSON object.
    Private Sub Obsluguj(Strumien As NetworkStream)
        Dim Bufor As New List(Of Byte)
        Dim DaneWe(4095) As Byte
        Do
            Dim Ile As Integer = Strumien.Read(DaneWe, 0, DaneWe.Length)
            If Ile = 0 Then Return
            Bufor.AddRange(DaneWe.Take(Ile))
            Dim Dlugosc As Integer = DlugoscObiektu(Bufor)
            Do While Dlugosc > 0
                Using Komenda As JsonDocument = JsonDocument.Parse(Bufor.Take(Dlugosc).ToArray())
                    Odpowiedz(Strumien, Komenda.RootElement)
                End Using
                Bufor.RemoveRange(0, Dlugosc)
                Dlugosc = DlugoscObiektu(Bufor)
            Loop
        Loop
    End Sub

    ' Bytes up to the end of the first whole object, or 0 while it is not complete.
    Private Shared Function DlugoscObiektu(Bufor As List(Of Byte)) As Integer
        Dim Glebokosc As Integer = 0, WTekscie As Boolean = False, Ucieczka As Boolean = False
        For i As Integer = 0 To Bufor.Count - 1
            Dim Znak As Char = ChrW(Bufor(i))
            If WTekscie Then
                If Ucieczka Then
                    Ucieczka = False
                ElseIf Znak = "\"c Then
                    Ucieczka = True
                ElseIf Znak = """"c Then
                    WTekscie = False
                End If
            ElseIf Znak = """"c Then
                WTekscie = True
            ElseIf Znak = "{"c Then
                Glebokosc += 1
            ElseIf Znak = "}"c Then
                Glebokosc -= 1
                If Glebokosc = 0 Then Return i + 1
            End If
        Next
        Return 0
    End Function

    Private Sub Odpowiedz(Strumien As NetworkStream, Komenda As JsonElement)
        Dim Nazwa As String = Komenda.GetProperty("Command").GetString()
        Dim Dane As JsonElement = Nothing
        Komenda.TryGetProperty("Data", Dane)
        Dim Tekst As String = If(Dane.ValueKind = JsonValueKind.String, Dane.GetString(), Nothing)
        SyncLock Me
            Select Case Nazwa
                Case "Status"
                    Wyslij(Strumien, "Status", New With {.FriendlyName = Me.Nazwa, .SerialNumber = NumerSeryjny,
                        .AppVersion = WersjaAplikacji, .DataBaseDate = DataBazy, .ProductsCount = Towary.Count, .DocumentsCount = Dokumenty.Count})
                Case "Product"
                    Dim Kod As JsonElement = Nothing
                    If Dane.ValueKind <> JsonValueKind.Object OrElse Not Dane.TryGetProperty("code", Kod) OrElse
                            Kod.ValueKind <> JsonValueKind.String OrElse Kod.GetString() = "" Then
                        Wyslij(Strumien, "Product", "Incorect format")
                    Else
                        Dim Odp As String = If(Towary.ContainsKey(Kod.GetString()), "Updated", "Added")
                        Towary(Kod.GetString()) = Dane.Clone()
                        Wyslij(Strumien, "Product", Odp)
                    End If
                Case "Product database date"
                    If Tekst IsNot Nothing Then
                        DataBazy = Tekst
                        Wyslij(Strumien, Nazwa, "Success")
                    Else
                        Wyslij(Strumien, Nazwa, "Error: brak daty")
                    End If
                Case "Clear database"
                    If Tekst = "Products" Then
                        Towary.Clear()
                    ElseIf Tekst = "Documents" Then
                        Dokumenty.Clear()
                    End If
                    Wyslij(Strumien, Nazwa, If(Tekst = "Products" OrElse Tekst = "Documents", "Success", "Error: nieznana baza"))
                Case "Send"
                    If Tekst = "Documents" Then
                        Wyslij(Strumien, Nazwa, New With {.Documents = Dokumenty}, True)
                    ElseIf Tekst = "ProductStream" Then
                        Wyslij(Strumien, Nazwa, New With {.Action = "Start"}, True)
                        For Each Towar As JsonElement In Towary.Values
                            Wyslij(Strumien, Nazwa, Towar, True)
                        Next
                        Wyslij(Strumien, Nazwa, New With {.Action = "Stop"}, True)
                    End If
            End Select
        End SyncLock
    End Sub

    ' Letters such as "ł" go as plain UTF-8, not as \u escapes.
    Private Shared ReadOnly Opcje As New JsonSerializerOptions With {.Encoder = Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping}

    ' One answer in one write; the documents and the product stream end with ETX (byte 3).
    Private Shared Sub Wyslij(Strumien As NetworkStream, Odpowiedz As String, Dane As Object, Optional ZEtx As Boolean = False)
        Dim Tekst As String = JsonSerializer.Serialize(New With {.Response = Odpowiedz, .Data = Dane}, Opcje)
        Dim Bajty As New List(Of Byte)(Encoding.UTF8.GetBytes(Tekst))
        If ZEtx Then Bajty.Add(3)
        Strumien.Write(Bajty.ToArray(), 0, Bajty.Count)
    End Sub
End Class

Module Program
    ''' <summary>Kolektor.exe address port [documents.json] [serial number] [name]</summary>
    Sub Main(Args As String())
        If Args.Length < 2 Then
            Console.WriteLine("Kolektor.exe adres port [plik dokumentów .json] [numer seryjny] [nazwa]")
            Return
        End If
        Dim Kol As New Kolektor(If(Args.Length > 2, Args(2), ""))
        If Args.Length > 3 Then Kol.NumerSeryjny = Args(3)
        If Args.Length > 4 Then Kol.Nazwa = Args(4)
        Console.WriteLine($"Kolektor {Kol.NumerSeryjny}: łączenie z {Args(0)}:{Args(1)}, dokumentów: {Kol.Dokumenty.Count}")
        Kol.Pracuj(Args(0), CInt(Args(1)))
    End Sub
End Module
