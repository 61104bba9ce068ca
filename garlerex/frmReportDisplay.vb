' Builds chart reports over a SQL Server sales database. Initialize stores the connection details
' and creates the shared SqlConnection. Each Display click then turns the chosen report, period
' and date range into a grouped SQL query, fetches it through DBUtility.GetDataset and binds the
' result to chtDisplay. Initialize has to run before any Display click, because every query passes
' Gconn. The combo box drives both halves: a change in its selection shows or hides the option
' panels, and its text picks the Select Case branch in the click handler. Every report clears and
' rebuilds the chart's series, so no series from the previous report carries over.
Imports System.Data.SqlClient
Imports DBClasses
Imports System.Windows.Forms.DataVisualization.Charting


Public Class frmReportDisplay

    '
    '   Allows for display of data in a chart and has features to easily 
    '   change the period from daily to yearly or set a date range to display
    '

    Private Displayds As DataSet
    ''' <summary>
    ''' Connection shared by every report query. It is created in Initialize and stays Nothing until
    ''' then, and it is handed to DBUtility.GetDataset rather than opened in this form.
    ''' </summary>
    Private Gconn As SqlConnection
    ''' <summary>
    ''' Connection settings kept from Initialize; only the connection string built there reads them.
    ''' </summary>
    Dim Server As String
    Dim Database As String
    Dim IntegratedSecurity As Boolean
    Dim UserName As String
    Dim Password As String

    ''' <summary>
    ''' Setting SelectedIndex raises cboDisplay_SelectedIndexChanged, so the option panels get the
    ''' visibility for the first item before the user picks anything.
    ''' </summary>
    Private Sub frmReportDisplay_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sets the default selected on load to sales
        cboDisplay.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns True once the connection object exists and False if building it throws. The
    ''' connection is not opened here, so a wrong server name or bad credentials only show up when a
    ''' report query runs.
    ''' </summary>
    Public Function Initialize(ByVal mServer As String, ByVal mDatabase As String, ByVal mIntegratedSecurity As Boolean, ByVal mUserName As String, ByVal mPassword As String) As Boolean

        Try
            ' Load connection info
            Server = mServer
            Database = mDatabase
            IntegratedSecurity = mIntegratedSecurity
            UserName = mUserName
            Password = mPassword

            Dim strSql As String
            ' Boolean.ToString yields True or False, which SqlClient accepts for Integrated
            ' Security. With integrated security the user id and password are left out of the
            ' string entirely.
            strSql = "Persist Security Info=False;Integrated Security=" & IntegratedSecurity.ToString & ";Server=" & Server & ";Database=" & Database
            If IntegratedSecurity = False Then
                strSql = strSql & ";user id=" & UserName & ";Password=" & Password
            End If
            ' A malformed connection string makes the SqlConnection constructor throw. The Catch
            ' turns that into a False return and leaves Gconn with its earlier value.
            Gconn = New SqlConnection(strSql)
            Initialize = True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub btnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplay.Click

        '
        '   Obtains the data needed to build the chart based on the selected option.
        '   Checks for a valid date range.
        '   Display options include: sales, trades, customer visits, gift card sales
        '

        chtDisplay.Visible = True
        ' bad date check
        If dtpEnd.Value.Date < dtpStart.Value.Date Then
            ' Only the date parts are compared, so a start and end on the same day pass. The chart
            ' has already been made visible before this check rejects a range.
            MsgBox("End date is before start date")
            Exit Sub
        End If

        Dim Disptyp As String

        ' The combo text, not its index, selects the branch, so these Case strings must match the
        ' list items exactly; any other text leaves the chart as it was.
        Disptyp = cboDisplay.Text

        Select Case Disptyp

            Case "Sales"
                'this option is for sales totals per period

                'Making a sql query based on the different time period options for the region of time needed
                Dim strSql As String
                strSql = ""

                'Clear series
                chtDisplay.Series.Clear()

                'Setting properties for a line chart of sales
                chtDisplay.Series.Add("Sales")
                ' Line chart with large square markers; the markers are dropped further down when
                ' there are many points.
                chtDisplay.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Line
                chtDisplay.Series(0).MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                chtDisplay.Series(0).BorderWidth = 3
                chtDisplay.Series(0).MarkerSize = 10

                ' Each period option rewrites the whole query, and only the datepart in
                ' dateadd/datediff changes. Counting whole periods from day 0 and adding them back
                ' truncates each datetime to the start of its period; under month, 14:35 on the
                ' 17th becomes midnight on the 1st. If several options were checked the last If
                ' would win, and if none is, strSql stays empty.
                If rdoDay.Checked Then
                    ' Each line is valued as Quantity * PricePer reduced by the invoice-level
                    ' Discount fraction, for example 2 * 10.00 * (1 - 0.15) = 17.00. The values
                    ' are summed per period and rounded to cents. Only status 'C' invoices and
                    ' non-trade lines count, and 'SO-PRO' and 'GC' items are left out, so gift
                    ' card value is charted separately. The end bound runs to 23:59:59, so the
                    ' whole end day is included.
                    strSql = "select dateadd(day, datediff(day, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as Sales from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(day, datediff(day, 0, datetime),0) order by dateadd(day, datediff(day, 0, datetime),0) asc"
                End If
                If rdoMonth.Checked Then
                    strSql = "select dateadd(month, datediff(month, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as Sales from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(month, datediff(month, 0, datetime),0) order by dateadd(month, datediff(month, 0, datetime),0) asc"
                End If
                If rdoWeek.Checked Then
                    strSql = "select dateadd(week, datediff(week, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as Sales from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(week, datediff(week, 0, datetime),0) order by dateadd(week, datediff(week, 0, datetime),0) asc"
                End If
                If rdoYear.Checked Then
                    strSql = "select dateadd(year, datediff(year, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as Sales from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(year, datediff(year, 0, datetime),0) order by dateadd(year, datediff(year, 0, datetime),0) asc"
                End If

                'Creating a dataset for the chart series
                Dim ds As DataSet = DBUtility.GetDataset(strSql, "Report", Gconn)
                'Creating the data source from the newly made dataset
                chtDisplay.DataSource = ds.Tables(0)

                'Setting the x and y values from the dataset, assumes that column 0 is date and column 1 is the y value
                chtDisplay.Series(0).XValueMember = ds.Tables(0).Columns(0).ToString
                ' Columns are bound by position, so the select list must keep the period first and
                ' the value second; changing a column alias alone doesn't affect the binding.
                chtDisplay.Series(0).YValueMembers = ds.Tables(0).Columns(1).ToString
                ' #VALX and #VALY are chart keywords replaced for each point, and {C} formats the
                ' value as currency.
                chtDisplay.Series(0).ToolTip = "Period Starting: #VALX" & vbCrLf & "Sales = #VALY{C}"

                ' Past 40 points the markers are removed and the line thinned, so dense daily
                ' ranges stay readable; shorter series keep the style set above.
                If ds.Tables(0).Rows.Count > 40 Then
                    chtDisplay.Series(0).MarkerStyle = DataVisualization.Charting.MarkerStyle.None
                    chtDisplay.Series(0).BorderWidth = 1
                End If

                ' DataBind copies the rows into the series, so the source and member settings
                ' above must all be in place first.
                chtDisplay.DataBind()

            Case "Trades"

                'This option is for trades totals per period

                Dim strSql As String
                strSql = ""

                'Clear series
                chtDisplay.Series.Clear()

                'Settings for two stacked column charts; both credit and cash trades
                chtDisplay.Series.Add("Credit Trade")
                chtDisplay.Series.Add("Cash Trade")
                ' Both series stack into one column per period, so each column's height is the
                ' cash plus credit trade value for that period.
                chtDisplay.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn
                chtDisplay.Series(1).ChartType = DataVisualization.Charting.SeriesChartType.StackedColumn

                If rdoDay.Checked Then
                    ' Only trade-in lines (Trade_In = 1) count. Cash Trades is the
                    ' CashTrade-weighted sum negated. Credit Trades negates the full sum and adds
                    ' back the weighted part, giving the non-cash remainder with the same sign
                    ' flip. If line values sum to -100 and the weighted sum is -30, Cash Trades is
                    ' 30 and Credit Trades is 100 - 30 = 70.
                    strSql = "select dateadd(day, datediff(day, 0, datetime),0) as Dates, -1 * round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Cash Trades],  -1 * round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) + round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Credit Trades] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 1  and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(day, datediff(day, 0, datetime),0) order by dateadd(day, datediff(day, 0, datetime),0) asc"
                End If
                If rdoMonth.Checked Then
                    strSql = "select dateadd(month, datediff(month, 0, datetime),0) as Dates, -1 * round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Cash Trades],  -1 * round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) + round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Credit Trades] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 1  and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(month, datediff(month, 0, datetime),0) order by dateadd(month, datediff(month, 0, datetime),0) asc"
                End If
                If rdoWeek.Checked Then
                    strSql = "select dateadd(week, datediff(week, 0, datetime),0) as Dates, -1 * round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Cash Trades],  -1 * round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) + round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Credit Trades] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 1  and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(week, datediff(week, 0, datetime),0) order by dateadd(week, datediff(week, 0, datetime),0) asc"
                End If
                If rdoYear.Checked Then
                    strSql = "select dateadd(year, datediff(year, 0, datetime),0) as Dates, -1 * round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Cash Trades],  -1 * round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) + round(sum(Quantity * PricePer * CashTrade * (1 -invoice_totals.Discount) ),2) as [Credit Trades] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 1  and ItemNum <> 'SO-PRO' and ItemNum <> 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(year, datediff(year, 0, datetime),0) order by dateadd(year, datediff(year, 0, datetime),0) asc"
                End If

                'Make the dataset for the charts
                Dim ds As DataSet = DBUtility.GetDataset(strSql, "Report", Gconn)
                'Setting the data source
                chtDisplay.DataSource = ds
                ' The DataSet itself is the source here, so the chart reads its first table.
                ' Series 0 (credit) takes column 2 and series 1 (cash) takes column 1, the reverse
                ' of the select order, so reordering either list swaps the stacks.
                chtDisplay.Series(0).XValueMember = ds.Tables(0).Columns(0).ToString
                chtDisplay.Series(0).YValueMembers = ds.Tables(0).Columns(2).ToString
                chtDisplay.Series(1).XValueMember = ds.Tables(0).Columns(0).ToString
                chtDisplay.Series(1).YValueMembers = ds.Tables(0).Columns(1).ToString

                chtDisplay.Series(0).ToolTip = "Period Starting: #VALX" & vbCrLf & "Credit Trades = #VALY{C}"
                ' The period label appears only on the credit tooltip; the cash tooltip shows just
                ' its amount.
                chtDisplay.Series(1).ToolTip = "Cash Trades = #VALY{C}"

                chtDisplay.DataBind()

            ' Counts completed invoices per customer from Invoice_Totals alone, so each invoice
            ' counts once however many lines it has. Customer '101' is excluded. The period
            ' options are ignored and only the date range applies. TOP 50 has no tie handling, so
            ' customers level at fiftieth place are cut in an unspecified order.
            Case "Customer Visits (Top 50)"
                'identifying customers that visited the most within a selected period; top 50 only

                Dim strSql As String

                'Checks the sales history to find the top 50 customers based on store visits
                strSql = "select top 50 custnum, COUNT(invoice_number) as visits from Invoice_Totals where CustNum <> '101' and Status = 'C' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' group by custnum order by count(Invoice_Number) desc"

                'Clear series
                chtDisplay.Series.Clear()

                'Setting the chart settings 
                chtDisplay.Series.Add("Visits")
                ' One plain column per customer. The X values are customer numbers, so the axis
                ' shows up to 50 categories rather than a timeline.
                chtDisplay.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Column


                'Creating the dataset for the chart
                Dim ds As DataSet = DBUtility.GetDataset(strSql, "Report", Gconn)
                chtDisplay.DataSource = ds.Tables(0)

                chtDisplay.Series(0).XValueMember = ds.Tables(0).Columns(0).ToString
                chtDisplay.Series(0).YValueMembers = ds.Tables(0).Columns(1).ToString
                ' Visits are counts, so this tooltip has no currency format.
                chtDisplay.Series(0).ToolTip = "Customer: #VALX" & vbCrLf & "Visits = #VALY"

                chtDisplay.DataBind()

            ' Same query shape and filters as Sales except that only 'GC' lines are kept, so these
            ' totals are the value Sales leaves out for that item. The styling and the 40-point
            ' marker rule match Sales.
            Case "Gift Cards Issued"

                ' This case displays the value of any gift cards sold per period

                Dim strSql As String
                strSql = ""

                'Clear series
                chtDisplay.Series.Clear()

                'Setting the chart settings
                chtDisplay.Series.Add("Gift Card Sales")
                chtDisplay.Series(0).ChartType = DataVisualization.Charting.SeriesChartType.Line
                chtDisplay.Series(0).MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                chtDisplay.Series(0).BorderWidth = 3
                chtDisplay.Series(0).MarkerSize = 10
                If rdoDay.Checked Then
                    strSql = "select dateadd(day, datediff(day, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as [Gift Card Sales] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum = 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(day, datediff(day, 0, datetime),0) order by dateadd(day, datediff(day, 0, datetime),0) asc"
                End If
                If rdoMonth.Checked Then
                    strSql = "select dateadd(month, datediff(month, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as [Gift Card Sales] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum = 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(month, datediff(month, 0, datetime),0) order by dateadd(month, datediff(month, 0, datetime),0) asc"
                End If
                If rdoWeek.Checked Then
                    strSql = "select dateadd(week, datediff(week, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as [Gift Card Sales] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum = 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(week, datediff(week, 0, datetime),0) order by dateadd(week, datediff(week, 0, datetime),0) asc"
                End If
                If rdoYear.Checked Then
                    strSql = "select dateadd(year, datediff(year, 0, datetime),0) as Dates, round(sum(Quantity * PricePer * (1 -invoice_totals.Discount) ),2) as [Gift Card Sales] from invoice_itemized join Invoice_Totals on Invoice_Itemized.Invoice_Number = Invoice_Totals.Invoice_Number where status = 'C' and Trade_In = 0 and ItemNum <> 'SO-PRO' and ItemNum = 'GC' and datetime > '" & dtpStart.Value.Date.ToString("yyyyMMdd") & "' and datetime < '" & dtpEnd.Value.Date.ToString("MM-dd-yyyy") & " 23:59:59' GROUP BY dateadd(year, datediff(year, 0, datetime),0) order by dateadd(year, datediff(year, 0, datetime),0) asc"
                End If

                'Creating the dataset
                Dim ds As DataSet = DBUtility.GetDataset(strSql, "Report", Gconn)

                ' Bound by column position like Sales, with the period in column 0 and the value
                ' in column 1.
                chtDisplay.DataSource = ds.Tables(0)

                chtDisplay.Series(0).XValueMember = ds.Tables(0).Columns(0).ToString
                chtDisplay.Series(0).YValueMembers = ds.Tables(0).Columns(1).ToString
                chtDisplay.Series(0).ToolTip = "Period Starting: #VALX" & vbCrLf & "Gift Card Sales = #VALY{C}"

                If ds.Tables(0).Rows.Count > 40 Then
                    chtDisplay.Series(0).MarkerStyle = DataVisualization.Charting.MarkerStyle.None
                    chtDisplay.Series(0).BorderWidth = 1
                End If

                chtDisplay.DataBind()
        End Select

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also runs at load, through the SelectedIndex set in the Load handler. Only Customer Visits
    ''' hides gbPeriod, matching a query that ignores the period. GroupBox1 is shown and GroupBox2
    ''' hidden for every listed report, and unlisted text changes nothing.
    ''' </summary>
    Private Sub cboDisplay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDisplay.SelectedIndexChanged
        '
        '   Based on what is selected, show or hide the period, date range and filter options
        '
        Dim Disptyp As String

        Disptyp = cboDisplay.Text

        Select Case Disptyp

            Case "Sales"
                gbPeriod.Visible = True
                GroupBox1.Visible = True
                GroupBox2.Visible = False
            Case "Trades"
                gbPeriod.Visible = True
                GroupBox1.Visible = True
                GroupBox2.Visible = False
            Case "Customer Visits (Top 50)"
                gbPeriod.Visible = False
                GroupBox1.Visible = True
                GroupBox2.Visible = False
            Case "Gift Cards Issued"
                gbPeriod.Visible = True
                GroupBox1.Visible = True
                GroupBox2.Visible = False

        End Select

    End Sub

End Class
