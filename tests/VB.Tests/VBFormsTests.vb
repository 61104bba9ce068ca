Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit
Imports VBForms

''' <summary>
''' Answers what a screen opens while a test drives it: each message box's text is kept and the box is
''' closed with the given answer; while none is open, every other open form is handed to OnForm
''' (which returns True once it has dealt with it; clicks that open a dialog go through BeginInvoke).
''' </summary>
Friend Class Answerer
    ''' <summary>
    ''' Text of each message box the timer closes, added in the order the ticks find them. Run
    ''' returns this list, so a test can assert that it is empty or holds a given message.
    ''' </summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answer As DialogResult
    Private ReadOnly OnForm As Func(Of Form, Boolean)
    ''' <summary>
    ''' Forms for which OnForm has returned True. They are never offered again. A form for which
    ''' OnForm returned False is offered again on the next tick, which lets a handler act in several
    ''' steps.
    ''' </summary>
    Private ReadOnly Handled As New List(Of Form)
    ''' <summary>
    ''' Every form that was open on a tick with no message box showing, including forms OnForm
    ''' declined. Stop uses it to find the dialogs opened meanwhile.
    ''' </summary>
    Private ReadOnly Seen As New List(Of Form)
    ''' <summary>
    ''' The initializer runs when the Answerer is built, before the constructor body starts the
    ''' timer. The forms already open then, such as the hosted windows a test keeps using, are never
    ''' disposed by Stop.
    ''' </summary>
    Private ReadOnly Before As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
    ''' <summary>
    ''' A WinForms Timer raises Tick on the UI thread through its message loop. It therefore fires
    ''' only while something pumps messages, such as a modal ShowDialog, a message box or DoEvents
    ''' inside the action Run performs. The interval is 150 ms.
    ''' </summary>
    Private WithEvents Tick As New Timer With {.Interval = 150}

    Public Sub New(Answer As DialogResult, Optional OnForm As Func(Of Form, Boolean) = Nothing)
        Me.Answer = Answer
        Me.OnForm = OnForm
        ' Polling starts at once, so the timer is already running when the action opens its first
        ' modal dialog.
        Tick.Start()
    End Sub

    ''' <summary>
    ''' Each tick first closes every message box. Other forms are offered to OnForm only on a tick
    ''' that found no box, so a handler never clicks the form behind a box that is still closing.
    ''' </summary>
    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        Dim Open As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        ' MessageBox.Show gives no handle to its form, so the box is recognised by the type name
        ' the WinForms implementation gives it.
        Dim Boxes As List(Of Form) = Open.Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
        For Each f As Form In Boxes
            ' The text is read from the box's private field through reflection. If that field were
            ' missing, GetField would return Nothing and GetValue would throw. Setting
            ' DialogResult on a modal form closes it and makes its Show call return that value.
            Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            f.DialogResult = Answer
        Next
        ' Without an OnForm only the message boxes matter. With boxes open, other forms wait until
        ' a later tick.
        If Boxes.Count > 0 OrElse OnForm Is Nothing Then Return
        For Each f As Form In Open
            ' Forms are recorded here whether or not they are visible or handled, so Stop can
            ' dispose the ones that closed later.
            If Not Seen.Contains(f) Then Seen.Add(f)
            ' A form is offered only once it is visible and only until OnForm returns True for it.
            ' The handler therefore sees forms that have actually been shown.
            If Not Handled.Contains(f) AndAlso f.Visible AndAlso OnForm(f) Then Handled.Add(f)
        Next
    End Sub

    ''' <summary>
    ''' Stops answering and disposes the dialogs that were opened and closed meanwhile (the code leaves them to
    ''' the finalizer, which under Mono may find their fonts already gone).
    ''' </summary>
    Public Sub [Stop]()
        ' The timer stops before anything is disposed, so no tick can touch a form while it is
        ' being disposed.
        Tick.Stop()
        ' Forms that were open before the Answerer are left alone. Of the others, only those no
        ' longer visible and not yet disposed are disposed, so screens still open, such as
        ' frmGenerate or frmList, stay usable for the test.
        For Each f As Form In Seen.Except(Before)
            If Not f.Visible AndAlso Not f.IsDisposed Then f.Dispose()
        Next
    End Sub
End Class

''' <summary>
''' The launcher's files and databases on the test server: ESC_V20 and FenvotiaL made by the
''' launcher's own DatabaseServer from the shipped scripts, Server.dat and VB6.dat (the EPOSCore
''' stand-in) beside the program, a backup folder, and one inventory item for the tool screens.
''' </summary>
Public Class LauncherFixture
    ''' <summary>
    ''' The same name goes into the global settings, Server.dat and the connection string, so the
    ''' launcher and these helpers reach the same SQL Server.
    ''' </summary>
    Public Const Server As String = "localhost"
    ''' <summary>
    ''' The fixture deletes and re-inserts this inventory row each time it is built, so the
    ''' tool-screen tests start from in_stock 10, used_in_stock 2, cost 5 and used_cost 3.
    ''' </summary>
    Public Const ItemNum As String = "VB14-ITEM"
    ''' <summary>
    ''' The launcher's files are written into the folder of the running executable. The launch test
    ''' starts VBForms.exe from this same folder.
    ''' </summary>
    Public ReadOnly Folder As String = Application.StartupPath
    Public ReadOnly BackupFolder As String = Path.Combine(Application.StartupPath, "backup")

    ''' <summary>
    ''' xUnit builds the class fixture once and shares it among the tests of VBFormsTests.
    ''' </summary>
    Public Sub New()
        ' This process holds the display from here on, so the display stays up while the launcher
        ' and the EPOSCore stand-in come and go.
        Using Screen As New Form
        End Using
        ' The backup folder is emptied on each fixture build.
        ' BackupAndRestoreBringTheStoreDatabaseBack takes the single ESC_V20_*.bak file found
        ' there, and a leftover backup would make that Single() fail.
        If Directory.Exists(BackupFolder) Then Directory.Delete(BackupFolder, True)
        Directory.CreateDirectory(BackupFolder)
        ' The global settings, with this server and SQL login, are in place before any
        ' DatabaseServer call below.
        [Global].Settings = New AppSettings With {.DatabaseServerName = Server, .SQLUserName = "sa", .SQLPassword = "YOUR_SA_PASSWORD"}
        ' Each database is made only when it is missing, so later runs reuse it. A False result
        ' fails the fixture, and with it every test in the class.
        If Not DatabaseServer.DatabaseExists(Server, "ESC_V20") Then Assert.True(DatabaseServer.CreateDatabase(Server))
        ' The licence database is created through CheckLicenseTables rather than CreateDatabase.
        If Not DatabaseServer.DatabaseExists(Server, "FenvotiaL") Then Assert.True(DatabaseServer.CheckLicenseTables(Server))
        ' The test class constructor writes these files again before every test, because a test
        ' such as ServerSettingsSavedAreLoadedAgain overwrites Server.dat.
        WriteLauncherFiles()
        ' Delete-then-insert makes the item row the same on every run, whatever earlier runs left.
        Exec("delete from inventory where itemnum = @P0", ItemNum)
        Exec("insert into inventory (itemnum, itemname, store_id, dept_id, cat_id, in_stock, used_in_stock, cost, used_cost, active) values (@P0, 'Test item', '1001', 'D1', 'C1', 10, 2, 5, 3, 1)", ItemNum)
        ' The category is recreated and the item moved into it. The item search in
        ' SendStoreTransferBuiltWithTheItemSearch picks this category by its description, "VB14
        ' games".
        Exec("delete from categories where cat_id = 'VB14-C'")
        Exec("insert into categories (cat_id, store_id, description) values ('VB14-C', '1001', 'VB14 games')")
        Exec("update inventory set cat_id = 'VB14-C' where itemnum = @P0", ItemNum)
    End Sub

    Public Sub WriteLauncherFiles()
        ' Server.dat gets the server name, Integrated set to False and the fixture's backup
        ' folder, the values the launch test expects back from the request it reads.
        File.WriteAllText(Path.Combine(Folder, "Server.dat"), "<FenvoTiaServerSettings><ServerName>" & Server & "</ServerName><Integrated>False</Integrated><BackupDirectory>" & BackupFolder & "</BackupDirectory></FenvoTiaServerSettings>")
        ' VB6.dat holds only the path of EPOSCore.exe beside the program.
        ' ServerSettingsSavedAreLoadedAgain expects VB6Path to equal exactly this path.
        File.WriteAllText(Path.Combine(Folder, "VB6.dat"), Path.Combine(Folder, "EPOSCore.exe"))
    End Sub

    ''' <summary>
    ''' Each call returns a new, unopened connection that uses Windows authentication, not the SQL
    ''' login in the settings. The caller owns it. Scalar opens and disposes its own connection,
    ''' while [Global].GConn keeps the one it is given.
    ''' </summary>
    Public Shared Function Connection() As SqlConnection
        Return New SqlConnection("Server=" & Server & ";Database=ESC_V20;Integrated Security=True")
    End Function

    Public Shared Function Scalar(SQL As String, ParamArray Values() As Object) As Object
        Using Conn As SqlConnection = Connection(), Cmd As New SqlCommand(SQL, Conn)
            For i As Integer = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@P" & i, Values(i))
            Next
            ' The connection opens only after all parameters are bound. Using closes it and
            ' disposes the command even if the statement throws.
            Conn.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    Public Shared Sub Exec(SQL As String, ParamArray Values() As Object)
        ' An existing array passed to a ParamArray goes through as the array itself, so the values
        ' keep their @P positions. The scalar result is dropped.
        Scalar(SQL, Values)
    End Sub

    ' The customer and product the licence check looks up; with Licensed, also their valid licence.
    Public Shared Sub SetLicence(CustomerID As String, Optional Licensed As Boolean = False)
        ' The customer and product settings go into the licence database the fixture made.
        Dim db As New eposldb.LicenseDatabase(Server, "FenvotiaL")
        Dim Message As String = ""
        ' Each save reports failure through its Boolean result, and Assert.True stops the test
        ' there.
        Assert.True(db.SaveSetting("CustomerID", CustomerID, Message))
        Assert.True(db.SaveSetting("Product", "Enterprise", Message))
        ' Without Licensed, only the customer and product are saved.
        ' StartWithoutLicenceSaysSoAndStopsBeforeEPOSCore uses a customer for which no licence is
        ' saved here.
        If Licensed Then Assert.True(db.SaveL(CustomerID, "Enterprise", "SN14", "2099-12-31", Message))
    End Sub
End Class

''' <summary>
''' The launcher and its tool screens as a user runs them, against the SQL Server and enterprise
''' server stand-ins (head office 127.0.0.1:7598, store server 7599, as EPOSClientSettings.dat says).
''' </summary>
<Collection("EnterpriseServer")>
Public Class VBFormsTests
    Implements IClassFixture(Of LauncherFixture)
    Private ReadOnly Fixture As LauncherFixture

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this runs before every test. It
    ''' puts back the launcher files and removes LaunchRequest.txt, so that the file's presence can
    ''' only come from the current test's launch.
    ''' </summary>
    Public Sub New(fixture As LauncherFixture)
        Me.Fixture = fixture
        fixture.WriteLauncherFiles()
        File.Delete(Path.Combine(fixture.Folder, "LaunchRequest.txt"))
    End Sub

    ''' <summary>
    ''' The Answerer is created before the action, so its timer is already running when the action
    ''' blocks in a modal dialog. Finally stops it even when the action throws, so no timer keeps
    ''' closing dialogs during later tests.
    ''' </summary>
    Friend Shared Function Run(Action As Action, Answer As DialogResult, Optional OnForm As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim a As New Answerer(Answer, OnForm)
        Try
            Action()
        Finally
            a.Stop()
        End Try
        Return a.Messages
    End Function

    ''' <summary>
    ''' The launcher's settings as its start loads them (Settings, GConn), with no message on the way.
    ''' </summary>
    Private Shared Sub LoadSettings()
        ' A fresh AppSettings carries nothing over from an earlier test. Assert.Empty fails if
        ' loading showed any message, since Run closes such a box instead of waiting on it.
        [Global].Settings = New AppSettings
        Dim Loaded As Boolean
        Assert.Empty(Run(Sub() Loaded = [Global].Settings.Load(), DialogResult.No))
        Assert.True(Loaded)
    End Sub

    <Fact>
    Public Sub StartWithoutLicenceSaysSoAndStopsBeforeEPOSCore()
        ' The customer has no licence saved, so the launcher's check must fail.
        LauncherFixture.SetLicence("VB14-NONE")
        ' Main runs in this process. Each box it shows is closed with OK and its text recorded.
        Dim Messages = Run(AddressOf Launcher.Main, DialogResult.OK)
        ' Only the start of the message is fixed; what follows is not checked.
        Assert.Contains(Messages, Function(m) m.StartsWith("No valid licence was found on localhost (Not Found)"))
        ' GConn already points at ESC_V20 when the start stops, so the connection is set up before
        ' the licence check ends it.
        Assert.Equal("ESC_V20", [Global].GConn.Database)
        Assert.False(File.Exists(Path.Combine(Fixture.Folder, "LaunchRequest.txt")))
    End Sub

    <Fact>
    Public Sub StartWithLicenceLaunchesEPOSCoreWithTheRequest()
        LauncherFixture.SetLicence("VB14", True)

        ' This launch runs as its own mono process, because a valid licence makes the launcher
        ' start EPOSCore. The path is quoted so a folder with spaces stays one argument.
        Dim Launch As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Fixture.Folder, "VBForms.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = Fixture.Folder})
        ' The launcher gets up to 120000 ms, that is two minutes, before it is killed.
        If Not Launch.WaitForExit(120000) Then Launch.Kill()
        Dim RequestFile As String = Path.Combine(Fixture.Folder, "LaunchRequest.txt")
        ' The loop polls up to 100 times at 200 ms, that is 20 seconds, for the request file. If
        ' the file never appears, ReadAllLines below throws and the test fails.
        For i As Integer = 1 To 100
            If File.Exists(RequestFile) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        ' The pause gives the request file and EPOSCore.pid time to be complete before they are
        ' read.
        Threading.Thread.Sleep(500)
        ' EPOSCore.pid holds the id of the started EPOSCore process, which is killed so it does
        ' not outlive the test.
        Process.GetProcessById(CInt(File.ReadAllText(Path.Combine(Fixture.Folder, "EPOSCore.pid")))).Kill()

        ' Each line reads "Name = value". Assert.Contains on the array needs one line to match a
        ' whole expected line exactly.
        Dim Request As String() = File.ReadAllLines(RequestFile)
        Assert.Contains("ESCLicenseValidationStatus = Valid", Request)
        Assert.Contains("ProductName = Enterprise", Request)
        Assert.Contains("CustomerID = VB14", Request)
        Assert.Contains("ServerName = localhost", Request)
        Assert.Contains("BackupDirectory = " & Fixture.BackupFolder, Request)
        Assert.Contains("CorpServerIP = 127.0.0.1", Request)
        Assert.Contains("StorePort = 7599", Request)
        Assert.Contains("garlerex.DBExists(ESC_V20) = 1", Request)
    End Sub

    ' Without EPOSCore the launcher downloads EPOSCore's installer (the zip the start command serves,
    ' made by stubs/EPOSCore/installer.sh), unzips it and starts its setup, which installs EPOSCore.
    <Fact>
    Public Sub MissingEPOSCoreIsInstalledFromTheDownloadedInstaller()
        ' installer.sh builds the installer zip into the new Served folder. WaitForExit blocks
        ' until the zip is there.
        Dim EPOSCore As String = Path.Combine(GarlerexFixture.StubsFolder(), "EPOSCore")
        Dim Served As String = VendorFeedsFixture.NewFolder()
        Process.Start(New ProcessStartInfo("bash", Path.Combine(EPOSCore, "installer.sh") & " " & Served) With {.UseShellExecute = False}).WaitForExit()
        Dim Hosts As New List(Of Process)
        ' A free loopback port is chosen, and Python's http.server module serves the Served folder
        ' on it. StartPython returns only once the port accepts connections.
        Dim Port As Integer = VendorFeedsFixture.FreePort()
        StartPython(Hosts, Port, "-m http.server --bind 127.0.0.1 " & Port & " --directory " & Served)
        ' The launcher's download setting is pointed at the zip on this local server.
        VBForms.My.Settings.Item("EPOSCoreInstallUrl") = "http://127.0.0.1:" & Port & "/EPOSCoreInstall.zip"
        ' The path below the user profile where setup puts EPOSCore.exe. It is deleted first so
        ' that WaitFor sees only the file this install writes.
        Dim Installed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "QuasaNex", "EPOSCore", "EPOSCore.exe")
        If File.Exists(Installed) Then File.Delete(Installed)
        ' The launcher's Install folder is removed, so the zip unpacks into a fresh folder.
        If Directory.Exists(Path.Combine(Fixture.Folder, "Install")) Then Directory.Delete(Path.Combine(Fixture.Folder, "Install"), True)
        Try
            Dim Messages = Run(Sub() [Global].Settings.LaunchVB6Install(), DialogResult.OK)
            ' The install ends with Application.Exit: its quit message is taken here, not by the next dialog.
            Application.DoEvents()
            ' Single fails unless exactly one message box appeared, and its text must end with the
            ' setup path.
            Assert.EndsWith("setup.exe", Messages.Single())
            ' The installed EPOSCore.exe must match, byte for byte, the one built under
            ' bin/Debug/net48 that installer.sh packed.
            Assert.Equal(File.ReadAllBytes(Path.Combine(EPOSCore, "bin", "Debug", "net48", "EPOSCore.exe")), File.ReadAllBytes(GarlerexFixture.WaitFor(Installed)))
        Finally
            ' The HTTP server is killed and both folders are removed even when an assert fails, so
            ' neither the port nor an installed copy leaks into later tests.
            Hosts.Single().Kill()
            Directory.Delete(Served, True)
            If Directory.Exists(Path.GetDirectoryName(Installed)) Then Directory.Delete(Path.GetDirectoryName(Installed), True)
        End Try
    End Sub

    <Fact>
    Public Sub OlderEPOSCoreIsUpdatedFromTheEPOSCOREFolderAfterABackup()
        LauncherFixture.SetLicence("VB14", True)
        ' The settings and licence are loaded first, so the version check runs on the state a
        ' normal start would reach.
        LoadSettings()
        Assert.True(Launcher.LoadLicense())
        ' The installed EPOSCore has no version, so it is older than the launcher; the update is the
        ' EPOSCORE folder beside the launcher, with a subfolder.
        Dim Installed As String = Path.Combine(Fixture.Folder, "installed")
        Dim Update As String = Path.Combine(Fixture.Folder, "EPOSCORE")
        ' The installed folder is rebuilt each run. Its EPOSCore.exe is a three-byte text file,
        ' which carries no version.
        If Directory.Exists(Installed) Then Directory.Delete(Installed, True)
        Directory.CreateDirectory(Path.Combine(Installed, "backup"))
        Directory.CreateDirectory(Path.Combine(Update, "Reports"))
        File.WriteAllText(Path.Combine(Installed, "EPOSCore.exe"), "old")
        ' The update folder gets the real EPOSCore.exe, overwritten if it already exists, plus a
        ' Reports subfolder, to show that subfolders are copied as well.
        File.Copy(Path.Combine(Fixture.Folder, "EPOSCore.exe"), Path.Combine(Update, "EPOSCore.exe"), True)
        File.WriteAllText(Path.Combine(Update, "Reports", "Daily.rpt"), "report")
        ' With VB6Path and BackupDirectory pointed here, both the replaced program and the
        ' database backup made before it land in the installed folder.
        [Global].Settings.VB6Path = Path.Combine(Installed, "EPOSCore.exe")
        [Global].Settings.BackupDirectory = Path.Combine(Installed, "backup")
        Dim Updated As Boolean
        Dim Messages As List(Of String)
        Try
            ' The update folder is deleted in Finally, so it does not stay beside the launcher for
            ' later tests even if the check throws.
            Messages = Run(Sub() Updated = Launcher.CheckEPOSCoreVersion(), DialogResult.OK)
        Finally
            Directory.Delete(Update, True)
        End Try

        Assert.True(Updated)
        ' All three boxes are closed with OK, which lets the update go ahead.
        Assert.Equal(3, Messages.Count) ' update available, backup first, backup done
        ' Exactly one ESC_V20 backup lands in the installed backup folder.
        Assert.Single(Directory.GetFiles(Path.Combine(Installed, "backup"), "ESC_V20_*.bak"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Fixture.Folder, "EPOSCore.exe")), File.ReadAllBytes(Path.Combine(Installed, "EPOSCore.exe")))
        ' The report file in the subfolder is copied with its text intact.
        Assert.Equal("report", File.ReadAllText(Path.Combine(Installed, "Reports", "Daily.rpt")))
    End Sub

    <Fact>
    Public Sub ServerSettingsSavedAreLoadedAgain()
        ' The password "secret" is set only to check that saving does not write it into Server.dat
        ' as plain text.
        [Global].Settings = New AppSettings With {.DatabaseServerName = LauncherFixture.Server, .BackupDirectory = Fixture.BackupFolder, .SQLUserName = "sa", .SQLPassword = "secret"}
        [Global].Settings.SaveServerSettings()
        Assert.DoesNotContain("secret", File.ReadAllText(Path.Combine(Fixture.Folder, "Server.dat")))

        LoadSettings()
        Assert.Equal(LauncherFixture.Server, [Global].Settings.DatabaseServerName)
        Assert.Equal(Fixture.BackupFolder, [Global].Settings.BackupDirectory)
        ' VB6Path comes from the VB6.dat file that WriteLauncherFiles wrote, not from Server.dat.
        Assert.Equal(Path.Combine(Fixture.Folder, "EPOSCore.exe"), [Global].Settings.VB6Path)
    End Sub

    <Fact>
    Public Sub ServerSelectTakesTheFenvoTiaServerItLists()
        [Global].Settings = New AppSettings With {.SQLUserName = "sa", .SQLPassword = "YOUR_SA_PASSWORD"}
        Dim Dialog As New frmServerSelect
        Dim Listed As New List(Of String)
        Dim Result As DialogResult
        ' The dialog is shown modally inside Run, and the handler acts on it from the timer while
        ' it is open.
        Dim Messages = Run(Sub() Result = Dialog.ShowDialog(), DialogResult.OK,
            Function(f)
                ' Other forms are declined and offered again on later ticks.
                If f IsNot Dialog Then Return False
                ' OK once; a dialog still open after it (the server did not answer) is cancelled.
                If Listed.Count > 0 Then
                    ' This runs on a tick after OK was already clicked. The dialog is still open,
                    ' so it is cancelled, and True stops further offers.
                    Dialog.BeginInvoke(New Action(AddressOf Dialog.btnCancel.PerformClick))
                    Return True
                End If
                ' The listed servers are recorded, and OK is queued through BeginInvoke, so the
                ' click runs after this tick returns. False keeps the dialog on offer, so the
                ' branch above can cancel it if it stays open. If the list was empty, Listed stays
                ' empty and OK is clicked again on the next tick.
                Listed.AddRange(Dialog.cboServer.Items.Cast(Of String))
                Dialog.BeginInvoke(New Action(AddressOf Dialog.btnOK.PerformClick))
                Return False
            End Function)
        ' Result is OK only if the OK click closed the dialog. A cancel here means the server did
        ' not answer.
        Assert.Equal(DialogResult.OK, Result)
        Assert.True(Dialog.rdoEPServer.Checked)
        ' The server taken must be a named instance ending in \FENVOTIA, compared in upper case,
        ' and must be one of the servers the dialog listed.
        Assert.EndsWith("\FENVOTIA", [Global].Settings.DatabaseServerName.ToUpper)
        Assert.Contains([Global].Settings.DatabaseServerName, Listed)
    End Sub

    <Fact>
    Public Sub BackupAndRestoreBringTheStoreDatabaseBack()
        LoadSettings()
        ' StoreID is 1001, the store the fixture's inventory and category rows use.
        Assert.Equal(1001, AppFunctions.StoreID())
        Assert.True(DatabaseServer.BackupDatabase(Fixture.BackupFolder, False))
        ' The fixture emptied this folder, so the backup just made is the single .bak file found
        ' there.
        Dim Backup As String = Directory.GetFiles(Fixture.BackupFolder, "ESC_V20_*.bak").Single()

        ' A setup value is changed after the backup, so that the restore must bring "My Store"
        ' back.
        LauncherFixture.Exec("update setup set company_info_1 = 'Changed'")
        ' A failed restore shows its error in a message box, answered here so the test fails instead of waiting.
        Dim Restored As Boolean
        ' Run closes any error box with OK instead of hanging the test, and Assert.Empty fails if
        ' one appeared.
        Assert.Empty(Run(Sub() Restored = DatabaseServer.RestoreDatabase(Backup), DialogResult.OK))
        Assert.True(Restored)
        Assert.Equal("My Store", LauncherFixture.Scalar("select company_info_1 from setup"))
        ' After the restore, no licence is left loaded in the globals.
        Assert.Null([Global].myLicense)
    End Sub

    <Fact>
    Public Sub NumPadRefusesAnEntryAboveTheRangeAndReturnsTheNext()
        Dim Result As String = ""
        ' The keys 1, 5 and 0 make 150, and ENTER is refused because 150 is above the highest
        ' allowed value, 100. BACK then drops the 0, and ENTER returns 15.
        Dim Keys As New Queue(Of String)({"1", "5", "0", "ENTER", "BACK", "ENTER"})
        ' The dialog is shown inside Run, so the refusal box is closed with OK and its text
        ' recorded.
        Dim Messages = Run(Sub() Result = AppFunctions.GetNumPadInput(False, True, 100, 0, 2), DialogResult.OK,
            Function(f)
                ' The handler never returns True, so the NumPad is offered on every tick that has
                ' no message box, and one key is pressed per tick until the queue is empty. BACK
                ' is therefore pressed only after the refusal box has closed.
                If Not TypeOf f Is NumPad OrElse Keys.Count = 0 Then Return False
                Dim Caption As String = Keys.Dequeue()
                ' First throws if no button on the pad has the caption, which stops the test.
                Dim Key As Button = f.Controls.OfType(Of Button)().First(Function(b) b.Text = Caption)
                ' Raised as the button's click; PerformClick skips a button not yet selectable.
                f.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Key, {EventArgs.Empty})))
                Return False
            End Function)
        Assert.Equal("15", Result)
        Assert.Contains(Messages, Function(m) m.EndsWith("highest allowed value is 100"))
    End Sub

    <Fact>
    Public Sub CrystalCheckLoadsTheEmbeddedTestReport()
        ' TestCrystal must return True, meaning it loaded the embedded report.
        Assert.True(AppFunctions.TestCrystal())
    End Sub
    ''' <summary>
    ''' A hosted menu as the back office shows it: inside a window, on the enterprise stand-ins.
    ''' </summary>
    Friend Shared Function Host(Menu As Form) As Form
        ' The menu becomes the window's only control, so callers reach it again as
        ' Window.Controls(0).
        Dim Window As New Form
        Window.Controls.Add(Menu)
        Menu.Show()
        Window.Show()
        Return Window
    End Function

    Private Shared Function OpenForm(Of T As Form)() As T
        ' Single throws if no form of type T is open, or more than one. The tests therefore close
        ' every screen they open, before their asserts.
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Private Shared Function StoreTransfers() As Form
        Return Host(New frmStoreTransfers("127.0.0.1", "7598", "127.0.0.1", "7599", "", "pos", "secret", LauncherFixture.Server))
    End Function

    Private Shared Function Stock(Column As String) As Decimal
        ' The column name is put into the SQL text, and the item number is bound as @P0.
        Return CDec(LauncherFixture.Scalar("select " & Column & " from inventory where itemnum = @P0", LauncherFixture.ItemNum))
    End Function

    <Fact>
    Public Sub OrderReportsListTheStoreServersOrders()
        Dim Window As Form = Host(New frmEcommerceMenu("127.0.0.1", "7598", "127.0.0.1", "7599", "", "pos", "secret", LauncherFixture.Server))
        ' The report screen opens non-modally, so OpenForm finds it right after the click.
        CType(Window.Controls(0), frmEcommerceMenu).btnOrderReports.PerformClick()
        Dim Reports As frmOrderReports = OpenForm(Of frmOrderReports)()
        Dim Orders As List(Of String) = Reports.cboOrderToDisplay.Items.Cast(Of String).ToList()
        ' The screens close before the asserts, so a failing assert leaves no open form behind to
        ' break a later OpenForm.
        Reports.Close()
        Window.Close()
        ' There are two orders, and the first entry begins "1: ".
        Assert.Equal(2, Orders.Count)
        Assert.StartsWith("1: ", Orders(0))
    End Sub

    <Fact>
    Public Sub FulfillOrdersListsTheOrdersAndKnowsAStockedItem()
        Dim Window As Form = Host(New frmEcommerceMenu("127.0.0.1", "7598", "127.0.0.1", "7599", "", "pos", "secret", LauncherFixture.Server))
        CType(Window.Controls(0), frmEcommerceMenu).btnFulfillOrders.PerformClick()
        Dim Fulfill As frmFulfillOrder = OpenForm(Of frmFulfillOrder)()
        Dim Orders As Integer = Fulfill.cboOrders.Items.Count
        Fulfill.txtItemNum.Text = LauncherFixture.ItemNum
        ' The item number typed in is the fixture's, which is already stocked, so the import
        ' reports it and adds nothing.
        Dim Messages = Run(AddressOf Fulfill.btnImport.PerformClick, DialogResult.OK)
        Fulfill.Close()
        Window.Close()
        Assert.Equal(2, Orders)
        ' Assert.Equal compares the array and the message list item by item, so this must be the
        ' one and only message.
        Assert.Equal({"Item " & LauncherFixture.ItemNum & " is already in inventory."}, Messages)
    End Sub

    <Fact>
    Public Sub SendStoreTransferBuiltWithTheItemSearch()
        Dim Window As Form = StoreTransfers()
        ' Stock is read first, and the later check is relative to it, because other tests change
        ' in_stock.
        Dim InStock As Decimal = Stock("in_stock")
        CType(Window.Controls(0), frmStoreTransfers).btnGenerate.PerformClick()
        Dim Generate As frmGenerate = OpenForm(Of frmGenerate)()
        Generate.btnAddItems.PerformClick()
        [Global].FLookup.txtBarcode.Text = LauncherFixture.ItemNum
        ' IndexOf returns -1 if the description is missing, and setting -1 clears the selection.
        [Global].FLookup.cboCat.SelectedIndex = [Global].FLookup.cboCat.Items.IndexOf("VB14 games")
        [Global].FLookup.btnOK.PerformClick()
        Dim List As frmList = OpenForm(Of frmList)()
        ' The barcode and category narrow the search to one row.
        Assert.Equal(1, List.grdItems.Rows.Count)
        ' Select opens frmAddChange modally. The handler sets a quantity of 3 and queues OK
        ' through BeginInvoke, and True stops further offers.
        Run(AddressOf List.btnSelect.PerformClick, DialogResult.OK,
            Function(f)
                If Not TypeOf f Is frmAddChange Then Return False
                CType(f, frmAddChange).txtQuan.Text = "3"
                f.BeginInvoke(New Action(AddressOf CType(f, frmAddChange).btnOK.PerformClick))
                Return True
            End Function)
        List.btnCancel.PerformClick()
        ' Closing the list leaves the one chosen item on the transfer.
        Assert.Equal(1, Generate.grdItems.Rows.Count)

        Generate.txtTo.Text = "1002"
        Dim Messages = Run(AddressOf Generate.btnSend.PerformClick, DialogResult.OK)
        Window.Close()
        Assert.Contains(Messages, Function(m) m.EndsWith("was sent to store 1002."))
        ' For example, with in_stock at 10 before the send, the sent quantity of 3 leaves 7.
        Assert.Equal(InStock - 3, Stock("in_stock"))
        ' The transfer line from store 1001 holds the new quantity sent.
        Assert.Equal(3.0, CDbl(LauncherFixture.Scalar("select new_quan from storetransferitems where itemnum = @P0 and from_storeid = '1001'", LauncherFixture.ItemNum)))
    End Sub

    <Fact>
    Public Sub NewSearchFromTheItemListListsItsOwnResults()
        LauncherFixture.Exec("delete from inventory where itemnum = 'VB14-NS'")
        ' A second item, so that the new search has results different from the first.
        LauncherFixture.Exec("insert into inventory (itemnum, itemname, store_id, in_stock, used_in_stock, cost, used_cost) values ('VB14-NS', 'Other item', '1001', 1, 0, 2, 1)")
        Dim Window As Form = StoreTransfers()
        CType(Window.Controls(0), frmStoreTransfers).btnGenerate.PerformClick()
        Dim Generate As frmGenerate = OpenForm(Of frmGenerate)()
        Generate.btnAddItems.PerformClick()
        [Global].FLookup.txtBarcode.Text = LauncherFixture.ItemNum
        [Global].FLookup.btnOK.PerformClick()
        ' The new search starts from the list opened by the first search.
        OpenForm(Of frmList)().btnNewSearch.PerformClick()
        [Global].FLookup.txtBarcode.Text = "VB14-NS"
        [Global].FLookup.btnOK.PerformClick()
        ' Single finds exactly one frmList, so the first list must have closed when the second
        ' search opened its own list.
        Dim List As frmList = OpenForm(Of frmList)()
        Assert.Equal("VB14-NS", List.grdItems.Rows(0).Cells("ItemNum").Value)
        List.btnCancel.PerformClick()
        Generate.btnCancel.PerformClick()
        Window.Close()
    End Sub

    <Fact>
    Public Sub ReceiveStoreTransferAddsItsItemsToStockAndViewPrintShowsIt()
        ' Transfer 900 rows left by earlier runs are removed, so that only this run's transfers
        ' carry that ID.
        LauncherFixture.Exec("delete from storetransferitems where storetransferid = 900")
        LauncherFixture.Exec("delete from storetransfers where storetransferid = 900")
        ' Store 1002 sends its transfer 900 through the store server; this store's own 900 does not replace it.
        Dim StoreS As New Clients.StoreSClient("127.0.0.1", "7599", New Clients.Credentials("pos", "secret", "", ""))
        Dim Response As String = ""
        ' Two transfers share ID 900: one from 1002 to this store 1001, and one from 1001 to 1002.
        ' Each carries 2 new units of the item and 1 used.
        For Each Source As String In {"1002", "1001"}
            Dim Sent As New CorpPOCO.StoreTransfer With {.StoreTransferID = 900, .Source = Source, .Destination = If(Source = "1002", "1001", "1002"), .DateFilled = Now}
            Sent.StoreTransferItems.Add(New CorpPOCO.StoreTransferItem With {.ItemID = LauncherFixture.ItemNum, .NewQuantity = 2, .UsedQuantity = 1, .NewCost = 5, .UsedCost = 3})
            Assert.True(StoreS.SaveStoreTransfer(Response, Sent))
        Next
        ' Both stock figures are read after the send and before the receive, so the checks below
        ' show only what receiving adds.
        Dim InStock As Decimal = Stock("in_stock"), UsedInStock As Decimal = Stock("used_in_stock")
        Dim Window As Form = StoreTransfers()

        CType(Window.Controls(0), frmStoreTransfers).btnReceive.PerformClick()
        Dim Receive As frmReceive = OpenForm(Of frmReceive)()
        ' The entry is found by its text, which has two spaces after each comma. FindIndex returns
        ' -1 if it is missing.
        Receive.cboTransfers.SelectedIndex = Receive.cboTransfers.Items.Cast(Of String).ToList().FindIndex(Function(t) t.StartsWith("ID: 900,  From: 1002"))
        Dim Messages = Run(AddressOf Receive.btnReceive.PerformClick, DialogResult.OK)
        ' Received, it is not offered again.
        Assert.DoesNotContain(Receive.cboTransfers.Items.Cast(Of String), Function(t) t.StartsWith("ID: 900,"))
        Receive.Close()
        Assert.Contains(Messages, Function(m) m.EndsWith("was received into stock."))
        ' Receiving adds the transfer's 2 new units to in_stock and its 1 used unit to
        ' used_in_stock.
        Assert.Equal(InStock + 2, Stock("in_stock"))
        Assert.Equal(UsedInStock + 1, Stock("used_in_stock"))

        CType(Window.Controls(0), frmStoreTransfers).btnViewTransfers.PerformClick()
        Dim View As frmViewPrintTransfers = OpenForm(Of frmViewPrintTransfers)()
        ' Picks the entry for transfer 900 from 1002 to 1001, not store 1001's own transfer 900.
        View.cboDateCreated.SelectedIndex = View.cboDateCreated.Items.Cast(Of String).ToList().FindIndex(Function(t) t.StartsWith("ID: 900,  From: 1002,  To: 1001,"))
        View.btnOpen.PerformClick()
        ' The report viewer is found by type name, and Single requires exactly one.
        Dim Viewer As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "frmReportViewer")
        Viewer.Close()
        View.Close()
        Window.Close()
        ' Opening the transfer fills the TransferToShow tables with it: sent from 1002, with one
        ' item line.
        Assert.Equal("1002", LauncherFixture.Scalar("select from_storeid from TransferToShow where storetransferid = 900"))
        Assert.Equal(1, CInt(LauncherFixture.Scalar("select count(*) from TransferToShowItems")))
        ' The back office's Item History shows it under Transfers In: 2 new and 1 used.
        Dim BackOffice As New FenvoTia.clsMenuManager() With {.StationSettings = New StoreClasses.StationWrapper() With {.Store_ID = "1001"}, .CurrentStoreSettings = New FenvoTia.StoreSettings() With {.DatabaseServer = LauncherFixture.Server}}
        ' The Transfers In total is 3, that is 2 new plus 1 used.
        Assert.Equal(3.0, New FenvoTia.DashboardWidgets.ReportPanel(BackOffice, LauncherFixture.ItemNum, FenvoTia.DashboardWidgets.ReportPanel.HistoryMode.TransfersIn).QuanTotal)
    End Sub

    ''' <summary>
    ''' The head-office import's globals, and the store's item ItemNum as it is before the import.
    ''' </summary>
    Private Shared Sub StoreItemBeforeImport(ItemNum As String)
        ' The importer's globals are set here, so these tests do not depend on a launcher start.
        [Global].GConn = LauncherFixture.Connection()
        [Global].myEnterpriseSettings = New ClientsCOM.EnterpriseSettings
        LauncherFixture.Exec("delete from inventory where itemnum = @P0", ItemNum)
        ' The store's copy starts as "Old name" at price 10, so the import must change both.
        LauncherFixture.Exec("insert into inventory (itemnum, itemname, store_id, price, in_stock, used_price, used_in_stock, vendor_cost) values (@P0, 'Old name', '1001', 10, 1, 5, 0, 4)", ItemNum)
    End Sub

    <Fact>
    Public Sub EnterpriseImporterUpdatesTheStoresItemAndAddsItsCategory()
        StoreItemBeforeImport("VB14-HO")
        ' The category is deleted first, so the import has to add it.
        LauncherFixture.Exec("delete from categories where cat_id = 'VB14-CAT'")
        Dim Item As New CorpPOCO.Item With {.ItemID = "VB14-HO", .ItemID2 = "", .ItemID3 = "", .Name = "Head office item", .Description = "", .Description2 = "",
            .Manufacturer = "", .Manufacturer2 = "", .Location = "", .Note = "", .VendorPartNum = "", .VendorPartNum2 = "", .VendorPartNum3 = "",
            .VendorCost = 0, .VendorCost2 = 0, .VendorCost3 = 0, .VendorDiscount = 0, .VendorDiscount2 = 0, .VendorDiscount3 = 0, .UseVendorDiscount = False,
            .StreetDate = Today, .CutOutDate = Today, .PreorderDate = Today, .PreorderMinPayment = 0, .Weight = 0, .CustomerDisplay1 = "", .CustomerDisplay2 = "",
            .Price = 12D, .UsedPrice = 5D, .Active = True, .DateCreated = Today,
            .Category = New CorpPOCO.Category With {.CategoryID = "VB14-CAT", .Name = "Imported category"},
            .Department = New CorpPOCO.Department With {.DepartmentID = "D1", .Name = "Dept"}}
        Dim Imported As Boolean
        ' Assert.Empty fails if the import showed any message box.
        Assert.Empty(Run(Sub() Imported = New EnterpriseImporter().ImportToInventory(Item), DialogResult.OK))
        Assert.True(Imported)
        Assert.Equal("Head office item", LauncherFixture.Scalar("select itemname from inventory where itemnum = 'VB14-HO'"))
        ' The price changes from 10 to the head office's 12.
        Assert.Equal(12D, CDec(LauncherFixture.Scalar("select price from inventory where itemnum = 'VB14-HO'")))
        Assert.Equal("Imported category", LauncherFixture.Scalar("select description from categories where cat_id = 'VB14-CAT'"))
    End Sub

    <Fact>
    Public Sub EnterpriseImporterWritesEmptyValuesAsNull()
        StoreItemBeforeImport("VB14-E1")
        ' VB14-E2 is removed so that it arrives as a new item, while VB14-E1 is an existing one.
        LauncherFixture.Exec("delete from inventory where itemnum = 'VB14-E2'")
        LauncherFixture.Exec("delete from vendors where vendor_number = 'VB14-V'")
        Dim Importer As New EnterpriseImporter()
        Dim Imported As Boolean
        ' An item the store has and a new one, with no vendor costs, discounts or dates.
        For Each ID As String In {"VB14-E1", "VB14-E2"}
            ' Only the ID, name, prices, Active and creation date are set. No vendor cost is
            ' given.
            Dim Item As New CorpPOCO.Item With {.ItemID = ID, .Name = "Empty values", .Price = 12D, .UsedPrice = 5D, .Active = True, .DateCreated = Today}
            Assert.Empty(Run(Sub() Imported = Importer.ImportToInventory(Item, False), DialogResult.OK))
            Assert.True(Imported)
            ' Comparing with DBNull.Value needs the row to exist and its vendor_cost to be NULL. A
            ' missing row would return Nothing and fail the check.
            Assert.Equal(DBNull.Value, LauncherFixture.Scalar("select vendor_cost from inventory where itemnum = @P0", ID))
        Next
        ' The vendor gets no commission, so its commission column must come out NULL.
        Assert.Empty(Run(Sub() Imported = Importer.ImportVendor(New CorpPOCO.Vendor With {.VendorID = "VB14-V", .Company = "No commission"}), DialogResult.OK))
        Assert.True(Imported)
        Assert.Equal(DBNull.Value, LauncherFixture.Scalar("select commission from vendors where vendor_number = 'VB14-V'"))
    End Sub

    <Fact>
    Public Sub ImportItemAddsTheCatalogueItemAsANewInventoryRow()
        [Global].GConn = LauncherFixture.Connection()
        LauncherFixture.Exec("delete from inventory where itemnum = 'VB14-NEW'")
        Dim Import As New frmImportItem(New CommercePOCO.Item With {.ItemID = "VB14-NEW", .Name = "Catalogue item", .CategoryID = "VB14-C", .Price = 20D, .UsedPrice = 12D})
        ' The form is shown non-modally, so its fields can be filled before Save is clicked.
        Import.Show()
        Import.txtNewCost.Text = "7"
        Import.txtNewInStock.Text = "4"
        Import.cboDeptID.Text = "D1"
        Assert.Empty(Run(AddressOf Import.btnSave.PerformClick, DialogResult.OK))
        ' Save sets DialogResult to OK on success.
        Assert.Equal(DialogResult.OK, Import.DialogResult)
        Import.Close()
        ' Each call reads one column of the new row.
        Dim Saved = Function(Column As String) LauncherFixture.Scalar("select " & Column & " from inventory where itemnum = 'VB14-NEW'")
        Assert.Equal("Catalogue item", Saved("itemname"))
        Assert.Equal("D1", Saved("dept_id"))
        Assert.Equal(7D, CDec(Saved("cost")))
        Assert.Equal(4.0, CDbl(Saved("in_stock")))
        ' CBool of a NULL would throw, so this check also requires agerestricted to hold a value.
        Assert.False(CBool(Saved("agerestricted")))
    End Sub

    <Fact>
    Public Sub LeadsOnlineExportWritesTheDaysTradeIns()
        ' The invoices and customers from earlier runs are removed, since the export lists every
        ' trade-in of the day.
        LauncherFixture.Exec("delete from invoice_itemized where invoice_number in (9014, 9015)")
        LauncherFixture.Exec("delete from invoice_totals where invoice_number in (9014, 9015)")
        LauncherFixture.Exec("delete from customer where custnum in ('VB14-C', 'VB14-E')")
        ' This customer has the ID number and ID type in misc1 and misc2.
        LauncherFixture.Exec("insert into customer (custnum, first_name, last_name, since, misc1, misc2) values ('VB14-C', 'Ann', 'Lee', @P0, 'D1234', 'Licence')", Today)
        ' Only encrypted IDs, with the key the test's configuration gives (CryptoKey): "P-55443322" and "Passport".
        LauncherFixture.Exec("insert into customer (custnum, first_name, last_name, since, userdefined1, userdefined2) values ('VB14-E', 'Bo', 'Kim', @P0, 'gPu76R+bd1rU40TqdEbFLGSxOh1rkHmmFgABK1fKT1Y=', 'L7FMNzASq/Gccbt5iGKkpCGuEvzjOGKArloGPmut3Eg=')", Today)
        For Each Invoice In {New With {.Number = 9014, .Customer = "VB14-C"}, New With {.Number = 9015, .Customer = "VB14-E"}}
            ' Both invoices are dated today at 10:00, with status 'c'.
            LauncherFixture.Exec("insert into invoice_totals (invoice_number, custnum, status, datetime, cashier_id) values (@P0, @P1, 'c', @P2, 'ADMIN')", Invoice.Number, Invoice.Customer, Today.AddHours(10))
            ' In SQL the item name holds one double quote, from the doubled quote in the VB
            ' literal, so that the export has to escape it.
            LauncherFixture.Exec("insert into invoice_itemized (invoice_number, linenum, itemnum, trade_in, diffitemname, priceper) values (@P0, 1, @P1, 1, 'Traded 12"" figure', 12.5)", Invoice.Number, LauncherFixture.ItemNum)
        Next
        Dim Export As New frmExportLeadsOnline(LauncherFixture.Server)
        Dim Window As Form = Host(Export)
        Dim Messages = Run(AddressOf Export.btnExport.PerformClick, DialogResult.OK)
        Window.Close()
        ' The export must show exactly one message. Its text is "Report was saved as " followed by
        ' the path, which Substring keeps.
        Dim Saved As String = Messages.Single().Substring("Report was saved as ".Length)
        ' Desktop.Opened must report the saved file.
        Assert.True(Desktop.Opened(Saved))
        Dim Lines As String() = File.ReadAllLines(Saved)
        ' Every field is quoted. Invoice 9014's line carries the customer's names and ends with
        ' the ID type and then the ID number from misc2 and misc1.
        Assert.Contains(Lines, Function(l) l.StartsWith("""1"",""9014"",") AndAlso l.Contains("""Ann"",""Lee""") AndAlso l.EndsWith(",""Licence"",""D1234"""))
        ' Invoice 9015's line ends with the decrypted ID type and number.
        Assert.Contains(Lines, Function(l) l.StartsWith("""1"",""9015"",") AndAlso l.EndsWith(",""Passport"",""P-55443322"""))
        ' A quote in a field is doubled, so the row keeps its fields.
        Assert.Contains(Lines, Function(l) l.StartsWith("""1"",""9014"",") AndAlso l.Contains("Traded 12"""" figure"",""0"","""))
    End Sub
End Class
