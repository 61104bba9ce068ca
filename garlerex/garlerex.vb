Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.ServiceModel
Imports garlerex.ticketWS
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.Mail
Imports CsvHelper
Imports CsvHelper.Configuration
Imports Microsoft.SqlServer.Management.Smo
Imports DBClasses

''' <summary>
''' Exposed to COM through ComClass, which builds the COM class interface from this class's public
''' members. COM clients therefore see the FTP, e-mail, report, database and hashing members below,
''' but not the Private helpers or the members marked ComVisible(False).
''' </summary>
<ComClass("9e5f58bd-352c-996d-b55d-cd9563f71b5e", "80b9177a-279c-9953-9c76-1727eeaf54fe", "6f2bc440-8c0e-9a94-bfe1-31ef646be713")>
Public Class garlerex
    ''' <summary>
    ''' These three constants repeat the GUIDs in the ComClass attribute and must stay identical to
    ''' them. Changing either copy alters the identity that already registered COM clients bind to.
    ''' </summary>
    Public Const ClassId As String = "9e5f58bd-352c-996d-b55d-cd9563f71b5e"
    Public Const InterfaceId As String = "80b9177a-279c-9953-9c76-1727eeaf54fe"
    Public Const EventsId As String = "6f2bc440-8c0e-9a94-bfe1-31ef646be713"

    ''' <summary>
    ''' Shared instance state: each CreateSaltedHash call overwrites mSalt and mHash, and the Salt
    ''' and Hash properties read them back.
    ''' </summary>
    Private mSalt As String
    Private mHash As String
    ''' <summary>
    ''' CreateRandomString doubles this, so 8 gives 16 random bytes. Base64 turns 16 bytes into 24
    ''' characters, which is why mSaltLengthChars is 24 and why Verify can cut the salt off at a
    ''' fixed position.
    ''' </summary>
    Private Const mSaltLengthBytes As Integer = 8
    Private Const mSaltLengthChars As Integer = 24

    Public Sub New()
    End Sub

    'uploads a file to the ftp site.  Returns true when done
    Public Function FTPUpload(Username As String, Password As String, SourceFileName As String, DestFileName As String) As Boolean
        Dim Req As FtpWebRequest = WebRequest.Create(DestFileName)
        Req.Credentials = New NetworkCredential(Username, Password)
        Req.Method = WebRequestMethods.Ftp.UploadFile
        ' The whole source file is read into memory and written to the request stream in one call,
        ' so memory use grows with file size.
        Dim bFile() As Byte = System.IO.File.ReadAllBytes(SourceFileName)
        Dim S As Stream = Req.GetRequestStream()
        S.Write(bFile, 0, bFile.Length)
        S.Close()
        S.Dispose()
        ' True is reached only when no step threw; any FTP or file error propagates to the caller
        ' instead of becoming False.
        Return True
    End Function

    'loads an inventory file into the spreadsheetimport database table.  Returns false for errors
    Public Function ImportInventorySpreadsheet(ServerName As String, DatabaseName As String) As Boolean
        ' The outer Try turns any failure into a message box and a False result. That includes a
        ' missing CSV column, a connection error or a failed Update.
        Try
            'let the user navigate to the file to open
            Dim fd As OpenFileDialog = New OpenFileDialog()
            fd.CheckFileExists = True
            fd.ShowHelp = True
            fd.Filter = "CSV Files (*.CSV)|*.csv"
            ' The dialog result is ignored; cancelling leaves FileName empty, and the check below
            ' treats that as a cancelled import.
            fd.ShowDialog()
            If (fd.FileName = "") Or IsNothing(fd.FileName) Then
                MsgBox("Spreadsheet Import Cancelled")
                Return False
            Else
                ' The file is opened through the dialog's OpenFile stream rather than by path, so
                ' the CheckFileExists setting has already been applied.
                Dim strEntireFileImport As New IO.StreamReader(fd.OpenFile())
                Dim Config As CsvHelper.Configuration.Configuration = New CsvHelper.Configuration.Configuration
                Config.Delimiter = ","
                Config.HasHeaderRecord = True
                ' Rows whose every field is an empty string are skipped, so trailing blank lines
                ' in a spreadsheet export do not become empty rows.
                Config.ShouldSkipRecord = Function(Fields) Fields.All(Function(f) f = "")
                ' Uses Windows integrated security, so the import runs as the signed-in user and
                ' that user needs rights to truncate and insert.
                Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=true;Server=" & ServerName & ";Database=" & DatabaseName)
                ' The staging table is emptied before the file is parsed. If a later step fails,
                ' the table is left empty rather than holding the previous import.
                DBUtility.ExecuteNonQuery("truncate table spreadsheetimport", Conn)
                ' The condition 0 = 1 matches no rows, so this loads only the SpreadsheetImport
                ' column layout to add new rows into.
                Dim Table As New DataClassSQL("Select * from SpreadsheetImport where 0 = 1", "SpreadsheetImport", Conn, True)
                Dim Reader As New CsvReader(strEntireFileImport, Config)
                ' CsvHelper needs one Read before ReadHeader; afterwards, fields can be fetched by
                ' header name such as ItemID.
                Reader.Read() : Reader.ReadHeader()
                Dim NewLine As DataRow
                ' Each data row copies only three named columns. A header missing any of them
                ' throws and is handled by the outer Catch.
                While Reader.Read
                    NewLine = Table.Table.NewRow
                    NewLine("ItemID") = Reader("ItemID")
                    NewLine("NewQuantityActual") = Reader("NewQuantityActual")
                    NewLine("UsedQuantityActual") = Reader("UsedQuantityActual")
                    ' A row that the DataTable rejects, for example by violating one of its
                    ' constraints, is reported by ItemID and skipped. The import then continues
                    ' with the next row.
                    Try
                        Table.Table.Rows.Add(NewLine)
                    Catch ex As Exception
                        MsgBox("Spreadsheet error:  Item #" & Reader.Item("ItemID"), MsgBoxStyle.OkOnly, "Error on Row")
                    End Try
                End While
                ' Rows are only handed to Table.Update after the whole file has been read, so a
                ' row rejected earlier does not stop the rest.
                Table.Update()
                Reader.Dispose()
                strEntireFileImport.Close()
                Return True
            End If
        Catch ex As Exception

            ' The message box needs an interactive session; this function is meant to be called
            ' from a UI thread.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            Return False
        End Try
    End Function

    'downloads a file from the ftp site.  Throws an exception for errors
    Public Function FTPDownload(Username As String, Password As String, LocalFile As String, RemoteFile As String) As Boolean
        ' SR is declared outside the Try so the Catch can close the response stream if the failure
        ' came after it was opened.
        Dim SR As Stream = Nothing


        Try
            ' FileMode.Create overwrites an existing local file. Because the file is opened before
            ' the request, a failed download leaves it empty or partial.
            Dim fsSDCard As New FileStream(LocalFile, FileMode.Create)


            Dim FTPReq As FtpWebRequest = WebRequest.Create(New Uri(RemoteFile))
            FTPReq.Method = WebRequestMethods.Ftp.DownloadFile
            ' Binary mode keeps the bytes unchanged; ASCII mode could rewrite line endings in the
            ' downloaded file.
            FTPReq.UseBinary = True
            FTPReq.Credentials = New NetworkCredential(Username, Password)
            Dim FTPResponse As FtpWebResponse = FTPReq.GetResponse
            SR = FTPResponse.GetResponseStream
            Dim iTotalLen As Long = FTPResponse.ContentLength
            Dim Buffer As Integer = 2048
            Dim ByteBuffer(Buffer - 1) As Byte
            ' The response is copied in 2048-byte chunks. Read returns 0 only at end of stream,
            ' and each Write uses BytesRead so a short final chunk is not padded.
            Dim BytesRead As Integer = SR.Read(ByteBuffer, 0, Buffer)

            ' Loop through the buffer until the buffer is empty 
            Do While (BytesRead > 0)
                fsSDCard.Write(ByteBuffer, 0, BytesRead)
                ' Example: a 5000-byte file arrives as reads of 2048, 2048 and 904 bytes, followed
                ' by a read of 0 that ends the loop.
                BytesRead = SR.Read(ByteBuffer, 0, Buffer)
            Loop

            SR.Close()
            fsSDCard.Close()
            FTPResponse.Close()
        Catch ex As Exception
            If SR IsNot Nothing Then
                SR.Close()
                SR.Dispose()
            End If
            ' Callers receive a plain Exception carrying only the original message; the original
            ' exception type and stack trace are not passed on.
            Throw New Exception(ex.Message.ToString)
        End Try
        Return True
    End Function

    'returns a string containing the path to the current user's My Documents directory
    Public Function GetDocumentsDirectory() As String
        ' SpecialFolder.Personal maps to the current user's Documents folder on Windows.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    End Function

    ' Submits the trade-in items of an invoice to the LeadsOnline system.
    Private Function SendLeadsOnline(InvoiceNumber As String, StoreNumber As Integer, UserName As String, Password As String, ServerName As String, DatabaseName As String) As Boolean
        ' Transport security mode means the endpoint address must be https; an http address is
        ' rejected when the client is created or called.
        Dim bind As New BasicHttpBinding(BasicHttpSecurityMode.Transport)
        bind.Name = "ticketWSSoap"
        ' The service address comes from application settings, not from the parameters, so each
        ' installation can point to its own endpoint.
        Dim ep As New EndpointAddress(My.Settings.LeadsOnlineAddress)
        Dim WS As New ticketWS.ticketWSSoapClient(bind, ep)
        Try
            Dim Login As New ticketWS.LoginInfo
            Dim tickets As New ticketWS.Ticket
            Login.password = Password
            Login.storeId = StoreNumber
            Login.userName = UserName
            Dim CustomerSection As New Customer
            Dim ItemSection As New Item
            Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=true;Server=" & ServerName & ";Database=" & DatabaseName)
            ' One row comes back per trade-in line of the invoice, joined to its inventory item
            ' and to the invoice totals. Customer, date and cashier values are then read from the
            ' first row.
            Dim DSItems As DataSet = GetDatasetWithParameters("Select * from invoice_itemized join inventory on inventory.itemnum = invoice_itemized.itemnum join invoice_totals on invoice_itemized.invoice_number = invoice_totals.invoice_number where trade_in = 1 and invoice_itemized.invoice_number = @InvoiceNumber", "Inventory", Conn, New SqlParameter("@InvoiceNumber", InvoiceNumber))
            ' An invoice with no trade-in lines returns False without contacting the service and
            ' without being queued for retry.
            If DSItems.Tables(0).Rows.Count = 0 Then
                Return False
            End If
            ' The customer is looked up from the first item row's CustNum. If no customer row
            ' exists, Rows(0) throws, and the invoice is queued as failed.
            Dim CustomerDS As DataSet = GetDatasetWithParameters("select * from customer left join customer_expanded on customer.custnum = customer_expanded.custnum where customer.custnum = @CustNum", "Customer", Conn, New SqlParameter("@CustNum", DSItems.Tables(0).Rows(0)("CustNum")))
            CustomerSection.address1 = If(CustomerDS.Tables(0).Rows(0).IsNull("Address_1"), "", CustomerDS.Tables(0).Rows(0)("Address_1"))
            CustomerSection.address2 = If(CustomerDS.Tables(0).Rows(0).IsNull("Address_2"), "", CustomerDS.Tables(0).Rows(0)("Address_2"))
            CustomerSection.city = If(CustomerDS.Tables(0).Rows(0).IsNull("City"), "", CustomerDS.Tables(0).Rows(0)("City"))
            CustomerSection.fname = If(CustomerDS.Tables(0).Rows(0).IsNull("First_Name"), "", CustomerDS.Tables(0).Rows(0)("First_Name"))
            CustomerSection.lname = If(CustomerDS.Tables(0).Rows(0).IsNull("Last_Name"), "", CustomerDS.Tables(0).Rows(0)("Last_Name"))
            ' When the customer has no stored ID number, the customer number is sent instead, so
            ' idNumber is never left empty.
            CustomerSection.idNumber = If(CustomerDS.Tables(0).Rows(0).IsNull("IDNumber"), DSItems.Tables(0).Rows(0)("CustNum"), CustomerDS.Tables(0).Rows(0)("IDNumber"))
            CustomerSection.idType = If(CustomerDS.Tables(0).Rows(0).IsNull("IDType"), "", CustomerDS.Tables(0).Rows(0)("IDType"))
            CustomerSection.race = If(CustomerDS.Tables(0).Rows(0).IsNull("Race"), "", CustomerDS.Tables(0).Rows(0)("Race"))
            ' Date of birth, hair and eye colour, height, weight and sex are assigned only when
            ' present. When absent, the web service object keeps its own defaults for them.
            If (CustomerDS.Tables(0).Rows(0).IsNull("Birthdate") = False) Then
                CustomerSection.dob = CDate(CustomerDS.Tables(0).Rows(0)("Birthdate"))
            End If
            If (CustomerDS.Tables(0).Rows(0).IsNull("Haircolor") = False) Then
                CustomerSection.hairColor = CustomerDS.Tables(0).Rows(0)("Haircolor")
            End If
            If (CustomerDS.Tables(0).Rows(0).IsNull("EyeColor") = False) Then
                CustomerSection.eyeColor = CustomerDS.Tables(0).Rows(0)("EyeColor")
            End If
            If (CustomerDS.Tables(0).Rows(0).IsNull("Height") = False) Then
                CustomerSection.height = CustomerDS.Tables(0).Rows(0)("Height")
            End If
            If CustomerDS.Tables(0).Rows(0).IsNull("Weight") = True Then
            Else
                CustomerSection.weight = CustomerDS.Tables(0).Rows(0)("Weight")
            End If
            If CustomerDS.Tables(0).Rows(0).IsNull("Gender") = True Then
            Else
                CustomerSection.sex = CustomerDS.Tables(0).Rows(0)("Gender")
            End If
            CustomerSection.phone = If(CustomerDS.Tables(0).Rows(0).IsNull("Phone_1"), "", CustomerDS.Tables(0).Rows(0)("Phone_1"))
            CustomerSection.postalCode = If(CustomerDS.Tables(0).Rows(0).IsNull("Zip_Code"), "", CustomerDS.Tables(0).Rows(0)("Zip_Code"))
            CustomerSection.state = If(CustomerDS.Tables(0).Rows(0).IsNull("State"), "", CustomerDS.Tables(0).Rows(0)("State"))
            tickets.customer = CustomerSection
            Dim key As New TicketKey
            ' The ticket date and number come from the joined invoice_totals columns in the first
            ' item row. An empty string is used if either is null.
            key.ticketDateTime = If(DSItems.Tables(0).Rows(0).IsNull("DateTime"), "", DSItems.Tables(0).Rows(0)("DateTime"))
            key.ticketnumber = If(DSItems.Tables(0).Rows(0).IsNull("Invoice_Number"), "", DSItems.Tables(0).Rows(0)("Invoice_number"))
            key.ticketType = ticketWS.TicketType.Buy
            tickets.key = key
            Dim NumItems As Integer = 0
            ' The items array is sized to exactly the number of trade-in rows, and NumItems fills
            ' it from index 0 upward.
            ReDim tickets.items(DSItems.Tables(0).Rows.Count - 1)
            For Each dr As DataRow In DSItems.Tables(0).Rows
                ItemSection = New Item
                ItemSection.amount = If(dr.IsNull("PricePer"), 0, CDbl(dr("PricePer")))
                ItemSection.description = If(dr.IsNull("DiffItemName"), "", dr("DiffItemName"))
                ItemSection.employee = If(dr.IsNull("Cashier_ID"), "", dr("Cashier_ID"))
                ItemSection.itemType = ticketWS.ItemType.Other
                ' Unlike the other item fields, Cat_ID has no null check, so a null category
                ' raises an error and sends the invoice to the retry queue.
                ItemSection.make = dr("Cat_ID")
                ' Serial numbers are matched by invoice and line number; only the first matching
                ' serial row is sent for each item.
                Dim SerialsDS As DataSet = GetDatasetWithParameters("Select * from invoice_serial_sales where invoice_number = @InvoiceNumber and linenum = @LineNum", "invoice_serial_sales", Conn, New SqlParameter("@InvoiceNumber", InvoiceNumber), New SqlParameter("@LineNum", dr("LineNum")))
                If (SerialsDS.Tables(0).Rows.Count > 0) Then
                    ItemSection.serialNumber = SerialsDS.Tables(0).Rows(0)("SerialNum")
                End If
                tickets.items(NumItems) = ItemSection
                NumItems += 1
            Next
            ' Any exception up to and including this call falls through to the Catch, which
            ' records the invoice for a later retry.
            WS.SubmitTransaction(Login, tickets)
            Return True
        Catch ex As Exception
            ' The retry record is written on its own connection. A message box appears only when
            ' both the submission and the queue insert fail.
            If (MarkTransactionFailed(InvoiceNumber, StoreNumber, UserName, Password, ServerName, DatabaseName) = False) Then
                MsgBox("Transaction #" & InvoiceNumber & " was not submitted to Leads Online successfully, and could not be marked for retrying later.")
            End If
            Return False
        End Try
    End Function

    'fills a dataset from a query whose values are passed as parameters
    Private Function GetDatasetWithParameters(SQL As String, TableName As String, Conn As SqlConnection, ParamArray Parameters() As SqlParameter) As DataSet
        ' Values travel as SqlParameters, so invoice and customer numbers are never spliced into
        ' the SQL text.
        Dim Cmd As New SqlCommand(SQL, Conn)
        Cmd.Parameters.AddRange(Parameters)
        Dim DS As New DataSet
        Dim Adapter As New SqlDataAdapter(Cmd)
        ' SqlDataAdapter.Fill opens the connection if it is closed and closes it again afterward,
        ' so callers can pass an unopened SqlConnection.
        Adapter.Fill(DS, TableName)
        Return DS
    End Function

    Private Function CSVFileToDB(CSVFileName As String, DestinationTable As String, Database As String, Servername As String) As Boolean
        Dim Config As CsvHelper.Configuration.Configuration = New CsvHelper.Configuration.Configuration
        Config.Delimiter = ","
        Config.HasHeaderRecord = True
        Config.ShouldSkipRecord = Function(Fields) Fields.All(Function(f) f = "")
        Dim strEntireFileImport As New IO.StreamReader(CSVFileName)
        Dim Reader As New CsvReader(strEntireFileImport, Config)
        Return False
    End Function

    Private Function MarkTransactionFailed(InvoiceNumber As String, StoreNumber As Integer, UserName As String, Password As String, ServerName As String, DatabaseName As String) As Boolean
        Try
            ' The INSERT has no column list, so it works only while LeadsOnlineQueue has exactly
            ' one column that needs a value.
            Dim Commandstr As String = "insert into LeadsOnlineQueue values(@InvoiceNumber)"
            Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=true;Server=" & ServerName & ";Database=" & DatabaseName)
            Dim Cmd As New SqlCommand(Commandstr, Conn)
            Cmd.Parameters.AddWithValue("@InvoiceNumber", InvoiceNumber)
            ' The connection is opened only for this single insert. Any failure, including a
            ' duplicate key, returns False instead of throwing.
            Conn.Open()
            Cmd.ExecuteNonQuery()
            Conn.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Starts a background thread that reports the sale to the Leads Online system.
    Public Function LeadsOnlineReportSale(InvoiceNumber As String, StoreNumber As Integer, UserName As String, Password As String, ServerName As String, DatabaseName As String) As Boolean
        ' SendLeadsOnline runs on a new thread and its Boolean result is discarded. Failures show
        ' up only through the retry queue or its message box.
        Dim stInv As New Threading.Thread(New Threading.ThreadStart(Sub() SendLeadsOnline(InvoiceNumber, StoreNumber, UserName, Password, ServerName, DatabaseName)))
        stInv.Start()
        ' True means only that the thread was started, not that the sale was reported.
        Return True
    End Function

    'Gets a detailed FTP directory listing from the target FTP site.  Returns a carriage-return line feed delim list or an error.
    Public Function FTPGetDetailedList(Address As String, Username As String, Password As String) As String
        Dim ftpReq As FtpWebRequest = WebRequest.Create(Address)
        ftpReq.Credentials = New NetworkCredential(Username, Password)
        ftpReq.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim output As String = ""
        ' Closing the StreamReader also closes the response stream it wraps.
        Dim sr As StreamReader = New StreamReader(ftpReq.GetResponse().GetResponseStream())
        Dim Response As String = sr.ReadLine
        While Not Response Is Nothing
            ' Each line, including the last, is followed by vbCrLf, so an empty directory returns
            ' an empty string and n entries return n CRLF-terminated lines.
            output += Response & vbCrLf
            Response = sr.ReadLine
        End While
        sr.Close()
        sr = Nothing
        ftpReq = Nothing
        Return output
    End Function

    'Gets a simple FTP directory listing from the target FTP site.  Returns a carriage-return line feed delim list or an error.
    Public Function FTPGetList(Address As String, Username As String, Password As String) As String
        ' ListDirectory returns only entry names, whereas FTPGetDetailedList uses
        ' ListDirectoryDetails, which returns the server's full listing lines.
        Dim ftpReq As FtpWebRequest = WebRequest.Create(Address)
        ftpReq.Credentials = New NetworkCredential(Username, Password)
        ftpReq.Method = WebRequestMethods.Ftp.ListDirectory
        Dim output As String = ""
        Dim sr As StreamReader = New StreamReader(ftpReq.GetResponse().GetResponseStream())
        Dim Response As String = sr.ReadLine
        While Not Response Is Nothing
            output += Response & vbCrLf
            Response = sr.ReadLine
        End While
        sr.Close()
        sr = Nothing
        ftpReq = Nothing
        Return output
    End Function

    'Deletes a file from an ftp server
    Public Function FTPDeleteFile(Address As String, Username As String, Password As String) As String
        ' Address names the remote file itself; FTP errors such as a missing file throw from
        ' GetResponse.
        Dim ftpReq As FtpWebRequest = WebRequest.Create(Address)
        ftpReq.Credentials = New NetworkCredential(Username, Password)
        ftpReq.Method = WebRequestMethods.Ftp.DeleteFile
        Dim output As String = ""
        ' The delete reply is read the same way as a listing, and whatever lines the response
        ' stream carries are returned.
        Dim sr As StreamReader = New StreamReader(ftpReq.GetResponse().GetResponseStream())
        Dim Response As String = sr.ReadLine
        While Not Response Is Nothing
            output += Response & vbCrLf
            Response = sr.ReadLine
        End While
        sr.Close()
        sr = Nothing
        ftpReq = Nothing
        Return output
    End Function

    ''' <summary>
    ''' Running total of minutes per cashier; HoursWagesReport keeps one entry per cashier ID,
    ''' matched case-insensitively.
    ''' </summary>
    Private Class MinutesTotals
        Public CashierID As String
        Public Minutes As Integer
    End Class

    ''' <summary>
    ''' One printed line of the shift list. partialShift marks a shift clipped to the report period,
    ''' whose Minutes are computed rather than read from the schedule.
    ''' </summary>
    Private Class Shifts
        Public CashierID As String
        Public Minutes As Integer
        Public StartDT As DateTime
        Public EndDT As DateTime
        Public partialShift As Boolean
    End Class

    ''' <summary>
    ''' Employee name lookup used to label totals and shift lists by cashier ID.
    ''' </summary>
    Private Class CashierInfo
        Public CashierID As String
        Public FirstName As String
        Public LastName As String
    End Class

    ''' <summary>
    ''' Builds a fixed-width text report. Employee names are loaded first, then shifts lying wholly
    ''' inside the period, then shifts crossing either boundary, which are clipped. Per-cashier
    ''' totals are followed by each cashier's shift list.
    ''' </summary>
    Public Function HoursWagesReport(StartDate As Date, EndDate As Date, mServername As String, mdatabasename As String) As String
        Dim Answer As String = ""
        Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=true;Server=" & mServername & ";Database=" & mdatabasename)
        Dim MinuteTotals As New List(Of MinutesTotals)
        Dim Shifts As New List(Of Shifts)
        Dim Cashiers As New List(Of CashierInfo)
        ' Answer accumulates the whole report; the function returns it and neither prints nor
        ' saves it.
        Answer = "Hours and Wages Report For: " & StartDate.ToString("MM/dd/yy HH:mm:ss") & " through " & EndDate.ToString("MM/dd/yy HH:mm:ss") & vbCrLf & vbCrLf
        ' All employees are loaded up front. Every cashier ID found in the schedule must appear
        ' here, or the later First lookups throw.
        Dim DS As DataSet = DBClasses.DBUtility.GetDataset("select * from employee", "Employee", Conn)
        For Each dr As DataRow In DS.Tables(0).Rows
            Dim ci As New CashierInfo
            ' Cashier_ID has no null check, unlike the name fields.
            ci.CashierID = dr("Cashier_ID")
            If dr.IsNull("FirstName") Then
                ci.FirstName = ""
            Else
                ci.FirstName = dr("FirstName")
            End If
            If dr.IsNull("LastName") Then
                ci.LastName = ""
            Else
                ci.LastName = dr("LastName")
            End If
            Cashiers.Add(ci)
        Next
        ' Only type 'C' rows that start and end inside the period are selected. The yyyyMMdd
        ' HH:mm:ss text form is read by SQL Server the same way regardless of language settings.
        DS = DBClasses.DBUtility.GetDataset("select * from schedule where type = 'C' and startdatetime >= '" & StartDate.ToString("yyyyMMdd HH:mm:ss") & "' and enddatetime <= '" & EndDate.ToString("yyyyMMdd HH:mm:ss") & "' and numminutes is not null order by cashier_id asc", "Schedule", Conn)
        For Each dr As DataRow In DS.Tables(0).Rows
            ' IDs are compared in upper case, so "ab1" and "AB1" add to the same total.
            If MinuteTotals.Exists(Function(x) (x.CashierID.ToUpper = dr("cashier_id").ToString.ToUpper)) Then
                MinuteTotals.First(Function(x) x.CashierID.ToUpper = dr("cashier_id").ToString.ToUpper).Minutes += CInt(dr("numminutes"))
            Else
                Dim MT As New MinutesTotals
                MT.CashierID = dr("cashier_id").ToString
                MT.Minutes = dr("numminutes")
                MinuteTotals.Add(MT)
            End If
            'add a shift
            Dim NewShift As New Shifts
            NewShift.CashierID = dr("cashier_Id").ToString
            NewShift.EndDT = CDate(dr("enddatetime"))
            ' Whole shifts use the stored numminutes value, not the difference between start and
            ' end times.
            NewShift.Minutes = CInt(dr("numminutes"))
            NewShift.StartDT = CDate(dr("startdatetime"))
            NewShift.partialShift = False
            Shifts.Add(NewShift)
        Next
        DS = Nothing
        'Shifts crossing the start or end of the period, count only the minutes inside it
        Dim Ds2 As DataSet = DBClasses.DBUtility.GetDataset("select * from schedule where type = 'C' and ((startdatetime < '" & StartDate.ToString("yyyyMMdd HH:mm:ss") & "' and enddatetime > '" & StartDate.ToString("yyyyMMdd HH:mm:ss") & "') or (startdatetime < '" & EndDate.ToString("yyyyMMdd HH:mm:ss") & "' and enddatetime > '" & EndDate.ToString("yyyyMMdd HH:mm:ss") & "')) and numminutes is not null order by cashier_id asc", "Schedule", Conn)
        ' The second query matches shifts that start before the period and end after its start, or
        ' start before its end and end after it. A shift spanning the whole period matches once
        ' and is clipped on both sides.
        For Each dr As DataRow In Ds2.Tables(0).Rows
            Dim ShiftStart As Date
            Dim ShiftEnd As Date
            ShiftStart = CDate(dr("startdatetime"))
            ' Clipping keeps only the part inside the period. Example: with a 10:00 start, a shift
            ' from 08:00 to 12:00 becomes 10:00 to 12:00.
            If ShiftStart < StartDate Then ShiftStart = StartDate
            ShiftEnd = CDate(dr("Enddatetime"))
            If ShiftEnd > EndDate Then ShiftEnd = EndDate
            ' DateDiff counts minute boundaries between the clipped times, so the 10:00–12:00
            ' example adds 120 minutes.
            Dim Minutes As Integer = Math.Abs(DateAndTime.DateDiff(DateInterval.Minute, ShiftStart, ShiftEnd))
            ' Clipped minutes go into the same case-insensitive total as whole shifts.
            If MinuteTotals.Exists(Function(x) x.CashierID.ToUpper = dr("cashier_id").ToString.ToUpper) Then
                MinuteTotals.First(Function(x) x.CashierID.ToUpper = dr("cashier_id").ToString.ToUpper).Minutes += Minutes
            Else
                Dim MT As New MinutesTotals
                MT.CashierID = dr("cashier_id").ToString
                MT.Minutes = Minutes
                MinuteTotals.Add(MT)
            End If
            'add a shift
            Dim NewShift As New Shifts
            NewShift.CashierID = dr("cashier_Id").ToString
            NewShift.EndDT = ShiftEnd
            NewShift.Minutes = Minutes
            NewShift.StartDT = ShiftStart
            NewShift.partialShift = True
            Shifts.Add(NewShift)
        Next
        Ds2 = Nothing
        Answer &= "Cashier ID  Cashier Name          Total Time          " & vbCrLf

        ' Totals are printed in cashier ID order, with the ID padded to 10 characters and the name
        ' to 20.
        For Each Total In (From x In MinuteTotals Order By x.CashierID)
            Answer &= Total.CashierID.ToString.PadRight(10) & "  "
            ' First throws if the cashier ID has no matching employee row loaded above.
            Dim FName As CashierInfo = Cashiers.First(Function(n) n.CashierID.ToUpper = Total.CashierID.ToUpper)
            Answer &= (FName.FirstName & " " & FName.LastName).PadRight(20) & "  "
            ' Example: 135 minutes prints as "2 hrs, 15 mins", since Truncate(2.25) is 2 and 135
            ' Mod 60 is 15, followed by "(2.25 hrs)" from rounding to two decimals.
            Answer &= (Math.Truncate(Total.Minutes / 60) & " hrs, " & (Total.Minutes Mod 60).ToString & " mins").PadRight(17) & "(" & Math.Round(Total.Minutes / 60, 2).ToString & " hrs)" & vbCrLf
        Next

        ' Sorting by cashier and then start time groups each cashier's shifts together, which the
        ' header logic below depends on.
        Shifts = Shifts.OrderBy(Function(x) x.CashierID).ThenBy(Function(x) x.StartDT).ToList
        Dim CurrentCashier As String = ""
        For Each sh In Shifts
            ' A new header is written whenever the cashier ID changes, ignoring case, so each
            ' cashier gets exactly one heading.
            If CurrentCashier.ToUpper <> sh.CashierID.ToUpper Then
                Answer &= vbCrLf & "Cashier " & sh.CashierID
                Dim FName As CashierInfo = Cashiers.First(Function(n) n.CashierID.ToUpper = sh.CashierID.ToUpper)
                ' The name is shown in parentheses only when both first and last name are present.
                If (FName.FirstName <> "" And FName.LastName <> "") Then
                    Answer &= " (" & FName.FirstName & " " & FName.LastName & ")"
                End If
                Answer &= " Shift List:" & vbCrLf
                CurrentCashier = sh.CashierID
            End If
            ' Clipped shifts end with an asterisk, which the footnote added after the loop
            ' explains.
            If (sh.partialShift = True) Then
                Answer &= sh.StartDT.ToString("MM/dd/yy HH:mm:ss") & " - " & sh.EndDT.ToString("MM/dd/yy HH:mm:ss") & "  " & (Math.Truncate(sh.Minutes / 60) & " hrs, " & (sh.Minutes Mod 60).ToString & " mins").PadRight(16) & "(" & Math.Round(sh.Minutes / 60, 2) & " hrs)*" & vbCrLf
            Else
                Answer &= sh.StartDT.ToString("MM/dd/yy HH:mm:ss") & " - " & sh.EndDT.ToString("MM/dd/yy HH:mm:ss") & "  " & (Math.Truncate(sh.Minutes / 60) & " hrs, " & (sh.Minutes Mod 60).ToString & " mins").PadRight(16) & "(" & Math.Round(sh.Minutes / 60, 2) & " hrs)" & vbCrLf
            End If
        Next
        ' The footnote is appended only if at least one clipped shift was listed.
        If (Shifts.Exists(Function(x) x.partialShift = True)) Then
            Answer &= vbCrLf & "(* indicates a shift that extends beyond the time period of the report.  Only time within the report is included on here.)"
        End If
        Return Answer
    End Function

    'Check if an SQL server database exists
    Public Function DBExists(ServerName As String, DatabaseName As String) As Integer
        'returns 1 if the db exists, 0 if it doesn't, and -1 if it can't tell
        Try
            ' SMO's Server object connects with Windows authentication by default, so these checks
            ' run as the current user.
            Dim S As New Server(ServerName)
            If (S.Databases.Contains(DatabaseName)) Then
                Return ExistsResult.Success
            Else
                Return ExistsResult.NotFound
            End If
        Catch ex As Exception
            Return ExistsResult.[Error]
        End Try
    End Function

    'Check if an SQL table exists
    Public Function TableExists(ServerName As String, DatabaseName As String, TableName As String) As Integer
        'returns 1 if the table exists, 0 if it doesn't, and -1 if it can't tell
        Try
            Dim S As New Server(ServerName)
            ' If the database does not exist, the Databases lookup yields Nothing and the member
            ' access throws. The result is therefore Error, not NotFound.
            If (S.Databases(DatabaseName).Tables.Contains(TableName)) Then
                Return ExistsResult.Success
            Else
                Return ExistsResult.NotFound
            End If
        Catch ex As Exception
            Return ExistsResult.[Error]
        End Try
    End Function

    'Check if a column exists in an SQL table
    Public Function ColumnExists(ServerName As String, DatabaseName As String, TableName As String, ColumnName As String) As Integer
        'returns 1 if the Column exists, 0 if it doesn't, and -1 if it can't tell
        Try
            Dim S As New Server(ServerName)
            ' Likewise, a missing database or table lands in the Catch, so NotFound here means
            ' only that the table exists without that column.
            If (S.Databases(DatabaseName).Tables(TableName).Columns.Contains(ColumnName)) Then
                Return ExistsResult.Success
            Else
                Return ExistsResult.NotFound
            End If
        Catch ex As Exception
            Return ExistsResult.[Error]
        End Try
    End Function

    'CALLED ASYNCHRONOUSLY to send an email with an inventory attached
    Public Function SendEmailInventory(mUsername As String, mPassword As String, mPort As Integer, mHost As String, mFrom As String, mTo As String, mSubject As String, mBody As String, mServername As String, mDatabasename As String) As Boolean
        ' InvProcess runs on a new thread, and this returns True at once. Export or e-mail
        ' failures are reported only by the message box inside SendEmailWithAttachment.
        Dim stInv As New Threading.Thread(New Threading.ThreadStart(Sub() InvProcess(mUsername, mPassword, mPort, mHost, mFrom, mTo, mSubject, mBody, mServername, mDatabasename)))
        stInv.Start()
        Return True
    End Function

    'called asynchronously to export the inventory and email it to the specified email address.  Note that To can be an ';' separated list of recipients.
    Private Sub InvProcess(mUsername As String, mPassword As String, mPort As Integer, mHost As String, mFrom As String, mTo As String, mSubject As String, mBody As String, mServername As String, mDatabasename As String)
        ' The column order in this SELECT is fixed because the export loop reads fields by
        ' position 0 through 12.
        Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=true;Server=" & mServername & ";Database=" & mDatabasename)
        Dim DS As DataSet = DBClasses.DBUtility.GetDataset("Select itemnum, itemname, in_stock, cost, price, used_in_stock, used_cost, used_price, used_price_2, tradein_price, tradein_price_2, tradein_price_cash, tradein_price_cash_2 from Inventory Order by ItemNum", "Inventory", Conn)
        ' CreateDirectory does nothing if the folder already exists, so repeated exports reuse it.
        Directory.CreateDirectory("C:/epos_export/")
        ' The file name is built from the local short date and time, with "/" and ":" replaced
        ' because they cannot appear in file names. Two exports in the same minute write to the
        ' same file, and the second overwrites the first.
        Dim CurrentInventoryFile As String = "C:/epos_export/" & DateTime.Now.ToShortDateString.Replace("/", "-") & "_" & Now.ToShortTimeString.Replace(":", "-") & ".txt"
        Dim tw As New System.IO.StreamWriter(CurrentInventoryFile, False)
        tw.WriteLine("Itemnum" & vbTab & "Itemname" & vbTab & "In Stock" & vbTab & "Cost" & vbTab & "Price" & vbTab & "Used In Stock" & vbTab & "Used Cost" & vbTab & "Used Price" & vbTab & "Used Price 2" & vbTab & "Tradein Price" & vbTab & "Tradein Price 2" & vbTab & "Tradein Price Cash" & vbTab & "Tradein Price Cash 2")
        For Each dr As DataRow In DS.Tables(0).Rows
            ' Columns 3, 4 and 6 to 12 are written in currency format; only columns 6 and 7 have
            ' nulls replaced by 0 before formatting.
            tw.WriteLine(dr(0).ToString & vbTab & dr(1).ToString & vbTab & dr(2).ToString & vbTab & Format(dr(3), "C") & vbTab & Format(dr(4), "C") & vbTab & dr(5).ToString & vbTab & Format(If(dr.IsNull(6), 0, dr(6)), "C") & vbTab & Format(If(dr.IsNull(7), 0, dr(7)), "C") & vbTab & Format(dr(8), "C") & vbTab & Format(dr(9), "C") & vbTab & Format(dr(10), "C") & vbTab & Format(dr(11), "C") & vbTab & Format(dr(12), "C"))
        Next
        tw.Close()
        ' The exported file stays on disk after sending. The mail's success or failure is not
        ' returned to the caller.
        SendEmailWithAttachment(mUsername, mPassword, mPort, mHost, mFrom, mTo, mSubject, mBody, CurrentInventoryFile)
    End Sub

    'Sends an email.  Input parameters are self-explanatory.
    Public Function SendEmail(mUsername As String, mPassword As String, mPort As Integer, mHost As String, mFrom As String, mTo As String, mSubject As String, mBody As String) As Boolean
        Try
            ' Port, host and credentials come entirely from the parameters; SSL is switched on for
            ' every send.
            Dim Mailserver As New SmtpClient()
            Dim Mail As New MailMessage
            Mailserver.Credentials = New NetworkCredential(mUsername, mPassword)
            Mailserver.Port = mPort
            Mailserver.Host = mHost
            Mail = New MailMessage
            Mail.From = New MailAddress(mFrom)
            ' Recipients are split on ";". A trailing ";" yields an empty address, which
            ' MailAddressCollection rejects, so the send fails with the message box.
            For Each to1 As String In mTo.Split(";")
                Mail.To.Add(to1)
            Next
            Mail.Subject = mSubject
            Mail.Body = mBody
            ' The message box in the Catch needs a desktop session, including when this runs on
            ' the export thread.
            Mailserver.EnableSsl = True
            Mailserver.Send(Mail)
        Catch ex As Exception
            MsgBox("Error sending email.  Check your connection, the email address, and your email settings.")
            Return False
        End Try
        Return True
    End Function

    'Sends an email with the specified attachments.  The inputs are self-explanatory.
    Public Function SendEmailWithAttachment(mUsername As String, mPassword As String, mPort As Integer, mHost As String, mFrom As String, mTo As String, mSubject As String, mBody As String, mFilename As String) As Boolean
        Try
            Dim Mailserver As New SmtpClient()
            Dim Mail As New MailMessage
            Mailserver.Credentials = New NetworkCredential(mUsername, mPassword)
            Mailserver.Port = mPort
            Mailserver.Host = mHost
            Mail = New MailMessage
            Mail.From = New MailAddress(mFrom)
            For Each to1 As String In mTo.Split(";")
                Mail.To.Add(to1)
            Next
            Mail.Subject = mSubject
            Mail.Body = mBody
            ' mFilename is also ";"-separated, so several files can be attached. A missing file
            ' throws here and ends in the error message box.
            For Each file As String In mFilename.Split(";")
                Mail.Attachments.Add(New Attachment(file))
            Next
            Mailserver.EnableSsl = True
            Mailserver.Send(Mail)
            ' Disposing the attachments releases the file handles so the exported file can be
            ' changed or deleted afterwards.
            Mail.Attachments.Dispose()
        Catch ex As Exception
            MsgBox("Error sending email.  Check your connection, the email address, and your email settings.")
            Return False
        End Try
        Return True
    End Function

    'Backs up a database in SQL
    Public Function Backup(ServerName As String, DatabaseName As String, Directory As String, Suspect As Boolean) As Boolean
        Try
            Dim S As New Server(ServerName)
            Dim DB As Database = S.Databases(DatabaseName)
            ' Shrink leaves 20 percent free space. NoTruncate moves pages toward the front of the
            ' file but does not return freed space to the operating system.
            DB.Shrink(20, ShrinkMethod.NoTruncate)
            ' The log is truncated through SMO only on servers whose major version is below 10.
            If S.VersionMajor < 10 Then
                DB.TruncateLog()
            End If
            DB = Nothing
            Dim Commandstr As String
            Dim File As String
            ' Suspect backups get a "Suspect_" prefix, so they sort apart from routine backups of
            ' the same database.
            If Suspect Then
                File = Directory + "\Suspect_" & DatabaseName & "_" & Format(Now, "yyyy-MM-dd_HH-mm-ss.bak")
            Else
                File = Directory + "\" & DatabaseName & "_" & Format(Now, "yyyy-MM-dd_HH-mm-ss.bak")
            End If
            ' "]" is doubled inside the bracketed database name and "'" inside the quoted path, so
            ' names containing those characters still form valid T-SQL. WITH INIT overwrites any
            ' backup sets already in the target file.
            Commandstr = "backup database [" & DatabaseName.Replace("]", "]]") & "] to DISK = '" & File.Replace("'", "''") & "' with init"
            ' Unlike the other connections in this class, this one uses SQL Server authentication
            ' rather than integrated security.
            Dim Conn As New SqlConnection("Persist Security Info=False;Integrated Security=false;user id=sa;Password=YOUR_SA_PASSWORD;Database=" & DatabaseName & ";Server=" & ServerName)
            DBUtility.ExecuteNonQuery(Commandstr, Conn)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    'Attach a db to the specified server and filename
    Public Function AttachDatabase(ServerName As String, DatabaseName As String, FileName As String) As Boolean
        Try
            Dim S As New Server(ServerName)
            ' SMO expects the database files as a StringCollection; only the single file given is
            ' passed.
            Dim Temp As New System.Collections.Specialized.StringCollection
            Temp.Add(FileName)
            ' Any failure, such as a name already in use or an unreadable file, returns False
            ' without detail.
            S.AttachDatabase(DatabaseName, Temp)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    'Find the default data directory on a certain server
    Public Function GetDefaultDataDirectory(ServerName As String) As String
        Try
            Dim S As New Server(ServerName)
            ' MasterDBPath is the folder holding the master database's data file; on any error an
            ' empty string is returned.
            Return S.MasterDBPath
        Catch ex As Exception
            Return ""
        End Try
    End Function

    'parses XML data
    Public Function Parse(XML As String, Element As String) As String
        ' Any runtime error jumps to L0 and returns an empty string, including the failure of Mid
        ' when the closing tag is missing.
        On Error GoTo L0
        If Len(XML) > 0 Then
            Dim i, J As Integer
            Dim s As String
            s = "<" & Element & ">"
            ' Only the first occurrence of the element is found. Tags with attributes, such as <a
            ' x="1">, do not match the literal "<a>".
            i = InStr(XML, s)
            If i = 0 Then Return ""
            ' InStr is 1-based. Example: with XML "<a>hi</a>" and Element "a", i is 1 and then 4,
            ' the first character after "<a>".
            i = i + Len(s)
            s = "</" & Element & ">"
            ' The closing tag is searched from i onward; here J becomes 6, and Mid(XML, 4, 2)
            ' returns "hi".
            J = InStr(i, XML, s)
            Return Mid(XML, i, J - i)
        Else
            Return ""
        End If
L0:
        Return ""
    End Function

    'runs a report
    Public Sub ViewReport(ReportFile As String, Server As String, Database As String, IntegratedSecurity As Boolean, UserName As String, Password As String, Selection As String)
        Dim frmReportViewer As New frmReportViewer(ReportFile, Server, Database, IntegratedSecurity, UserName, Password, Selection)
        ' Show is modeless, so this returns immediately, while ShowReportDisplay below blocks
        ' until its form closes.
        frmReportViewer.Show()
    End Sub

    Public Function e(s As String) As String
        ' Public COM-visible entry point to the private Enc routine.
        Return Enc(s)
    End Function

    Public Function d(s As String) As String
        ' Public COM-visible entry point to the private Dec routine.
        Return Dec(s)
    End Function

    'Sends a direct character command to a printer
    Public Sub RawPrint(stringToPrint As String, printerName As String)
        RawPrinterHelper.SendStringToPrinter(printerName, stringToPrint)
    End Sub

    'Logs an event to the Windows event logs
    Public Sub LogEvent(pSource As String, pLog As String, pEvent As String, pMachine As String, pEventID As Integer, pEventCategory As Short)
        Try
            'Register the App as an Event Source
            If Not EventLog.SourceExists(pSource, pMachine) Then

                'The Source does not exist so create it.
                Dim objNewEventSource As New EventSourceCreationData(pSource, pLog)
                ' The source is registered on the machine given by pMachine and tied to the log
                ' pLog. Registering a source needs administrative rights.
                objNewEventSource.MachineName = pMachine
                ' Any failure in registration or writing is swallowed, so logging never raises an
                ' error to the caller.
                EventLog.CreateEventSource(objNewEventSource)
            End If

            'Retrieve the Applications Log
            Dim objApplicationLog As New EventLog(pLog, pMachine, pSource)

            'Write to the Applications Log
            objApplicationLog.WriteEntry(pEvent, EventLogEntryType.Information, pEventID, pEventCategory)

        Catch Ex As Exception
            'an error occurred - nothing we can do!

        End Try
    End Sub

    'Sub ShowReportDisplay display a modal report viewer screen
    Public Sub ShowReportDisplay(ByVal Server As String, ByVal Database As String, ByVal Integrated As Boolean, ByVal Username As String, ByVal Password As String)
        Dim frmRptDisp As New frmReportDisplay
        frmRptDisp.Initialize(Server, Database, Integrated, Username, Password)
        ' ShowDialog makes the report display modal; the caller waits until the user closes it.
        frmRptDisp.ShowDialog()
    End Sub

    Public Sub ShowLaborScheduler(ByVal Server As String, ByVal Database As String, ByVal Integrated As Boolean, ByVal Username As String, ByVal Password As String)
        Dim frmLS As New frmLaborScheduler
        frmLS.Initialize(Server, Database, Integrated, Username, Password)
        ' Modal like the report display; the scheduler form receives the same connection details
        ' through Initialize before it is shown.
        frmLS.ShowDialog()
    End Sub

#Region "Salted Hash generation routines"
    ' Generates the SHA1 salted hash
    Public Function CreateSaltedHash(ByVal password As String)
        ' The result is the 24-character salt followed by the Base64 SHA1 hash. A 20-byte hash
        ' becomes 28 characters, making 52 in total, and Verify expects exactly this layout.
        mSalt = CreateRandomString(mSaltLengthBytes)
        mHash = CalculateHash(mSalt, password)
        Return mSalt + mHash
    End Function
    ' Returns a random string of the specified character for the salt
    Private Function CreateRandomString(ByVal Length As Integer) As String
        ' Length 8 allocates 16 bytes, indices 0 to 15, and these are filled from the
        ' cryptographic random generator.
        Dim blist(Length * 2 - 1) As Byte
        Dim rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create

        rng.GetBytes(blist)
        Return Convert.ToBase64String(blist)
    End Function

    ' Test if generated hash is the same as the given hash
    Public Function Verify(ByVal SH As String, ByVal password As String) As Boolean
        ' The salt is always the first 24 characters. A stored value shorter than that makes
        ' Substring throw rather than return False.
        Dim Salt = SH.Substring(0, mSaltLengthChars)
        Dim Hash = SH.Substring(mSaltLengthChars)

        ' Get byte array of given password with salt
        Dim saltInPass As Byte() = System.Text.Encoding.Unicode.GetBytes(Salt & password)

        Dim SHA1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
        ' The hash is recomputed exactly as CalculateHash does, over UTF-16 bytes of the salt
        ' followed by the password, then compared as Base64 text.
        Dim TestHash As String = Convert.ToBase64String(SHA1.ComputeHash(saltInPass))

        ' Compare given hash with original hash
        Return TestHash.Equals(Hash)

    End Function

    ''' <summary>
    ''' The same salt and password always give the same 28-character Base64 string, which is what
    ''' allows Verify to compare results.
    ''' </summary>
    Private Function CalculateHash(ByVal saltValue As String, ByVal password As String) As String
        ' Get Byte arry of given password with salt
        Dim saltInPass As Byte() = System.Text.Encoding.Unicode.GetBytes(saltValue & password)

        Dim SHA14 As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Return Convert.ToBase64String(SHA14.ComputeHash(saltInPass))
    End Function
    ' Returns the salt of the last hash generated
    Public ReadOnly Property Salt() As String
        Get
            ' Holds the value from the most recent CreateSaltedHash call on this instance; it is
            ' Nothing before the first call.
            Return mSalt
        End Get
    End Property
    ' Returns the last hash generated
    Public ReadOnly Property Hash() As String
        Get

            Return mHash
        End Get
    End Property

#End Region

    'MODERN ENCRYPTION ROUTINES
    <ComVisible(False)> Private Function Enc(ByVal PlainText As String) As String
        ' Text is encrypted as UTF-16 bytes, and Dec decodes it with the same encoding.
        Dim plainbytes() As Byte = Encoding.Unicode.GetBytes(PlainText)
        ' A new RijndaelManaged instance generates a random key and IV, so encrypting the same
        ' text twice gives different output. The key travels inside the result.
        Dim R As New RijndaelManaged
        Dim Key As String
        Dim IV As String
        Key = Convert.ToBase64String(R.Key)
        IV = Convert.ToBase64String(R.IV)

        Dim ebytes As ICryptoTransform = R.CreateEncryptor
        Dim ms As New MemoryStream
        Dim cs As New CryptoStream(ms, ebytes, CryptoStreamMode.Write)
        cs.Write(plainbytes, 0, plainbytes.Length)
        cs.FlushFinalBlock()

        Dim buff() As Byte = ms.ToArray
        ms.Close()
        cs.Close()
        Dim Temp As String = Convert.ToBase64String(buff)
        ' With the default 16-byte IV, 24 Base64 characters, and 32-byte key, 44 characters, the
        ' layout is IV characters 0 to 11, then the key, then IV characters 12 to 23, then the
        ' ciphertext starting at position 68.
        Return IV.Substring(0, 12) & Key & IV.Substring(12, 12) & Temp

    End Function
    <ComVisible(False)> Private Function Dec(ByVal CipherText As String) As String
        Try
            ' Positions 0 to 11 and 56 to 67 rejoin into the 24-character IV text, despite the
            ' variable name. The 44 characters starting at 12 are the key.
            Dim KeyB() As Byte = Convert.FromBase64String(CipherText.Substring(0, 12) + CipherText.Substring(56, 12))
            Dim IVB() As Byte = Convert.FromBase64String(CipherText.Substring(12, 44))
            Dim c() As Byte = Convert.FromBase64String(CipherText.Substring(68))
            Dim R As New RijndaelManaged
            ' Decryption only reads the pad count from the last byte, so the PKCS7 padding Enc
            ' produces by default is removed correctly.
            R.Padding = PaddingMode.ISO10126
            ' CreateDecryptor takes the key first and the IV second, so passing IVB then KeyB
            ' supplies the key and IV in the right order.
            Dim dbytes As ICryptoTransform = R.CreateDecryptor(IVB, KeyB)
            Dim ms As New MemoryStream
            Dim cs As New CryptoStream(ms, dbytes, CryptoStreamMode.Write)
            cs.Write(c, 0, c.Length)
            cs.FlushFinalBlock()
            Dim buff() As Byte = ms.ToArray
            ms.Close()
            cs.Close()
            Return System.Text.Encoding.Unicode.GetString(buff, 0, buff.Length)
        Catch ex As Exception
            ' Any malformed or tampered input returns the literal string "Error", so callers must
            ' treat that value as a failed decryption.
            Return "Error"
        End Try

    End Function


End Class
