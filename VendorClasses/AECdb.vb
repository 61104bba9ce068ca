Imports DBClasses
Imports Microsoft.SqlServer
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports eposl

Public Class AECdb
    Public Event StatusChanged(ByVal Status As String)
    Dim FilePath, DownloadedPath, ConvertedPath As String
    Dim ConnMaster As SqlClient.SqlConnection
    Public dsText As DataSet
    Dim FileDate As Date
    Dim numFiles As Integer
    Dim myLicense As License
    Dim ServerName As String
    Dim ServerUserName As String = "sa"
    Dim ServerPassword As String = "YOUR_DB_PASSWORD"
    Dim AppPath As String
    Dim Conn As SqlConnection

    Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As License)
        FilePath = strFilePath
        AppPath = strAppPath
        ' The Jet text reads in this class open this folder, so the jbddata files are read from
        ' here.
        DownloadedPath = FilePath & "\Downloaded"
        If Not Directory.Exists(DownloadedPath) Then
            Directory.CreateDirectory(DownloadedPath)
        End If
        myLicense = License
        ServerName = strServerName
        ' Conn targets AEC even before that database exists. ConnMaster is kept for creating and
        ' dropping it.
        Conn = Utilities.Database.CreateConnection(ServerName, "AEC", ServerUserName, ServerPassword)
        ConnMaster = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)
    End Sub

    Public Function UpdateFile() As Boolean
        'make sure we do not have a temp table
        Dim Server As New Server(ServerName)
        Dim db As Database

        db = Server.Databases("AEC")
        ' A ProductsUpdate table left over from an earlier run would make the create script fail,
        ' so it is dropped first.
        If db.Tables.Contains("ProductsUpdate") Then
            Try
                DBClasses.DBUtility.ExecuteNonQuery("Drop table aec.dbo.productsupdate", Conn, 600)
            Catch ex As Exception

            End Try
        End If

        'create temp table in AEC database
        DBClasses.DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createAECTempTable.sql"), Conn, 600)

        'Below some files had too long of a text field in the txt file, so if truncated it was shift & would not import correctly w/o schema.ini file
        'the schema.ini file just has to be in the folder with the txt file, will force any field possibly over 255 to be text
        Dim strPath As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DownloadedPath & ";Extended Properties='text;FMT=Delimited;HDR=Yes'"
        ' The where 1 = 0 filter returns no rows, only the ProductsUpdate schema, so NewRow gets
        ' the right columns.
        Dim objData As New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)

        'read the text files into the dataset arrays
        Dim strQuery As String = "SELECT sku, label_ab, label, vendorname, catalognumber, configuration, artist, title, music_cat_1, music_cat_2, music_cat_3, sellprice, listprice, upc, old_upc, sku, release, infofield FROM jbddata.txt"
        Try
            dsText = DBUtility.GetDataset(strQuery, "ProductsUpdate", strPath, ConnectionTypes.OleDb)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFile, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        End Try
        ' Returning here leaves Products untouched, because no merge statement has run yet.
        If dsText.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        End If


        'update the items to the database now
        Dim I As Integer = 1
        For Each dr As DataRow In dsText.Tables(0).Rows
            Dim newDR As DataRow = objData.Table.NewRow
            For i2 As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                Select Case i2
                    ' Each text value is cut to a fixed width. Indexes follow the column order of
                    ' the SELECT, where index 15 is the second sku and 17 is infofield.
                    Case 0, 2, 3, 4, 17 '  sku, label, vendorname, catalognumber, infofield
                        newDR(i2) = Left(dr(i2).ToString, 20)
                    Case 1, 18
                        newDR(i2) = Left(dr(i2).ToString, 5)
                    Case 5
                        newDR(i2) = Left(dr(i2).ToString, 3)
                    Case 6, 7 ' artist, title
                        newDR(i2) = Left(dr(i2).ToString, 50)
                    Case 8, 9, 10 ' music_cat_1, music_cat_2, music_cat_3
                        newDR(i2) = Left(dr(i2).ToString, 4)
                    Case 11, 12, 16 ' sellprice, listprice, release
                        newDR(i2) = dr(i2)
                    Case 13, 14, 15 '  upc, old_upc, sku
                        newDR(i2) = Left(dr(i2).ToString, 21)
                    Case Else
                End Select
            Next
            Try
                objData.Table.Rows.Add(newDR)
                If I Mod 5000 = 0 Then
                    Try
                        objData.Update()
                    Catch ex As Exception
                        MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
                        Return False
                    Finally
                        ' The object is recreated after every flush so the next batch starts from
                        ' an empty table holding only new rows.
                        objData = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
                    End Try
                End If
            Catch ex As Exception
                If newDR.IsNull("UPC") Then
                    newDR("UPC") = ""
                End If
                If newDR.IsNull("SKU") Then
                    newDR("SKU") = ""
                End If
                Try
                    objData.Table.Rows.Add(newDR)
                Catch ex2 As Exception
                End Try
            End Try
            I += 1
        Next
        Try
            objData.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        Finally
            objData = New DataClassSQL("Select * from ProductsUpdate where 1 = 0", "ProductsUpdate", Conn, True)
        End Try
        Try
            ' Codes are converted in the staging table before the merge; only 12- and 11-character
            ' values are touched, and other lengths pass through unchanged.
            DBUtility.ExecuteNonQuery("Update productsupdate set upc = AEC.DBO.fnGetEAN13 (UPC) where len(UPC) = 12", Conn, 600)
            DBUtility.ExecuteNonQuery("Update productsupdate set upc = AEC.DBO.fnGetUPC (UPC) where len(UPC) = 11", Conn, 600)
            'delete the products that are being replaced by the update, then merge the update in
            ' Rows flagged 'D' have already removed their UPC from Products in the previous step,
            ' so deleting them here turns them into deletions instead of being inserted again.
            ' Insert ... select * copies by column position, so ProductsUpdate must match the
            ' Products column layout; Infofield exists only in the update table.
            ' The merge is one transaction, so a failed insert leaves PRODUCTS as it was. The insert
            ' goes through EXEC, so it is compiled only after Infofield is dropped.
            DBUtility.ExecuteNonQuery("SET XACT_ABORT ON; BEGIN TRANSACTION; " &
                "delete from AEC.DBO.PRODUCTS where UPC in (select upc from AEC.DBO.PRODUCTSUPDATE); " &
                "delete from AEC.DBO.PRODUCTSUPDATE where InfoField = 'D'; " &
                "Alter Table AEC.DBO.PRODUCTSUPDATE drop column Infofield; " &
                "EXEC('Insert into AEC.DBO.PRODUCTS select * from AEC.DBO.PRODUCTSUPDATE'); COMMIT TRANSACTION", Conn, 600)
            DBUtility.ExecuteNonQuery("Drop table AEC.DBO.PRODUCTSUPDATE", Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        End Try

        Return True
    End Function


    Public Function ConvertFile(ByVal NumberOfFiles As Integer) As Boolean
        numFiles = NumberOfFiles
        'this takes the raw text from the file and imports it into the text table
        'use ADO.NET to read the text file

        'Create the AEC Database
        Dim Server As New Server(ServerName)
        ' ConvertFile rebuilds AEC from nothing, so everything loaded earlier is lost. Connections
        ' are killed first because a database with open sessions cannot be dropped.
        If Server.Databases.Contains("AEC") Then
            Server.KillAllProcesses("AEC")
            DBUtility.ExecuteNonQuery("Drop Database AEC", ConnMaster, 60)
        End If
        ' This runs on the master connection because AEC does not exist yet. <Datadir> is replaced
        ' with the instance's data directory.
        DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createAECDatabase.sql").Replace("<Datadir>", New Server(ServerName).InstallDataDirectory), ConnMaster)

        'create AEC tables in AEC database
        DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createAECtables.sql"), Conn, 600)

        'create AEC function in AEC database used to convert UPC to EAN13
        DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createAECFunction1.sql"), Conn, 600)
        DBUtility.ExecuteNonQuery(File.ReadAllText(AppPath & "\createAECFunction2.sql"), Conn, 600)

        'Below some files had too long of a text field in the txt file, so if truncated it was shift & would not import correctly w/o schema.ini file
        'the schema.ini file just has to be in the folder with the txt file, will force any field possibly over 255 to be text
        Dim strPath As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DownloadedPath & ";Extended Properties='text;FMT=Delimited;HDR=Yes'"
        Dim objData As New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)

        'read the text files into the dataset arrays
        'loop through each of the files
        Dim cntr As Integer = 0
        Do
            ' This reads jbddata0.txt up to jbddata(N-1).txt. For example, NumberOfFiles = 3 reads
            ' files 0, 1 and 2.
            Dim strQuery As String = "SELECT sku, label_ab, label, vendorname, catalognumber, configuration, artist, title, music_cat_1, music_cat_2, music_cat_3, sellprice, listprice, upc, old_upc, sku, release FROM jbddata" & cntr & ".txt"
            Try
                dsText = DBUtility.GetDataset(strQuery, "Products", strPath, ConnectionTypes.OleDb)
            Catch ex As Exception
                Return False
            End Try
            If dsText.Tables(0).Rows.Count = 0 Then
                MsgBox(My.Resources.DBMResources.rsVPDErrorReadingTextFileEmpty, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
                Return False
            End If


            'update the items to the database now
            Dim I As Integer = 1
            For Each dr As DataRow In dsText.Tables(0).Rows
                Dim newDR As DataRow = objData.Table.NewRow
                For i2 As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                    Select Case i2
                        Case 0, 2, 3, 4, 17 '  sku, label, vendorname, catalognumber
                            newDR(i2) = Left(dr(i2).ToString, 20)
                        Case 1
                            newDR(i2) = Left(dr(i2).ToString, 5)
                        Case 5
                            newDR(i2) = Left(dr(i2).ToString, 3)
                        Case 6, 7 ' artist, title
                            newDR(i2) = Left(dr(i2).ToString, 50)
                        Case 8, 9, 10 ' music_cat_1, music_cat_2, music_cat_3
                            newDR(i2) = Left(dr(i2).ToString, 4)
                        Case 11, 12, 16 ' sellprice, listprice, release
                            newDR(i2) = dr(i2)
                        Case 13, 14, 15 '  upc, old_upc, sku
                            newDR(i2) = Left(dr(i2).ToString, 21)
                        Case Else
                    End Select
                Next
                Try
                    objData.Table.Rows.Add(newDR)
                    If I Mod 5000 = 0 Then
                        Try
                            objData.Update()
                        Catch ex As Exception
                            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
                            Return False
                        Finally
                            objData = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
                        End Try
                    End If
                Catch ex As Exception
                    If newDR.IsNull("UPC") Then
                        newDR("UPC") = ""
                    End If
                    If newDR.IsNull("SKU") Then
                        newDR("SKU") = ""
                    End If
                    Try
                        objData.Table.Rows.Add(newDR)
                    Catch ex2 As Exception
                    End Try
                End Try
                I += 1
            Next
            cntr += 1
        Loop Until cntr = numFiles
        Try
            objData.Update()
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorUpdatingDatabase, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        Finally
            objData = New DataClassSQL("Select * from Products where 1 = 0", "Products", Conn, True)
        End Try
        Try
            DBUtility.ExecuteNonQuery("Update products set upc = AEC.DBO.fnGetEAN13(UPC) where len(UPC) = 12", Conn, 600)
            DBUtility.ExecuteNonQuery("Update products set upc = AEC.DBO.fnGetUPC(UPC) where len(UPC) = 11", Conn, 600)
        Catch ex As Exception

        End Try
        If Not ClearNulls() Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function ClearNulls() As Boolean
        Dim strSQL As String
        ' The order matters. music_cat_1 gets '0' before music_cat_2 copies it, and music_cat_2 is
        ' filled before music_cat_3 copies it. music_cat_3 and configuration are then reset to '0'
        ' when they have no match in categories or configurations. All statements are sent as one
        ' batch.
        strSQL = "update aec.dbo.products set SKU = '' where SKU is null" & vbCrLf & _
        "update aec.dbo.products set Label_Ab = '' where Label_Ab is null" & vbCrLf & _
        "update aec.dbo.products set Label = '' where Label is null" & vbCrLf & _
        "update aec.dbo.products set Configuration = '0' where Configuration is null" & vbCrLf & _
        "update aec.dbo.products set Artist = '' where Artist is null" & vbCrLf & _
        "update aec.dbo.products set Title = 'None' where Title is null" & vbCrLf & _
        "update aec.dbo.products set music_cat_1 = '0' where music_cat_1 is null" & vbCrLf & _
        "update aec.dbo.products set music_cat_2 = music_cat_1 where music_cat_2 is null" & vbCrLf & _
        "update aec.dbo.products set music_cat_3 = music_cat_2 where music_cat_3 is null" & vbCrLf & _
        "update aec.dbo.products set SellPrice = 0 where SellPrice is null" & vbCrLf & _
        "update aec.dbo.products set ListPrice = 0 where ListPrice is null" & vbCrLf & _
        "delete from aec.dbo.products where UPC is null" & vbCrLf & _
        "update aec.dbo.products set music_cat_3 = '0' where music_cat_3 not in (select catnum from categories)" & vbCrLf & _
        "update aec.dbo.products set configuration = '0' where configuration not in (select configid from configurations)"


        Try
            DBUtility.ExecuteNonQuery(strSQL, Conn, 600)
        Catch ex As Exception
            MsgBox(My.Resources.DBMResources.rsVPDErrorInserting, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns 0 when Price is False, -1 when the update fails, and otherwise the number of
    ''' inventory rows changed.
    ''' </summary>
    Public Function UpdateStoreDB(ByVal Price As Boolean) As Integer
        Dim strSQL As String = ""

        If Not Price Then
            Return 0
        End If

        Dim count As Integer
        Try
            ' Both Price and Retail_Price take the list price. Only items whose UPC equals the
            ' inventory ItemNum and whose price differs are touched, so the count is the number of
            ' changed items.
            strSQL = "Update Inv Set "
            If Price Then
                strSQL &= "Price = Products.ListPrice, Retail_Price =  Products.ListPrice "
            End If
            ' ESC_V20 is the store database on the same server, reached by a three-part name.
            strSQL &= "From Products Inner Join ESC_V20..Inventory as Inv On Products.UPC = Inv.ItemNum"
            If Price Then
                strSQL &= " And (Inv.Price <> Products.ListPrice "
            End If
            strSQL &= ")"
            count = DBUtility.ExecuteNonQuery(strSQL, Conn, 900)
        Catch ex As Exception
            Return -1
        End Try
        Return count
    End Function

    Public Sub PriceChangeReport()
        ' This uses the same join and price test as UpdateStoreDB and also skips UPCs containing
        ' 'usgm'. It has to run before UpdateStoreDB, because afterwards the prices match and
        ' nothing is listed.
        Dim ds As DataSet = DBUtility.GetDataset("Select Inv.Price, ListPrice, Inv.Itemnum, Inv.ItemName From Products Inner Join ESC_V20..Inventory Inv On Products.UPC = Inv.ItemNum Where UPC Not Like '%usgm%' And Inv.Price <> Products.ListPrice", "Changes", Conn)
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound, MsgBoxStyle.OkOnly + MsgBoxStyle.DefaultButton1, "FenvoTia")
            Exit Sub
        End If

        ' The short date and time may contain / and :, which are not allowed in Windows file
        ' names, so they are replaced with -.
        Dim FileString As String = FilePath & "\" & Date.Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"

        Dim wr As New StreamWriter(FileString, False)

        'create the header line in the text file
        wr.WriteLine("Price Change Report for " & Now.ToString)
        wr.WriteLine("")
        wr.WriteLine("Old" & vbTab & "New" & vbTab & "Item Number" & vbTab & "Item Name")
        wr.WriteLine("")

        'write the text file line by line to the text file
        For Each row As DataRow In ds.Tables(0).Rows
            ' "C" formats both prices as currency in the current culture.
            wr.WriteLine(Format(row(0), "C") & vbTab & Format(row(1), "C") & vbTab & row(2).ToString & vbTab & row(3).ToString)
        Next

        wr.Close()

        'show the result
        MsgBox("Report was saved as " & FileString, MsgBoxStyle.OkOnly, "FenvoTia")
        ' This opens the report in the program associated with .txt files.
        Process.Start(FileString)

    End Sub

    Public Function DatabasesExist() As Boolean
        Dim Server As New Server(ServerName)
        If Server.Databases.Contains("AEC") Then
            Return True
        End If
        Return False
    End Function

    Public Function NumItems() As Integer
        ' Count(UPC) skips nulls. ClearNulls deletes rows without a UPC, so after a full load this
        ' counts every row.
        Return DBUtility.ExecuteCount("Select Count(UPC) from Products", Conn)
    End Function

    Public Function GetItemCategories() As DataSet
        Return DBUtility.GetDataset("Select Distinct Music_Cat_3 from Products", "Category", Conn)
    End Function
End Class
