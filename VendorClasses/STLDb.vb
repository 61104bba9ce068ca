Imports DBClasses
Imports Utilities
Imports Microsoft.SqlServer.Management.Smo
Imports System.Data.SqlClient

Public Class STLdb

    Public Event StatusChanged(ByVal Status As String) 'for UI updates

    Private FilePath As String           'Root download file path
    Private DownloadedPath As String     'Location of files which are downloaded
    Private ConvertedPath As String      'Location of files which are converted to csva
    Private STLServerFile As String = My.Settings.STLServerFile    'The file which will updated downloaded
    Public dsText As DataSet        'Current file converted to a dataset

    Private myLicense As eposl.License 'license object to validate drive loads

    Private ServerName As String
    Private ServerUserName As String = "sa"
    Private ServerPassword As String = "<SERVER_PASSWORD>"
    Private AppPath As String   'Location where other files are located e.g. sql scripts, etc
    Private Conn As SqlConnection
    Private GConn As SqlConnection          'Connection to master database

    ''' <summary>
    ''' Builds the Downloaded subfolder under the root path and prepares two connections with the
    ''' same credentials: one to the STL database and one to master. The STL connection is created
    ''' even when that database does not exist yet, because ConvertFile creates it through the
    ''' master connection.
    ''' </summary>
    Public Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As eposl.License)

        FilePath = strFilePath
        AppPath = strAppPath
        DownloadedPath = FilePath & "\Downloaded"
        If Not IO.Directory.Exists(DownloadedPath) Then   'create directory if necessary
            IO.Directory.CreateDirectory(DownloadedPath)
        End If

        myLicense = License
        ServerName = strServerName
        Conn = Utilities.Database.CreateConnection(ServerName, "STL", ServerUserName, ServerPassword)
        GConn = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)
    End Sub

    'Downloads the server file to the downloaded folder
    Public Function DownloadFile(ByVal ShowUI As Boolean) As Boolean
        Try
            ' Uses an empty user name and password, shows progress only when ShowUI is set, waits
            ' up to 10000 ms to connect, and overwrites any earlier STL.csv.
            My.Computer.Network.DownloadFile(STLServerFile, DownloadedPath & "\STL.csv", "", "", ShowUI, 10000, True)
            'remove "=" from each line. Need to read, replace and save the file
            Dim sr As IO.StreamReader = New IO.StreamReader(DownloadedPath & "\STL.csv")
            Dim strText As String = sr.ReadToEnd()
            sr.Close()
            Dim sw As IO.StreamWriter = New IO.StreamWriter(DownloadedPath & "\STL.csv")
            strText = strText.Replace("=", "")
            ' Only pairs of spaces are removed, so four spaces vanish but three leave one.
            strText = strText.Replace("  ", "")
            sw.Write(strText)
            sw.Close()
        Catch ex As Exception
            ' Errors are both shown to the user and logged, and False tells the caller not to go
            ' on to ConvertFile.
            MsgBox(ex.ToString)
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name & ", " & ex.TargetSite.Name & ", " & ex.StackTrace.ToString)
            Return False
        End Try
        Return True
    End Function

    'Converts the downloaded file(s) to the proper format for loading into the database
    Public Function ConvertFile() As Boolean
        ' Sets the log location before any logging below, so entries go beside the executable.
        My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.ExecutableDirectory
        Dim s As New Server(ServerName)
        Try
            ' An existing database only has its products emptied, so each load replaces the
            ' previous one instead of adding to it.
            If s.Databases.Contains("STL") Then
                DBClasses.DBUtility.ExecuteNonQuery("truncate table products", Conn)
            Else
                'Create the database
                Dim CRSTLDBSQL As String
                Dim CRSTLDBSR As IO.StreamReader = New IO.StreamReader(AppPath & "\createSTLDatabase.sql")
                CRSTLDBSQL = CRSTLDBSR.ReadToEnd()
                CRSTLDBSR.Close()
                ' The script must be run against master because STL does not exist yet; the
                ' <Datadir> placeholder becomes the server's data directory.
                CRSTLDBSQL = CRSTLDBSQL.Replace("<Datadir>", New Server(ServerName).InstallDataDirectory)
                DBClasses.DBUtility.ExecuteNonQuery(CRSTLDBSQL, GConn)

                'Create the database tables
                Dim CRSTLTBLSQL As String
                Dim CRSTLTBLSR As IO.StreamReader = New IO.StreamReader(AppPath & "\createSTLTables.sql")
                CRSTLTBLSQL = CRSTLTBLSR.ReadToEnd()
                CRSTLTBLSR.Close()
                DBClasses.DBUtility.ExecuteNonQuery(CRSTLTBLSQL, Conn)
            End If

        Catch ex As Exception
            My.Application.Log.WriteEntry("Exception creating or clearing STL database")
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name & ", " & ex.TargetSite.Name & ", " & ex.StackTrace.ToString)
            Return False
        End Try

        'Setup the connection string for a text database. 
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & DownloadedPath & ";Extended Properties='text;FMT=Delimited;HDR=YES'"
        ' Reads the STL.csv written by DownloadFile, so DownloadFile must succeed before this is
        ' called.
        Dim selText As String = "SELECT * FROM STL.csv"
        Try
            dsText = DBClasses.DBUtility.GetDataset(selText, "Products", strConn, DBClasses.ConnectionTypes.OleDb)        'Create a dataset from the text file
        Catch
            Return False
        End Try

        'now read thru the dataset and add each item to Ean
        Dim dc As New DBClasses.DataClassSQL("Select * from Products", "Products", Conn, True)
        Dim recno As Integer = 1
        For Each dr As DataRow In dsText.Tables(0).Rows
            Dim drNew As DataRow = dc.Table.NewRow
            ' Missing values get defaults: empty text, category ZZ, zero retail and discount, and
            ' the current time as the on-sale date.
            If IsDBNull(dr.Item("ISBN/UPC")) Then
                drNew.Item("ISBN/UPC") = ""
            Else
                drNew.Item("ISBN/UPC") = dr.Item("ISBN/UPC")
            End If
            If IsDBNull(dr.Item("TITLE")) Then
                drNew.Item("TITLE") = ""
            Else
                drNew.Item("TITLE") = dr.Item("TITLE").ToString
            End If
            If IsDBNull(dr.Item("Author")) Then
                drNew.Item("Author") = ""
            Else
                drNew.Item("Author") = dr.Item("author").ToString
            End If
            If IsDBNull(dr.Item("Category")) Then
                drNew.Item("Category") = "ZZ"
            Else
                drNew.Item("Category") = dr.Item("Category")
            End If
            If IsDBNull(dr.Item("Retail")) Then
                drNew.Item("Retail") = 0
            Else
                drNew.Item("Retail") = CDbl(dr.Item("retail"))
            End If
            If IsDBNull(dr.Item("Discount")) Then
                drNew.Item("Discount") = 0
            Else
                drNew.Item("Discount") = CDbl(dr.Item("Discount"))
            End If
            If IsDBNull(dr.Item("On Sale")) Then
                drNew.Item("On Sale") = System.DateTime.Now
            Else
                drNew.Item("On Sale") = dr.Item("On Sale")
            End If
            If IsDBNull(dr.Item("EAN")) Then
                drNew.Item("EAN") = dr.Item("EAN")
            Else
                ' A leading zero is dropped by keeping the next 12 characters, so 0123456789012 is
                ' stored as 123456789012. This needs a non-empty value of at least 13 characters,
                ' or Substring throws.
                If dr.Item("EAN").ToString.Substring(0, 1) = "0" Then
                    drNew.Item("EAN") = dr.Item("EAN").ToString.Substring(1, 12)
                Else
                    drNew.Item("EAN") = dr.Item("EAN")
                End If
            End If
            ' Discount is a percentage, so retail 20 with discount 40 gives cost 20 * (1 - 0.4) =
            ' 12.
            drNew.Item("Cost") = CDbl(drNew.Item("Retail")) * (1 - 0.01 * CDbl(drNew.Item("Discount")))
            Try
                ' A row that cannot be added is skipped and the loop goes on with the next one.
                dc.Table.Rows.Add(drNew)
            Catch ex As Exception 'exception for duplicate ID. We'll ignore it.
            End Try
            recno = recno + 1
        Next
        ' Nothing reaches the database until this single update of all the added rows at the end.
        dc.Update()
        Return True

    End Function

    'Updates store database from the file we just converted
    'Return value: >0 successful update; 0 No changes made; <0 error on update
    Public Function UpdateStoreDB(ByVal Price As Boolean, ByVal StreetDate As Boolean) As Integer

        ' With neither flag set there is nothing to change, and 0 means no changes were made.
        If Not Price And Not StreetDate Then Return 0

        Try
            Dim UpdateText As String = "Update Inv Set "
            If Price Then
                UpdateText &= "Price = Products.retail, Retail_Price =  Products.retail "
            End If
            If StreetDate Then
                If Price Then UpdateText &= ", "
                UpdateText &= "Streetdate = Products.[on sale] "
            End If

            ' Joins the loaded products to the store inventory by EAN against item number, so only
            ' items present in both are touched.
            UpdateText &= "From Products Inner Join ESC_V20..Inventory as Inv On Products.ean = Inv.ItemNum "
            If Price Then
                ' Each branch opens the parenthesis that the closing step adds. Because at least
                ' one flag is set here, it is always opened. With both flags the filter is
                ' (Inv.Price <> Products.retail Or Inv.Streetdate <> Products.[on sale]), so
                ' unchanged rows are not rewritten.
                UpdateText &= "And (Inv.Price <> Products.retail "
            End If
            If StreetDate Then
                If Price Then
                    UpdateText &= "Or Inv.Streetdate <> Products.[on sale] "
                Else
                    UpdateText &= "And (Inv.Streetdate <> Products.[on sale] "
                End If
            End If
            UpdateText &= ")"
            ' Passes back what DBUtility.ExecuteNonQuery returns, which callers read as the
            ' changed-row count.
            Return DBClasses.DBUtility.ExecuteNonQuery(UpdateText, Conn)
        Catch ex As Exception
            ' Every failure collapses to -1 without logging.
            Return -1
        End Try


    End Function

    Public Sub PriceChangeReport()
        ' Lists only items whose store price differs from retail. Run it before UpdateStoreDB with
        ' Price set, because afterwards the prices match and nothing is found.
        Dim PCReport As DataSet = DBClasses.DBUtility.GetDataset("Select Inv.Price, retail, Inv.Itemnum, Inv.ItemName From Products Inner Join ESC_V20..Inventory Inv On Products.ean = Inv.ItemNum Where Inv.Price <> retail", "Changes", Conn)
        If PCReport.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound)
            Exit Sub
        End If

        ' Slashes and colons are replaced because they are not allowed in file names. A second
        ' report in the same minute overwrites the first, since the writer is opened without
        ' append.
        Dim path As String = FilePath & "\" & Date.Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"
        Dim sw As New IO.StreamWriter(path, False)

        sw.WriteLine("Price Change Report for " & Now.ToString)
        sw.WriteLine("")
        sw.WriteLine("Old" & vbTab & "New" & vbTab & "Item Number" & vbTab & "Item Name")
        sw.WriteLine("")
        For Each dr As DataRow In PCReport.Tables(0).Rows
            ' Columns are read by position in the select order (old price, new price, item number,
            ' name), with prices formatted as currency for the current culture.
            sw.WriteLine(Format(dr(0), "C") & vbTab & Format(dr(1), "C") & vbTab & dr(2).ToString & vbTab & dr(3).ToString)
        Next

        sw.Close()
        MsgBox(My.Resources.DBMResources.rsVPDReportSavedAs & path)
        ' Opens the saved report with whatever application is associated with .txt files.
        System.Diagnostics.Process.Start(path)
    End Sub

    'Returns true if store databases exists
    Public Function DatabasesExist() As Boolean

        ' Checks through SMO rather than through the STL connection, which would fail if the
        ' database were missing.
        Dim s As New Server(ServerName)
        If s.Databases.Contains("STL") Then
            Return True
        Else
            Return False
        End If
    End Function

    'Number of items in the STL Database
    Public Function NumItems() As Integer
        ' COUNT(ean) skips nulls, so products loaded without an EAN are not counted.
        Return DBUtility.ExecuteCount("Select Count(ean) from Products", Conn)
    End Function
End Class
