Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Management
Imports System.ServiceProcess

''' <summary>
''' Shared helpers for setup lookups, installers, on-screen input dialogs, elevated relaunches,
''' launching and updating the VB6 executable, and string encryption; only the constructor touches
''' instance state, and it does so by assigning the shared GConn.
''' </summary>
Public Class AppFunctions

    ''' <summary>
    ''' Every database helper below reads GConn, so an AppFunctions must be constructed for the
    ''' target server before StoreID, NewAverageCost, UsedAverageCost or CountTransactions is
    ''' called.
    ''' </summary>
    Sub New(ServerName As String)
        GConn = Utilities.Database.CreateConnection(ServerName, "Master", "sa", "YOUR_SA_PASSWORD")
    End Sub

    ''' <summary>
    ''' Reads the first row of setup; an empty table makes Rows(0) throw and a NULL storeid makes
    ''' CInt throw, and neither is caught here.
    ''' </summary>
    Public Shared Function StoreID() As Integer
        Return CInt(DBClasses.DBUtility.GetDataset("select storeid from setup", "Store", GConn).Tables(0).Rows(0)("storeid"))
    End Function

    Public Shared Function NewAverageCost() As Boolean
        Return CBool(DBClasses.DBUtility.GetDataset("select average_cost from setup", "Store", GConn).Tables(0).Rows(0)("average_cost"))
    End Function

    ''' <summary>
    ''' Needs a setup_expanded row whose parameter is average_cost_used; with no such row Rows(0)
    ''' throws, and the value column goes through CBool, so it must hold text that converts to a
    ''' Boolean.
    ''' </summary>
    Public Shared Function UsedAverageCost() As Boolean
        Return CBool(DBClasses.DBUtility.GetDataset("select [value] from setup_expanded where [parameter] = 'average_cost_used'", "Store", GConn).Tables(0).Rows(0)("value"))
    End Function

    Public Shared Function GetAppInfo() As String
        Return My.Application.Info.Title & " V " & My.Application.Info.Version.ToString
    End Function

    ''' <summary>
    ''' The count comes back in a one-row DataSet; a NULL is mapped to 0 before converting.
    ''' </summary>
    Public Shared Function CountTransactions() As Integer
        Dim DS As DataSet

        DS = DBClasses.DBUtility.GetDataset("select count(*) as numtrans from invoice_totals", "Invoice", GConn)

        If IsDBNull(DS.Tables(0).Rows(0)("numtrans")) Then
            Return 0
        Else
            Return CInt(DS.Tables(0).Rows(0)("numtrans"))
        End If
    End Function

    ''' <summary>
    ''' Looks for Ext.ico beside the executable; when the file is absent myIcon keeps whatever value
    ''' it already had, which SetDefaultColors then checks for Nothing.
    ''' </summary>
    Public Shared Sub LoadIcon()
        Dim IconPath As String = System.Windows.Forms.Application.StartupPath & "\Ext.ico"

        If File.Exists(IconPath) Then
            myIcon = New Icon(IconPath)
        End If
    End Sub

    ''' <summary>
    ''' Only controls whose Name starts with frm are treated as forms, and the assignment to F is an
    ''' implicit cast, so such a control must really be a Form or the assignment throws.
    ''' </summary>
    Public Shared Sub SetDefaultColors(ByRef C As Control)
        Dim F As Form

        If C.Name.StartsWith("frm") Then
            F = C

            If myIcon IsNot Nothing Then F.Icon = myIcon

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the installer exits with 0 or 3010; a failed download, an unknown
    ''' bitness or a thrown exception returns False, and a browser service that will not start only
    ''' shows a message.
    ''' </summary>
    Public Shared Function InstallSQLExpress(ByVal Instance As String, ByVal SQLSecurity As Boolean, ByVal SAPassword As String) As Boolean
        Dim SQLExpPath As String = System.Windows.Forms.Application.StartupPath & "\Install\"
        Dim SQLExpressInstaller As String
        Dim Arguments As String

        ' Any value other than exactly 32-bit or 64-bit, including the Error that GetOSBits
        ' returns on failure, stops before anything is downloaded.
        Select Case GetOSBits()
            Case "32-bit"
                SQLExpressInstaller = "SQLEXPR32_x86_ENU.exe"
            Case "64-bit"
                SQLExpressInstaller = "SQLEXPR_x64_ENU.exe"
            Case Else
                MsgBox(My.Resources.ClassResources.rsErrorDeterminingWIndowsVersion)
                Return False
        End Select

        If Not File.Exists(SQLExpPath & SQLExpressInstaller) Then
            Try
                ' Downloads only when the installer is not already in the Install folder; the call
                ' shows progress UI, waits up to 600000 ms (ten minutes) and does not overwrite an
                ' existing file.
                My.Computer.Network.DownloadFile(My.Settings.RedistUrl & SQLExpressInstaller, SQLExpPath & SQLExpressInstaller, "", "", True, 600000, False)
            Catch ex As Exception
                MsgBox(My.Resources.ClassResources.rsCouldNotDownloadSQLEXP)
                Return False
            End Try
        End If

        Arguments = " /ACTION=Install /HIDECONSOLE /IAcceptSQLServerLicenseTerms /AddCurrentUserAsSqlAdmin" &
        " /SQLCOLLATION=SQL_Latin1_General_CP1_CI_AS" &
        " /BROWSERSVCSTARTUPTYPE=Automatic /SQLSVCSTARTUPTYPE=Automatic /FEATURES=SQL /INSTANCENAME=" & Instance &
        " /SQLSVCACCOUNT=""NT AUTHORITY\SYSTEM"" /NPENABLED=1 /TCPENABLED=1"

        ' SQL authentication is requested only with a non-empty password; embedded double quotes
        ' are backslash-escaped, so ab"c is passed as /SAPWD="ab\"c".
        If SQLSecurity And SAPassword <> "" Then
            Arguments = Arguments & " /SECURITYMODE=SQL /SAPWD=""" & SAPassword.Replace("""", "\""") & """"
        End If

        Try
            Dim sqlinstall As New Process
            sqlinstall.StartInfo.FileName = SQLExpPath & SQLExpressInstaller
            sqlinstall.StartInfo.Arguments = Arguments
            sqlinstall.StartInfo.UseShellExecute = False
            sqlinstall.Start()
            ' Blocks the calling thread until setup ends, so the browser service is started only
            ' after the instance exists.
            sqlinstall.WaitForExit()
            ' 3010: installed, and Windows asks for a restart.
            If sqlinstall.ExitCode <> 0 AndAlso sqlinstall.ExitCode <> 3010 Then Return False
        Catch ex As Exception
            Return False
        End Try

        If Not StartService("SQLBrowser") Then
            MsgBox(My.Resources.ClassResources.rsBrowserCouldNotBeStarted)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Starts from 32-bit, so if no instance reports OSArchitecture the result is 32-bit; the inner
    ''' Exit For leaves only the property loop, so with several instances the last one wins, and any
    ''' exception yields Error.
    ''' </summary>
    Public Shared Function GetOSBits() As String
        Dim WMIPath As ManagementClass = Nothing
        Dim WMIObj As ManagementObject
        Dim WMIProp As PropertyData
        Dim instances As ManagementObjectCollection
        Dim WindowsBits As String = "32-bit"

        Try
            WMIPath = New ManagementClass("Win32_OperatingSystem")
            instances = WMIPath.GetInstances()
            For Each WMIObj In instances
                For Each WMIProp In WMIObj.Properties
                    If WMIProp.Name = "OSArchitecture" Then
                        WindowsBits = WMIProp.Value.ToString
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            WindowsBits = "Error"
        End Try

        Return WindowsBits
    End Function

    ''' <summary>
    ''' Refresh reads the current state first; only a Stopped service is sent Start, and the method
    ''' does not wait for Running, so True means running, pending or start requested, while any
    ''' exception, such as from a name with no service, gives False.
    ''' </summary>
    Public Shared Function StartService(ServiceName As String) As Boolean
        Dim sc As ServiceController
        Try
            sc = New ServiceController(ServiceName)
            sc.Refresh()
            If sc.Status = ServiceControllerStatus.Stopped Then
                sc.Start()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the NumPad modally and returns its trimmed display text whatever way the dialog was
    ''' closed, since the DialogResult is not checked.
    ''' </summary>
    Public Shared Function GetNumPadInput(AllowNegative As Boolean, SetRangeAllowed As Boolean, Max As Decimal, Min As Decimal, NumDecimalPlaces As Integer) As String
        Using NP As NumPad = New NumPad(AllowNegative, SetRangeAllowed, Max, Min, NumDecimalPlaces)
            NP.ShowDialog()
            Return NP.txtScreen.Text.Trim
        End Using
    End Function

    ''' <summary>
    ''' Same pattern as GetNumPadInput: modal keyboard, trimmed text returned, DialogResult ignored.
    ''' </summary>
    Public Shared Function GetKeyboardInput() As String
        Using KB As Keyboard = New Keyboard
            KB.ShowDialog()
            Return KB.txtScreen.Text.Trim
        End Using
    End Function
    ''' <summary>
    ''' Overload that passes MaskCharacters through to the Keyboard constructor; the result is read
    ''' the same way.
    ''' </summary>
    Public Shared Function GetKeyboardInput(MaskCharacters As Boolean) As String
        Using KB As Keyboard = New Keyboard(MaskCharacters)
            KB.ShowDialog()
            Return KB.txtScreen.Text.Trim
        End Using
    End Function

    ''' <summary>
    ''' For text placed inside a single-quoted literal, O'Brien becomes O''Brien; nothing else is
    ''' altered.
    ''' </summary>
    Public Shared Function CleanSQL(SQL As String) As String
        Return SQL.Replace("'", "''")  ''Escapes single quotes within the string.
    End Function

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the string with SHA-1 and returns the 20-byte digest as 28 Base64
    ''' characters; the same input always gives the same text, so stored hashes must have been made
    ''' with this same encoding.
    ''' </summary>
    Public Shared Function HashString(StringToHash As String) As String
        Dim ByteSourceText As Byte() = System.Text.Encoding.Unicode.GetBytes(StringToHash)
        Dim Hasher As System.Security.Cryptography.HashAlgorithm = New System.Security.Cryptography.SHA1CryptoServiceProvider()
        Dim ByteHash As Byte() = Hasher.ComputeHash(ByteSourceText)
        Return Convert.ToBase64String(ByteHash)
    End Function

    ''' <summary>
    ''' Relaunches this executable with the runas verb; if the start fails, for example when the
    ''' elevation prompt is refused, the method returns and this instance keeps running, otherwise
    ''' this instance exits.
    ''' </summary>
    Public Shared Sub RestartElevated()
        Dim proc As New ProcessStartInfo()
        proc.UseShellExecute = True
        proc.WorkingDirectory = Environment.CurrentDirectory
        proc.FileName = Application.ExecutablePath
        proc.Verb = "runas"
        Try
            Process.Start(proc)
        Catch ex As System.Exception
            Exit Sub
        End Try

        Application.Exit()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Same flow as RestartElevated for another file: this application exits only after that file
    ''' was started.
    ''' </summary>
    Public Shared Sub RunElevated(FileName As String)
        Dim proc As New ProcessStartInfo()
        proc.UseShellExecute = True
        proc.WorkingDirectory = Environment.CurrentDirectory
        proc.FileName = FileName
        proc.Verb = "runas"
        Try
            Process.Start(proc)
        Catch ex As System.Exception
            Exit Sub
        End Try

        Application.Exit()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns True only when the test report loads and refreshes; keeping the TestReport reference
    ''' in a separate method means a missing Crystal assembly fails when that method is compiled,
    ''' which surfaces at this call and is caught here.
    ''' </summary>
    Public Shared Function TestCrystal() As Boolean
        Try
            Return LoadCrystalReport()
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    Private Shared Function LoadCrystalReport() As Boolean
        Dim foo As TestReport
        Try
            foo = New TestReport
            foo.Load()
            foo.Refresh()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Downloads the runtime package only when it is not already in the Install folder; shell
    ''' execution hands the .msi to its registered handler, and True means the process started and
    ''' exited, with the exit code not checked.
    ''' </summary>
    Public Shared Function InstallCrystal() As Boolean

        Dim CrystalPath As String = System.Windows.Forms.Application.StartupPath & "\Install\CRRuntime_32bit_13_0.msi"

        If Not File.Exists(CrystalPath) Then
            Try

                My.Computer.Network.DownloadFile(My.Settings.RedistUrl & "CRRuntime_32bit_13_0.msi", CrystalPath,
                "", "", True, 600000, False)

            Catch ex As Exception
                MsgBox(My.Resources.ClassResources.rsCouldNotDownloadCrystal)
                Return False
            End Try
        End If

        Try
            Dim sqlinstall As New Process
            sqlinstall.StartInfo.FileName = CrystalPath
            sqlinstall.StartInfo.UseShellExecute = True
            sqlinstall.Start()
            sqlinstall.WaitForExit()
            Return True
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function

    Public Shared Function CheckVB6Version(VB6Path As String) As String


        Dim PathInstalledVersion As String

        Dim vInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(VB6Path)

        PathInstalledVersion = vInfo.FileMajorPart.ToString & "." & vInfo.FileMinorPart.ToString & "." & vInfo.FilePrivatePart.ToString

        Return myLicense.CompareVersions(PathInstalledVersion, System.Windows.Forms.Application.ProductVersion)

    End Function

    ''' <summary>
    ''' Builds an XML launch request, encrypts it, starts the VB6 executable with the startup path
    ''' and the encrypted text joined by a pipe, then asks this application to exit; False is
    ''' returned on both outcomes.
    ''' </summary>
    Public Shared Function StartVB6(VB6Path As String, BCEnabled As Boolean) As Boolean

        Dim XMLSettings As XmlWriterSettings = New XmlWriterSettings()
        Dim Builder As StringBuilder = New StringBuilder()
        Dim writer As XmlWriter
        Dim LaunchData As String

        writer = Xml.XmlWriter.Create(Builder, XMLSettings)

        writer.WriteStartDocument()
        writer.WriteStartElement("FenvoTiaLaunchRequest")
        writer.WriteElementString("ESCLicenseValidationStatus", "Valid")
        writer.WriteElementString("ProductName", myLicense.Edition)
        writer.WriteElementString("Version", System.Windows.Forms.Application.ProductVersion)
        writer.WriteElementString("ServerName", Settings.DatabaseServerName)
        writer.WriteElementString("CustomerID", myLicense.CustomerID.ToString)
        writer.WriteElementString("ExpirationDate", myLicense.ExpirationDate.ToString)
        writer.WriteElementString("BackupDirectory", Settings.BackupDirectory)
        ' Editions whose name contains Enterprise send corporate and store connection fields;
        ' other editions send store fields only when BCEnabled, otherwise just BCEnabled FALSE.
        If myLicense.Edition.Contains("Enterprise") Then
            writer.WriteElementString("CorpServerIP", myEnterpriseSettings.CorpServerIP)
            writer.WriteElementString("CorpPort", myEnterpriseSettings.CorpPort)
            writer.WriteElementString("StoreServerComputer", myEnterpriseSettings.StoreServerComputer)
            writer.WriteElementString("StorePort", myEnterpriseSettings.StorePort)
            writer.WriteElementString("SC", myEnterpriseSettings.SC)
            writer.WriteElementString("Username", myEnterpriseSettings.UserName)
            writer.WriteElementString("Password", myEnterpriseSettings.Password)
            If BCEnabled Then
                writer.WriteElementString("BCEnabled", "TRUE")
            Else
                writer.WriteElementString("BCEnabled", "FALSE")
            End If
        ElseIf BCEnabled Then
            writer.WriteElementString("StoreServerComputer", myEnterpriseSettings.StoreServerComputer)
            writer.WriteElementString("StorePort", myEnterpriseSettings.StorePort)
            writer.WriteElementString("SC", myEnterpriseSettings.SC)
            writer.WriteElementString("Username", myEnterpriseSettings.UserName)
            writer.WriteElementString("Password", myEnterpriseSettings.Password)
            writer.WriteElementString("BCEnabled", "TRUE")
        Else
            writer.WriteElementString("BCEnabled", "FALSE")
        End If
        writer.WriteEndElement()
        writer.Flush()
        writer.Close()

        ' Writing to a StringBuilder makes the XML declare utf-16, which matches the UTF-16 bytes
        ' AESEncrypt encrypts.
        LaunchData = AESEncrypt(Builder.ToString)


        Try
            Dim VB6Proc As Process = New Process
            VB6Proc.StartInfo.FileName = VB6Path
            VB6Proc.StartInfo.Arguments = System.Windows.Forms.Application.StartupPath & "|" & LaunchData
            VB6Proc.StartInfo.UseShellExecute = False
            VB6Proc.Start()
        Catch ex As Exception
            Return False
        End Try

        Application.Exit()

        Return False
    End Function

    ''' <summary>
    ''' Mirrors a folder under StartupPath\EPOSCORE\ into the matching folder beside
    ''' Settings.VB6Path, recursing into subfolders; with StartupPath C:\App, Pathname
    ''' C:\App\EPOSCORE\Forms and VB6Path D:\Legacy\Store.exe, files go to D:\Legacy\Forms\.
    ''' </summary>
    Public Shared Function UpdateVB6(Pathname As String) As Boolean
        Try
            Dim StoreEXEPath As String
            Dim UpdatepathTrailingChar As String = Pathname & "\"
            ' The prefix is removed by length alone, so Pathname must start with
            ' StartupPath\EPOSCORE\; a shorter path makes Substring throw, which returns False.
            Dim UpdatePath As String = System.IO.Path.GetDirectoryName(Settings.VB6Path) & "\" & Pathname.Substring((System.Windows.Forms.Application.StartupPath & "\EPOSCORE\").Length)

            ' Holds only the last character, used to add a trailing backslash when the path lacks
            ' one.
            StoreEXEPath = UpdatePath.Substring(UpdatePath.Length - 1)
            If Not StoreEXEPath.Equals("\") Then
                UpdatePath = UpdatePath & "\"
            End If


            Dim filenames As String() = Directory.GetFiles(UpdatepathTrailingChar)
            Dim dirnames As String()

            If Not Directory.Exists(UpdatePath) Then Directory.CreateDirectory(UpdatePath)
            For Each filename As String In filenames
                Dim filedestination As String = System.IO.Path.GetFileName(filename)
                ' Deleting first lets File.Copy, which will not overwrite, replace an existing
                ' file.
                File.Delete(UpdatePath & filedestination)
                File.Copy(UpdatepathTrailingChar & filedestination, UpdatePath & filedestination)
            Next

            dirnames = Directory.GetDirectories(UpdatepathTrailingChar)
            For Each dirname As String In dirnames
                ' The first failing subfolder returns False at once, leaving files already copied
                ' in place.
                If Not UpdateVB6(dirname) Then Return False
            Next
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each call uses a fresh random key and IV; with the default 256-bit key and 128-bit block
    ''' their Base64 forms are 44 and 24 characters, and the result is IV chars 0 to 11, the key, IV
    ''' chars 12 to 23, then the Base64 ciphertext.
    ''' </summary>
    Public Shared Function AESEncrypt(PlainText As String) As String

        Dim PlainTextBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(PlainText)
        Dim AESAlg As RijndaelManaged
        Dim Key As String
        Dim IV As String
        Dim Encryptor As ICryptoTransform
        Dim ms As MemoryStream
        Dim CryptoStream As CryptoStream
        Dim CipherTextBytes() As Byte
        Dim CipherText As String

        AESAlg = New RijndaelManaged()

        Key = Convert.ToBase64String(AESAlg.Key)
        IV = Convert.ToBase64String(AESAlg.IV)

        Encryptor = AESAlg.CreateEncryptor()

        ms = New MemoryStream()

        CryptoStream = New CryptoStream(ms, Encryptor, CryptoStreamMode.Write)

        CryptoStream.Write(PlainTextBytes, 0, PlainTextBytes.Length)
        CryptoStream.FlushFinalBlock()

        CipherTextBytes = ms.ToArray()

        ms.Close()
        CryptoStream.Close()

        CipherText = Convert.ToBase64String(CipherTextBytes)

        Return IV.Substring(0, 12) & Key & IV.Substring(12, 12) & CipherText

    End Function

    ''' <summary>
    ''' Undoes the AESEncrypt layout: IV from offsets 0 and 56 (12 characters each), key from offset
    ''' 12 (44 characters), message from offset 68; any failure returns the literal Error, which
    ''' callers cannot tell apart from a decrypted Error.
    ''' </summary>
    Public Shared Function AESDecrypt(CipherText As String) As String

        Try
            Dim IV As String = CipherText.Substring(0, 12) + CipherText.Substring(56, 12)
            Dim Key As String = CipherText.Substring(12, 44)
            Dim Message As String = CipherText.Substring(68)
            Dim AESAlg As RijndaelManaged
            Dim KeyBytes As Byte()
            Dim IVBytes As Byte()
            Dim Decryptor As ICryptoTransform
            Dim CipherTextBytes() As Byte
            Dim ms As MemoryStream
            Dim CryptoStream As CryptoStream
            Dim PlainTextBytes() As Byte
            Dim PlainText As String

            IVBytes = Convert.FromBase64String(IV)
            KeyBytes = Convert.FromBase64String(Key)

            CipherTextBytes = Convert.FromBase64String(Message)

            AESAlg = New RijndaelManaged()
            AESAlg.Padding = PaddingMode.ISO10126

            Decryptor = AESAlg.CreateDecryptor(KeyBytes, IVBytes)

            ms = New MemoryStream()

            CryptoStream = New CryptoStream(ms, Decryptor, CryptoStreamMode.Write)

            CryptoStream.Write(CipherTextBytes, 0, CipherTextBytes.Length)
            CryptoStream.FlushFinalBlock()

            PlainTextBytes = ms.ToArray()
            ms.Close()
            CryptoStream.Close()

            PlainText = System.Text.Encoding.Unicode.GetString(PlainTextBytes, 0, PlainTextBytes.Length)

            Return PlainText

        Catch ex As Exception
            Return "Error"
        End Try
    End Function

End Class
