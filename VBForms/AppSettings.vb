Imports System.IO
Imports System.Text
Imports System.Xml
Imports Microsoft.SqlServer.Management

'AppSettings. Loads and Saves the server settings
Public Class AppSettings

  'Server Settings
  Private mDatabaseServerName As String
  ''' <summary>
  ''' Load sets this to False after reading the file, so the value read from Server.dat does not
  ''' survive into the rest of Load, and a later SaveServerSettings writes False.
  ''' </summary>
  Private mIntegrated As Boolean
  ''' <summary>
  ''' Credentials are held here in plain form; they reach Server.dat only through AESEncrypt under
  ''' the element names U and P, and come back through AESDecrypt.
  ''' </summary>
  Private mSQLUserName, mSQLPassword As String

  'Other Settings
  Private mBackupDirectory As String

  'Version 6.0 and below files
  Private mVB6Path As String

  ''' <summary>
  ''' Does nothing, so the fields stay Nothing until LoadServerSettings resets them to empty values.
  ''' </summary>
  Public Sub New()

  End Sub
  ''' <summary>
  ''' Loads the settings from the settings files or req's them if they dont' exist
  ''' </summary>
  Public Function Load() As Boolean 'Load the settings

    'Get the DB server name from the XML File if possible
    LoadServerSettings()

    'Set the credentials
    Integrated = False 'Windows Auth is not currently supported with SQL Maintenance Plans and Jobs
    ' These assignments replace whatever LoadServerSettings decrypted from the file, and any later
    ' SaveServerSettings call writes these values back.
    SQLUserName = "sa"
    SQLPassword = "YOUR_SA_PASSWORD"

    'Check for database name and stuff
    If mDatabaseServerName = "" Then
      ' An empty name means there was no file, no ServerName element, or a read that failed inside
      ' LoadServerSettings; picking a server then needs administrator rights.
      MsgBox(My.Resources.ClassResources.rsSpecifyServer)

      'Select a server
      If SelectServer() = False Then Return False
    End If

    ' Holds only the result of creating the database.
    Dim Success As Boolean

    ' Any exception while reading the server's database list, for example from an unreachable
    ' server, goes to the Catch, which offers a new server instead of failing at once.
    Try

      Dim Server As Smo.Server
      Server = New Smo.Server(mDatabaseServerName)
      ' When the main application database is missing, No picks another server and Yes creates the
      ' database here, which needs an elevated process.
      If Not Server.Databases.Contains("ESC_V20") Then
        If MsgBox(My.Resources.ClassResources.rsDatabaseNotFound & mDatabaseServerName & "." & vbCrLf & My.Resources.ClassResources.rsPromptInstallDatabase, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
          If SelectServer() = False Then Return False
        Else
          If ComputerUser.IsAdministrator = False Then
            ' A non-administrator can only restart elevated or stop; either way Load returns
            ' False, so the caller must not go on in this process.
            If MsgBox(My.Resources.ClassResources.rsRequireAdminToInstallDatabase, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then AppFunctions.RestartElevated()
            Return False
          Else
            Success = DatabaseServer.CreateDatabase(mDatabaseServerName)

            If Success = False Then
              MsgBox(My.Resources.ClassResources.rsErrorCreatingDatabase)
              Return False
            End If
          End If
        End If
      End If

      ' A second database is checked separately; when it is absent, CheckLicenseTables must
      ' succeed, and a failure shows the same creation error.
      If Not Server.Databases.Contains("FenvotiaL") Then
        'Check to see if there are tables
        If Not DatabaseServer.CheckLicenseTables(mDatabaseServerName) Then
          MsgBox(My.Resources.ClassResources.rsErrorCreatingDatabase)
          Return False
        End If
      End If

    Catch ex As Exception
      ' Declining ends Load with False; accepting runs SelectServer and, if it succeeds, continues
      ' to the connection step without repeating the checks above.
      If MsgBox(My.Resources.ClassResources.rsServer & mDatabaseServerName & My.Resources.ClassResources.rsServerIsInvalid & vbCrLf & _
      My.Resources.ClassResources.rsPromptSelectNewServer & vbCrLf & vbCrLf & My.Resources.ClassResources.rsServerDownInstructions, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return False
      If SelectServer() = False Then Return False
    End Try

    'Connect to the database
    GConn = DatabaseServer.CreateConnection("ESC_V20")

    ' Check for backup directory
    Dim iBackupDirValid As Integer
    ' The three-way result is read below as 1 for found, 0 for not found and -1 for unconfirmed;
    ' with no stored directory it stays 0, but the empty case is handled first.
    If mBackupDirectory <> "" Then iBackupDirValid = DatabaseServer.DirectoryExists(mBackupDirectory)

    ' With no stored directory, an administrator gets the server's own default backup directory,
    ' or is asked for one if SMO cannot read it; non-administrators only see a warning and the
    ' setting stays empty.
    If mBackupDirectory = "" Then
      Dim server As Smo.Server

      server = New Smo.Server(mDatabaseServerName)
      If DatabaseServer.IsAdministrator = True Then
        Try
          BackupDirectory = server.BackupDirectory
        Catch ex As Exception
          ' GetBackupDirectory returns an empty string on a blank or rejected entry, so the saved
          ' value can still be empty and this branch runs again on the next Load.
          BackupDirectory = GetBackupDirectory()
        End Try
        Settings.SaveServerSettings()
      Else
        MsgBox( My.Resources.ClassResources.rsCouldNotConfirmBackupDir )
      End If
    ElseIf iBackupDirValid = 0 Then
      Dim server As Smo.Server

      ' The stored directory was reported missing on the server, so it is replaced by the server
      ' default.
      server = New Smo.Server(mDatabaseServerName)
      If DatabaseServer.IsAdministrator = True Then
        Try
          BackupDirectory = server.BackupDirectory
          ' The message shows mBackupDirectory after the assignment, so the user sees the new
          ' default path, not the rejected one.
          MsgBox( My.Resources.ClassResources.rsBackupDirInvalidChangeToDefault & vbCrLf & mBackupDirectory )
        Catch ex As Exception
          BackupDirectory = GetBackupDirectory()
        End Try
        Settings.SaveServerSettings()
      Else
        MsgBox( My.Resources.ClassResources.rsCouldNotConfirmBackupDir )
      End If
    ElseIf iBackupDirValid = -1 Then
      ' Existence could not be confirmed, so the stored path is kept unchanged.
      MsgBox( My.Resources.ClassResources.rsCouldNotConfirmBackupDir )
    End If


    ' Load the VB6 Path
    LoadVB6Path()

    'If we didn't get the VB6 path then try to locate it, otherwise return false
    If mVB6Path = "" OrElse File.Exists(mVB6Path) = False Then

      ' The stored path is empty or names a file that no longer exists; locating it needs
      ' administrator rights, so a non-administrator can only restart elevated, and Load returns
      ' False.
      If ComputerUser.IsAdministrator = False Then
        If MsgBox( My.Resources.ClassResources.rsRequireAdministratorToCompleteSetup , MsgBoxStyle.OkCancel ) = MsgBoxResult.Ok Then AppFunctions.RestartElevated()

        Return False
      Else

        'Try to locate system
        If LocateVB6File() = False Then
          ' A successful LocateVB6File stores the path through the VB6Path setter, which also
          ' writes VB6.dat, so the next Load skips this step.
          Return False
        End If
      End If

    End If


    ' True means a server was accepted, the connection was created and the executable path was
    ' resolved; backup-directory problems only show messages and never make Load fail.
    Return True
  End Function

  ''' <summary> 
  ''' LoadServerSettings
  ''' Loads the DB Server, Extended Properties, and Backup directory from the Xmlfile named server.dat
  ''' in the application's startup directory
  ''' </summary>
  Private Sub LoadServerSettings()

    'First try to load the data from the XML File

    'Initialize the variables to empty
    mDatabaseServerName = ""
    ' Resetting every field first means a missing or unreadable file leaves empty values, which
    ' Load reads as no server configured.
    mIntegrated = False
    mSQLUserName = ""
    mSQLPassword = ""
    mBackupDirectory = ""

    'Set the Servername to blank and then try to load it from the settings file
    Dim SettingsFile As String

    ' When the marker file exists, the settings file is read from the fixed folder instead of the
    ' startup directory.
    If File.Exists("C:\Extreme\DevelopmentMachine.dat") Then
      SettingsFile = "C:\Extreme\Server.dat"
    Else
      SettingsFile = Application.StartupPath & "\Server.dat"
    End If
    If File.Exists(SettingsFile) Then

      'Try to load the file
      Try
        Dim s As StreamReader
        'open file
        s = New StreamReader(SettingsFile)
        ' The whole file is read and the reader closed before any parsing.
        Dim sXMLString As String = s.ReadToEnd
        s.Close()

        'Get the Values from the XML String
        DatabaseServerName = XMLString.Parse(sXMLString, "ServerName")

        ' Check for old version
        Dim strIntegrated As String = XMLString.Parse(sXMLString, "Integrated")
        ' Only the text TRUE or FALSE, in any letter case, goes to CBool; an empty or other value
        ' becomes False instead of letting CBool throw.
        If strIntegrated.ToUpper = "FALSE" Or strIntegrated.ToUpper = "TRUE" Then
          Integrated = CBool(strIntegrated)
        Else
          Integrated = False
        End If

        ' If decryption or any parse throws, the empty Catch keeps the fields already assigned,
        ' such as the server name read before the failure.
        SQLUserName = AppFunctions.AESDecrypt(XMLString.Parse(sXMLString, "U"))
        SQLPassword = AppFunctions.AESDecrypt(XMLString.Parse(sXMLString, "P"))
        BackupDirectory = XMLString.Parse(sXMLString, "BackupDirectory")

      Catch ex As Exception
      End Try
    End If
  End Sub
  ''' <summary>
  ''' Returns True only when the selection dialog ends with OK, either on its first showing or on
  ''' the single repeat after Retry.
  ''' </summary>
  Private Function SelectServer() As Boolean

    If ComputerUser.IsAdministrator = False Then
      ' As in Load, the result is False whether or not a restart is started.
      If MsgBox(My.Resources.ClassResources.rsRequireAdministratorToSelectServer, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then AppFunctions.RestartElevated()
      Return False
    Else

      Dim frmServerSelector As New frmServerSelect
      Select Case frmServerSelector.ShowDialog
        Case Windows.Forms.DialogResult.OK
          'Save the SQL Server name here
          SaveServerSettings()
          Return True

        ' Retry shows the same form once more; any result but OK on that second showing counts as
        ' failure.
        Case Windows.Forms.DialogResult.Retry
          Dim iResult2 As DialogResult = frmServerSelector.ShowDialog
          If iResult2 = Windows.Forms.DialogResult.OK Then
            SaveServerSettings()
            Return True
          End If
          MsgBox( My.Resources.ClassResources.rsServerSetupError)
          Return False

        Case Else
          MsgBox( My.Resources.ClassResources.rsServerSetupError)
          Return False

      End Select

    End If
  End Function
  ''' <summary>
  ''' Asks whether the external program is installed, can start its installer, then lets the user
  ''' browse to its executable and stores that path; any cancel returns False.
  ''' </summary>
  Public Function LocateVB6File() As Boolean

    If MsgBox( My.Resources.ClassResources.rsIsEPOSCoreInstalled, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
      If MsgBox( My.Resources.ClassResources.rsEPOSCoreWillBeInstalledMustRestart , MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Return False
      If LaunchVB6Install() = False Then Return False
    End If

    MsgBox( My.Resources.ClassResources.rsPleaseBrowseToEPOSFile)
    Dim OpenDialog As New OpenFileDialog

    OpenDialog.CheckFileExists = True
    OpenDialog.ShowHelp = True
    ' Limits browsing to the single expected file name.
    OpenDialog.Filter = "EPOSCore.exe|EPOSCore.exe"
    Dim sEPC As String
    ' On 64-bit Windows, 32-bit programs install under Program Files (x86); the folder is
    ' preselected only if it exists.
    If AppFunctions.GetOSBits = "32-bit" Then
      sEPC = "C:\Program Files\QuasaNex\EPOSCore"
    Else
      sEPC = "C:\Program Files (x86)\QuasaNex\EPOSCore"
    End If
    If Directory.Exists(sEPC) Then
      OpenDialog.InitialDirectory = sEPC
    End If
    If OpenDialog.ShowDialog = DialogResult.OK Then
      ' A file under the application's own folder is rejected, and the whole prompt sequence,
      ' including the installed question, repeats recursively until another file is chosen or the
      ' user cancels.
      If OpenDialog.FileName.StartsWith(Application.StartupPath) = True Then
        MsgBox( My.Resources.ClassResources.rsVB6PointedToUpdateFile)
        Return LocateVB6File()
      Else
        'Save the file path
        Settings.VB6Path = OpenDialog.FileName
        Return True
      End If
    Else
      Return False
    End If
  End Function

  Public Function LaunchVB6Install() As Boolean

    Dim sInstallDirectory As String = Application.StartupPath & "\Install"

    ' See if the compressed file is in the install directory
    Dim sVB6Zip As String = sInstallDirectory & "\EPOSCoreInstall.zip"
    If File.Exists(sVB6Zip) = False Then

      Try
        ' The arguments are empty credentials, a progress UI, a timeout of 10 * 60000 ms (ten
        ' minutes), and no overwrite.
        My.Computer.Network.DownloadFile(My.Settings.EPOSCoreInstallUrl, _
          sVB6Zip, "", "", True, 10 * 60000, False)
      Catch ex As Exception
        MsgBox( My.Resources.ClassResources.rsCouldNotDownloadEPOSCore)
        Return False
      End Try
    End If

    ' Decompress the zip file
    Try
      ' ExtractToDirectory throws if a file it extracts already exists in the target, so running
      ' over an earlier extraction reaches the error message.
      System.IO.Compression.ZipFile.ExtractToDirectory(sVB6Zip, sInstallDirectory)
    Catch ex As Exception
      MsgBox( My.Resources.ClassResources.rsErrorDecompressingEPOSCore)
      Return False
    End Try

    ' Try to find setup.exe in the install directory
    Dim sVB6setup As String = sInstallDirectory & "\EPOSCoreInstall\setup.exe"
    If File.Exists(sVB6setup) = False Then
      MsgBox( My.Resources.ClassResources.rsErrorEPOSCoreFileNotFound)
      Return False
    Else
      MsgBox( My.Resources.ClassResources.rsEPOSCoreInstallWillBeLaunchedRunManuallyAt & vbCrLf & sVB6setup)
      ' The message shown first gives the setup path so the user can start it by hand.
      AppFunctions.RunElevated(sVB6setup)
    End If

  End Function

  ''' <summary>
  ''' Stores the entered path in Settings.BackupDirectory only when the server confirms it or the
  ''' user accepts an unconfirmed path; it does not save the file.
  ''' </summary>
  Private Sub SetBackupDirectory()

    Dim sBackupLocation = InputBox("Enter full path of desired backup directory on the database server", "Backup Directory").Trim
    If sBackupLocation = "" Then
      MsgBox(My.Resources.FormResources.rsInvalidBackupLocation)
      Exit Sub
    End If

    ' Any return value other than 1, 0 or -1 leaves the setting unchanged.
    Select Case DatabaseServer.DirectoryExists(sBackupLocation)
      Case 1
        Settings.BackupDirectory = sBackupLocation
      Case 0
        MsgBox(My.Resources.FormResources.rsInvalidBackupLocation)
      Case -1
        If MsgBox(My.Resources.FormResources.rsCouldNotConfirmDirChangeAnyway, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Settings.BackupDirectory = sBackupLocation
    End Select

  End Sub
  ''' <summary>
  ''' Uses the same prompt as SetBackupDirectory but returns the path, with an empty string meaning
  ''' rejected; Case Else treats -1 and any other code as unconfirmed.
  ''' </summary>
  Private Function GetBackupDirectory() As String

    Dim sBackupLocation = InputBox("Enter full path of desired backup directory on the database server", "Backup Directory").Trim
    If sBackupLocation = "" Then
      MsgBox(My.Resources.FormResources.rsInvalidBackupLocation)
      Return ""
    End If

    Select Case DatabaseServer.DirectoryExists(sBackupLocation)
      Case 1
        Return sBackupLocation
      Case 0
        MsgBox(My.Resources.FormResources.rsInvalidBackupLocation)
        Return ""
      Case Else
        If MsgBox(My.Resources.FormResources.rsCouldNotConfirmDirChangeAnyway, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Return sBackupLocation

        Return ""
    End Select

  End Function


  Public Property DatabaseServerName() As String
    Get
      Return mDatabaseServerName
    End Get
    Set(ByVal Value As String)
      mDatabaseServerName = Value
    End Set
  End Property
  Public Property Integrated() As Boolean
    Get
      Return mIntegrated
    End Get
    Set(ByVal value As Boolean)
      mIntegrated = value
    End Set
  End Property
  Public Property SQLUserName() As String
    Get
      Return mSQLUserName
    End Get
    Set(ByVal Value As String)
      mSQLUserName = Value
    End Set
  End Property
  Public Property SQLPassword() As String
    Get
      Return mSQLPassword
    End Get
    Set(ByVal Value As String)
      mSQLPassword = Value
    End Set
  End Property
  Public Property BackupDirectory() As String
    Get
      Return mBackupDirectory
    End Get
    Set(ByVal value As String)
      mBackupDirectory = value
    End Set
  End Property
  ''' <summary>
  ''' Builds an indented XML document of the five server fields in memory, then overwrites
  ''' Server.dat in the startup directory; only the user name and password are encrypted.
  ''' </summary>
  Public Sub SaveServerSettings()
    ' Create the xmlfile
    Dim xmlsettings As New XmlWriterSettings
    xmlsettings.Indent = True
    xmlsettings.IndentChars = ("  ")
    Dim x As New StringBuilder
    Dim settingsWriter As XmlWriter = XmlWriter.Create(x, xmlsettings)

    settingsWriter.WriteStartDocument()
    settingsWriter.WriteStartElement("FenvoTiaServerSettings")
    settingsWriter.WriteElementString("ServerName", mDatabaseServerName)
    settingsWriter.WriteElementString("Integrated", mIntegrated.ToString)
    settingsWriter.WriteElementString("U", AppFunctions.AESEncrypt(mSQLUserName))
    settingsWriter.WriteElementString("P", AppFunctions.AESEncrypt(mSQLPassword))
    settingsWriter.WriteElementString("BackupDirectory", mBackupDirectory)
    settingsWriter.WriteEndElement()
    ' Flushing and closing before x.ToString ensures the buffered output is in the StringBuilder.
    settingsWriter.Flush()
    settingsWriter.Close()

    ' Write it to the file
    Dim xmlString As String = x.ToString
    Dim sSettingsFilePath As String = Application.StartupPath & "\Server.dat"
    ' Append set to False replaces the file instead of adding to it.
    Dim tw As New StreamWriter(sSettingsFilePath, False)
    tw.Write(xmlString)
    tw.Close()
  End Sub
  ''' <summary>
  ''' The setter writes VB6.dat before updating the field, so if the write throws, the in-memory
  ''' path stays unchanged.
  ''' </summary>
  Public Property VB6Path() As String
    Get
      Return mVB6Path
    End Get
    Set(ByVal Value As String)

      ' Write it to the file
      Dim sSettingsFilePath As String = Application.StartupPath & "\VB6.dat"
      Dim tw As New StreamWriter(sSettingsFilePath, False)
      tw.Write(Value)
      tw.Close()

      'set the path value
      mVB6Path = Value
    End Set
  End Property
  ''' <summary>
  ''' A missing file gives an empty path, which Load treats the same as a path to a missing file.
  ''' </summary>
  Private Sub LoadVB6Path()
    Dim sVB6DatFile As String
    If File.Exists("C:\Extreme\DevelopmentMachine.dat") Then
      sVB6DatFile = "C:\Extreme\VB6.dat"
    Else
      sVB6DatFile = Application.StartupPath & "\VB6.dat"
    End If
    If Not File.Exists(sVB6DatFile) Then
      mVB6Path = ""
    Else
      'open file
      Dim sr As System.IO.StreamReader
      sr = New System.IO.StreamReader(sVB6DatFile)
      ' The file holds only the path, and Trim removes surrounding spaces and line breaks.
      mVB6Path = sr.ReadToEnd.Trim
      sr.Close()
    End If
  End Sub
End Class
