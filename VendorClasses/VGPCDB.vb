' Keeps a local SQL Server copy of a downloaded price feed and pushes its prices into the ESC_V20
' Inventory table. The constructor fixes a working folder and two connections, one to VGPC and one
' to Master. CheckForUpdate compares the date on the first line of a freshly fetched .dat file
' with the one kept from the last download. DownloadFile fetches the .dat, the tab-delimited data
' file and its Schema.ini, and UpdateFile loads that text into the itemsnew table. AdjustPricing
' and AdjustCents rewrite itemsnew prices, while PriceChangeReport, the label-queue methods and
' UpdateStoreDB compare or copy them into Inventory, so reports and labels must come before
' UpdateStoreDB.
Imports System.Security.Cryptography

Public Class VGPCdb
    ' events
    Event StatusChanged(ByVal Status As String)
    ''' <summary>
    ''' Folder that holds the Downloaded subfolder and receives the price change reports.
    ''' </summary>
    Private FilePath As String
    Private DownloadedPath As String
    Private ConnVGPC As SqlClient.SqlConnection
    Private ConnMaster As SqlClient.SqlConnection
    ''' <summary>
    ''' Source locations read from settings when the object is built; DownloadFile fetches each one
    ''' with the license's FTP user name and password.
    ''' </summary>
    Private DatFile As String = My.Settings.VGPCDatFile
    Private DBFile As String = My.Settings.VGPCDBFile
    Private SchemaFile As String = My.Settings.VGPCSchemaFile
    ''' <summary>
    ''' Filled by UpdateFile with the rows of VGPCNew.txt; table 0 still holds them after the copy
    ''' into itemsnew.
    ''' </summary>
    Public dsText As DataSet
    Private myLicense As eposl.License
    Private ServerName As String
    Private ServerUserName As String = "sa"
    Private ServerPassword As String = "<sa-password>"
    Private AppPath As String
    Private UseAltFeed As Boolean
    ''' <summary>
    ''' Creates the Downloaded subfolder up front, since every download, the text-driver query and
    ''' Cleanup work on that folder. Both connections use the same server and credentials; the
    ''' Master one is used only to create the VGPC database when it is missing.
    ''' </summary>
    Public Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As eposl.License, pUseAltFeed As Boolean)
        FilePath = strFilePath
        AppPath = strAppPath
        DownloadedPath = FilePath + "\Downloaded"
        If Not IO.Directory.Exists(DownloadedPath) Then
            IO.Directory.CreateDirectory(DownloadedPath)
        End If
        myLicense = License
        ServerName = strServerName
        ConnVGPC = Utilities.Database.CreateConnection(ServerName, "VGPC", ServerUserName, ServerPassword)
        ConnMaster = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)
        UseAltFeed = pUseAltFeed
    End Sub
    ''' <summary>
    ''' Returns -1 when the fetch fails, 1 when there is no kept VGPC.dat or the fetched date is
    ''' later, and 0 otherwise, so equal dates count as no update.
    ''' </summary>
    Public Function CheckForUpdate() As Integer
        Try
            ' Saved under a separate name so the VGPC.dat from the last full download stays in
            ' place for comparison; the timeout is 10000 ms and an existing NewVGPC.dat is
            ' overwritten.
            My.Computer.Network.DownloadFile(DatFile, DownloadedPath + "\NewVGPC.dat", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name + ", " + ex.TargetSite.Name + ", " + ex.StackTrace.ToString)
            Return -1
        End Try
        ' Check for the old file
        If Not IO.File.Exists(DownloadedPath + "\VGPC.dat") Then
            Return 1
        Else
            Dim Reader As New IO.StreamReader(DownloadedPath + "\VGPC.dat")
            Dim OldDate As Date   ' Old date from the .dat file
            Dim NewDate As Date   ' New date from the downloaded file
            Try
                ' Only the first line is read and CDate parses it with the current culture; a line
                ' it cannot read raises to the caller, because this block has only Finally.
                OldDate = CDate(Reader.ReadLine)
            Finally
                Reader.Close()
            End Try

            Dim FileReader As New IO.StreamReader(DownloadedPath + "\NewVGPC.dat")
            Try
                NewDate = CDate(FileReader.ReadLine)
            Finally
                FileReader.Close()
            End Try
            If NewDate <= OldDate Then
                Return 0
            Else
                Return 1
            End If
        End If
    End Function
    ''' <summary>
    ''' VGPC.dat is fetched first, so if a later fetch fails its new date is already stored and
    ''' CheckForUpdate will return 0 for that same feed. ShowUI shows the progress dialog only for
    ''' the data file.
    ''' </summary>
    Public Function DownloadFile(ByVal ShowUI As Boolean) As Boolean
        Try
            My.Computer.Network.DownloadFile(DatFile, DownloadedPath + "\VGPC.dat", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
            My.Computer.Network.DownloadFile(DBFile, DownloadedPath + "\VGPCNew.txt", myLicense.FTPUserName, myLicense.FTPPassword, ShowUI, 10000, True)
            ' Schema.ini must sit beside VGPCNew.txt, because the Jet text driver in UpdateFile
            ' reads that file's column names and types from it.
            My.Computer.Network.DownloadFile(SchemaFile, DownloadedPath + "\Schema.ini", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name + ", " + ex.TargetSite.Name + ", " + ex.StackTrace.ToString)
            MsgBox("Error Downloading VGPC", MsgBoxStyle.OkOnly, "RetailSuite")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Returns False if the database step or the text read fails; otherwise copies each readable
    ''' row into itemsnew and returns True, even when single rows were only logged and skipped.
    ''' </summary>
    Public Function UpdateFile() As Boolean
        My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.LocalUserApplicationDirectory

        'Check to see if the the vgpc database exists, and if the "items" table exists
        Dim Svr As New Microsoft.SqlServer.Management.Smo.Server(ServerName)
        Try
            If Svr.Databases.Contains("VGPC") = True Then
                'If the Database exists, and there is not an Items table, then delete the table
                'Create the database and table.  If these both exist, then make sure the items table is empty.
                If Svr.Databases("VGPC").Tables.Contains("itemsnew") Then
                    ' Truncating keeps the existing column layout, which the copy by position
                    ' below depends on.
                    DBClasses.DBUtility.ExecuteNonQuery("truncate table itemsnew", ConnVGPC)
                Else
                    ' Reached when VGPC exists without itemsnew. An existing items table is
                    ' dropped first.
                    If Svr.Databases("VGPC").Tables.Contains("items") Then
                        DBClasses.DBUtility.ExecuteNonQuery("drop table items", ConnVGPC)
                    End If
                    Using Reader As New IO.StreamReader(AppPath & "\createVGPCTables.sql")
                        DBClasses.DBUtility.ExecuteNonQuery(Reader.ReadToEnd, ConnVGPC)
                    End Using
                End If
            Else
                Using Reader As New IO.StreamReader(AppPath & "\createVGPCDatabase.sql")
                ' The server's install data directory replaces each <Datadir> marker in the
                ' script, and the script runs on Master because VGPC does not exist yet.
                Dim DataDir As String = New Microsoft.SqlServer.Management.Smo.Server(ServerName).InstallDataDirectory()
                DBClasses.DBUtility.ExecuteNonQuery(Reader.ReadToEnd.Replace("<Datadir>", DataDir), ConnMaster)
                End Using

                Using Reader2 As New IO.StreamReader(AppPath & "\createVGPCTables.sql")
                    DBClasses.DBUtility.ExecuteNonQuery(Reader2.ReadToEnd, ConnVGPC)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteEntry("Exception creating or clearing VGPC database")
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name + ", " + ex.TargetSite.Name + ", " + ex.StackTrace.ToString)
            Return False
        End Try
        ' Data Source is the Downloaded folder; the Jet text driver treats each file there as a
        ' table, so the query names VGPCNew.txt. HDR=NO makes its first line data rather than
        ' headers.
        Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DownloadedPath + ";Extended Properties='text;FMT=TabDelimited;HDR=NO'"
        Dim SQL As String = "SELECT * FROM VGPCNew.txt"
        Try
            ' A failure here returns False without logging, leaving itemsnew empty after the clear
            ' above.
            dsText = DBClasses.DBUtility.GetDataset(SQL, "Itemsnew", ConnectionString, DBClasses.ConnectionTypes.OleDb)
        Catch
            Return False
        End Try
        Dim ItemsData As New DBClasses.DataClassSQL("Select * from Itemsnew", "Itemsnew", ConnVGPC, True)
        ' Counts text rows from 1 and is used only to label log entries.
        Dim i As Int32 = 1
        For Each ParentRow As DataRow In dsText.Tables(0).Rows
            Dim cRow As DataRow = ItemsData.Table.NewRow
            For c As Integer = 0 To dsText.Tables(0).Columns.Count - 1
                ' Columns are matched by position, so itemsnew needs at least as many columns as
                ' the text file, in the order Schema.ini lists them.
                cRow(c) = ParentRow(c)
            Next
            Try
                ' Add throws when a value breaks the table's constraints, such as a null in a
                ' non-null column; the row is then not in the table and can be retried.
                ItemsData.Table.Rows.Add(cRow)
            Catch ex As Exception
                ' Records whether any listed column was null and got a default: zero for prices,
                ' empty for ASIN, the current time for ReleaseDate. Example: a row with only ASIN
                ' null is retried with ASIN set to an empty string.
                Dim Save As Boolean = False
                If cRow.IsNull("Used_Price_Complete") Then
                    cRow.Item("Used_Price_Complete") = 0
                    Save = True
                End If

                If cRow.IsNull("Used_Price_Incomplete") Then
                    cRow.Item("Used_Price_Incomplete") = 0
                    Save = True
                End If

                If cRow.IsNull("Credit_Buy_Price_Complete") Then
                    cRow.Item("Credit_Buy_Price_Complete") = 0
                    Save = True
                End If

                If cRow.IsNull("Cash_Buy_Price_Complete") Then
                    cRow.Item("Cash_Buy_Price_Complete") = 0
                    Save = True
                End If

                If cRow.IsNull("Credit_Buy_Price_Incomplete") Then
                    cRow.Item("Credit_Buy_Price_Incomplete") = 0
                    Save = True
                End If

                If cRow.IsNull("Cash_Buy_Price_Incomplete") Then
                    cRow.Item("Cash_Buy_Price_Incomplete") = 0
                    Save = True
                End If

                If cRow.IsNull("ASIN") Then
                    cRow.Item("ASIN") = ""
                    Save = True
                End If

                If cRow.IsNull("ReleaseDate") Then
                    cRow.Item("ReleaseDate") = Now
                    Save = True
                End If

                If Save Then
                    Try
                        ItemsData.Table.Rows.Add(cRow)
                    Catch
                        ' Logs the first exception with the row number, not the one raised by the
                        ' retry.
                        My.Application.Log.WriteException(ex, TraceEventType.Error, "Row number = " & i.ToString)
                    End Try
                Else
                    ' None of the listed columns was null, so the failure cannot be repaired here
                    ' and the row is left out.
                    My.Application.Log.WriteException(ex, TraceEventType.Error, "Row number = " & i.ToString)
                End If
            End Try
            i += 1
        Next
        ' Runs once, after all rows have been added to the table.
        ItemsData.Update()

        ' Removes every copy of a repeated UPC rather than keeping one: two rows sharing a UPC are
        ' both deleted. Null UPCs never match IN, so they stay.
        SQL = "delete from vgpc..itemsnew where UPC in (select UPC from VGPC..ItemsNew group by UPC having COUNT(upc) > 1)"
        DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)

        Return True
    End Function
    Public Sub Cleanup()
        My.Computer.FileSystem.DeleteDirectory(DownloadedPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
    End Sub
    ''' <summary>
    ''' Queues a label for each in-stock used item whose prices differ from itemsnew, with the used
    ''' stock count as quantity. Must run before UpdateStoreDB: once Used_Price and Used_Price_2 are
    ''' copied across, the NOT condition fails and nothing is queued. Returns what ExecuteNonQuery
    ''' returns, or -1 if it throws.
    ''' </summary>
    Public Function QueueUsedLabels() As Integer
        If UseAltFeed Then
            ' Joining on UPC or SKU can match an item to more than one itemsnew row, which inserts
            ' one label row per match. Rows whose lockprices is NULL fail the <> 1 test and are
            ' skipped as well.
            Dim SQL As String = "Insert into ESC_V20..LabelsToPrint (ItemNum, Used_Quantity) " + _
        "Select ItemNum, Used_In_Stock From ESC_V20..Inventory as Inv " + _
            "join VGPC..ItemsNew as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU " + _
            "Where inv.Used_In_Stock > 0 and not (Items.MajorRetailerUsed = inv.used_price and items.used_price_incomplete = inv.used_price_2) and inv.lockprices <> 1"
            Try
                Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
            Catch ex As Exception
                Return -1
            End Try
        Else
            Dim SQL As String = "Insert into ESC_V20..LabelsToPrint (ItemNum, Used_Quantity) " + _
        "Select ItemNum, Used_In_Stock From ESC_V20..Inventory as Inv " + _
            "join VGPC..ItemsNew as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU " + _
            "Where inv.Used_In_Stock > 0 and not (Items.Used_Price_Complete = inv.used_price and items.used_price_incomplete = inv.used_price_2) and inv.lockprices <> 1"
            Try
                Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function
    ''' <summary>
    ''' Same pattern as QueueUsedLabels for new stock: only one price is compared, MajorRetailerNew
    ''' with the alternate feed and New_Price otherwise, and In_Stock becomes New_Quantity.
    ''' </summary>
    Public Function QueueNewLabels() As Integer
        If UseAltFeed Then
            Dim SQL As String = "Insert into ESC_V20..LabelsToPrint (ItemNum, New_Quantity) " + _
            "Select ItemNum, In_Stock From ESC_V20..Inventory as Inv " + _
                "join VGPC..ItemsNew as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU " + _
                "Where inv.In_Stock > 0 and not (Items.MajorRetailerNew = inv.price) and inv.lockprices <> 1"
            Try
                Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
            Catch ex As Exception
                Return -1
            End Try
        Else
            Dim SQL As String = "Insert into ESC_V20..LabelsToPrint (ItemNum, New_Quantity) " + _
            "Select ItemNum, In_Stock From ESC_V20..Inventory as Inv " + _
                "join VGPC..ItemsNew as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU " + _
                "Where inv.In_Stock > 0 and not (Items.New_Price = inv.price) and inv.lockprices <> 1"
            Try
                Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function
    Public Function UpdateStoreDB(ByVal TradeIn As Boolean, ByVal Used As Boolean, ByVal NewUpdate As Boolean) As Integer
        ' Returns 0 without updating when none of TradeIn, Used or NewUpdate is set. With one of
        ' them set, the SET list is never empty and each comma follows a clause.
        If Not TradeIn And Not Used And Not NewUpdate Then
            Return 0
        Else
            Try
                ' Example: TradeIn False with Used and NewUpdate True on the normal feed builds
                ' Update Inv Set Used_Price = Items.Used_Price_Complete, Used_Price_2 =
                ' Items.Used_Price_Incomplete , Price = Items.New_Price followed by the From
                ' clause.
                Dim SQL As String = "Update Inv Set "

                If UseAltFeed Then
                    If TradeIn Then
                        ' The alternate feed takes only the first trade-in, first used and new
                        ' prices from MajorRetailer columns; the second and cash trade-in values
                        ' come from the same columns as the normal feed.
                        SQL += "Tradein_Price = Items.MajorRetailerTrade, Tradein_Price_2 = Items.Credit_Buy_Price_Incomplete, Tradein_Price_Cash = Items.Cash_Buy_Price_Complete, Tradein_Price_Cash_2 = Items.Cash_Buy_Price_Incomplete "
                    End If
                    If Used Then
                        If TradeIn Then
                            SQL += ", "
                        End If
                        SQL += "Used_Price = Items.MajorRetailerUsed, Used_Price_2 = Items.Used_Price_Incomplete "
                    End If
                    If NewUpdate Then
                        If TradeIn Or Used Then
                            SQL += ", "
                        End If
                        SQL += "Price = Items.MajorRetailerNew "
                    End If
                Else
                    If TradeIn Then
                        SQL += "Tradein_Price = Items.Credit_Buy_Price_Complete, Tradein_Price_2 = Items.Credit_Buy_Price_Incomplete, Tradein_Price_Cash = Items.Cash_Buy_Price_Complete, Tradein_Price_Cash_2 = Items.Cash_Buy_Price_Incomplete "
                    End If
                    If Used Then
                        If TradeIn Then
                            SQL += ", "
                        End If
                        SQL += "Used_Price = Items.Used_Price_Complete, Used_Price_2 = Items.Used_Price_Incomplete "
                    End If
                    If NewUpdate Then
                        If TradeIn Or Used Then
                            SQL += ", "
                        End If
                        SQL += "Price = Items.New_Price "
                    End If
                End If
                ' ItemsNew is unqualified here and resolves in the VGPC connection's database;
                ' items with lockprices 1 or NULL are left alone. Returns -1 on any failure.
                SQL += "From ESC_V20..Inventory as Inv Join ItemsNew as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU where inv.lockprices <> 1"
                Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
            Catch ex As Exception
                Return -1
            End Try
        End If
    End Function
    ''' <summary>
    ''' Treats TradeIn and Used as percentages of the current itemsnew values and rounds to cents:
    ''' TradeIn 80 turns 25.00 into 20.00. Each call scales the stored values again, so two calls at
    ''' 80 leave 64%. New_Price and MajorRetailerNew are untouched. Returns -1 on failure.
    ''' </summary>
    Public Function AdjustPricing(ByVal TradeIn As Integer, ByVal Used As Integer) As Integer
        Try
            Dim SQL As String = "Update ItemsNew Set "
            SQL += "Credit_Buy_Price_Complete = Round((Credit_Buy_Price_Complete/100) *" & TradeIn & ", 2) ," & _
            "MajorRetailerTrade = Round((MajorRetailerTrade/100) *" & TradeIn & ", 2) ," & _
            "MajorRetailerUsed = Round((MajorRetailerUsed/100) *" & Used & ", 2) , " & _
            "Credit_Buy_Price_Incomplete = Round((Credit_Buy_Price_Incomplete/100) *" & TradeIn & ", 2) , " & _
            "Cash_Buy_Price_Complete = Round((Cash_Buy_Price_Complete/100) *" & TradeIn & ", 2) , " & _
            "Cash_Buy_Price_Incomplete = Round((Cash_Buy_Price_Incomplete/100) *" & TradeIn & ", 2) , " & _
            "Used_Price_Complete = Round((Used_Price_Complete/100) *" & Used & ", 2) , " & _
            "Used_Price_Incomplete = Round((Used_Price_Incomplete/100) *" & Used & ", 2)"
            Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
        Catch ex As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' round(x, 0, 1) truncates to whole units, then Cents hundredths are added: with Cents 99,
    ''' 19.49 becomes 19.99 and 19.99 stays 19.99. The credit and cash buy columns are not touched.
    ''' Running AdjustPricing after this scales the set endings away again.
    ''' </summary>
    Public Function AdjustCents(ByVal Cents As Integer) As Integer
        Try
            Dim SQL As String = "Update ItemsNew Set Used_Price_Complete = round(Used_Price_Complete, 0, 1) + " + Cents.ToString() + " * .01, " + _
            "Used_Price_Incomplete = round(Used_Price_Incomplete, 0, 1) + " + Cents.ToString() + " * .01, " + _
            "New_Price = round(New_Price, 0, 1) + " + Cents.ToString() + " * .01, " + _
            "MajorRetailerUsed = round(MajorRetailerUsed, 0, 1) + " + Cents.ToString() + " * .01, " + _
            "MajorRetailerNew = round(MajorRetailerNew, 0, 1) + " + Cents.ToString() + " * .01, " + _
            "MajorRetailerTrade = round(MajorRetailerTrade, 0, 1) + " + Cents.ToString() + " * .01"
            Return DBClasses.DBUtility.ExecuteNonQuery(SQL, ConnVGPC)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes a tab-separated report of differences between Inventory and itemsnew, then opens it;
    ''' it compares the same values UpdateStoreDB copies, so it must run before that call to show
    ''' anything. The two branches differ only in comparing against MajorRetailerUsed,
    ''' MajorRetailerTrade and MajorRetailerNew for the alternate feed.
    ''' </summary>
    Public Sub PriceChangeReport()
        If UseAltFeed Then
            Dim NoUsedPriceChangesFound As Boolean = False
            ' Joins only on UPC, not on SKU as the update does, and leaves out UPCs containing
            ' usgm; the new-price query below has no such filter.
            Dim Used As DataSet = DBClasses.DBUtility.GetDataset("Select Inv.Used_Price, Inv.Used_Price_2, Inv.Tradein_Price, Inv.Tradein_Price_2, Inv.Tradein_Price_Cash, Inv.Tradein_Price_Cash_2, Items.MajorRetailerUsed, Items.Used_Price_Incomplete, Items.MajorRetailerTrade, Items.Credit_Buy_Price_Incomplete, Items.Cash_Buy_Price_Complete, Items.Cash_Buy_Price_Incomplete, Inv.Itemnum, Inv.ItemName From ItemsNew as Items Inner Join ESC_V20..Inventory Inv On Items.UPC = Inv.ItemNum Where Items.UPC Not Like '%usgm%' And inv.LockPrices <> 1 And (Inv.Used_Price <> Items.MajorRetailerUsed Or Inv.Used_Price_2 <> Items.Used_Price_Incomplete Or Inv.Tradein_Price <> Items.MajorRetailerTrade Or Inv.Tradein_Price_2 <> Items.Credit_Buy_Price_Incomplete Or Inv.Tradein_Price_Cash <> Items.Cash_Buy_Price_Complete Or Inv.Tradein_Price_Cash_2 <> Items.Cash_Buy_Price_Incomplete)", "Changes", ConnVGPC)
            If Used.Tables(0).Rows.Count = 0 Then
                NoUsedPriceChangesFound = True
            End If
            ' The date and time separators are replaced because / and : cannot appear in a file
            ' name; the name goes only to the minute, so a second report in the same minute
            ' overwrites the first.
            Dim Location As String = FilePath + "\" + Date.Now.ToShortDateString.Replace("/", "-") + "_" + Now.ToShortTimeString.Replace(":", "-") + ".txt"
            Using OutputFile As New IO.StreamWriter(Location, False)
            OutputFile.WriteLine("Price Change Report for " + Now.ToString)
            OutputFile.WriteLine("Used Prices:")
            OutputFile.WriteLine("Old prices are listed in the first row, new in the second")
            OutputFile.WriteLine("Price" + vbTab + "Price2" + vbTab + "Trade1" + vbTab + "Trade2" + vbTab + "Cash1" + vbTab + "Cash2" + vbTab + "Item Number" + vbTab + "Item Name")
            OutputFile.WriteLine("")
            For Each Row As DataRow In Used.Tables(0).Rows
                ' First line holds the six Inventory values, second line the six itemsnew values
                ' in the same order; columns 12 and 13 are the item number and name.
                OutputFile.WriteLine(Format(Row(0), "C") + vbTab + Format(Row(1), "C") + vbTab + Format(Row(2), "C") + vbTab + Format(Row(3), "C") + vbTab + Format(Row(4), "C") + vbTab + Format(Row(5), "C") + vbTab + Row(12).ToString + vbTab + Row(13).ToString)
                OutputFile.WriteLine(Format(Row(6), "C") + vbTab + Format(Row(7), "C") + vbTab + Format(Row(8), "C") + vbTab + Format(Row(9), "C") + vbTab + Format(Row(10), "C") + vbTab + Format(Row(11), "C"))
                OutputFile.WriteLine("")
            Next
            Dim New_Prices As DataSet = DBClasses.DBUtility.GetDataset("Select Inv.Price, MajorRetailerNew, Inv.Itemnum, Inv.ItemName From ItemsNew Inner Join ESC_V20..Inventory Inv On ItemsNew.upc = Inv.ItemNum Where Inv.Price <> MajorRetailerNew and inv.LockPrices <> 1", "Changes", ConnVGPC)
            ' When neither query found a difference, the file is closed and kept with only its
            ' used-price header, and no report is opened.
            If New_Prices.Tables(0).Rows.Count = 0 And NoUsedPriceChangesFound = True Then
                OutputFile.Close()
                MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound)
                Exit Sub
            End If
            OutputFile.WriteLine("")
            OutputFile.WriteLine("")
            OutputFile.WriteLine("New Price Changes:")
            OutputFile.WriteLine("")
            OutputFile.WriteLine("Old" + vbTab + "New" + vbTab + "Item Number" + vbTab + "Item Name")
            OutputFile.WriteLine("")
            For Each row As DataRow In New_Prices.Tables(0).Rows
                OutputFile.WriteLine(Format(row(0), "C") + vbTab + Format(row(1), "C") + vbTab + row(2).ToString + vbTab + row(3).ToString)
            Next
            OutputFile.Close()
            End Using
            MsgBox("Report saved as: " + Location, MsgBoxStyle.OkOnly, "RetailSuite")
            ' Opens the report with the program Windows associates with .txt files.
            Process.Start(Location)
        Else
            Dim NoUsedPriceChangesFound As Boolean = False
            Dim Used As DataSet = DBClasses.DBUtility.GetDataset("Select Inv.Used_Price, Inv.Used_Price_2, Inv.Tradein_Price, Inv.Tradein_Price_2, Inv.Tradein_Price_Cash, Inv.Tradein_Price_Cash_2, Items.Used_Price_Complete, Items.Used_Price_Incomplete, Items.Credit_Buy_Price_Complete, Items.Credit_Buy_Price_Incomplete, Items.Cash_Buy_Price_Complete, Items.Cash_Buy_Price_Incomplete, Inv.Itemnum, Inv.ItemName From ItemsNew as Items Inner Join ESC_V20..Inventory Inv On Items.UPC = Inv.ItemNum Where Items.UPC Not Like '%usgm%' And inv.LockPrices <> 1 And (Inv.Used_Price <> Items.Used_Price_Complete Or Inv.Used_Price_2 <> Items.Used_Price_Incomplete Or Inv.Tradein_Price <> Items.Credit_Buy_Price_Complete Or Inv.Tradein_Price_2 <> Items.Credit_Buy_Price_Incomplete Or Inv.Tradein_Price_Cash <> Items.Cash_Buy_Price_Complete Or Inv.Tradein_Price_Cash_2 <> Items.Cash_Buy_Price_Incomplete)", "Changes", ConnVGPC)
            If Used.Tables(0).Rows.Count = 0 Then
                NoUsedPriceChangesFound = True
            End If
            Dim Location As String = FilePath + "\" + Date.Now.ToShortDateString.Replace("/", "-") + "_" + Now.ToShortTimeString.Replace(":", "-") + ".txt"
            ' Same report as the alternate branch, comparing against Used_Price_Complete,
            ' Credit_Buy_Price_Complete and New_Price.
            Using OutputFile As New IO.StreamWriter(Location, False)
            OutputFile.WriteLine("Price Change Report for " + Now.ToString)
            OutputFile.WriteLine("Used Prices:")
            OutputFile.WriteLine("Old prices are listed in the first row, new in the second")
            OutputFile.WriteLine("Price" + vbTab + "Price2" + vbTab + "Trade1" + vbTab + "Trade2" + vbTab + "Cash1" + vbTab + "Cash2" + vbTab + "Item Number" + vbTab + "Item Name")
            OutputFile.WriteLine("")
            For Each Row As DataRow In Used.Tables(0).Rows
                OutputFile.WriteLine(Format(Row(0), "C") + vbTab + Format(Row(1), "C") + vbTab + Format(Row(2), "C") + vbTab + Format(Row(3), "C") + vbTab + Format(Row(4), "C") + vbTab + Format(Row(5), "C") + vbTab + Row(12).ToString + vbTab + Row(13).ToString)
                OutputFile.WriteLine(Format(Row(6), "C") + vbTab + Format(Row(7), "C") + vbTab + Format(Row(8), "C") + vbTab + Format(Row(9), "C") + vbTab + Format(Row(10), "C") + vbTab + Format(Row(11), "C"))
                OutputFile.WriteLine("")
            Next
            ' Reuses the Used variable for the new-price query, since the used rows are already
            ' written.
            Used = DBClasses.DBUtility.GetDataset("Select Inv.Price, New_Price, Inv.Itemnum, Inv.ItemName From ItemsNew Inner Join ESC_V20..Inventory Inv On ItemsNew.upc = Inv.ItemNum Where Inv.Price <> New_Price and inv.lockprices <> 1", "Changes", ConnVGPC)
            If Used.Tables(0).Rows.Count = 0 And NoUsedPriceChangesFound = True Then
                OutputFile.Close()
                MsgBox(My.Resources.DBMResources.rsVPDNoPriceChangesFound)
                Exit Sub
            End If
            OutputFile.WriteLine("")
            OutputFile.WriteLine("")
            OutputFile.WriteLine("New Price Changes:")
            OutputFile.WriteLine("")
            OutputFile.WriteLine("Old" + vbTab + "New" + vbTab + "Item Number" + vbTab + "Item Name")
            OutputFile.WriteLine("")
            For Each row As DataRow In Used.Tables(0).Rows
                OutputFile.WriteLine(Format(row(0), "C") + vbTab + Format(row(1), "C") + vbTab + row(2).ToString + vbTab + row(3).ToString)
            Next
            OutputFile.Close()
            End Using
            MsgBox("Report saved as: " + Location, MsgBoxStyle.OkOnly, "RetailSuite")
            Process.Start(Location)
        End If
    End Sub

    ''' <summary>
    ''' Encrypts UTF-16 text under a freshly generated key and IV and packs both into the result:
    ''' the first 12 IV characters, the Base64 key, the last 12 IV characters, then the ciphertext.
    ''' A 16-byte IV gives 24 Base64 characters and the default 32-byte key gives 44, so the
    ''' ciphertext starts at 12 + 44 + 12 = 68.
    ''' </summary>
    Private Shared Function AESEncrypt(ByVal PlainText As String) As String
        Dim PlainBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(PlainText)
        Dim Rijndael As New RijndaelManaged
        Dim KeyString As String = Convert.ToBase64String(Rijndael.Key)
        Dim IVString As String = Convert.ToBase64String(Rijndael.IV)
        Dim Encryptor As ICryptoTransform = Rijndael.CreateEncryptor
        Dim MemStream As New IO.MemoryStream
        Dim CryptStream As New CryptoStream(MemStream, Encryptor, CryptoStreamMode.Write)
        CryptStream.Write(PlainBytes, 0, PlainBytes.Length)
        CryptStream.FlushFinalBlock()
        Dim CipherBytes As Byte() = MemStream.ToArray
        MemStream.Close()
        CryptStream.Close()
        Dim CipherString As String = Convert.ToBase64String(CipherBytes)
        Return IVString.Substring(0, 12) + KeyString + IVString.Substring(12, 12) + CipherString
    End Function

    ''' <summary>
    ''' Reverses that layout: characters 0 to 11 and 56 to 67 rebuild the IV, 12 to 55 the key, and
    ''' the rest is ciphertext. Any failure, including a string shorter than 68 characters, returns
    ''' the text Error instead of raising.
    ''' </summary>
    Private Shared Function AESDecrypt(ByVal CipherText As String) As String
        Try
            Dim IVBytes As Byte() = Convert.FromBase64String(CipherText.Substring(0, 12) + CipherText.Substring(56, 12))
            Dim KeyBytes As Byte() = Convert.FromBase64String(CipherText.Substring(12, 44))
            Dim CipherBytes As Byte() = Convert.FromBase64String(CipherText.Substring(68))
            Dim Rijndael As New RijndaelManaged With {.Padding = PaddingMode.ISO10126}
            Dim Decryptor As ICryptoTransform = Rijndael.CreateDecryptor(KeyBytes, IVBytes)
            Dim MemStream As New IO.MemoryStream
            Dim CryptStream As New CryptoStream(MemStream, Decryptor, CryptoStreamMode.Write)
            CryptStream.Write(CipherBytes, 0, CipherBytes.Length)
            CryptStream.FlushFinalBlock()
            Dim PlainBytes As Byte() = MemStream.ToArray
            MemStream.Close()
            CryptStream.Close()
            Return System.Text.Encoding.Unicode.GetString(PlainBytes, 0, PlainBytes.Length)
        Catch ex As Exception
            Return "Error"
        End Try
    End Function

End Class
