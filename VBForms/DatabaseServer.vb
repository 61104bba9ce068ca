' Administers the application's SQL Server database ESC_V20 by combining SMO objects with T-SQL
' batches. Those batches run over the shared GConn connection or over a new connection to Master.
' Backup and restore work on timestamped .bak files, and restore brackets its work between
' single-user and multi-user mode so the restore can take exclusive access. Creation runs SQL
' scripts read from the application's startup folder, in a fixed order. The probing functions turn
' any exception into False or -1 instead of throwing, so callers must check return values.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports System.IO
Public Class DatabaseServer
    Public Shared Function BackupDatabase(ByVal Directory As String, ByVal Suspect As Boolean) As Boolean
        Dim svr As New Microsoft.SqlServer.Management.Smo.Server(Settings.DatabaseServerName)
        Dim db As Microsoft.SqlServer.Management.Smo.Database
        db = svr.Databases("ESC_V20")
        ' Shrinks the database so that 20 percent free space remains, without releasing space to
        ' the operating system, before the backup is written. Log truncation is only attempted on
        ' servers whose major version is below 10.
        db.Shrink(20, ShrinkMethod.NoTruncate)
        If svr.VersionMajor < 10 Then db.TruncateLog()
        db = Nothing


        Dim Fname As String
        If Suspect Then
            ' With Directory "D:\Bak" this yields
            ' "D:\Bak\Suspect_ESC_V20_yyyy-MM-dd_HH-mm-ss.bak", with the current time filled in.
            ' The ".bak" letters are not date specifiers, so Format copies them literally.
            Fname = Directory & "\Suspect_ESC_V20_" & Format(Now(), "yyyy-MM-dd_HH-mm-ss.bak")
        Else
            Fname = Directory & "\ESC_V20_" & Format(Now(), "yyyy-MM-dd_HH-mm-ss.bak")
        End If

        ' Single quotes in the path are doubled so it stays one T-SQL string literal. WITH INIT
        ' overwrites any backup sets already in that file.
        Dim query As String = "backup database ESC_V20 to DISK = '" & Fname.Replace("'", "''") & "' with init"
        Try
            ' Any failure, including a timeout, is reported only as False; the exception is
            ' discarded.
            DBUtility.ExecuteNonQuery(query, GConn, 360)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    Public Shared Function RestoreDatabase(ByVal Filename As String) As Boolean
        myLicense = Nothing
        ' ROLLBACK IMMEDIATE disconnects other sessions and rolls back their open transactions, so
        ' the restore can get exclusive use of the database.
        Dim query As String = "ALTER DATABASE ESC_V20 SET SINGLE_USER WITH ROLLBACK IMMEDIATE"
        Try
            DBUtility.ExecuteNonQuery(query, GConn)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try


        ' The batch switches to master first because a database cannot be restored while this
        ' connection is using it. WITH REPLACE overwrites the existing ESC_V20 even if the backup
        ' came from a different database.
        query = "Use Master" & vbCrLf & _
        "Restore Database ESC_V20 From DISK = '" & Filename.Replace("'", "''") & "' With Replace" & vbCrLf & _
        "Use ESC_V20"

        Try
            DBUtility.ExecuteNonQuery(query, GConn)
        Catch ex As Exception
            ' On a failed restore, multi-user mode is restored before the original error is shown.
            ' A failure here shows this error instead and returns early.
            query = "ALTER DATABASE ESC_V20 SET MULTI_USER"
            Try
                DBUtility.ExecuteNonQuery(query, GConn)
            Catch ex2 As Exception
                MsgBox(ex2.ToString)
                Return False
            End Try
            MsgBox(ex.ToString)
            Return False
        End Try
        query = "ALTER DATABASE ESC_V20 SET MULTI_USER"
        Try
            DBUtility.ExecuteNonQuery(query, GConn)
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
        Return True
    End Function
    Public Shared Function CreateDatabase(ByVal ServerName As String) As Boolean
        Try
            Dim SysConn As SqlConnection = CreateConnection("Master", ServerName)
            Dim srreader As New StreamReader(Application.StartupPath & "\" & "create_escV20_database.sql")
            Dim s As New Server(ServerName)
            Dim cmdString As String = srreader.ReadToEnd
            srreader.Close()
            ' The first script contains a <Datadir> placeholder that is replaced by the server's
            ' install data directory. The three scripts must run in this order: database, tables,
            ' starter data.
            cmdString = cmdString.Replace("<Datadir>", s.InstallDataDirectory)
            DBUtility.ExecuteNonQuery(cmdString, SysConn)

            Dim sreader As New StreamReader(Application.StartupPath & "\" & "create_escV20_database_tables.sql")
            cmdString = sreader.ReadToEnd
            sreader.Close()
            DBUtility.ExecuteNonQuery(cmdString, SysConn)

            Dim sr_starterdata As New StreamReader(Application.StartupPath & "\write_starter_data.sql")
            cmdString = sr_starterdata.ReadToEnd
            sr_starterdata.Close()
            DBUtility.ExecuteNonQuery(cmdString, SysConn)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function CheckLicenseTables(ByVal ServerName As String) As Boolean
        Try
            Dim SysConn As SqlConnection = CreateConnection("Master", ServerName)
            Dim srreader As New StreamReader(Application.StartupPath & "\" & "create_fenvotial_database.sql")
            Dim cmdString As String = srreader.ReadToEnd
            srreader.Close()
            DBUtility.ExecuteNonQuery(cmdString, SysConn)

            Dim sreader As New StreamReader(Application.StartupPath & "\" & "create_fenvotial_tables.sql")
            cmdString = sreader.ReadToEnd
            sreader.Close()
            DBUtility.ExecuteNonQuery(cmdString, SysConn)

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

    Public Shared Function FileExists(ByVal FileName As String) As Integer
        Try
            ' xp_fileexist returns one row with flag columns. Embedded double quotes are doubled
            ' so the name stays a single quoted argument.
            Dim query As String = "Exec master.dbo.xp_fileexist """ & FileName.Replace("""", """""") & """"
            DBUtility.ExecuteNonQuery(query, GConn)
            Dim FData As DataSet = DBUtility.GetDataset(query, "File_Results", GConn)
            ' Returns -1 when the row count is unexpected or on error, 1 when the flag is "1", and
            ' 0 otherwise. DataRow column lookup ignores case, so "file exists" matches the
            ' procedure's column.
            If FData.Tables(0).Rows.Count <> 1 Then Return -1
            If FData.Tables(0).Rows(0)("file exists").ToString.Trim = "1" Then Return 1
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function
    Public Shared Function DirectoryExists(ByVal DirectoryPath As String) As Integer
        Try
            Dim query As String = "Exec master.dbo.xp_fileexist """ & DirectoryPath.Replace("""", """""") & """"
            DBUtility.ExecuteNonQuery(query, GConn)
            Dim FData As DataSet = DBUtility.GetDataset(query, "File_Results", GConn)
            If FData.Tables(0).Rows.Count <> 1 Then Return -1
            ' Same tri-state result as FileExists, but read from the directory flag column.
            If FData.Tables(0).Rows(0)("file is a directory").ToString.Trim = "1" Then Return 1
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function


    Public Shared Function LoginName() As String
        ' SYSTEM_USER gives the login name of the GConn session. An empty result would throw here,
        ' because nothing is caught.
        Dim Fdata As DataSet = DBUtility.GetDataset("Select SYSTEM_USER", "Table", GConn)
        Return Fdata.Tables(0).Rows(0)(0).ToString
    End Function

    Public Shared Function IsAdministrator() As Boolean
        Try
            ' The server returns '1' only when every bit of the 0x64 mask is set in the
            ' permissions() bitmap. A NULL, '0' or any error yields False.
            Dim Fdata As DataSet = DBUtility.GetDataset("if permissions()&0x64=0x64" & vbCrLf & "Select '1' as Permission" & vbCrLf & "Else" & vbCrLf & "Select '0' as Permission", "Table", GConn)
            If IsDBNull(Fdata.Tables(0).Rows(0)(0)) Then Return False
            If CInt(Fdata.Tables(0).Rows(0)(0)) = 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function Valid(ByVal Name As String) As Boolean
        Try
            Dim server As New Server(Name)
            ' Initialize forces SMO to contact the server, so an unreachable or unknown name ends
            ' in the catch and returns False.
            server.Initialize()
            Return True
        Catch eX As Exception
            Return False
        End Try
    End Function
    Public Shared Function DatabaseExists(ByVal ServerName As String, ByVal DatabaseName As String) As Boolean
        Try
            Dim svr As New Microsoft.SqlServer.Management.Smo.Server(ServerName)
            If svr.Databases.Contains(DatabaseName) Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function TableExists(ByVal ServerName As String, ByVal DatabaseName As String, ByVal TableName As String) As Integer
        Try
            Dim svr As New Microsoft.SqlServer.Management.Smo.Server(ServerName)

            ' Item returns Nothing for a missing database, so that case ends up as Error.
            Dim dbase As Database = svr.Databases.Item(DatabaseName)
            If dbase.Tables.Contains(TableName) Then Return ExistsResult.Success
            Return ExistsResult.NotFound
        Catch ex As Exception
            Return ExistsResult.[Error]
        End Try
    End Function
    Public Shared Function CreateConnection(ByVal DatabaseName As String) As System.Data.SqlClient.SqlConnection
        ' Boolean.ToString gives "True" or "False", which SqlClient accepts for Integrated
        ' Security. User id and password are appended only for SQL authentication. The connection
        ' is returned unopened.
        Dim conString As String = "Persist Security Info=False;Integrated Security=" & Settings.Integrated.ToString & ";Server=" & Settings.DatabaseServerName & ";Database=" & DatabaseName
        If Not Settings.Integrated Then
            conString = conString & ";user id=" & Settings.SQLUserName & ";Password=" & Settings.SQLPassword
        End If

        Return New SqlConnection(conString)

    End Function
    Public Shared Function CreateConnection(ByVal DatabaseName As String, ByVal ServerName As String) As System.Data.SqlClient.SqlConnection
        ' Same as the other overload, but targets the given server instead of the one in Settings.
        Dim conString As String = "Persist Security Info=False;Integrated Security=" & Settings.Integrated.ToString & ";Server=" & ServerName & ";Database=" & DatabaseName
        If Not Settings.Integrated Then
            conString = conString & ";user id=" & Settings.SQLUserName & ";Password=" & Settings.SQLPassword
        End If
        Return New SqlConnection(conString)
    End Function

End Class
