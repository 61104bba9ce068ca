Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports DBClasses
Imports DBClasses.DBUtility
Imports eposl

Public Class BREdb

    ''' <summary>
    ''' Raised with a status message for listeners; no method here raises it.
    ''' </summary>
    Public Event StatusChanged(ByVal Status As String)

    Private FilePath As String
    Private DownloadedPath As String
    ''' <summary>
    ''' Remote address of the small date file that marks a price book release; CheckForUpdate and
    ''' DownloadFile both fetch it.
    ''' </summary>
    Private DatFile As String = My.Settings.BREDatFile
    ''' <summary>
    ''' Remote address of the encrypted price book; DownloadFile decrypts it into BRE.txt for
    ''' UpdateFile to import.
    ''' </summary>
    Private DBFile As String = My.Settings.BREDBFile
    ''' <summary>
    ''' Remote address of the Schema.ini that the Jet text driver reads from DownloadedPath to type
    ''' the columns of BRE.txt.
    ''' </summary>
    Private SchemaFile As String = My.Settings.BRESchemaFile
    Private ConnBRE As SqlConnection
    Private ConnMaster As SqlConnection
    ''' <summary>
    ''' Holds the rows read from BRE.txt by UpdateFile. It stays public after the import so callers
    ''' can inspect what was loaded.
    ''' </summary>
    Public dsText As DataSet
    Private myLicense As License
    Private ServerName As String
    Private ServerUserName As String = "sa"
    Private ServerPassword As String = "YOUR_SA_PASSWORD"
    Private AppPath As String

    ''' <summary>
    ''' Creates the Downloaded subfolder under strFilePath, where every download, the decrypted text
    ''' and Schema.ini are kept. It also opens two connections: ConnBRE for the BRE database and
    ''' ConnMaster, which UpdateFile uses to create BRE when it does not exist.
    ''' </summary>
    Public Sub New(ByVal strFilePath As String, ByVal strAppPath As String, ByVal strServerName As String, ByVal License As License)

        FilePath = strFilePath
        AppPath = strAppPath
        DownloadedPath = FilePath & "\Downloaded"
        If Not IO.Directory.Exists(DownloadedPath) Then
            IO.Directory.CreateDirectory(DownloadedPath)
        End If
        myLicense = License
        ServerName = strServerName

        ConnBRE = Utilities.Database.CreateConnection(ServerName, "BRE", ServerUserName, ServerPassword)
        ConnMaster = Utilities.Database.CreateConnection(ServerName, "Master", ServerUserName, ServerPassword)
    End Sub

    ''' <summary>
    ''' The first line of each .dat file is parsed as a date. The fresh copy goes into NewBRE.dat,
    ''' so the BRE.dat from the last full download is left untouched. Example: current 1 Mar and new
    ''' 15 Mar gives 1; equal dates give 0.
    ''' </summary>
    Public Function CheckForUpdate() As Integer

        'returns -1 for error, 0 for no update available, 1 for update available
        'Do a FTP and get current file

        Dim CurrentDate As Date
        Dim NewFileDate As Date

        Try
            ' Downloads with no UI and a 10000 ms timeout, overwriting any earlier NewBRE.dat. Any
            ' download failure is logged and reported as -1.
            My.Computer.Network.DownloadFile(DatFile, DownloadedPath & "\NewBRE.dat", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name & ", " & ex.TargetSite.Name & ", " & ex.StackTrace.ToString)
            Return -1
        End Try

        ' With no BRE.dat, nothing has been downloaded yet, or Cleanup removed the folder, so an
        ' update is always reported.
        If Not File.Exists(DownloadedPath & "\BRE.dat") Then
            Return 1
        End If

        Dim ReadDate As StreamReader
        ReadDate = New StreamReader(DownloadedPath & "\BRE.dat")
        'get current file date
        Try
            CurrentDate = CDate(ReadDate.ReadLine)
        Finally
            ReadDate.Close()
        End Try
        ReadDate = New StreamReader(DownloadedPath & "\NewBRE.dat")
        Try
            NewFileDate = CDate(ReadDate.ReadLine)
        Finally
            ReadDate.Close()
        End Try

        'check if newest file date is newer than current
        If NewFileDate <= CurrentDate Then
            Return 0
        Else
            Return 1
        End If

    End Function

    ''' <summary>
    ''' Fetches the date marker straight into BRE.dat, so after a successful run CheckForUpdate
    ''' compares against this release. Only the price book download honours ShowUI. Returns False
    ''' and shows a message if any step throws.
    ''' </summary>
    Public Function DownloadFile(ByVal ShowUI As Boolean) As Boolean

        Try
            My.Computer.Network.DownloadFile(DatFile, DownloadedPath & "\BRE.dat", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
            My.Computer.Network.DownloadFile(DBFile, DownloadedPath & "\BREENC.txt", myLicense.FTPUserName, myLicense.FTPPassword, ShowUI, 10000, True)
            Dim SR As New StreamReader(DownloadedPath & "\BREENC.txt")
            Dim SW As New StreamWriter(DownloadedPath & "\BRE.txt", False)
            ' AESDecrypt returns the literal text "Error" instead of throwing, so a bad download
            ' still produces a BRE.txt holding that word.
            SW.Write(AESDecrypt(SR.ReadToEnd))
            SW.Close()
            SR.Close()
            My.Computer.Network.DownloadFile(SchemaFile, DownloadedPath & "\Schema.ini", myLicense.FTPUserName, myLicense.FTPPassword, False, 10000, True)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name & ", " & ex.TargetSite.Name & ", " & ex.StackTrace.ToString)
            MsgBox(My.Resources.DBMResources.rsBREDownloadError, , "FenvoTia")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Requires DownloadFile to have left BRE.txt and Schema.ini in DownloadedPath. First, the BRE
    ''' database is emptied or created. Then the text file is read through the Jet text driver, and
    ''' each row is copied into Items by column position. Returns False if the database step or the
    ''' text read fails.
    ''' </summary>
    Public Function UpdateFile() As Boolean

        Dim StrCon As String
        Dim strSQL As String
        Dim dc As DataClassSQL
        Dim myRow As DataRow
        Dim i As Integer
        Dim NewRow As DataRow
        Dim ct As Integer
        Dim RowChange As Boolean

        My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.LocalUserApplicationDirectory


        ' SMO is used only to check whether the BRE database exists on the server.
        Dim myServer As New Microsoft.SqlServer.Management.Smo.Server(ServerName)
        Try
            If myServer.Databases.Contains("BRE") Then
                ' An existing BRE database keeps its schema, and only the Items rows are removed
                ' before the reload.
                ExecuteNonQuery("truncate table items", ConnBRE)
            Else
                ' The create script contains a <Datadir> placeholder, which is replaced by the
                ' server's install data directory. The database is created through the master
                ' connection, and the tables are then created through ConnBRE.
                ExecuteNonQuery(File.ReadAllText(AppPath & "\createBREDatabase.sql").Replace("<Datadir>", New Microsoft.SqlServer.Management.Smo.Server(ServerName).InstallDataDirectory), ConnMaster)
                ExecuteNonQuery(File.ReadAllText(AppPath & "\createBRETables.sql"), ConnBRE)
            End If
        Catch ex As Exception
            My.Application.Log.WriteEntry("Exception creating or clearing BRE database")
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.TargetSite.Module.Name & ", " & ex.TargetSite.Name & ", " & ex.StackTrace.ToString)
            Return False
        End Try

        'update with new file
        StrCon = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DownloadedPath & ";" _
           & "Extended Properties='text;FMT=TabDelimited;HDR=NO'"

        ' The Jet text provider treats the folder as the data source and the file name as the
        ' table, so this reads all of BRE.txt, with HDR=NO meaning there is no header row.
        strSQL = "SELECT * FROM BRE.txt"

        Try
            dsText = GetDataset(strSQL, "Items", StrCon, ConnectionTypes.MSAccess)
        Catch
            Return False
        End Try


        'insert into db
        dc = New DataClassSQL("Select * from Items", "Items", ConnBRE, True)

        ct = 1
        For Each myRow In dsText.Tables(0).Rows
            NewRow = dc.Table.NewRow
            ' Copies by ordinal, so the column order in BRE.txt, as typed by Schema.ini, must
            ' match the column order of the Items table.
            For i = 0 To dsText.Tables(0).Columns.Count - 1
                NewRow.Item(i) = myRow.Item(i)
            Next
            Try
                dc.Table.Rows.Add(NewRow)
            Catch ex As Exception
                ' A failed add is retried once, after each null price column is set to 0. Example:
                ' a row with a null Used_Price_Incomplete gets 0 and is added again.
                RowChange = False

                If NewRow.IsNull("Used_Price_Complete") Then
                    NewRow("Used_Price_Complete") = 0
                    RowChange = True
                End If
                If NewRow.IsNull("Used_Price_Incomplete") Then
                    NewRow("Used_Price_Incomplete") = 0
                    RowChange = True
                End If
                If NewRow.IsNull("Credit_Buy_Price_Complete") Then
                    NewRow("Credit_Buy_Price_Complete") = 0
                    RowChange = True
                End If
                If NewRow.IsNull("Cash_Buy_Price_Complete") Then
                    NewRow("Cash_Buy_Price_Complete") = 0
                    RowChange = True
                End If
                If NewRow.IsNull("Credit_Buy_Price_Incomplete") Then
                    NewRow("Credit_Buy_Price_Incomplete") = 0
                    RowChange = True
                End If
                If NewRow.IsNull("Cash_Buy_Price_Incomplete") Then
                    NewRow("Cash_Buy_Price_Incomplete") = 0
                    RowChange = True
                End If
                If RowChange Then
                    Try
                        dc.Table.Rows.Add(NewRow)
                    Catch ex2 As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Error, "Row number = " & ct.ToString)
                    End Try
                    ' Leaves the Catch once the retry has been tried, so the log line below runs
                    ' only for rows that had no null price to replace.
                    Exit Try
                End If

                ' Rows that still fail are skipped. They are logged with the 1-based position of
                ' the row in BRE.txt held in ct.
                My.Application.Log.WriteException(ex, TraceEventType.Error, "Row number = " & ct.ToString)
            End Try
            ct += 1
        Next

        dc.Update()
        Return True

    End Function

    ''' <summary>
    ''' Removes the whole Downloaded folder, including BRE.dat. Afterwards, CheckForUpdate will
    ''' always report that an update is available.
    ''' </summary>
    Public Sub Cleanup()

        'delete Downloaded folder
        My.Computer.FileSystem.DeleteDirectory(DownloadedPath, FileIO.DeleteDirectoryOption.DeleteAllContents)

    End Sub

    ''' <summary>
    ''' Queues a label for each store item whose used prices differ from the new price book. An item
    ''' matches on either UPC or SKU, must have used stock above zero and must not have locked
    ''' prices. Returns the inserted row count, or -1 on error.
    ''' </summary>
    Public Function QueueLabels(ByVal CategoryFilter As Boolean) As Integer

        Dim strSQL As String

        'When we get a new price book and download, the labels to print list needs to be updated
        strSQL = "Insert into ESC_V20..LabelsToPrint (ItemNum, Used_Quantity) Select ItemNum, Used_In_Stock From ESC_V20..Inventory as Inv " _
            & "join BRE..Items as Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU Where inv.Used_In_Stock > 0 and not " _
            & "(Items.Used_Price_Complete = inv.used_price and items.used_price_incomplete = inv.used_price_2) and inv.lockprices <> 1"
        'inv.Used_In_Stock > 0 limits to just items in store

        If CategoryFilter Then
            ' Appends an "And Items.category_abbr in (...)" clause to the existing WHERE; an empty
            ' string leaves every category in.
            strSQL += CreateCategorySQL()
        End If

        Try
            Return ExecuteNonQuery(strSQL, ConnBRE)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Copies trade-in and/or used prices from BRE Items into the store Inventory for unlocked
    ''' items that match on UPC or SKU. Returns 0 when neither kind is requested, -1 on error, or
    ''' otherwise the affected row count.
    ''' </summary>
    Public Function UpdateStoreDB(ByVal TradeIn As Boolean, ByVal Used As Boolean, ByVal CategoryFilter As Boolean) As Integer

        Dim strSQL As String

        If Not TradeIn And Not Used Then
            Return 0
        End If

        Try
            strSQL = "Update Inv Set "
            If TradeIn Then
                strSQL += "Tradein_Price = Items.Credit_Buy_Price_Complete, Tradein_Price_2 = Items.Credit_Buy_Price_Incomplete, " _
                    & "Tradein_Price_Cash = Items.Cash_Buy_Price_Complete, Tradein_Price_Cash_2 = Items.Cash_Buy_Price_Incomplete "
            End If
            If Used Then
                ' The comma is needed only when the trade-in assignments come first. With both
                ' flags set, the SET clause lists six assignments.
                If TradeIn Then strSQL += ", "
                strSQL += "Used_Price = Items.Used_Price_Complete, Used_Price_2 = Items.Used_Price_Incomplete "
            End If
            ' Items is unqualified here; it resolves through ConnBRE, which targets the BRE
            ' database.
            strSQL += "From ESC_V20..Inventory as Inv Join Items On Inv.ItemNum = Items.UPC Or Inv.ItemNum = Items.SKU where inv.lockprices <> 1"

            If CategoryFilter Then
                strSQL += CreateCategorySQL()
            End If

            Return ExecuteNonQuery(strSQL, ConnBRE)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Each CatPercents entry is tab separated, with the category abbreviation in field 0 and an
    ''' include flag in field 3. Entries with fewer than four fields are always included.
    ''' </summary>
    Private Function CreateCategorySQL() As String

        Dim SQL As String

        If IsNothing(My.Settings.CatPercents) Then
            Return String.Empty
        End If

        If Not IsNothing(My.Settings.CatPercents) OrElse My.Settings.CatPercents(0).Split(vbTab).Length < 4 Then
            SQL = String.Empty
            For Each s As String In My.Settings.CatPercents
                Dim entry() As String = s.Split(vbTab)
                ' Example: "GB\t…\t…\tTrue" and "NES\t…\t…\tFalse" yield " And Items.category_abbr
                ' in ('GB')". If no entry is selected, the result is empty, which means no filter.
                If entry.Length < 4 OrElse CBool(entry(3)) Then
                    'this category should be updated
                    If SQL = String.Empty Then
                        ' Single quotes are doubled so an abbreviation that contains a quote stays
                        ' inside the SQL string literal.
                        SQL += " And Items.category_abbr in ('" & entry(0).Replace("'", "''") & "'"
                    Else
                        SQL += ", '" & entry(0).Replace("'", "''") & "'"
                    End If
                End If
            Next
            If SQL <> String.Empty Then SQL += ")"
            Return SQL
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' TradeIn and Used are percentages of the current price, rounded to cents. Example: 20.00 with
    ''' TradeIn 110 becomes (20.00/100)*110 = 22.00, and 20.00 with Used 90 becomes 18.00. It
    ''' applies to every Items row; the return is the affected row count, or -1 on error.
    ''' </summary>
    Public Function AdjustPricing(ByVal TradeIn As Integer, ByVal Used As Integer) As Integer

        'adjusts all items in the BRE database by some percent

        Dim strSQL As String

        Try
            strSQL = "Update Items Set "
            strSQL += ("Credit_Buy_Price_Complete = Round((Credit_Buy_Price_Complete/100) *" & TradeIn) & ", 2) , " _
                & ("Credit_Buy_Price_Incomplete = Round((Credit_Buy_Price_Incomplete/100) *" & TradeIn) & ", 2) , " _
                & ("Cash_Buy_Price_Complete = Round((Cash_Buy_Price_Complete/100) *" & TradeIn) & ", 2) , " _
                & ("Cash_Buy_Price_Incomplete = Round((Cash_Buy_Price_Incomplete/100) *" & TradeIn) & ", 2) , " _
                & ("Used_Price_Complete = Round((Used_Price_Complete/100) *" & Used) & ", 2) , " _
                & ("Used_Price_Incomplete = Round((Used_Price_Incomplete/100) *" & Used) & ", 2)"

            Return ExecuteNonQuery(strSQL, ConnBRE)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Same percentage arithmetic as AdjustPricing, limited to rows whose Category_Abbr equals
    ''' CatID, with quotes in CatID doubled.
    ''' </summary>
    Public Function AdjustPricingForCategory(ByVal TradeIn As Integer, ByVal Used As Integer, ByVal CatID As String) As Integer

        'adjusts all items in the BRE database by some percent for the input category id

        Dim strSQL As String

        Try
            strSQL = "Update Items Set "
            strSQL += ("Credit_Buy_Price_Complete = Round((Credit_Buy_Price_Complete/100) *" & TradeIn) & ", 2) , " _
                & ("Credit_Buy_Price_Incomplete = Round((Credit_Buy_Price_Incomplete/100) *" & TradeIn) & ", 2) , " _
                & ("Cash_Buy_Price_Complete = Round((Cash_Buy_Price_Complete/100) *" & TradeIn) & ", 2) , " _
                & ("Cash_Buy_Price_Incomplete = Round((Cash_Buy_Price_Incomplete/100) *" & TradeIn) & ", 2) , " _
                & ("Used_Price_Complete = Round((Used_Price_Complete/100) *" & Used) & ", 2) , " _
                & ("Used_Price_Incomplete = Round((Used_Price_Incomplete/100) *" & Used) & ", 2) where Category_Abbr = '" & CatID.Replace("'", "''") & "'"

            Return ExecuteNonQuery(strSQL, ConnBRE)
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' SQL Server's round with a nonzero third argument truncates, so the price is cut to whole
    ''' units and Cents hundredths are added. Example: 12.49 with Cents 95 becomes 12.95. Only the
    ''' two used prices change.
    ''' </summary>
    Public Function AdjustCents(ByVal Cents As Integer) As Integer

        'Each item is rounded and some cents are added to each value
        Dim ct1, ct2 As Integer
        Try
            ct1 = ExecuteNonQuery("Update Items Set Used_Price_Complete = round(Used_Price_Complete, 0, 1) + " & Cents.ToString & " * .01", ConnBRE)
            ct2 = ExecuteNonQuery("Update Items Set Used_Price_Incomplete = round(Used_Price_Incomplete, 0, 1) + " & Cents.ToString & " * .01", ConnBRE)
            ' Each update touches every row, so the sum counts each item twice; 100 items return
            ' 200.
            Return ct1 + ct2
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Lists unlocked inventory items where any of the six prices differ from the BRE values. Items
    ''' are matched on UPC only, and UPCs containing "usgm" are left out. Each item gets two
    ''' tab-separated lines: old prices from Inventory (columns 0–5), then new prices from Items
    ''' (6–11).
    ''' </summary>
    Public Sub PriceChangeReport()

        Dim ds As DataSet
        Dim filename As String
        Dim SW As StreamWriter
        Dim strSQL As String = "Select Inv.Used_Price, Inv.Used_Price_2, Inv.Tradein_Price, Inv.Tradein_Price_2, Inv.Tradein_Price_Cash, " _
            & "Inv.Tradein_Price_Cash_2, Items.Used_Price_Complete, Items.Used_Price_Incomplete, Items.Credit_Buy_Price_Complete, " _
            & "Items.Credit_Buy_Price_Incomplete, Items.Cash_Buy_Price_Complete, Items.Cash_Buy_Price_Incomplete, Inv.Itemnum, Inv.ItemName " _
            & "From Items Inner Join ESC_V20..Inventory Inv On Items.UPC = Inv.ItemNum Where Items.UPC Not Like '%usgm%' And inv.LockPrices <> 1 And " _
            & "(Inv.Used_Price <> Items.Used_Price_Complete Or Inv.Used_Price_2 <> Items.Used_Price_Incomplete Or Inv.Tradein_Price <> Items.Credit_Buy_Price_Complete Or " _
            & "Inv.Tradein_Price_2 <> Items.Credit_Buy_Price_Incomplete Or Inv.Tradein_Price_Cash <> Items.Cash_Buy_Price_Complete Or " _
            & "Inv.Tradein_Price_Cash_2 <> Items.Cash_Buy_Price_Incomplete)"
        Dim myRow As DataRow

        ' When there are no differences, a message is shown and no file is written.
        ds = GetDataset(strSQL, "Changes", ConnBRE)
        If ds.Tables(0).Rows.Count = 0 Then
            MsgBox(My.Resources.DBMResources.rsBRENoPriceChanges, , "FenvoTia")
            Exit Sub
        End If
        ' Slashes and colons from the date and time strings are replaced with dashes so the name
        ' is a valid Windows file name under FilePath.
        filename = FilePath & "\" & Date.Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"
        SW = New StreamWriter(filename, False)
        SW.WriteLine("Price Change Report for " & Now.ToString)
        SW.WriteLine("Old prices are listed in the first row, new in the second")
        SW.WriteLine("")
        SW.WriteLine("Price" & vbTab & "Price2" & vbTab & "Trade1" & vbTab & "Trade2" & vbTab & "Cash1" & vbTab & "Cash2" & vbTab & "Item Number" & vbTab & "Item Name")
        SW.WriteLine("")
        For Each myRow In ds.Tables(0).Rows
            SW.WriteLine(Format(myRow.Item(0), "C") & vbTab & Format(myRow.Item(1), "C") & vbTab & Format(myRow.Item(2), "C") & vbTab & Format(myRow.Item(3), "C") & vbTab & Format(myRow.Item(4), "C") & vbTab & Format(myRow.Item(5), "C") & vbTab & myRow.Item(12).ToString & vbTab & myRow.Item(13).ToString)
            SW.WriteLine(Format(myRow.Item(6), "C") & vbTab & Format(myRow.Item(7), "C") & vbTab & Format(myRow.Item(8), "C") & vbTab & Format(myRow.Item(9), "C") & vbTab & Format(myRow.Item(10), "C") & vbTab & Format(myRow.Item(11), "C"))
            SW.WriteLine("")
        Next
        SW.Close()
        MsgBox(My.Resources.DBMResources.rsBREReportSavedAs & filename, , "FenvoTia")
        ' Opens the report with whatever program the shell associates with .txt files.
        System.Diagnostics.Process.Start(filename)

    End Sub

    ''' <summary>
    ''' Uses a freshly generated key and IV. The IV's 24 base64 characters are split around the
    ''' 44-character key: IV characters 0–11, then the key, then IV characters 12–23, then the
    ''' ciphertext. AESDecrypt depends on exactly these offsets.
    ''' </summary>
    Private Shared Function AESEncrypt(ByVal PlainText As String) As String

        Dim KeyS As String
        Dim IVS As String
        Dim CipherString As String

        Dim Code() = System.Text.Encoding.Unicode.GetBytes(PlainText)
        Dim AES As New RijndaelManaged
        KeyS = Convert.ToBase64String(AES.Key)
        IVS = Convert.ToBase64String(AES.IV)
        Dim Encryptor As ICryptoTransform = AES.CreateEncryptor
        Dim MS As New MemoryStream
        Dim CS As New CryptoStream(MS, Encryptor, CryptoStreamMode.Write)
        CS.Write(Code, 0, Code.Length)
        CS.FlushFinalBlock()
        Dim Res() As Byte = MS.ToArray
        MS.Close()
        CS.Close()

        CipherString = Convert.ToBase64String(Res)
        Return IVS.Substring(0, 12) & KeyS & IVS.Substring(12, 12) & CipherString


    End Function

    ''' <summary>
    ''' Reverses the AESEncrypt layout. The IV is rebuilt from characters 0–11 and 56–67, the key
    ''' comes from characters 12–55 (44 characters, so 32 bytes), and the ciphertext starts at 68.
    ''' The bytes are decoded as UTF-16, matching the encoding used in AESEncrypt.
    ''' </summary>
    Private Shared Function AESDecrypt(CipherText As String) As String

        Dim Key() As Byte
        Dim IV() As Byte
        Dim cipherarray() As Byte
        Dim PlainText As String

        Try
            IV = Convert.FromBase64String(CipherText.Substring(0, 12) & CipherText.Substring(56, 12))
            Key = Convert.FromBase64String(CipherText.Substring(12, 44))
            cipherarray = Convert.FromBase64String(CipherText.Substring(68))

            Dim AES As New RijndaelManaged
            ' ISO10126 removal reads only the final byte as the pad length, so it also strips the
            ' default PKCS7 padding that AESEncrypt writes.
            AES.Padding = PaddingMode.ISO10126
            Dim Decryptor As ICryptoTransform = AES.CreateDecryptor(Key, IV)
            Dim MS As New MemoryStream
            Dim CS As New CryptoStream(MS, Decryptor, CryptoStreamMode.Write)
            CS.Write(cipherarray, 0, cipherarray.Length)
            CS.FlushFinalBlock()
            Dim Res() As Byte = MS.ToArray
            MS.Close()
            CS.Close()

            PlainText = Encoding.Unicode.GetString(Res, 0, Res.Length)
            Return PlainText
        Catch
            ' Any failure, including text shorter than 68 characters or invalid base64, returns
            ' "Error" instead of throwing.
            Return "Error"
        End Try


    End Function


End Class
