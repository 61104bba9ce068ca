' Loads a delimited product text file into a SQL Server database through the Jet text driver, then
' pushes price changes from it into a store inventory table. The constructor creates the download
' folder and two connections, one to the IngEnt database and one to master for creating and
' dropping it. ConvertFile rebuilds the whole database and fills Products from the file.
' UpdateFile fills a staging table and then swaps matching rows into Products in one transaction.
' UpdateStoreDB and PriceChangeReport compare Products with the inventory table by UPC, so one of
' the loaders must have filled Products first.
Imports System.Data.SqlClient
Imports System.IO
Imports DBClasses
Imports eposl
Imports Microsoft.SqlServer.Management.Smo

Public Class IngEntdb
    Private FilePath As String
    ''' <summary>
    ''' Folder holding jbddata.txt; the Jet text connection uses it as its data source, so the file
    ''' must be placed here before either loader runs.
    ''' </summary>
    Private DownloadedPath As String
    Private ConvertedPath As String
    Private Conn As SqlConnection
    ''' <summary>
    ''' Connection to master, used where IngEnt itself is dropped or created.
    ''' </summary>
    Private ConnMaster As SqlConnection
    ''' <summary>
    ''' Holds the rows last read from the text file by UpdateFile or ConvertFile; each load replaces
    ''' it.
    ''' </summary>
    Public dsText As DataSet
    Private FileDate As Date
    Private numFiles As Integer
    Private AppPath As String
    Private myLicense As License
    Private ServerName As String
    Private ServerUserName As String = "sa"
    Private ServerPassword As String = "<password>"

    ''' <summary>
    ''' Raised only by ConvertFile, once before the rebuild and once before the file transfer.
    ''' </summary>
    Public Event StatusChanged(ByVal Status As String)
    Public Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As License)
        FilePath = strFilePath
        AppPath = strAppPath
        ' Created here so the Jet text driver always has an existing directory to open.
        DownloadedPath = FilePath & "\Downloaded"
        If Not Directory.Exists(DownloadedPath) Then
            Directory.CreateDirectory(DownloadedPath)
        End If
        myLicense = License
        ServerName = strServerName
        Conn = Utilities.Database.CreateConnection(ServerName, "IngEnt", ServerUserName, ServerPassword)
        ConnMaster = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)
    End Sub

    ''' <summary>
    ''' Incremental load: rows from the file go into a freshly created ProductsUpdate staging table
    ''' in batches, then replace their matches in Products. Dept is stored in column 10 of every
    ''' row. Returns False after showing a message on any read, empty-file or write failure.
    ''' </summary>
    Public Function UpdateFile(Dept As String) As Boolean
        'get files ready for download
        Dim server As Server = New Server(ServerName)

        ' A staging table left from an earlier run is dropped so the create script can run; a
        ' failed drop is ignored here.
        If server.Databases("IngEnt").Tables.Contains("ProductsUpdate") Then
            Try
                DBClasses.DBUtility.ExecuteNonQuery("Drop table IngEnt.dbo.productsupdate", Conn, 600)
            Catch ex As Exception

            End Try
        End If

        ' The create script is read from the application folder, so that file must exist there.
        DBClasses.DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createIngEntTempTable.sql"), Conn, 600)

        'read in file from cd into table in database
        Dim ConnText As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DownloadedPath & ";Extended Properties='text;FMT=Delimited;HDR=Yes'"
        ' The where 1 = 0 filter returns no rows, so this only supplies an empty table with the
        ' staging table's columns.
        Dim RecalledItems As New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
        ' HDR=Yes makes the Jet driver take the first line of jbddata.txt as column names, so
        ' these nine names must appear in that header; their order, 0 to 8, is what the mapping
        ' loop relies on.
        Dim SelectStmt As String = "SELECT SKU,Title,PLATGENRE,Publisher,Price,Cost,UPC,Preorder,Street FROM jbddata.txt"
        Try
            dsText = DBClasses.DBUtility.GetDataset(SelectStmt, "ProductsUpdate", ConnText, DBClasses.ConnectionTypes.OleDb)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFile, vbOKOnly, "FenvoTia")
            Return (False)
        End Try

        If dsText.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty, vbOKOnly, "FenvoTia")
            Return (False)
        End If

        'replace values to match columns in the database
        Dim i As Integer = 1
        ' Each source column j goes into the target column with the same ordinal, so the first
        ' nine staging columns must line up with the select list. Text is cut to 20 or 50
        ' characters, Price and Cost are copied as read, and the two date columns are set only
        ' when the text parses as a date.
        For Each r As DataRow In dsText.Tables(0).Rows

            Dim drNew As DataRow = RecalledItems.Table.NewRow
            For j As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                If j = 0 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 20)   'sku
                    ' Column 9 takes Dept for MOV and MISC, otherwise the first three characters
                    ' of the SKU; for example SKU ABC12345 under any other department gives ABC.
                    If Dept = "MOV" Or Dept = "MISC" Then
                        drNew(9) = Dept
                    Else
                        drNew(9) = Microsoft.VisualBasic.Left(r(j).ToString, 3)   'music_cat_3
                    End If
                ElseIf j = 6 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 20)    'upc
                ElseIf j = 2 Then
                    drNew(2) = Microsoft.VisualBasic.Left(r(j).ToString, 50)  'title
                ElseIf j = 1 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 50)  'label
                ElseIf j = 3 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 50)  'artist
                ElseIf j = 4 Then
                    drNew(j) = r(j)
                ElseIf j = 5 Then
                    drNew(j) = r(j)
                ElseIf j = 7 Then
                    If IsDate(r(j).ToString) = True Then
                        drNew(j) = CDate(r(j).ToString)
                    End If
                ElseIf j = 8 Then
                    If IsDate(r(j).ToString) = True Then
                        drNew(j) = CDate(r(j).ToString)
                    End If
                End If
            Next


            ' If setting column 10 or adding the row throws, the catch below blanks a null UPC and
            ' SKU and tries the add once more; a second failure ends the whole load with False.
            Try
                drNew(10) = Dept
                RecalledItems.Table.Rows.Add(drNew)
                ' Rows are written every 1000: with 2500 rows, flushes happen at 1000 and 2000 and
                ' the Update after the loop writes the last 500.
                If i Mod 1000 = 0 Then
                    Try
                        RecalledItems.Update()
                    Catch ex As Exception
                        MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
                        Return (False)
                    Finally
                        ' Finally runs even on the Return above; the new empty instance lets the
                        ' next batch start without the rows already flushed.
                        RecalledItems = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
                    End Try
                End If
            Catch ex As Exception

                If drNew.IsNull("UPC") Then
                    drNew("UPC") = ""
                End If
                If drNew.IsNull("SKU") Then
                    drNew("SKU") = ""
                End If
                Try
                    RecalledItems.Table.Rows.Add(drNew)
                Catch ex2 As Exception
                    MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
                    Return (False)
                End Try
            End Try
            i = i + 1
        Next
        Try
            ' Writes what remains after the last full batch, which is the whole file when it has
            ' fewer than 1000 rows.
            RecalledItems.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
            Return (False)
        Finally
            RecalledItems = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
        End Try
        'transfer everything from productsupdate to products, delete all rows from ProductsUpdate
        Try
            ' XACT_ABORT ON makes any runtime error roll back both the delete and the insert, so
            ' Products is not left with rows deleted but not replaced. Matching is by SKU, and
            ' select * needs ProductsUpdate to have the same columns in the same order as
            ' Products.
            DBClasses.DBUtility.ExecuteNonQuery("SET XACT_ABORT ON; BEGIN TRANSACTION; Delete from ingent.dbo.products where sku in (select sku from ingent.dbo.productsupdate); " &
                "Insert into IngEnt.DBO.PRODUCTS select * from IngEnt.DBO.PRODUCTSUPDATE; COMMIT TRANSACTION", Conn, 600)
            ' The staging table is dropped only after a successful transfer; otherwise it stays
            ' until the next run drops it at the start.
            DBClasses.DBUtility.ExecuteNonQuery("Drop table IngEnt.DBO.PRODUCTSUPDATE", Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Full rebuild: the IngEnt database is dropped and recreated, then every row of the file is
    ''' loaded straight into Products with the same mapping, truncation and 1000-row batching as
    ''' UpdateFile.
    ''' </summary>
    Public Function ConvertFile(ByVal Dept As String) As Boolean 'gathers information from base MAS file and converts to eposIntellect format
        RaiseEvent StatusChanged("Building eposIntellect Databases...")
        Dim server As New Server(ServerName)
        If server.Databases.Contains("IngEnt") Then
            ' Open sessions on IngEnt would block the drop, so they are killed first; the drop
            ' itself runs over the master connection.
            server.KillAllProcesses("IngEnt")
            DBClasses.DBUtility.ExecuteNonQuery("Drop Database IngEnt", ConnMaster, 60)
        End If
        'create empty databases to house the new data
        DBClasses.DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createIngEntDatabase.sql").Replace("<Datadir>", (New Server(ServerName)).InstallDataDirectory), ConnMaster)
        ' Runs over Conn, which targets IngEnt, so it depends on the database created just above.
        DBClasses.DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createIngEnttables.sql"), Conn, 600)

        RaiseEvent StatusChanged("Transferring items from text file to database...")

        'read in file from cd into table in database
        Dim ConnText As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DownloadedPath & ";Extended Properties='text;FMT=Delimited;HDR=Yes'"
        Dim RecalledItems As New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
        Dim SelectStmt As String = "SELECT SKU,Title,PLATGENRE,Publisher,Price,Cost,UPC,Preorder,Street FROM jbddata.txt"
        Try
            dsText = DBClasses.DBUtility.GetDataset(SelectStmt, "Products", ConnText, DBClasses.ConnectionTypes.OleDb)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFile, vbOKOnly, "FenvoTia")
            Return (False)
        End Try

        If dsText.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty, vbOKOnly, "FenvoTia")
            Return (False)
        End If

        'replace values to match columns in the database
        Dim i As Integer = 1
        For Each r As DataRow In dsText.Tables(0).Rows

            Dim drNew As DataRow = RecalledItems.Table.NewRow
            For j As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                If j = 0 Then
                    drNew(j) = Left(r(j).ToString, 20)   'sku
                    If Dept = "MOV" Or Dept = "MISC" Then
                        drNew(9) = Dept
                    Else
                        drNew(9) = Microsoft.VisualBasic.Left(r(j).ToString, 3)   'music_cat_3
                    End If
                ElseIf j = 6 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 20)   'upc
                ElseIf j = 2 Then
                    drNew(2) = Microsoft.VisualBasic.Left(r(j).ToString, 50)   'title
                ElseIf j = 1 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 50)  'label
                ElseIf j = 3 Then
                    drNew(j) = Microsoft.VisualBasic.Left(r(j).ToString, 50)  'artist
                ElseIf j = 4 Then
                    drNew(j) = r(j)
                ElseIf j = 5 Then
                    drNew(j) = r(j)
                ElseIf j = 7 Then
                    If IsDate(r(j).ToString) = True Then
                        drNew(j) = CDate(r(j).ToString)
                    End If
                ElseIf j = 8 Then
                    If IsDate(r(j).ToString) = True Then
                        drNew(j) = CDate(r(j).ToString)
                    End If
                End If
            Next


            Try
                drNew(10) = Dept
                RecalledItems.Table.Rows.Add(drNew)
                If i Mod 1000 = 0 Then
                    Try
                        RecalledItems.Update()
                    Catch ex As Exception
                        MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
                        Return (False)
                    Finally
                        RecalledItems = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
                    End Try
                End If
            Catch ex As Exception

                If drNew.IsNull("UPC") Then
                    drNew("UPC") = ""
                End If
                If drNew.IsNull("SKU") Then
                    drNew("SKU") = ""
                End If
                Try
                    RecalledItems.Table.Rows.Add(drNew)
                Catch ex2 As Exception
                    MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
                    Return (False)
                End Try
            End Try
            i = i + 1
        Next
        Try
            ' Flushes the remainder; earlier batches were already written, so a failure here
            ' returns False with part of the file loaded.
            RecalledItems.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, vbOKOnly, "FenvoTia")
            Return (False)
        Finally
            RecalledItems = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Runs one batch that fills nulls with defaults, deletes rows without a UPC and resets
    ''' category and configuration codes not found in categories and configurations. Returns False
    ''' with a message if the batch fails.
    ''' </summary>
    Private Function ClearNulls() As Boolean
        ' Order matters: music_cat_1 gets '0' before music_cat_2 copies it, and music_cat_2 is
        ' filled before music_cat_3 copies it, so a row with all three null ends with '0' in each.
        Dim C As String = "update IngEnt.dbo.products set SKU = '' where SKU is null" & vbCrLf &
            "update IngEnt.dbo.products set Label_Ab = '' where Label_Ab is null" & vbCrLf &
            "update IngEnt.dbo.products set Label = '' where Label is null" & vbCrLf &
            "update IngEnt.dbo.products set Configuration = '0' where Configuration is null" & vbCrLf &
            "update IngEnt.dbo.products set Artist = '' where Artist is null" & vbCrLf &
            "update IngEnt.dbo.products set Title = 'None' where Title is null" & vbCrLf &
            "update IngEnt.dbo.products set music_cat_1 = '0' where music_cat_1 is null" & vbCrLf &
            "update IngEnt.dbo.products set music_cat_2 = music_cat_1 where music_cat_2 is null" & vbCrLf &
            "update IngEnt.dbo.products set music_cat_3 = music_cat_2 where music_cat_3 is null" & vbCrLf &
            "update IngEnt.dbo.products set SellPrice = 0 where SellPrice is null" & vbCrLf &
            "update IngEnt.dbo.products set ListPrice = 0 where ListPrice is null" & vbCrLf &
            "delete from IngEnt.dbo.products where UPC is null" & vbCrLf &
            "update IngEnt.dbo.products set music_cat_3 = '0' where music_cat_3 not in (select catnum from categories)" & vbCrLf &
            "update IngEnt.dbo.products set configuration = '0' where configuration not in (select configid from configurations)"
        Try
            DBClasses.DBUtility.ExecuteNonQuery(C, Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorInserting, vbOKOnly, "FenvoTia")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies Products.Price into Price and Retail_Price of matching inventory items and returns
    ''' the rows changed, -1 if the statement fails, or 0 without touching the database when Price
    ''' is False.
    ''' </summary>
    Public Function UpdateStoreDB(ByVal Price As Boolean) As Integer

        If Price = False Then
            Return (0)
        End If
        Dim RowsAffected As Integer
        Try

            Dim SQLStr As String = "Update Inv Set "

            If Price = True Then
                SQLStr = SQLStr & "Price = Products.Price, Retail_Price =  Products.Price "
            End If

            ' Items match when Products.UPC equals the inventory ItemNum; rows whose lockprices is
            ' not 0 are left alone.
            SQLStr = SQLStr & "From Products Inner Join ESC_V20..Inventory as Inv On Products.UPC = Inv.ItemNum " &
                    "where lockprices = 0 "

            If Price = True Then
                ' Only rows whose price differs are updated, so the count reflects real changes;
                ' the closing parenthesis added below completes this condition.
                SQLStr = SQLStr & " And (Inv.Price <> Products.Price "
            End If

            SQLStr = SQLStr & ")"

            RowsAffected = DBClasses.DBUtility.ExecuteNonQuery(SQLStr, Conn, 900)
        Catch ex As Exception
            ' Failures reach the caller only as -1; no message is shown here.
            RowsAffected = -1
        End Try
        Return RowsAffected
    End Function

    ''' <summary>
    ''' Writes a tab-separated report of inventory items whose price differs from Products,
    ''' excluding UPCs containing usgm, then names and opens the file. When nothing differs it only
    ''' shows a message.
    ''' </summary>
    Public Sub PriceChangeReport()
        Dim Reports As DataSet = DBClasses.DBUtility.GetDataset("Select Inv.Price, Products.Price, Inv.Itemnum, Inv.ItemName " &
                                            "From Products Inner Join ESC_V20..Inventory Inv On Products.UPC = Inv.ItemNum " &
                                            "Where UPC Not Like '%usgm%' And Inv.Price <> Products.Price", "Changes", Conn)
        If Reports.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound, vbOKOnly, "FenvoTia")
            Return
        Else
            ' Slashes in the short date and colons in the short time become dashes because neither
            ' is allowed in a Windows file name; the report goes in FilePath, not the Downloaded
            ' folder.
            Dim FileName As String = FilePath & "\" & Date.Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"
            ' False overwrites an existing file of the same name, such as one from another run in
            ' the same minute.
            Dim Report As New StreamWriter(FileName, False)
            Report.WriteLine("Price Change Report for " & Now.ToString)
            Report.WriteLine("")
            Report.WriteLine("Old" & vbTab & "New" & vbTab & "Item Number" & vbTab & "Item Name")
            Report.WriteLine("")
            For Each r As DataRow In Reports.Tables(0).Rows
                ' Column 0 is the old inventory price and column 1 the new Products price, both
                ' formatted as currency for the current culture.
                Report.WriteLine(Format(r(0), "C") & vbTab & Format(r(1), "C") & vbTab & r(2).ToString & vbTab & r(3).ToString)
            Next
            Report.Close()
            MsgBox("Report was saved as " & FileName, vbOKOnly, "FenvoTia")
            ' Opens the report with the program Windows associates with .txt files.
            Process.Start(FileName)
        End If

    End Sub


    ''' <summary>
    ''' Checks through SMO whether the IngEnt database exists, without using Conn.
    ''' </summary>
    Public Function DatabasesExist() As Boolean
        Dim server As Server = New Server(ServerName)
        If server.Databases.Contains("IngEnt") Then

            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Count(UPC) skips rows with a null UPC, so the result can be lower than the row count of
    ''' Products.
    ''' </summary>
    Public Function NumItems() As Integer
        Return (DBClasses.DBUtility.ExecuteCount("Select Count(UPC) from Products", Conn))
    End Function

    ''' <summary>
    ''' One row per distinct Category value in Products, in a table named Category.
    ''' </summary>
    Public Function GetItemCategories() As DataSet
        Return DBUtility.GetDataset("Select Distinct Category from Products", "Category", Conn)
    End Function

End Class
