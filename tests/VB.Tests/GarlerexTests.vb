Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs of garlerex.garlerex as the POS calls them, and the
''' scheduling screens, against the stand-ins the fixture starts.
''' </summary>
<Collection("Garlerex")>
Public Class GarlerexTests
    ''' <summary>
    ''' Gives the tests the work folder under which the hosts write mail, tickets and print jobs.
    ''' </summary>
    Private ReadOnly fx As GarlerexFixture
    ''' <summary>
    ''' One instance of the class under test serves every test in this class.
    ''' </summary>
    Private ReadOnly g As New garlerex.garlerex
    Private Const Server As String = GarlerexFixture.Server

    Public Sub New(fixture As GarlerexFixture)
        fx = fixture
    End Sub

    ' Runs SQL on ESC_V20 with its values as parameters @p0, @p1 ...
    Private Shared Function Sql(Text As String, ParamArray Values() As Object) As DataTable
        ' Uses integrated security to the local server's ESC_V20. The Using block closes the
        ' connection after the rows are loaded.
        Using Conn As New SqlConnection("Integrated Security=true;Server=" & Server & ";Database=ESC_V20")
            Dim Cmd As New SqlCommand(Text, Conn)
            For i As Integer = 0 To Values.Length - 1
                ' Values bind by position, so the first value is @p0, the second @p1, and so on.
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Dim Result As New DataTable
            Conn.Open()
            ' Load reads every row before Using closes the connection.
            Result.Load(Cmd.ExecuteReader())
            Return Result
        End Using
    End Function

    <Fact>
    Public Sub FtpUploadListDownloadAndDelete()
        ' The FTP server's root, which the fixture serves from its work/ftp folder.
        Dim Url As String = "ftp://127.0.0.1:" & GarlerexFixture.FtpPort & "/"
        Dim Local As String = Path.Combine(fx.Work, "export.txt")
        File.WriteAllText(Local, "ItemNum" & vbTab & "In Stock" & vbCrLf & "A1" & vbTab & "3")

        Assert.True(g.FTPUpload(GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword, Local, Url & "export.txt"))
        ' The plain listing gives one name per CRLF-ended line.
        Assert.Contains("export.txt", g.FTPGetList(Url, GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
        ' A line of the detailed listing ends with a space, the name and CRLF.
        Assert.Contains(" export.txt" & vbCrLf, g.FTPGetDetailedList(Url, GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword))
        Assert.True(g.FTPDownload(GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword, Local & ".back", Url & "export.txt"))
        Assert.Equal(File.ReadAllText(Local), File.ReadAllText(Local & ".back"))
        g.FTPDeleteFile(Url & "export.txt", GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword)
        ' After the delete, the name is gone from the listing.
        Assert.DoesNotContain("export.txt", g.FTPGetList(Url, GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword))
        ' A failed download throws, with the server's answer as its message.
        Assert.Contains("550", Assert.Throws(Of Exception)(Function() g.FTPDownload(GarlerexFixture.FtpUser, GarlerexFixture.FtpPassword, Local & ".none", Url & "export.txt")).Message)
    End Sub

    <Fact>
    Public Sub ImportInventorySpreadsheetLoadsTheChosenCsv()
        Dim Csv As String = Path.Combine(fx.Work, "count.csv")
        ' The third data line has only empty fields. The test expects it to be skipped, leaving
        ' two rows.
        File.WriteAllText(Csv, "ItemID,NewQuantityActual,UsedQuantityActual" & vbCrLf & "SKU-1,4,1" & vbCrLf & ",," & vbCrLf & "SKU-2,0,2.5" & vbCrLf)
        ' A leftover row. Expecting exactly two rows afterwards means the import clears the table
        ' before loading.
        Sql("insert into SpreadsheetImport (ItemID, NewQuantityActual) values ('OLD', 9)")
        Dim Result As Boolean
        ' Its error message boxes are answered (the file dialog's answer leaves them open).
        Assert.Empty(VBFormsTests.Run(Sub() GarlerexFixture.WithWindows(Sub() Result = g.ImportInventorySpreadsheet(Server, "esc_v20"),
                                                                        Sub(f) ChooseFile(f, Csv)), DialogResult.OK))
        Assert.True(Result)
        ' Ordered by ItemID, so row 0 is SKU-1 and row 1 is SKU-2.
        Dim Rows = Sql("select ItemID, NewQuantityActual, UsedQuantityActual from SpreadsheetImport order by ItemID").Rows
        Assert.Equal(2, Rows.Count)
        Assert.Equal({"SKU-1", "4", "1"}, Rows(0).ItemArray.Select(Function(v) v.ToString))
        ' The fractional used quantity 2.5 has to be kept, not rounded.
        Assert.Equal(2.5, CDbl(Rows(1)("UsedQuantityActual")))
    End Sub

    ' Answers Mono's file dialog with a path: its file name box is the editable combo box.
    Private Shared Sub ChooseFile(Dialog As Form, FileName As String)
        ' Matching the exact ComboBox type with the DropDown style leaves out the dialog's other
        ' combo boxes: subclasses and drop-down lists.
        Dim Name As ComboBox = Dialog.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        ' The newest form may not be the file dialog, for example a message box, so nothing is
        ' done for it.
        If Name Is Nothing Then Exit Sub
        Name.Text = FileName
        ' The button text is compared with its & mnemonic marker removed.
        Dialog.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    <Fact>
    Public Sub LeadsOnlineReportSaleSubmitsTheTradeInTicketOrQueuesIt()
        ' The customer and its expanded record supply the last name, ID number and hair color that
        ' the ticket has to carry.
        Sql("insert into Customer (CustNum, First_Name, Last_Name, City, Since) values ('C-LO', 'Ann', 'Lee', 'Austin', '2020-01-01')")
        Sql("insert into Customer_Expanded (CustNum, IDNumber, Birthdate, HairColor) values ('C-LO', 'DL123', '1980-02-03', 'Brown')")
        ' The item's category GAMES is expected as the ticket's make.
        Sql("insert into Inventory (ItemNum, ItemName, Cat_ID, Used_Cost, Used_Price) values ('CONSOLE', 'Game console', 'GAMES', 20, 60)")
        Sql("insert into Invoice_Totals (Invoice_Number, CustNum, DateTime, Status, Cashier_ID) values (7201, 'C-LO', '2026-03-04 10:20:00', 'C', 'JD')")
        ' A trade-in line whose price 45.5 and serial SN-998 both have to appear in the ticket.
        Sql("insert into Invoice_Itemized (Invoice_Number, LineNum, ItemNum, Quantity, PricePer, DiffItemName, Trade_In) values (7201, 1, 'CONSOLE', 1, 45.5, 'Console, boxed', 1)")
        Sql("insert into Invoice_Serial_Sales (Invoice_Number, LineNum, SerialNum) values (7201, 1, 'SN-998')")

        ' Store 42 and invoice 7201 are expected as the ticket's storeId and ticketNumber.
        Assert.True(g.LeadsOnlineReportSale("7201", 42, "storeuser", "secret", Server, "esc_v20"))
        Dim Ticket = XDocument.Load(GarlerexFixture.WaitFor(Path.Combine(fx.Work, "leadsonline", "ticket1.xml")))
        ' Reads the first element with that local name in the LeadsOnline namespace.
        Dim Text = Function(Name As String) Ticket.Descendants(XName.Get(Name, "http://www.leadsonline.com/")).First().Value
        Assert.Equal("42", Text("storeId"))
        Assert.Equal("7201", Text("ticketNumber"))
        Assert.Equal("Lee", Text("lname"))
        Assert.Equal("DL123", Text("idNumber"))
        Assert.Equal("Brown", Text("hairColor"))
        Assert.Equal("45.5", Text("amount"))
        Assert.Equal("SN-998", Text("serialNumber"))
        Assert.Equal("GAMES", Text("make"))

        ' An invoice whose customer is gone cannot be reported and is queued for a retry.
        Sql("insert into Invoice_Totals (Invoice_Number, CustNum, DateTime, Status) values (7202, 'C-GONE', '2026-03-04 11:00:00', 'C')")
        Sql("insert into Invoice_Itemized (Invoice_Number, LineNum, ItemNum, PricePer, Trade_In) values (7202, 1, 'CONSOLE', 10, 1)")
        ' The call still returns True for an invoice it cannot report.
        Assert.True(g.LeadsOnlineReportSale("7202", 42, "storeuser", "secret", Server, "esc_v20"))
        ' The queue row can appear after the call returns, so the count is polled up to 50 × 100
        ' ms.
        For i As Integer = 1 To 50
            If Sql("select count(*) from LeadsOnlineQueue where Invoice_Number = 7202").Rows(0)(0) = 1 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(1, Sql("select count(*) from LeadsOnlineQueue where Invoice_Number = 7202").Rows(0)(0))
        ' No second ticket reached the service.
        Assert.False(File.Exists(Path.Combine(fx.Work, "leadsonline", "ticket2.xml")))
    End Sub

    <Fact>
    Public Sub HoursWagesReportTotalsClockedTimeAndCutsShiftsAtThePeriod()
        Sql("insert into Employee (Cashier_ID, FirstName, LastName) values ('HW1', 'Sam', 'Ray')")
        ' 08:00-16:00 starts exactly at the period's start; 20:00-23:00 the next day is cut at its end (21:00).
        Sql("insert into Schedule (Cashier_ID, StartDateTime, EndDateTime, Type, NumMinutes) values ('HW1', '2026-05-04 08:00:00', '2026-05-04 16:00:00', 'C', 480)")
        ' Of this shift's 180 minutes, only 1 hour falls in the period, making 8 + 1 = 9 hours for
        ' HW1.
        Sql("insert into Schedule (Cashier_ID, StartDateTime, EndDateTime, Type, NumMinutes) values ('HW1', '2026-05-05 20:00:00', '2026-05-05 23:00:00', 'C', 180)")
        ' A type L row of 60 minutes. The expected total of 9 hours leaves it out.
        Sql("insert into Schedule (Cashier_ID, StartDateTime, EndDateTime, Type, NumMinutes) values ('HW1', '2026-05-05 11:00:00', '2026-05-05 12:00:00', 'L', 60)")
        ' A schedule row may spell the cashier ID in another case than the employee table.
        Sql("insert into Employee (Cashier_ID, FirstName, LastName) values ('HW2', 'Ann', 'Lee')")
        Sql("insert into Schedule (Cashier_ID, StartDateTime, EndDateTime, Type, NumMinutes) values ('hw2', '2026-05-05 08:00:00', '2026-05-05 09:00:00', 'C', 60)")

        ' The period runs from 08:00 on 4 May to 21:00 on 5 May.
        Dim Report As String = g.HoursWagesReport(#5/4/2026 8:00:00 AM#, #5/5/2026 9:00:00 PM#, Server, "esc_v20")
        Assert.Contains("HW1         Sam Ray               9 hrs, 0 mins    (9 hrs)", Report)
        Assert.Contains("05/04/26 08:00:00 - 05/04/26 16:00:00  8 hrs, 0 mins   (8 hrs)" & vbCrLf, Report)
        ' The asterisk marks the shift that was cut at the period's end.
        Assert.Contains("05/05/26 20:00:00 - 05/05/26 21:00:00  1 hrs, 0 mins   (1 hrs)*", Report)
        ' The ID is shown as the schedule row spells it, with the Employee name found regardless
        ' of case.
        Assert.Contains("hw2         Ann Lee               1 hrs, 0 mins    (1 hrs)", Report)
        Assert.Contains("Cashier hw2 (Ann Lee) Shift List:", Report)
    End Sub

    <Fact>
    Public Sub ExistsChecksAnswerOneZeroOrMinusOne()
        Assert.Equal(CInt(ExistsResult.Success), g.DBExists(Server, "ESC_V20"))
        Assert.Equal(CInt(ExistsResult.NotFound), g.DBExists(Server, "NoSuchDb"))
        Assert.Equal(CInt(ExistsResult.Success), g.TableExists(Server, "ESC_V20", "Schedule"))
        Assert.Equal(CInt(ExistsResult.NotFound), g.TableExists(Server, "ESC_V20", "NoSuchTable"))
        Assert.Equal(CInt(ExistsResult.Success), g.ColumnExists(Server, "ESC_V20", "Schedule", "NumMinutes"))
        Assert.Equal(CInt(ExistsResult.NotFound), g.ColumnExists(Server, "ESC_V20", "Schedule", "NoSuchColumn"))
        ' A table check in a database that does not exist gives Error rather than NotFound.
        Assert.Equal(CInt(ExistsResult.Error), g.TableExists(Server, "NoSuchDb", "Schedule"))
    End Sub

    <Fact>
    Public Sub BackupTheNamedDatabaseAndAttachTheBackup()
        ' The test makes its own database to back up, created from master.
        Utilities.Database.ExecuteSQL("create database GarlerexBak", Server, "master")
        Utilities.Database.ExecuteSQL("create table Notes (Note nvarchar(50))", Server, "GarlerexBak")
        Dim Folder As String = Path.Combine(fx.Work, "backup")
        Directory.CreateDirectory(Folder)
        Assert.True(g.Backup(Server, "GarlerexBak", Folder, True))
        Dim BakFile As String = Directory.GetFiles(Folder).Single()
        ' With the last argument True, the single backup file's name starts with Suspect_ followed
        ' by the database name.
        Assert.StartsWith("Suspect_GarlerexBak_", Path.GetFileName(BakFile))

        ' Attaches the backup as a new database, GarlerexCopy, which has to contain the Notes
        ' table.
        Assert.True(g.AttachDatabase(Server, "GarlerexCopy", BakFile))
        Assert.Equal(CInt(ExistsResult.Success), g.TableExists(Server, "GarlerexCopy", "Notes"))
        Assert.True(Directory.Exists(g.GetDefaultDataDirectory(Server)))
        ' Backing up a database that does not exist returns False.
        Assert.False(g.Backup(Server, "NoSuchDb", Folder, False))
    End Sub

    <Fact>
    Public Sub MailIsSentOverTlsWithAttachmentsAndTheInventoryExport()
        Dim Mail As String = Path.Combine(fx.Work, "mail")
        Dim Note As String = Path.Combine(fx.Work, "note.txt")
        File.WriteAllText(Note, "end of day")
        ' A failed send shows a message box: answered, so the test fails instead of waiting for a click.
        Dim Sent As Boolean
        ' Two recipients separated by a semicolon in one string.
        Assert.Empty(VBFormsTests.Run(Sub() Sent = g.SendEmail("store", "pw", GarlerexFixture.MailPort, "localhost", "store@example.com", "a@example.com;b@example.com", "Hello", "Body text"), DialogResult.OK))
        Assert.True(Sent)
        Assert.Contains("Subject: Hello", File.ReadAllText(GarlerexFixture.WaitFor(Path.Combine(Mail, "mail1", "message.eml"))))
        Assert.Empty(VBFormsTests.Run(Sub() Sent = g.SendEmailWithAttachment("store", "pw", GarlerexFixture.MailPort, "localhost", "store@example.com", "a@example.com", "Files", "See attached", Note), DialogResult.OK))
        Assert.True(Sent)
        ' The attachment is saved under its own file name inside the message's folder.
        Assert.Equal("end of day", File.ReadAllText(GarlerexFixture.WaitFor(Path.Combine(Mail, "mail2", "note.txt"))))

        ' Used_Cost and Used_Price are nullable and left NULL here.
        Sql("insert into Inventory (ItemNum, ItemName, In_Stock, Price) values ('EXP-1', 'Exported item', 3, 12.5)")
        ' Exports the inventory from esc_v20 and mails it as a text attachment.
        Assert.True(g.SendEmailInventory("store", "pw", GarlerexFixture.MailPort, "localhost", "store@example.com", "a@example.com", "Inventory", "Attached", Server, "esc_v20"))
        GarlerexFixture.WaitFor(Path.Combine(Mail, "mail3", "message.eml"))
        ' Single requires exactly one .txt attachment in the message.
        Dim Export As String = File.ReadAllText(Directory.GetFiles(Path.Combine(Mail, "mail3"), "*.txt").Single())
        Assert.StartsWith("Itemnum" & vbTab & "Itemname" & vbTab & "In Stock", Export)
        ' Columns are tab-separated; the item's NULL Used columns follow In Stock.
        Assert.Contains("EXP-1" & vbTab & "Exported item" & vbTab & "3" & vbTab, Export)
    End Sub

    <Fact>
    Public Sub ViewReportOpensTheViewerOnTheReportDatabaseAndSelection()
        ' Passes the report path, server, database, user, password and a record selection formula.
        g.ViewReport("/reports/BCItemList.rpt", Server, "EPOSCommerce", False, "sa", "pw", "{OrderItems.OrderID} = 5")
        Dim Viewer As Form = Application.OpenForms.OfType(Of garlerex.frmReportViewer).Single()
        Dim crViewer = GarlerexFixture.Find(Of CrystalReportViewer)(Viewer, "crViewer")
        Dim Report = DirectCast(crViewer.ReportSource, ReportDocument)
        Assert.Equal("/reports/BCItemList.rpt", Report.FileName)
        Assert.Equal("{OrderItems.OrderID} = 5", Report.RecordSelectionFormula)
        ' The viewer's first logon entry carries the database and user that were passed in.
        Assert.Equal("EPOSCommerce", crViewer.LogOnInfo(0).ConnectionInfo.DatabaseName)
        Assert.Equal("sa", crViewer.LogOnInfo(0).ConnectionInfo.UserID)
        Viewer.Close()
    End Sub

    <Fact>
    Public Sub ShowReportDisplayChartsDailySales()
        Sql("insert into Invoice_Totals (Invoice_Number, DateTime, Status, Discount) values (7101, '2026-06-01 10:00:00', 'C', 0.1)")
        Sql("update Invoice_Totals set CustNum = 'RV1' where Invoice_Number = 7101")
        ' Two at 50 gives 100 before the invoice's discount.
        Sql("insert into Invoice_Itemized (Invoice_Number, LineNum, ItemNum, Quantity, PricePer) values (7101, 1, 'CONSOLE', 2, 50)")
        Dim Points As Double() = Nothing
        Dim Visits As Double() = Nothing
        GarlerexFixture.WithWindows(Sub() g.ShowReportDisplay(Server, "esc_v20", True, "", ""),
            Sub(f)
                ' WithWindows calls this on every tick. Once Points is set, the form has already
                ' been handled.
                If Points IsNot Nothing Then Exit Sub
                GarlerexFixture.Find(Of DateTimePicker)(f, "dtpStart").Value = #6/1/2026#
                GarlerexFixture.Find(Of DateTimePicker)(f, "dtpEnd").Value = #6/2/2026#
                GarlerexFixture.Find(Of Button)(f, "btnDisplay").PerformClick()
                ' Y values of the chart's first series.
                Points = GarlerexFixture.Find(Of Chart)(f, "chtDisplay").Series(0).Points.Select(Function(p) p.YValues(0)).ToArray()
                ' Visits count whole days, whatever time of day the pickers hold.
                GarlerexFixture.Find(Of ComboBox)(f, "cboDisplay").SelectedItem = "Customer Visits (Top 50)"
                GarlerexFixture.Find(Of DateTimePicker)(f, "dtpStart").Value = #6/1/2026 11:00:00 AM#
                GarlerexFixture.Find(Of DateTimePicker)(f, "dtpEnd").Value = #6/1/2026 9:00:00 AM#
                GarlerexFixture.Find(Of Button)(f, "btnDisplay").PerformClick()
                Visits = GarlerexFixture.Find(Of Chart)(f, "chtDisplay").Series(0).Points.Select(Function(p) p.YValues(0)).ToArray()
                f.Close()
            End Sub)
        ' A single point of 90, from 100 and the invoice's 0.1 discount.
        Assert.Equal({90.0}, Points)
        ' One point for customer RV1's single invoice on 1 June.
        Assert.Equal({1.0}, Visits)
    End Sub

    <Fact>
    Public Sub ShowLaborSchedulerOpensTheDayOverItsOpeningHours()
        Sql("delete from Setup_Expanded where Parameter in ('HoursStartWed', 'HoursCloseWed')")
        ' Opening hours for Wednesday, and 1 July 2026 is a Wednesday.
        Sql("insert into Setup_Expanded values ('1001', 'HoursStartWed', '9:00 AM'), ('1001', 'HoursCloseWed', '6:00 PM')")
        Dim AxisFrom As Double = 0
        GarlerexFixture.WithWindows(Sub() g.ShowLaborScheduler(Server, "esc_v20", True, "", ""),
            Sub(f)
                ' The day window is the newest form once it opens, so its axis is read and it is
                ' closed.
                If TypeOf f Is garlerex.frmDailySchedule Then
                    AxisFrom = GarlerexFixture.Find(Of Chart)(f, "Schedule").ChartAreas("Default").AxisY.Minimum
                    f.Close()
                ElseIf AxisFrom <> 0 Then
                    f.Close()
                ElseIf f.Tag Is Nothing Then
                    f.Tag = "asked"
                    GarlerexFixture.Find(Of DateTimePicker)(f, "dtpDay").Value = #7/1/2026#
                    ' Clicked after this tick returns, so the timer goes on answering the day's window.
                    f.BeginInvoke(New Action(AddressOf GarlerexFixture.Find(Of Button)(f, "btnViewDay").PerformClick))
                End If
            End Sub)
        ' #9:00:00 AM# has no date part, so its OADate is the time fraction 0.375, which the axis
        ' minimum has to equal.
        Assert.Equal(#9:00:00 AM#.ToOADate(), AxisFrom)
    End Sub

    <Fact>
    Public Sub RawPrintSendsTheBytesAsOneJob()
        g.RawPrint("^XA^FDSKU-1^FS^XZ" & Chr(27) & "d", "LABELS")
        Assert.Equal("^XA^FDSKU-1^FS^XZ" & Chr(27) & "d", File.ReadAllText(Path.Combine(fx.Work, "printers", "LABELS", "job1.prn")))
    End Sub

    <Fact>
    Public Sub LogEventWritesAnInformationEntryToTheNamedLog()
        g.LogEvent("GarlerexTests", "Application", "Till closed", ".", 77, 2)
        ' Takes the latest entry from this source, so entries left by earlier runs do not matter.
        Dim Entry As EventLogEntry = New EventLog("Application", ".").Entries.Cast(Of EventLogEntry).Last(Function(x) x.Source = "GarlerexTests")
        Assert.Equal("Till closed", Entry.Message)
        ' The 77 passed in comes back as the entry's InstanceId.
        Assert.Equal(77, Entry.InstanceId)
        Assert.Equal(EventLogEntryType.Information, Entry.EntryType)
    End Sub

    <Fact>
    Public Sub SaltedHashVerifiesOnlyItsPassword()
        Dim SH As String = g.CreateSaltedHash("open sesame")
        ' The returned string is the salt followed by the hash.
        Assert.Equal(g.Salt & g.Hash, SH)
        Assert.Equal(24, g.Salt.Length)
        Assert.True(g.Verify(SH, "open sesame"))
        Assert.False(g.Verify(SH, "open sesame!"))
        ' Each call makes a new salt, so the same password hashes differently each time.
        Assert.NotEqual(SH, g.CreateSaltedHash("open sesame"))
    End Sub

    <Fact>
    Public Sub EncryptedStringsDecryptAndDamagedOnesGiveError()
        Dim Secret As String = g.e("card 4111-1111")
        Assert.NotEqual(Secret, g.e("card 4111-1111"))
        Assert.Equal("card 4111-1111", g.d(Secret))
        Assert.Equal("Error", g.d(Secret.Substring(0, 60)))
    End Sub

    <Fact>
    Public Sub ParseTakesAnElementsTextAndDocumentsDirectoryIsPersonal()
        Assert.Equal("Approved", g.Parse("<Response><Status>Approved</Status></Response>", "Status"))
        ' A missing element and empty input both give "".
        Assert.Equal("", g.Parse("<Response><Status>Approved</Status></Response>", "Code"))
        Assert.Equal("", g.Parse("", "Status"))
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), g.GetDocumentsDirectory())
    End Sub

    <Fact>
    Public Sub SchedulerOptionsSaveAndLoadTheWeekAndOpeningHours()
        Dim Options As New garlerex.frmSchedulerOptions(Server, "esc_v20", True, "", "")
        ' Show raises Load, so the form reads the saved settings before the fields are set.
        Options.Show()
        GarlerexFixture.Find(Of ComboBox)(Options, "cboDayOfWeek").SelectedItem = "Tuesday"
        GarlerexFixture.Find(Of TextBox)(Options, "txtSatStart").Text = "10:00 AM"
        GarlerexFixture.Find(Of TextBox)(Options, "txtSatClose").Text = "4:00 PM"
        GarlerexFixture.Find(Of Button)(Options, "btnSave").PerformClick()
        Assert.Equal("Tuesday", Sql("select Value from Setup_Expanded where Parameter = 'WeekStartsOn'").Rows(0)(0))
        ' 1 + 7 × 2 = 15 rows: the week start, plus a start and a close hour for each day.
        Assert.Equal(15, Sql("select count(*) from Setup_Expanded where Parameter = 'WeekStartsOn' or Parameter like 'Hours%'").Rows(0)(0))

        ' A new form has to load what the first one saved.
        Dim Again As New garlerex.frmSchedulerOptions(Server, "esc_v20", True, "", "")
        Again.Show()
        Assert.Equal("Tuesday", GarlerexFixture.Find(Of ComboBox)(Again, "cboDayOfWeek").Text)
        Assert.Equal("4:00 PM", GarlerexFixture.Find(Of TextBox)(Again, "txtSatClose").Text)
        ' Sunday's start, never set in the form, shows as 12:00 AM.
        Assert.Equal("12:00 AM", GarlerexFixture.Find(Of TextBox)(Again, "txtSunStart").Text)
        Again.Close()
    End Sub

    <Fact>
    Public Sub DailyScheduleAddsEditsAndDeletesShiftsWithoutOverlaps()
        Sql("insert into Employee (Cashier_ID, FirstName) values ('DS1', 'Kim')")
        ' The day is 3 August 2026, with opening hours of 8 AM to 8 PM.
        Dim Day As New garlerex.frmDailySchedule(#8/3/2026#, Server, "esc_v20", True, "", "", "8:00 AM", "8:00 PM")
        Day.Show()
        Dim Add = GarlerexFixture.Find(Of Button)(Day, "btnAdd")
        Dim Shift = Sub(Cashier As String, StartAt As Date, EndAt As Date)
                        GarlerexFixture.Find(Of ComboBox)(Day, "cboCashiers").SelectedItem = Cashier
                        GarlerexFixture.Find(Of DateTimePicker)(Day, "dtpStartTime").Value = StartAt
                        GarlerexFixture.Find(Of DateTimePicker)(Day, "dtpEndTime").Value = EndAt
                    End Sub
        ' Add is clicked before and after the fields are filled. The count below shows that the
        ' second click saves.
        Add.PerformClick()
        Shift("DS1", #8/3/2026 9:00:00 AM#, #8/3/2026 5:30:00 PM#)
        Add.PerformClick()
        Dim Saved = Sql("select Store_ID, Type, NumMinutes, StartDateTime from Schedule where Cashier_ID = 'DS1'").Rows
        ' Store 1001 and type L, with 9:00 to 17:30 = 510 minutes.
        Assert.Equal({"1001", "L", "510"}, Saved(0).ItemArray.Take(3).Select(Function(v) v.ToString))
        Assert.Equal(#8/3/2026 9:00:00 AM#, CDate(Saved(0)("StartDateTime")))

        ' An overlapping shift for the same cashier is refused (with a message) and not saved.
        Dim Refused As Boolean = False
        GarlerexFixture.WithWindows(Sub()
                                        Add.PerformClick()
                                        ' 17:00 to 19:00 overlaps the saved 9:00 to 17:30 by 30
                                        ' minutes.
                                        Shift("DS1", #8/3/2026 5:00:00 PM#, #8/3/2026 7:00:00 PM#)
                                        Add.PerformClick()
                                    End Sub,
                                    Sub(f)
                                        ' Any newest form other than the day window is taken as
                                        ' the refusal message and closed.
                                        If f IsNot Day Then Refused = True : f.Close()
                                    End Sub)
        Assert.True(Refused)
        Assert.Equal(1, Sql("select count(*) from Schedule where Cashier_ID = 'DS1'").Rows(0)(0))
        GarlerexFixture.Find(Of Button)(Day, "btnEdit").PerformClick() ' Cancel

        Dim Reopened As New garlerex.frmDailySchedule(#8/3/2026#, Server, "esc_v20", True, "", "", "8:00 AM", "8:00 PM")
        Reopened.Show()
        Dim Grid = GarlerexFixture.Find(Of DataGridView)(Reopened, "FirstGrid")
        ' The reopened form loads the single saved shift.
        Assert.Equal(1, Grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Grid.Rows(0).Selected = True
        ' Deleting the selected row removes the shift from Schedule.
        GarlerexFixture.Find(Of Button)(Reopened, "btnDelete").PerformClick()
        Assert.Equal(0, Sql("select count(*) from Schedule where Cashier_ID = 'DS1'").Rows(0)(0))
        Day.Close()
        Reopened.Close()
    End Sub
End Class
