' Stand-in for EPOSCore, the point-of-sale program the launcher starts (a host, not part of this
' project). It takes the launch request the launcher gives it on its command line
' ("<launcher folder>|<encrypted request>") and reads it with the launcher's own
' AppFunctions.AESDecrypt. It does the POS's part for the COM add-ins in a few calls:
' garlerex.garlerex.DBExists on the store database and, when the request names a store server,
' ClientsCOM's StoreSClient.GetServer with the client settings. It writes what it read and got to
' LaunchRequest.txt (and its process id to EPOSCore.pid) beside itself and shows it in a window.
Imports System.IO
Imports System.Xml.Linq

Module EPOSCore

    Sub Main(ByVal Args() As String)
        Dim Lines As New List(Of String)
        Dim CommandLine As String = String.Join(" ", Args)
        Dim Separator As Integer = CommandLine.LastIndexOf("|"c)
        If Separator < 0 Then
            Lines.Add("No launch request was given. EPOSCore is started by the FenvoTia launcher.")
        Else
            Lines.Add("LauncherFolder = " & CommandLine.Substring(0, Separator))
            Dim Request As XElement = XDocument.Parse(VBForms.AppFunctions.AESDecrypt(CommandLine.Substring(Separator + 1))).Root
            For Each Element As XElement In Request.Elements()
                Lines.Add(Element.Name.LocalName & " = " & Element.Value)
            Next
            Lines.AddRange(CallAddIns(Request))
        End If

        Dim Folder As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        File.WriteAllText(Path.Combine(Folder, "EPOSCore.pid"), Process.GetCurrentProcess().Id.ToString)
        File.WriteAllLines(Path.Combine(Folder, "LaunchRequest.txt"), Lines)

        Dim Screen As New Form With {.Text = "EPOSCore (stand-in)", .ClientSize = New Size(640, 420), .StartPosition = FormStartPosition.CenterScreen}
        Screen.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical,
                                             .Font = New Font(FontFamily.GenericMonospace, 10), .Text = String.Join(vbCrLf, Lines)})
        Application.Run(Screen)
    End Sub

    ''' <summary>
    ''' The POS creates the add-ins by name and calls them late-bound, as over COM.
    ''' </summary>
    Private Function CallAddIns(Request As XElement) As List(Of String)
        Dim Lines As New List(Of String)
        Try
            Dim Helper As Object = CreateObject("garlerex.garlerex")
            Lines.Add("garlerex.DBExists(ESC_V20) = " & Helper.DBExists(Request.Element("ServerName").Value, "ESC_V20").ToString)
        Catch ex As Exception
            Lines.Add("garlerex: " & ex.Message)
        End Try
        If Request.Element("StoreServerComputer") IsNot Nothing Then
            Try
                Dim ClientSettings As Object = CreateObject("ClientsCOM.EnterpriseSettings")
                Dim StoreServer As Object = CreateObject("ClientsCOM.StoreSClient")
                StoreServer.Initialize(ClientSettings)
                Lines.Add("ClientsCOM.StoreSClient.GetServer = " & StoreServer.GetServer().ToString)
            Catch ex As Exception
                Lines.Add("ClientsCOM: " & ex.Message)
            End Try
        End If
        Return Lines
    End Function

End Module
