Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json

''' <summary>
''' The listener thread: waits for collectors on the saved address and port, reads the status of
''' the one connected, keeps the idle link alive with NOOP and drops the collector when it leaves,
''' when RozlaczKolektor is set or when the application closes.
''' </summary>
Public Class KomunikacjaTCP
    Private Const SekundyDoNoop As Integer = 5
    Private Serwer As TcpListener

    Public Sub Start()
        ' The thread never keeps the program alive once its window has closed.
        Threading.Thread.CurrentThread.IsBackground = True
        Try
            Serwer = New TcpListener(IPAddress.Parse(OdczytParam("Konfiguracja", "Adres IP", "0.0.0.0")),
                                     CInt(OdczytParam("Konfiguracja", "Port TCP", "4040")))
            SerwerTCP = Serwer
            Serwer.Start()
            BladSerweraTCP = ""
        Catch ex As Exception
            BladSerweraTCP = ex.Message
            Return
        End Try

        Do Until ZamknijAplikacje
            Try
                ' SerwerTCP.Stop() ends the wait with an exception, and with it the thread.
                KlientTCP = Serwer.AcceptTcpClient()
                StrumienTCP = KlientTCP.GetStream()
            Catch ex As Exception
                Return
            End Try
            RozlaczKolektor = False
            JestPodlaczonyKolektor = True
            If CzytajStatus() Then CzekajNaKoniec()
            Rozlacz()
        Loop
    End Sub

    Private Function CzytajStatus() As Boolean
        Try
            Dim Komenda As New EtDrukCommand
            Komenda.Command = "Status"
            Komenda.Data = "EtDruk ver." + Application.ProductVersion
            Wyslij(Komenda)
            Dim DaneWe(512) As Byte
            Dim DaneJSON As String = ""
            Dim KoniecTcp As Boolean = False
            Dim LicznikTCP As Integer = 0
            Do While KoniecTcp = False AndAlso LicznikTCP < 400
                OdbierzDaneTCP(DaneWe, DaneJSON, KoniecTcp, LicznikTCP)
            Loop
            Dim Odpowiedz As EtDrukResponse = JsonSerializer.Deserialize(Of EtDrukResponse)(DaneJSON, JsonOptions)
            DaneKolektora = JsonSerializer.Deserialize(Of EtDrukConnectedDivice)(Odpowiedz.Data.ToString, JsonOptions)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub CzekajNaKoniec()
        LiczTCPNoop = 0
        ' A new listener (the configuration saved) takes over, and the collector connects to it.
        Do Until ZamknijAplikacje OrElse RozlaczKolektor OrElse SerwerTCP IsNot Serwer
            Threading.Thread.Sleep(1000)
            LiczTCPNoop += 1
            Try
                ' After a quiet second nothing else reads the stream, so readable with nothing to
                ' read means the collector has closed the link.
                If LiczTCPNoop > 1 AndAlso KlientTCP.Client.Poll(0, SelectMode.SelectRead) AndAlso KlientTCP.Available = 0 Then Exit Do
                If LiczTCPNoop >= SekundyDoNoop Then
                    Dim Komenda As New EtDrukCommand
                    Komenda.Command = "NOOP"
                    Wyslij(Komenda)
                End If
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        RozlaczKolektor = False
    End Sub

    Private Sub Wyslij(Komenda As EtDrukCommand)
        Dim Bufor As Byte() = Encoding.UTF8.GetBytes(JsonSerializer.Serialize(Komenda, Komenda.GetType, JsonOptions))
        StrumienTCP.Write(Bufor, 0, Bufor.Length)
        LiczTCPNoop = 0
    End Sub

    Private Sub Rozlacz()
        JestPodlaczonyKolektor = False
        DaneKolektora = Nothing
        Try
            StrumienTCP.Close()
            KlientTCP.Close()
        Catch ex As Exception
        End Try
        StrumienTCP = Nothing
        KlientTCP = Nothing
    End Sub
End Class
