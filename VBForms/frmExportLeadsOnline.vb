Imports System.Data.SqlClient

Public Class frmExportLeadsOnline

    Dim FilePath As String
    Dim DownloadedPath As String
    Dim ConvertedPath As String
    Dim Conn As SqlClient.SqlConnection
    Dim SYDETOServerFile As String = "ftp://files.example/FenvoTia.zip"
    Public FTPUserName As String
    Public FTPPassword As String
    Public dsText As DataSet
    Private FileDate As Date
    Private numFiles As Integer

    ''' <summary>
    ''' Takes the SQL Server name to connect to and sets TopLevel to False, so the form must be
    ''' placed inside a parent container to be shown.
    ''' </summary>
    Public Sub New(ByVal Servername As String)
        ' This call is required by the Windows Form Designer.
        Me.TopLevel = False
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Conn = Utilities.Database.CreateConnection(Servername, "ESC_V20", "sa", "DB_PASSWORD_PLACEHOLDER")
    End Sub

    Private Sub frmExportLeadsOnline_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.TopLevel = False
        ' Both pickers start at today, so an export without changes covers only the current day.
        DateTimePicker1.Value = Now.Date
        DateTimePicker2.Value = Now.Date

    End Sub

    ''' <summary>
    ''' Queries trade-in sales in the picked date range, writes them as a quoted CSV in the user's
    ''' local app-data folder, then opens that file.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click



        Dim EncryptInstance As New CryptMod.modCrypt
        Dim CustDS As New DataSet
        ' The left join keeps item lines that have no serial-sale record; their serialnum comes
        ' back null and is written as an empty field.
        Using Cmd As New SqlCommand("select * from (((invoice_itemized join invoice_totals on invoice_itemized.invoice_number = invoice_totals.invoice_number) join customer on invoice_totals.custnum = customer.custnum) join inventory on inventory.itemnum = invoice_itemized.itemnum) left join invoice_serial_sales on invoice_itemized.invoice_number = invoice_serial_sales.invoice_number and invoice_itemized.linenum = invoice_serial_sales.linenum where trade_in = 1 and status = 'c' and datetime > @StartDate and datetime < @EndDate", Conn)
            Cmd.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DateTimePicker1.Value.Date
            ' The end bound is 23:59:59 on the chosen day. Both comparisons are strict, so a
            ' record stamped exactly at midnight on the start day is left out.
            Cmd.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DateTimePicker2.Value.Date.AddHours(23).AddMinutes(59).AddSeconds(59)
            Using Adapter As New SqlDataAdapter(Cmd)
                Adapter.Fill(CustDS, "Changes")
            End Using
        End Using

        ' The file name is the current time to the second, in the pattern yyyyMMddHHmmss. Two
        ' exports within the same second would reuse the same name.
        Dim FileDestination As String = Application.LocalUserAppDataPath & "\" & Format(Now, "yyyyMMddHHmmss") & ".csv"
        If System.IO.File.Exists(FileDestination) Then
            System.IO.File.Delete(FileDestination)
        End If

        Using SW As New IO.StreamWriter(FileDestination, False)
        ' There are 19 header columns. Every record line below must write its fields in this same
        ' order.
        SW.WriteLine("""ticket_type"",""ticket_number"",""enter_date"",""clerk_nm"",""firstname"",""lastname"",""address1"",""address2"",""city"",""state"",""zip"",""phone"",""item_sku"",""serial_number"",""item_description"",""item_category"",""amount_of_loan"",""id_type"",""id_number""")
        Dim myDetail As String = ""
        For Each row As DataRow In CustDS.Tables(0).Rows
            myDetail = ""
            ' ticket_type is always "1", item_sku is always empty and item_category is always "0".
            ' item_description joins dept_id and diffitemname with no separator.
            myDetail &= """1"",""" & CsvText(row("invoice_number").ToString) & """,""" & CDate(row("datetime").ToString).ToString("MM/dd/yyyy") & """,""" &
                CsvText(row("cashier_id").ToString) & """,""" & CsvText(row("first_name").ToString) & """,""" & CsvText(row("last_name").ToString) & """,""" &
                CsvText(row("address_1").ToString) & """,""" & CsvText(row("address_2").ToString) & """,""" & CsvText(row("city").ToString) & """,""" &
                CsvText(row("state").ToString) & """,""" & CsvText(row("zip_code").ToString) & """,""" & CsvText(row("phone_1").ToString) & """,""" &
                "" & """,""" & CsvText(row("serialnum").ToString) & """,""" & CsvText(row("dept_id").ToString & row("diffitemname").ToString) &
                """,""0"",""" & CsvText(row("priceper").ToString) & ""","""
            ' id_type uses Misc2 as it stands when it is present, and otherwise the decrypted
            ' UserDefined2. If both are empty, the field is left blank.
            If row("Misc2").ToString <> "" Then
                myDetail &= (row("Misc2").ToString)
            ElseIf row("UserDefined2").ToString <> "" Then
                myDetail &= (EncryptInstance.DecryptString(row("UserDefined2").ToString, EncryptInstance.GetCryptoKey()))
            End If
            myDetail &= ""","""
            ' id_number follows the same rule, using Misc1 first and then the decrypted
            ' UserDefined1.
            If row("Misc1").ToString <> "" Then
                myDetail &= (row("Misc1").ToString)
            ElseIf row("UserDefined1").ToString <> "" Then
                myDetail &= (EncryptInstance.DecryptString(row("UserDefined1").ToString, EncryptInstance.GetCryptoKey()))
            End If
            myDetail &= """"
            SW.WriteLine(myDetail)
        Next
        SW.Close()
        End Using

        MsgBox("Report was saved as " & FileDestination, , "FenvoTia")
        ' Opens the CSV with whatever program the system associates with .csv files.
        System.Diagnostics.Process.Start(FileDestination)

    End Sub

    ''' <summary>
    ''' Only doubles embedded quotes, so 12" becomes 12"". The caller adds the surrounding quotes.
    ''' </summary>
    Private Function CsvText(ByVal Value As String) As String
        Return Value.Replace("""", """""")
    End Function

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub


End Class
