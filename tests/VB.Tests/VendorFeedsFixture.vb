Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' ESC_V20 and FenvotiaL from the shipped scripts, a licence registered in FenvotiaL (its
''' settings hold the feed FTP credentials), and the vendor feed hosts: an FTP server (pyftpdlib)
''' serving the BRE and VGPC feeds with those credentials and an HTTP server serving the STL file,
''' both on 127.0.0.1, with the loaders' feed address settings pointed at them.
''' </summary>
Public Class VendorFeedsFixture
    Implements IDisposable

    Public Const Server As String = "localhost"
    Public ReadOnly License As eposl.License
    Private ReadOnly Hosts As New List(Of Process)
    Private ReadOnly Root As String = NewFolder()

    Public Sub New()
        Assert.True(Utilities.SQLServer.CheckDB(Server))
        Dim Message As String = ""
        Dim Licences As New eposldb.LicenseDatabase(Server, "FenvotiaL")
        Licences.SaveSetting("CustomerID", "VC9", Message)
        Licences.SaveSetting("Product", "Enterprise", Message)
        Licences.SaveSetting("FTPUserName", "feeds", Message)
        Licences.SaveSetting("FTPPassword", "feed-pw", Message)
        Assert.True(Licences.SaveL("VC9", "Enterprise", "SN-VC9", "2099-12-31", Message))
        License = eposl.License.Load(Server, Message)
        Assert.Equal("OK", Message)

        ' The feed files as the vendors publish them: BRE's price book encrypted, the rest plain.
        Dim Feeds As String = Path.Combine(AppContext.BaseDirectory, "Feeds")
        For Each Feed As String In {"BRE", "VGPC", "STL"}
            Directory.CreateDirectory(Path.Combine(Root, Feed))
            For Each FeedFile As String In Directory.GetFiles(Path.Combine(Feeds, Feed))
                File.Copy(FeedFile, Path.Combine(Root, Feed, Path.GetFileName(FeedFile)))
            Next
        Next
        File.WriteAllText(Path.Combine(Root, "BRE", "BRE.txt"), EncryptFeed(File.ReadAllText(Path.Combine(Feeds, "BRE", "BRE.txt"))))

        Dim FtpPort As Integer = FreePort()
        StartPython(Hosts, FtpPort, "-m pyftpdlib -i 127.0.0.1 -p " & FtpPort & " -d """ & Root & """ -u " & License.FTPUserName & " -P " & License.FTPPassword)
        Dim HttpPort As Integer = FreePort()
        StartPython(Hosts, HttpPort, "-m http.server --bind 127.0.0.1 " & HttpPort & " --directory """ & Path.Combine(Root, "STL") & """")

        Dim Ftp As String = "ftp://127.0.0.1:" & FtpPort
        With VendorClasses.My.Settings
            .Item("BREDatFile") = Ftp & "/BRE/BRE.dat"
            .Item("BREDBFile") = Ftp & "/BRE/BRE.txt"
            .Item("BRESchemaFile") = Ftp & "/BRE/Schema.ini"
            .Item("VGPCDatFile") = Ftp & "/VGPC/VGPC.dat"
            .Item("VGPCDBFile") = Ftp & "/VGPC/VGPCNew.txt"
            .Item("VGPCSchemaFile") = Ftp & "/VGPC/Schema.ini"
            .Item("STLServerFile") = "http://127.0.0.1:" & HttpPort & "/active-large.csv"
        End With
    End Sub

    Public Shared Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "vendorclasses-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ' The BRE price book format: the first 12 characters of the Base64 IV, the Base64 key, the
    ' rest of the IV, then the Base64 AES cipher text of the UTF-16 text.
    Private Shared Function EncryptFeed(PlainText As String) As String
        Using AES As New RijndaelManaged
            Dim Plain As Byte() = Encoding.Unicode.GetBytes(PlainText)
            Dim Cipher As Byte() = AES.CreateEncryptor().TransformFinalBlock(Plain, 0, Plain.Length)
            Dim IV As String = Convert.ToBase64String(AES.IV)
            Return IV.Substring(0, 12) & Convert.ToBase64String(AES.Key) & IV.Substring(12) & Convert.ToBase64String(Cipher)
        End Using
    End Function

    Friend Shared Function FreePort() As Integer
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Return Port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Host As Process In Hosts
            If Not Host.HasExited Then Host.Kill()
            Host.WaitForExit()
        Next
        Directory.Delete(Root, True)
    End Sub
End Class

<CollectionDefinition("VendorFeeds")>
Public Class VendorFeedsCollection
    Implements ICollectionFixture(Of VendorFeedsFixture)
End Class

''' <summary>
''' Plays the user who answers the loaders' message boxes: while it lives, every window opened
''' on this thread is closed, and its title and text are kept in Shown.
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Shown As New List(Of String)
    Private WithEvents Closer As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Closer_Tick(sender As Object, e As EventArgs) Handles Closer.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Shown.Add(Box.Text)
            Box.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
    End Sub
End Class
