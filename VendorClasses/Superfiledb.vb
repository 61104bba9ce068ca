' Builds and refreshes a SQL Server database named Superfile from delimited vendor text files,
' then pushes list prices into an inventory table in another database. ConvertFile drops and
' recreates the database from SQL scripts in the application folder. It loads one or more numbered
' text files into Products in batches, normalizes UPCs with two database functions and fills gaps
' through ClearNulls. UpdateFile loads a single file into a staging table, ProductsUpdate, and
' merges it into Products. UpdateStoreDB, PriceChangeReport, NumItems and GetItemCategories all
' read Products through the shared Conn, so they need a built database.
Imports System.Data.SqlClient
Imports DBClasses
Imports System.IO
Imports Microsoft.SqlServer.Management.Smo
Imports eposl
Imports Utilities

''' <summary>
''' Each instance is bound to one server and one vendor folder, and every database call goes through
''' the two connections built in the constructor.
''' </summary>
Public Class Superfiledb

    Public Event StatusChanged(ByVal Status As String)
    Dim FilePath As String
    Dim DownloadedPath As String
    Dim ConvertedPath As String
    Dim ConnMaster As SqlConnection
    ''' <summary>
    ''' Reassigned on every text file read, so after ConvertFile it holds only the last file's rows.
    ''' </summary>
    Public dsText As DataSet
    Dim FileDate As Date
    ''' <summary>
    ''' Set by ConvertFile; it is the count of numbered files, starting at jbddata0.txt.
    ''' </summary>
    Dim numFiles As Integer
    Dim myLicense As License
    Dim ServerName As String
    Dim ServerUserName As String = "sa"
    Dim ServerPassword As String = "<password>"
    Dim AppPath As String
    Dim Conn As SqlConnection

    Public Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As License)

        FilePath = strFilePath
        AppPath = strAppPath
        ' The Jet text driver treats this folder as its data source, so every text file the
        ' loaders read must sit here; creating it up front lets a caller drop files in before any
        ' load.
        DownloadedPath = FilePath & "\Downloaded"
        If Not Directory.Exists(DownloadedPath) Then
            Directory.CreateDirectory(DownloadedPath)
        End If
        myLicense = License
        ServerName = strServerName
        Conn = Utilities.Database.CreateConnection(ServerName, "Superfile", ServerUserName, ServerPassword)
        ' A separate connection to master is needed because SQL Server will not drop a database
        ' through a session that is using it.
        ConnMaster = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)

    End Sub

    ''' <summary>
    ''' Returns False after showing a message on any read or write failure. Reads jbddata.txt, which
    ''' has no number and carries an extra infofield column.
    ''' </summary>
    Public Function UpdateFile() As Boolean

        Dim sr As StreamReader
        Dim srString As String

        Dim serv As New Server(ServerName)
        ' A ProductsUpdate table left by an earlier failed run is dropped so the create script can
        ' run; any error from the drop is ignored.
        If serv.Databases("Superfile").Tables.Contains("ProductsUpdate") Then
            Try
                DBUtility.ExecuteNonQuery("Drop table Superfile.dbo.productsupdate", Conn, 600)
            Catch ex As Exception
            End Try
        End If

        ' Rows are copied by column position, so the table this script creates must list its
        ' columns in the same order as the SELECT below.
        sr = New StreamReader(AppPath & "\createSuperfileTempTable.sql")
        srString = sr.ReadToEnd
        sr.Close()
        DBUtility.ExecuteNonQuery(srString, Conn, 600)

        Dim sConString As String
        ' Data Source names the folder and the FROM clause names the file; HDR=Yes takes column
        ' names from the file's first line.
        sConString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
        "Data Source=" & DownloadedPath & _
        ";Extended Properties='text;FMT=Delimited;HDR=Yes'"

        ' The condition matches no row, so this yields an empty table with ProductsUpdate's schema
        ' to build new rows from.
        Dim dcText As New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)

        ' Positions: 0 sku, 5 configuration, 11 sellprice, 12 listprice, 13 upc, 15 sku again, 16
        ' release, 17 infofield.
        Dim execstring2 As String = "SELECT sku, label_ab, label, vendorname, " & _
                            "catalognumber, configuration, artist, title, music_cat_1, " & _
                            "music_cat_2, music_cat_3, sellprice, listprice, upc, " & _
                                    "old_upc, sku, release, infofield FROM jbddata.txt"

        Try
            dsText = DBUtility.GetDataset(execstring2, "ProductsUpdate", sConString, DBClasses.ConnectionTypes.Text)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFile)
            Return False
        End Try

        If dsText.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty)
            Return False
        End If

        Dim ind As Integer = 1

        For Each drText As DataRow In dsText.Tables(0).Rows
            Dim newrow As DataRow = dcText.Table.NewRow
            ' Each value is cut to a fixed length by position, e.g. configuration keeps 3
            ' characters, so "ABCD" becomes "ABC". Because ToString turns DBNull into an empty
            ' string, these columns never stay null, while positions 11, 12 and 16 are copied as
            ' is.
            For i As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                Select Case i
                    Case 0
                        newrow(i) = Left(drText(i).ToString, 20)
                    Case 1
                        newrow(i) = Left(drText(i).ToString, 5)
                    Case 2
                        newrow(i) = Left(drText(i).ToString, 20)
                    Case 3
                        newrow(i) = Left(drText(i).ToString, 20)
                    Case 4
                        newrow(i) = Left(drText(i).ToString, 20)
                    Case 5
                        newrow(i) = Left(drText(i).ToString, 3)
                    Case 6
                        newrow(i) = Left(drText(i).ToString, 50)
                    Case 7
                        newrow(i) = Left(drText(i).ToString, 50)
                    Case 8
                        newrow(i) = Left(drText(i).ToString, 4)
                    Case 9
                        newrow(i) = Left(drText(i).ToString, 4)
                    Case 10
                        newrow(i) = Left(drText(i).ToString, 4)
                    Case 11
                        newrow(i) = drText(i)
                    Case 12
                        newrow(i) = drText(i)
                    Case 13
                        newrow(i) = Left(drText(i).ToString, 21)
                    Case 14
                        newrow(i) = Left(drText(i).ToString, 21)
                    Case 15
                        newrow(i) = Left(drText(i).ToString, 21)
                    Case 16
                        newrow(i) = drText(i)
                    Case 17
                        newrow(i) = Left(drText(i).ToString, 20)
                    Case 18
                        newrow(i) = Left(drText(i).ToString, 5)
                End Select
            Next
            ' Rows are buffered in memory and written every 5000; ind starts at 1, so writes
            ' happen after rows 5000, 10000 and so on.
            Try
                dcText.Table.Rows.Add(newrow)
                If ind Mod 5000 = 0 Then
                    Try
                        dcText.Update()

                    Catch ex As Exception
                        MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase)
                        Return False
                    Finally
                        ' Runs on success and failure alike. It swaps in a fresh empty table so
                        ' rows already written are not sent again with the next batch.
                        dcText = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
                    End Try
                End If
            Catch ex As Exception
                ' Only a failed Add lands here. Null UPC or SKU become empty strings and the row
                ' is tried once more; a second failure drops the row silently. A row added here
                ' does not trigger a batch write, so it goes out with the next one.
                If newrow.IsNull("UPC") Then newrow("UPC") = ""
                If newrow.IsNull("SKU") Then newrow("SKU") = ""
                Try
                    dcText.Table.Rows.Add(newrow)
                Catch
                End Try
            End Try
            ind = ind + 1
        Next

        ' Writes the rows left over after the last full batch of 5000.
        Try
            dcText.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase)
            Return False
        Finally
            dcText = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
        End Try
        Try
            ' The length decides which function rewrites a UPC: 12 characters go through
            ' fnGetEAN13 and 11 through fnGetUPC. This runs before the merge because PRODUCTS rows
            ' are matched by UPC.
            DBUtility.ExecuteNonQuery("Update productsupdate set upc = Superfile.DBO.fnGetEAN13 (UPC) where len(UPC) = 12", Conn, 600)
            DBUtility.ExecuteNonQuery("Update productsupdate set upc = Superfile.DBO.fnGetUPC (UPC) where len(UPC) = 11", Conn, 600)
            ' This order matters. Rows flagged 'D' must first delete their match from PRODUCTS,
            ' and only then be removed. InfoField must be dropped before the insert, because
            ' SELECT * has to match the PRODUCTS columns.
            ' The merge is one transaction, so a failed insert leaves PRODUCTS as it was. The insert
            ' goes through EXEC, so it is compiled only after Infofield is dropped.
            DBUtility.ExecuteNonQuery("SET XACT_ABORT ON; BEGIN TRANSACTION; " &
                "delete from Superfile.DBO.PRODUCTS where UPC in (select upc from Superfile.DBO.PRODUCTSUPDATE); " &
                "delete from Superfile.DBO.PRODUCTSUPDATE where InfoField = 'D'; " &
                "Alter Table Superfile.DBO.PRODUCTSUPDATE drop column Infofield; " &
                "EXEC('Insert into Superfile.DBO.PRODUCTS select * from Superfile.DBO.PRODUCTSUPDATE'); COMMIT TRANSACTION", Conn, 600)
            ' Reached only after a successful merge; if the merge fails, the staging table stays
            ' and is dropped at the start of the next UpdateFile.
            DBUtility.ExecuteNonQuery("Drop table Superfile.DBO.PRODUCTSUPDATE", Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds everything from scratch. NumberOfFiles 3 reads jbddata0.txt, jbddata1.txt and
    ''' jbddata2.txt in that order.
    ''' </summary>
    Public Function ConvertFile(ByVal NumberOfFiles As Integer) As Boolean

        Dim execString As String
        numFiles = NumberOfFiles
        Dim serv As New Server(ServerName)
        If serv.Databases.Contains("Superfile") Then
            ' Ends every session using Superfile so the drop that follows can go through.
            serv.KillAllProcesses("Superfile")
            DBUtility.ExecuteNonQuery("Drop Database Superfile", ConnMaster, 60)
        End If

        Dim sr As StreamReader = New StreamReader(AppPath & "\createSuperfileDatabase.sql")
        Dim srString As String = sr.ReadToEnd
        sr.Close()
        ' The script's <Datadir> placeholder is replaced with the server's data directory, so the
        ' database files are created there.
        srString = srString.Replace("<Datadir>", serv.InstallDataDirectory)
        ' Runs on ConnMaster because Superfile does not exist at this point; no timeout is passed
        ' here, unlike the calls on Conn.
        DBUtility.ExecuteNonQuery(srString, ConnMaster)

        ' Tables come first, then the two function scripts; the functions must exist before the
        ' UPC update near the end calls them.
        sr = New StreamReader(AppPath & "\createSuperfiletables.sql")
        srString = sr.ReadToEnd
        sr.Close()
        DBUtility.ExecuteNonQuery(srString, Conn, 600)

        sr = New StreamReader(AppPath & "\createSuperfileFunction1.sql")
        srString = sr.ReadToEnd
        sr.Close()
        DBUtility.ExecuteNonQuery(srString, Conn, 600)

        sr = New StreamReader(AppPath & "\createSuperfileFunction2.sql")
        srString = sr.ReadToEnd
        sr.Close()
        DBUtility.ExecuteNonQuery(srString, Conn, 600)

        Dim sConString As String
        sConString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
        "Data Source=" & DownloadedPath & _
        ";Extended Properties='text;FMT=Delimited;HDR=Yes'"

        ' Rows go straight into Products with no staging step, since the database was just
        ' recreated empty.
        Dim dcText As New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)

        Dim i As Integer = 0
        Do
            ' This SELECT has no infofield, so 17 columns are copied by position into Products.
            execString = "SELECT sku, label_ab, label, vendorname, " & _
                                "catalognumber, configuration, artist, title, music_cat_1, " & _
                                "music_cat_2, music_cat_3, sellprice, listprice, upc, " & _
                                        "old_upc, sku, release FROM jbddata" & i & ".txt"

            Try
                dsText = DBUtility.GetDataset(execString, "Products", sConString, DBClasses.ConnectionTypes.Text)
            Catch ex As Exception
                MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFile)
                Return False
            End Try

            ' An empty file stops the whole conversion; batches already written from earlier files
            ' stay in Products.
            If dsText.Tables(0).Rows.Count = 0 Then
                MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty)
                Return False
            End If

            ' ind restarts for each file, but dcText is not renewed between files, so rows below a
            ' batch boundary carry over into the next file's batch.
            Dim ind As Integer = 1

            For Each drText As DataRow In dsText.Tables(0).Rows
                Dim newrow As DataRow = dcText.Table.NewRow
                For k As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                    Select Case k
                        Case 0
                            newrow(k) = Left(drText(k).ToString, 20)
                        Case 1
                            newrow(k) = Left(drText(k).ToString, 5)
                        Case 2
                            newrow(k) = Left(drText(k).ToString, 20)
                        Case 3
                            newrow(k) = Left(drText(k).ToString, 20)
                        Case 4
                            newrow(k) = Left(drText(k).ToString, 20)
                        Case 5
                            newrow(k) = Left(drText(k).ToString, 3)
                        Case 6
                            newrow(k) = Left(drText(k).ToString, 50)
                        Case 7
                            newrow(k) = Left(drText(k).ToString, 50)
                        Case 8
                            newrow(k) = Left(drText(k).ToString, 4)
                        Case 9
                            newrow(k) = Left(drText(k).ToString, 4)
                        Case 10
                            newrow(k) = Left(drText(k).ToString, 4)
                        Case 11
                            newrow(k) = drText(k)
                        Case 12
                            newrow(k) = drText(k)
                        Case 13
                            newrow(k) = Left(drText(k).ToString, 21)
                        Case 14
                            newrow(k) = Left(drText(k).ToString, 21)
                        Case 15
                            newrow(k) = Left(drText(k).ToString, 21)
                        Case 16
                            newrow(k) = drText(k)
                        Case 17
                            newrow(k) = Left(drText(k).ToString, 20)
                        Case 18

                    End Select
                Next
                Try
                    dcText.Table.Rows.Add(newrow)
                    If ind Mod 5000 = 0 Then
                        Try
                            dcText.Update()

                        Catch ex As Exception
                            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase)
                            Return False
                        Finally
                            dcText = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
                        End Try
                    End If
                Catch ex As Exception
                    If newrow.IsNull("UPC") Then newrow("UPC") = ""
                    If newrow.IsNull("SKU") Then newrow("SKU") = ""
                    Try
                        dcText.Table.Rows.Add(newrow)
                    Catch
                    End Try
                End Try
                ind = ind + 1
            Next
            i = i + 1
        Loop Until i = numFiles

        ' Writes whatever is still buffered after the last file.
        Try
            dcText.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase)
            Return False
        Finally
            dcText = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
        End Try
        Try
            ' An error here only shows the exception text; ConvertFile goes on to ClearNulls and
            ' can still return True.
            DBUtility.ExecuteNonQuery("Update products set upc = Superfile.DBO.fnGetEAN13(UPC) where len(UPC) = 12", Conn, 600)
            DBUtility.ExecuteNonQuery("Update products set upc = Superfile.DBO.fnGetUPC(UPC) where len(UPC) = 11", Conn, 600)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        If Not ClearNulls() Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sends all statements as one newline-separated batch in a single call. The order matters:
    ''' music_cat_1 gets '0' first, then music_cat_2 copies it, then music_cat_3 copies music_cat_2.
    ''' So a row with only music_cat_1 'ROCK' ends with 'ROCK' in all three. The last two statements
    ''' then reset music_cat_3 and configuration to '0' when no row in categories or configurations
    ''' matches them.
    ''' </summary>
    Private Function ClearNulls() As Boolean

        Dim execstring As String
        execstring = "update Superfile.dbo.products set SKU = '' where SKU is null" & vbNewLine & _
                                "update Superfile.dbo.products set Label_Ab = '' where Label_Ab is null" & vbNewLine & _
                                "update Superfile.dbo.products set Label = '' where Label is null" & vbNewLine & _
                                "update Superfile.dbo.products set Configuration = '0' where Configuration is null" & vbNewLine & _
                                "update Superfile.dbo.products set Artist = '' where Artist is null" & vbNewLine & _
                                "update Superfile.dbo.products set Title = 'None' where Title is null" & vbNewLine & _
                                "update Superfile.dbo.products set music_cat_1 = '0' where music_cat_1 is null" & vbNewLine & _
                                "update Superfile.dbo.products set music_cat_2 = music_cat_1 where music_cat_2 is null" & vbNewLine & _
                                "update Superfile.dbo.products set music_cat_3 = music_cat_2 where music_cat_3 is null" & vbNewLine & _
                                "update Superfile.dbo.products set SellPrice = 0 where SellPrice is null" & vbNewLine & _
                                "update Superfile.dbo.products set ListPrice = 0 where ListPrice is null" & vbNewLine & _
                                "delete from Superfile.dbo.products where UPC is null" & vbNewLine & _
                                "update Superfile.dbo.products set music_cat_3 = '0' where music_cat_3 not in (select catnum from categories)" & vbNewLine & _
                                "update Superfile.dbo.products set configuration = '0' where configuration not in (select configid from configurations)"

        Try
            DBUtility.ExecuteNonQuery(execstring, Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorInserting & ex.ToString)
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Returns 0 without touching the database when Price is False, and -1 on any error. Otherwise
    ''' it returns DBUtility.ExecuteNonQuery's result for an UPDATE joining Products to inventory on
    ''' UPC = ItemNum. Only items whose price differs from ListPrice are touched, and both Price and
    ''' Retail_Price are set.
    ''' </summary>
    Public Function UpdateStoreDB(ByVal Price As Boolean) As Integer

        If Price = False Then
            Return 0
        End If

        Try
            Dim cmdText As String = "Update Inv Set "
            If Price = True Then
                cmdText = cmdText & "Price = Products.ListPrice, Retail_Price =  Products.ListPrice "
            End If
            cmdText = cmdText & "From Products Inner Join ESC_V20..Inventory as Inv On Products.UPC = Inv.ItemNum"
            If Price = True Then
                cmdText = cmdText & " And (Inv.Price <> Products.ListPrice "
            End If
            cmdText = cmdText & ")"
            Return DBUtility.ExecuteNonQuery(cmdText, Conn, 900)

        Catch ex As Exception
            Return -1
        End Try

    End Function

    Public Sub PriceChangeReport()

        ' Uses the same join and price test as UpdateStoreDB, so it shows pending changes only
        ' when run before that update. It also leaves out UPCs containing 'usgm'.
        Dim ds As DataSet = DBUtility.GetDataset("Select Inv.Price, ListPrice, Inv.Itemnum, Inv.ItemName From Products Inner Join ESC_V20..Inventory Inv On Products.UPC = Inv.ItemNum Where UPC Not Like '%usgm%' And Inv.Price <> Products.ListPrice", "Changes", Conn)
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound)
            Exit Sub
        End If

        ' The name comes from the current date and time, with '/' and ':' replaced because Windows
        ' forbids them in file names; the exact text follows the machine's culture settings.
        Dim filelocation As String = FilePath & "\" & Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"
        Dim streamWriter As New StreamWriter(filelocation, False)
        streamWriter.WriteLine("Price Change Report for " + Now.ToString)
        streamWriter.WriteLine("")
        streamWriter.WriteLine("Old" + vbTab + "New" + vbTab + "Item Number" + vbTab + "Item Name")
        streamWriter.WriteLine("")
        For Each dr As DataRow In ds.Tables(0).Rows

            ' Format "C" prints old and new prices as currency in the current culture.
            streamWriter.WriteLine(Format(dr(0), "C") + vbTab + Format(dr(1), "C") + vbTab + dr(2).ToString + vbTab + dr(3).ToString)
        Next
        streamWriter.Close()
        MsgBox("Report was saved as " + filelocation)
        ' Opens the report with whatever program the system associates with .txt files.
        System.Diagnostics.Process.Start(filelocation)

    End Sub

    ''' <summary>
    ''' Checks only that the database is present on the server, not that its tables or functions
    ''' exist.
    ''' </summary>
    Public Function DatabasesExist() As Boolean

        Dim serv As New Server(ServerName)
        If serv.Databases.Contains("Superfile") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function NumItems() As Integer

        ' COUNT(UPC) skips null UPCs; after ClearNulls has deleted those rows, this equals the row
        ' count.
        Return DBUtility.ExecuteCount("Select Count(UPC) from Products", Conn)

    End Function

    Public Function GetItemCategories() As DataSet

        ' After ConvertFile, values without a match in categories have already been set to '0' by
        ' ClearNulls, so '0' can appear here.
        Return DBUtility.GetDataset("Select Distinct Music_Cat_3 from Products", "Category", Conn)

    End Function

End Class
