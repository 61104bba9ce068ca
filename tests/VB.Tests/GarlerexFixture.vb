Imports System.IO
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Creates ESC_V20 from the shipped scripts and starts the hosts garlerex talks to: the FTP server
''' (Debian's python3-pyftpdlib), the mail server (stubs/Mail) and the LeadsOnline ticket service
''' (stubs/LeadsOnline), both over TLS with the certificate stubs/Tls/cert.sh makes and trusts (run by the test
''' command before the tests: Mono reads its trust store once per process).
''' Printers are folders under PRINTER_SPOOL (stubs/Printer).
''' </summary>
Public Class GarlerexFixture
    Implements IDisposable

    Public Const Server As String = "localhost"
    Public Const FtpPort As Integer = 2131, MailPort As Integer = 2525, LeadsOnlinePort As Integer = 44380
    Public Const FtpUser As String = "store", FtpPassword As String = "ftp-pass"
    Public ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "garlerex-tests-" & Process.GetCurrentProcess().Id)
    Private ReadOnly Hosts As New List(Of Process)

    Public Sub New()
        Assert.True(Utilities.SQLServer.CheckDB(Server))
        Dim Stubs As String = StubsFolder()
        Directory.CreateDirectory(Path.Combine(Work, "ftp"))
        Directory.CreateDirectory(Path.Combine(Work, "printers", "LABELS"))
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", Path.Combine(Work, "printers"))
        garlerex.My.MySettings.Default("LeadsOnlineAddress") = "https://localhost:" & LeadsOnlinePort & "/leads/ws/pawn/ticketWS.asmx"
        Dim Cert As String = Path.Combine(Stubs, "Tls", "localhost.pem") & " " & Path.Combine(Stubs, "Tls", "localhost.key")
        StartPython(Hosts, FtpPort, "-m pyftpdlib -i 127.0.0.1 -p " & FtpPort & " -d " & Path.Combine(Work, "ftp") & " -u " & FtpUser & " -P " & FtpPassword & " -w")
        StartPython(Hosts, MailPort, Path.Combine(Stubs, "Mail", "mailserver.py") & " " & Path.Combine(Work, "mail") & " " & MailPort & " " & Cert)
        StartPython(Hosts, LeadsOnlinePort, Path.Combine(Stubs, "LeadsOnline", "ticketws.py") & " " & Path.Combine(Work, "leadsonline") & " " & LeadsOnlinePort & " " & Cert)
    End Sub

    ' The stand-ins' folder of this checkout (stubs/), above the test program's folder.
    Public Shared Function StubsFolder() As String
        Dim Root As String = AppDomain.CurrentDomain.BaseDirectory
        While Not Directory.Exists(Path.Combine(Root, "stubs", "Tls"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        End While
        Return Path.Combine(Root, "stubs")
    End Function

    ' Waits for a file or folder a host writes in the background (mail, tickets).
    Public Shared Function WaitFor(PathName As String) As String
        For i As Integer = 1 To 100
            If File.Exists(PathName) OrElse Directory.Exists(PathName) Then Return PathName
            Threading.Thread.Sleep(100)
        Next
        Throw New Exception("not written: " & PathName)
    End Function

    ' Runs a call that opens modal windows; Answer is given the newest open window every 200 ms until
    ' the call returns, and acts on it (e.g. fills it in and clicks a button).
    Public Shared Sub WithWindows(ShowCall As Action, Answer As Action(Of Form))
        Dim Ticker As New Timer With {.Interval = 200}
        AddHandler Ticker.Tick, Sub()
                                    If Application.OpenForms.Count > 0 Then Answer(Application.OpenForms(Application.OpenForms.Count - 1))
                                End Sub
        Ticker.Start()
        Try
            ShowCall()
        Finally
            Ticker.Stop()
        End Try
    End Sub

    ' A control of a form by its designer name.
    Public Shared Function Find(Of T As Control)(Owner As Control, Name As String) As T
        Return DirectCast(Owner.Controls.Find(Name, True)(0), T)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In Hosts
            If Not p.HasExited Then p.Kill()
        Next
    End Sub
End Class

<CollectionDefinition("Garlerex")>
Public Class GarlerexCollection
    Implements ICollectionFixture(Of GarlerexFixture)
End Class
