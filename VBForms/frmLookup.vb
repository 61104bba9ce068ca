' Lets a user filter inventory items by name, description, manufacturer or item number, and by
' department, category, active flag and stock, then runs the query and shows the results in
' frmList. Load fills the department and category combos from two datasets held in fields.
' GenerateSQL later maps each combo's selected index back to a row of those same datasets, so the
' two must stay in step. Search puts the SQL text, the fetched rows and the total count into
' shared Global fields before frmList is shown. Closing the form returns to frmList if one exists,
' otherwise to frmGenerate.
Option Strict On
Imports System.Data.SqlClient
Imports CorpPOCO

Public Class frmLookup
    ''' <summary>
    ''' Department rows in the order their descriptions were added to cboDept, after the leading
    ''' "All" entry, which GenerateSQL relies on.
    ''' </summary>
    Dim dsDepts As DataSet
    Dim dsCats As DataSet
    Private Sub frmLookup_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Me.Enabled = False

        ' Testing the My.Forms backing field, rather than frmList itself, avoids creating a
        ' default list form just to check whether one exists.
        If My.Forms.m_frmList Is Nothing Then
            frmGenerate.Show()
            Me.Hide()
            Me.Enabled = True
        Else
            frmList.Show()
            Me.Hide()
            Me.Enabled = True
        End If
    End Sub

    Private Sub frmLookup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each match combo starts on its first entry. GenerateSQL adds a condition only when the
        ' combo text is Equals, Starts With or Contains.
        cboBarcode.SelectedIndex = 0
        cboDescription.SelectedIndex = 0
        cboManufacturer.SelectedIndex = 0
        cboTitle.SelectedIndex = 0
        Dim SQL As String = "Select * from Departments"
        dsDepts = DBClasses.DBUtility.GetDataset(SQL, "Depts", [Global].GConn)
        SQL = "Select * from Categories"
        dsCats = DBClasses.DBUtility.GetDataset(SQL, "Cats", [Global].GConn)
        ' "All" takes index 0, so department row i sits at combo index i + 1, and GenerateSQL
        ' subtracts 1.
        cboDept.Items.Add("All")
        Dim drDept As DataRow
        For Each drDept In dsDepts.Tables("Depts").Rows
            cboDept.Items.Add(drDept("Description"))
        Next
        cboDept.SelectedIndex = 0
        cboCat.Items.Add("All")
        Dim drCat As DataRow
        For Each drCat In dsCats.Tables("Cats").Rows
            cboCat.Items.Add(drCat("Description"))
        Next
        cboCat.SelectedIndex = 0

        lblDesc.Text = "Description"
        lblMan.Text = "Manufacturer"
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Clears the shared fList before closing, so the close handler runs with no list left in
        ' Global.
        [Global].fList = Nothing
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The form stays disabled while the queries run and is enabled again afterwards, even when
        ' no items were found.
        Me.Enabled = False
        Search()
        Me.Enabled = True
    End Sub

    Private Sub Search()
        Dim sLookup As String = GenerateSQL()
        [Global].SQLItems = "Select ItemNum, Itemname, In_Stock, Used_In_Stock, Cost, Used_Cost, ItemDesc1, Dept_ID, Cat_ID from Inventory" & sLookup
        [Global].dsItems = DBClasses.DBUtility.GetDataset([Global].SQLItems, "Items", [Global].GConn, 0, [Global].NumRecordsToShow)
        Dim numrecords As Integer = [Global].dsItems.Tables("Items").Rows.Count
        ' With no matches the count is set to 0 and the form stays open, so the user can change
        ' the criteria.
        If numrecords = 0 Then
            [Global].RecordCount = 0
            MsgBox("No Items Found Matching your Search Criteria", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        Else
            ' The count query uses the same where clause, so RecordCount is the total number of
            ' matches even though dsItems was fetched with NumRecordsToShow.
            [Global].RecordCount = DBClasses.DBUtility.ExecuteCount("Select Count(ItemNum) from Inventory " & sLookup, [Global].GConn)
        End If
        Me.Hide()
        ' A list left from an earlier search is made anew, so that its grid lists these results.
        If My.Forms.m_frmList IsNot Nothing Then frmList.Dispose()
        frmList.Show()
    End Sub

    Private Function SqlText(ByVal value As String) As String
        ' Doubling each quote keeps the text inside its SQL literal. For example, O'Neil becomes
        ' O''Neil.
        Return value.Replace("'", "''")
    End Function

    Private Function GenerateSQL() As String
        ' Every later clause begins with " And", so this base condition must always be present.
        Dim sWhere As String = " Where Store_ID = '1001'"
        'Title
        If txtTitle.Text.Trim <> "" Then
            ' A mode text other than the three cases adds no condition. For example, "Lamp" with
            ' Starts With appends " And ItemName Like 'Lamp%'".
            Select Case cboTitle.Text
                Case "Equals"
                    sWhere &= " And ItemName = " & "'" & SqlText(txtTitle.Text) & "'"
                Case "Starts With"
                    sWhere &= " And ItemName Like " & "'" & SqlText(txtTitle.Text) & "%'"
                Case "Contains"
                    sWhere &= " And ItemName like " & "'%" & SqlText(txtTitle.Text) & "%'"
            End Select
        End If
        'Description
        If txtDescription.Text.Trim <> "" Then
            Select Case cboDescription.Text
                Case "Equals"
                    sWhere &= " And ItemDesc1 = " & "'" & SqlText(txtDescription.Text) & "'"
                Case "Starts With"
                    sWhere &= " And ItemDesc1 Like " & "'" & SqlText(txtDescription.Text) & "%'"
                Case "Contains"
                    sWhere &= " And ItemDesc1 Like " & "'%" & SqlText(txtDescription.Text) & "%'"
            End Select
        End If
        'Manufacturer
        If txtManufacturer.Text.Trim <> "" Then
            Select Case cboManufacturer.Text
                Case "Equals"
                    sWhere &= " And Manufacturer = " & "'" & SqlText(txtManufacturer.Text) & "'"
                Case "Starts With"
                    sWhere &= " And Manufacturer Like " & "'" & SqlText(txtManufacturer.Text) & "%'"
                Case "Contains"
                    sWhere &= " And Manufacturer Like " & "'%" & SqlText(txtManufacturer.Text) & "%'"
            End Select
        End If
        'Barcode
        If txtBarcode.Text.Trim <> "" Then
            Select Case cboBarcode.Text
                Case "Equals"
                    sWhere &= " And ItemNum = " & "'" & SqlText(txtBarcode.Text) & "'"
                Case "Starts With"
                    sWhere &= " And ItemNum Like " & "'" & SqlText(txtBarcode.Text) & "%'"
                Case "Contains"
                    sWhere &= " And ItemNum Like " & "'%" & SqlText(txtBarcode.Text) & "%'"
            End Select
        End If

        'Dept and Category
        If cboDept.Text <> "All" Then
            ' Index 3 in cboDept picks row 2 of Depts, because of the leading "All" entry.
            sWhere &= " And Dept_ID = " & "'" & SqlText(dsDepts.Tables("Depts").Rows(cboDept.SelectedIndex - 1)("Dept_ID").ToString) & "'"
        End If
        If cboCat.Text <> "All" Then
            sWhere &= " And Cat_ID = " & "'" & SqlText(dsCats.Tables("Cats").Rows(Me.cboCat.SelectedIndex - 1)("Cat_ID").ToString) & "'"
        End If

        If Me.chkActive.Checked Then
            sWhere &= " And Active = 1"
        End If

        If Me.chkInStock.Checked Then
            ' If neither radio button is checked, an item matches when either stock count is above
            ' zero.
            If rdoNew.Checked Then
                sWhere &= " And In_Stock > 0"
            ElseIf rdoUsed.Checked Then
                sWhere &= " And Used_In_Stock > 0"
            Else
                sWhere &= " And (In_Stock > 0 Or Used_In_Stock > 0)"
            End If
        End If

        Return sWhere
    End Function

    Private Sub Enter_Clicked(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtBarcode.KeyPress, txtDescription.KeyPress, txtManufacturer.KeyPress, txtTitle.KeyPress
        ' Enter in any of the four text boxes runs the same search as OK, but without disabling
        ' the form.
        If e.KeyChar = ChrW(Keys.Enter) Then
            Search()
        End If
    End Sub

    Private Sub chkInStock_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInStock.CheckedChanged
        ' The panel's enabled state follows the checkbox, and GenerateSQL reads the radio buttons
        ' only while the box is checked.
        If chkInStock.Checked Then
            pnlInStock.Enabled = True
        Else
            pnlInStock.Enabled = False
        End If
    End Sub

End Class
