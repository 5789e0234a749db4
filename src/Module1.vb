' Holds shared state for a TCP link to a collector: the listener, client and stream, plus flags
' and counters. It reads the collector's data until a closing brace arrives, and stores parameters
' in the current user's registry. OdbierzDaneTCP adds each read to a caller's buffer through
' TekstTCP, whose shared decoder carries split UTF-8 characters from one read to the next.
' ZapiszParam writes multi-line values as MultiString, and OdczytParam joins them back with CrLf.
' The window-position helpers are built on these two, and the remaining functions make fixed-width
' text and dot-decimal numbers.
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json
Imports Microsoft.Win32

Module Module1
    ''' <summary>
    ''' All writes go under this name below SOFTWARE\PELRIMEX. Reads fall back to NazwaAplOld only
    ''' when the key under this name does not exist.
    ''' </summary>
    Friend NazwaApl As String = "EtDruk Android OpenDB"
    Friend NazwaAplOld As String = "EtDruk Open"
    Friend OknoGlowne As FormWeWy = Nothing

    Friend SerwerTCP As TcpListener = Nothing
    Friend KlientTCP As TcpClient = Nothing
    ''' <summary>
    ''' OdbierzDaneTCP reads this stream directly, so it must be set before that call.
    ''' </summary>
    Friend StrumienTCP As NetworkStream = Nothing

    Friend JsonOptions As New JsonSerializerOptions
    Friend JestPodlaczonyKolektor As Boolean = False
    Friend RozlaczKolektor As Boolean = False
    Friend PrzeladujSerwer As Boolean = False
    Friend BladSerweraTCP As String = ""
    Friend DaneKolektora As EtDrukConnectedDivice = Nothing
    ''' <summary>
    ''' Reset to 0 by OdbierzDaneTCP whenever the stream has data.
    ''' </summary>
    Friend LiczTCPNoop As Integer = 0
    Friend ZamknijAplikacje As Boolean = False
    ' A character whose bytes come in two reads is held back until its last byte arrives.
    Private DekoderTCP As Decoder = Encoding.UTF8.GetDecoder()

    ''' <summary>
    ''' Each call does one pass. It appends every byte now available to Bufor. If Bufor holds a "}",
    ''' it sets OdpKlamra. If not, it waits 5 ms and raises LiczCzekaj, so the caller can bound its
    ''' waiting.
    ''' </summary>
    Friend Sub OdbierzDaneTCP(ByRef DaneWe() As Byte, ByRef Bufor As String, ByRef OdpKlamra As Boolean, ByRef LiczCzekaj As Integer)
        Do While StrumienTCP.DataAvailable
            LiczTCPNoop = 0
            ' Read may fill less than the whole array, so only the first Ile bytes are decoded.
            Dim Ile As Integer = StrumienTCP.Read(DaneWe, 0, DaneWe.Length)
            Bufor = Bufor & TekstTCP(DaneWe, Ile)
        Loop

        If Bufor.IndexOf("}") >= 0 Then
            OdpKlamra = True
            ' Drops anything before the first "{", for example "xx{…}" becomes "{…}". When "{" is
            ' at index 0 or absent, the buffer is kept as is.
            If Bufor.IndexOf("{") > 0 Then
                Bufor = Bufor.Substring(Bufor.IndexOf("{"))
            End If
        Else
            Threading.Thread.Sleep(5)
            LiczCzekaj += 1
        End If
    End Sub
    ''' <summary>
    ''' The text of Ile bytes read from the collector, following on from the bytes read before them.
    ''' </summary>
    Friend Function TekstTCP(DaneWe() As Byte, Ile As Integer) As String
        ' GetCharCount counts the bytes held back from the previous read without consuming them.
        ' GetChars then consumes them. For a two-byte character split across reads, the first call
        ' yields an empty array, Znaki(-1), and the second yields one character.
        Dim Znaki(DekoderTCP.GetCharCount(DaneWe, 0, Ile) - 1) As Char
        Return New String(Znaki, 0, DekoderTCP.GetChars(DaneWe, 0, Ile, Znaki, 0))
    End Function
    ''' <summary>
    ''' Creates the key for Grupa\PodGrupa if needed and opens it for writing.
    ''' </summary>
    Friend Sub ZapiszParam(Grupa As String, PodGrupa As String, NazwaParam As String, WartoscParam As String)
        Try
            Dim OtworzKlucz As RegistryKey = Registry.CurrentUser.CreateSubKey($"SOFTWARE\\PELRIMEX\\{NazwaApl}\\{Grupa}\\{PodGrupa}",
                                                                               Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            ' Replacing CrLf with Cr lets the split use one character, so "a"+CrLf+"b" is stored
            ' as {"a","b"}. A value with only a CR or only an LF stays a plain string.
            If WartoscParam.Contains(vbCrLf) Then
                OtworzKlucz.SetValue(NazwaParam, WartoscParam.Replace(vbCrLf, vbCr).Split(vbCr), RegistryValueKind.MultiString)
            Else
                OtworzKlucz.SetValue(NazwaParam, WartoscParam)
            End If
            OtworzKlucz.Close()
        Catch ex As Exception
            ' Any registry error reaches the caller.
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Same as the overload above, but one level shallower, with no PodGrupa.
    ''' </summary>
    Friend Sub ZapiszParam(Grupa As String, NazwaParam As String, WartoscParam As String)
        Try
            Dim OtworzKlucz As RegistryKey = Registry.CurrentUser.CreateSubKey($"SOFTWARE\\PELRIMEX\\{NazwaApl}\\{Grupa}",
                                                                               Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            If WartoscParam.Contains(vbCrLf) Then
                OtworzKlucz.SetValue(NazwaParam, WartoscParam.Replace(vbCrLf, vbCr).Split(vbCr), RegistryValueKind.MultiString)
            Else
                OtworzKlucz.SetValue(NazwaParam, WartoscParam)
            End If
            OtworzKlucz.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' A read-only open under NazwaApl comes first. If that key exists but lacks the value, the
    ''' default is returned with no fallback to the old name. A MultiString is joined back with
    ''' CrLf, which undoes ZapiszParam. Finally closes whichever key was opened.
    ''' </summary>
    Friend Function OdczytParam(Grupa As String, PodGrupa As String, NazwaParam As String, WartoscDomyslna As String) As String
        Dim OtworzKlucz As RegistryKey = Nothing
        Try
            OtworzKlucz = Registry.CurrentUser.OpenSubKey($"SOFTWARE\\PELRIMEX\\{NazwaApl}\\{Grupa}\\{PodGrupa}", False)
            If OtworzKlucz Is Nothing Then
                OtworzKlucz = Registry.CurrentUser.OpenSubKey($"SOFTWARE\\PELRIMEX\\{NazwaAplOld}\\{Grupa}\\{PodGrupa}", False)
                ' Neither key exists. The Finally still runs but has nothing to close.
                If OtworzKlucz Is Nothing Then Return WartoscDomyslna
                Dim RejVal As Object = OtworzKlucz.GetValue(NazwaParam, WartoscDomyslna)
                If IsArray(RejVal) Then
                    Return ArrayToStringCrLf(RejVal)
                Else
                    Return RejVal
                End If
            End If
            Dim RejVal2 As Object = OtworzKlucz.GetValue(NazwaParam, WartoscDomyslna)
            If IsArray(RejVal2) Then
                Return ArrayToStringCrLf(RejVal2)
            Else
                Return RejVal2
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If OtworzKlucz IsNot Nothing Then OtworzKlucz.Close()
        End Try
    End Function
    ''' <summary>
    ''' Same lookup order as the overload above, but one level shallower.
    ''' </summary>
    Friend Function OdczytParam(Grupa As String, NazwaParam As String, WartoscDomyslna As String) As String
        Dim OtworzKlucz As RegistryKey = Nothing
        Try
            OtworzKlucz = Registry.CurrentUser.OpenSubKey($"SOFTWARE\\PELRIMEX\\{NazwaApl}\\{Grupa}", False)
            If OtworzKlucz Is Nothing Then
                OtworzKlucz = Registry.CurrentUser.OpenSubKey($"SOFTWARE\\PELRIMEX\\{NazwaAplOld}\\{Grupa}", False)
                If OtworzKlucz Is Nothing Then Return WartoscDomyslna
                Dim RejVal As Object = OtworzKlucz.GetValue(NazwaParam, WartoscDomyslna)
                If IsArray(RejVal) Then
                    Return ArrayToStringCrLf(RejVal)
                Else
                    Return RejVal
                End If
            End If
            Dim RejVal2 As Object = OtworzKlucz.GetValue(NazwaParam, WartoscDomyslna)
            If IsArray(RejVal2) Then
                Return ArrayToStringCrLf(RejVal2)
            Else
                Return RejVal2
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If OtworzKlucz IsNot Nothing Then OtworzKlucz.Close()
        End Try
    End Function

    ''' <summary>
    ''' Puts CrLf before every element, then cuts the first two characters. For example, {"a","b"}
    ''' becomes CrLf a CrLf b, then a CrLf b.
    ''' </summary>
    Private Function ArrayToStringCrLf(MultiString As Object) As String
        Dim WynikStr As String = ""
        For Each JednaStr As String In CType(MultiString, IEnumerable)
            WynikStr = $"{WynikStr}{vbCrLf}{JednaStr}"
        Next
        Return WynikStr.Substring(2)
    End Function
    ''' <summary>
    ''' Coordinates of a minimized or maximized window are not saved. The form's Name serves as the
    ''' subgroup, and the integers are stored as text.
    ''' </summary>
    Friend Sub ZapiszTylkoPoz(ByRef Formul As Form)
        If Formul.WindowState <> FormWindowState.Normal Then
            'zapisujemy tylko stan normal
            Return
        End If
        ZapiszParam("Ustawienia okien", Formul.Name, "Left", Formul.Left)
        ZapiszParam("Ustawienia okien", Formul.Name, "Top", Formul.Top)
    End Sub
    ''' <summary>
    ''' The current position is passed as the default, so the form stays where it is when nothing
    ''' was saved. If a read or conversion fails, the original position is restored.
    ''' </summary>
    Friend Sub OdczytajTylkoPoz(ByRef Formul As Form)
        Dim Lewa As Integer = Formul.Left
        Dim Gora As Integer = Formul.Top

        Try
            Formul.Left = OdczytParam("Ustawienia okien", Formul.Name, "Left", Lewa)
            Formul.Top = OdczytParam("Ustawienia okien", Formul.Name, "Top", Gora)
        Catch ex As Exception
            Formul.Left = Lewa
            Formul.Top = Gora
        End Try

        ' With one screen, Left must be within 0 to the working width. With more screens, one
        ' primary width is allowed on each side; for a width of 1920 the range is -1920 to 3840.
        ' Outside the range, the coordinate becomes 20. Top is handled the same way using the
        ' height.
        If Formul.Left > (Screen.PrimaryScreen.WorkingArea.Width + IIf(Screen.AllScreens.Length > 1, Screen.PrimaryScreen.WorkingArea.Width, 0)) Then Formul.Left = 20
        If Formul.Left < IIf(Screen.AllScreens.Length > 1, -Screen.PrimaryScreen.WorkingArea.Width, 0) Then Formul.Left = 20
        If Formul.Top > (Screen.PrimaryScreen.WorkingArea.Height + IIf(Screen.AllScreens.Length > 1, Screen.PrimaryScreen.WorkingArea.Height, 0)) Then Formul.Top = 20
        If Formul.Top < IIf(Screen.AllScreens.Length > 1, -Screen.PrimaryScreen.WorkingArea.Height, 0) Then Formul.Top = 20
    End Sub

    ''' <summary>
    ''' Uses the fewest decimals whose rounded text parses back to the exact value: 1.250 gives 1
    ''' with F0, 1.3 with F1, then 1.25 with F2, with no group separators. A decimal comma becomes a
    ''' dot.
    ''' </summary>
    Public Function NumA(Liczba As Decimal) As String
        Dim Wynik As String
        Dim IleMiejsc As Integer = 0
        Wynik = Liczba.ToString("F" & IleMiejsc)
        ' CDec parses with the current culture, matching ToString. The loop ends at the value's
        ' scale, which a decimal caps at 28.
        Do While Liczba <> CDec(Wynik)
            IleMiejsc += 1
            Wynik = Liczba.ToString("F" & IleMiejsc)
        Loop

        ' Done after the loop, since CDec must parse the culture's own separator.
        Return Wynik.Replace(",", ".")
    End Function

    Public Function NumA(Liczba As Decimal, Dlugosc As Integer) As String
        ' Pads with spaces or cuts to Dlugosc. For example, 123.45 with 4 gives "123.", and 1.5
        ' with 5 gives "1.5  ".
        Return Mid(NumA(Liczba).Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function
    Public Function Num2(Liczba As Decimal) As String
        ' druga cyfra po przecinku
        Return Liczba.ToString("0.00").Replace(",", ".")
    End Function
    Public Function Num2(Liczba As Decimal, Dlugosc As Integer) As String
        ' druga cyfra po przecinku
        Return Mid(Liczba.ToString("0.00").Replace(",", ".").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function
    Public Function Num3(Liczba As Decimal) As String
        ' trzecia cyfra po przecinku
        Return Liczba.ToString("0.000").Replace(",", ".")
    End Function
    Public Function Num3(Liczba As Decimal, Dlugosc As Integer) As String
        ' trzecia cyfra po przecinku
        Return Mid(Liczba.ToString("0.000").Replace(",", ".").Trim & StrDup(Dlugosc, " "), 1, Dlugosc)
    End Function
    Public Function Txt(Tresc As String, Dlugosc As Integer) As String
        ' wyrownane do lewej
        Return Mid(
            Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "),
            1, Dlugosc)
    End Function
    Public Function Txt0(Tresc As String, Dlugosc As Integer) As String
        ' wyrownane do prawej wypelnienie '0'
        Return Right(StrDup(Dlugosc, "0") & Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim,
                     Dlugosc)
    End Function
    Public Function TxtR(Tresc As String, Dlugosc As Integer) As String
        ' wyrownane do prawej
        Return Right(StrDup(Dlugosc, " ") & Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim,
                     Dlugosc)
    End Function
    Public Function TxtL(Tresc As String, Dlugosc As Integer) As String
        ' wyrownane do lewej
        Return Left(Tresc.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ").Replace("  ", " ").Trim & StrDup(Dlugosc, " "),
                    Dlugosc)
    End Function
End Module
