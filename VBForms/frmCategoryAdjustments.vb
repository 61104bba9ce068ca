' Lets the user set a price percentage, a trade percentage and an update flag for each item
' category, and keeps them in the VendorClasses user settings. Load merges the saved entries with
' every distinct category in the items table. The grid checks the two percentage columns while
' they are edited. Save writes the grid back as tab-separated strings, in the same field order
' that Load parses.
Imports System.Data.SqlClient
Public Class frmCategoryAdjustments
    Private ConnBRE As SqlConnection = New SqlClient.SqlConnection("Persist Security Info=False;Integrated Security=true;Server=(local)\fenvotia;Database=BRE")

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' A fresh collection replaces the old one, so only the rows now in the grid remain saved.
        VendorClasses.My.Settings.CatPercents = New Specialized.StringCollection
        For Each row As DataGridViewRow In dgvExclusions.Rows
            ' Grid columns are category, flag, price and trade, but each entry is written as
            ' category, price, trade and flag, which is the order Load reads. For example, a row
            ' ABC, True, 90, 110 is stored as ABC, 90, 110 and True, joined by tabs.
            VendorClasses.My.Settings.CatPercents.Add(row.Cells(0).Value.ToString & vbTab & row.Cells(2).Value.ToString & vbTab & row.Cells(3).Value.ToString & vbTab & row.Cells(1).Value.ToString)
        Next
        VendorClasses.My.Settings.Save()

        Me.Close()
    End Sub

    Private Sub frmCategoryAdjustments_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim MyAdjustmentItems As New List(Of CatAdjustment)
            dgvExclusions.Rows.Clear()
            If Not IsNothing(VendorClasses.My.Settings.CatPercents) Then
                Dim enum1 As Specialized.StringEnumerator = VendorClasses.My.Settings.CatPercents.GetEnumerator()
                While enum1.MoveNext
                    Dim data = enum1.Current.Split(vbTab)
                    Dim item As New CatAdjustment
                    item.CatID = data(0)
                    ' CInt throws on non-numeric text, and any exception here ends in the same
                    ' database message with the grid left empty.
                    item.PricePercent = CInt(data(1))
                    item.TradePercent = CInt(data(2))
                    ' Entries with only three fields keep the default update flag of True.
                    If data.Length = 4 Then
                        item.Update = CBool(data(3))
                    End If
                    MyAdjustmentItems.Add(item)
                End While
            End If
            ' Categories missing from the saved settings get the CatAdjustment defaults: 100 for
            ' price, 100 for trade and update on.
            Dim ds As DataSet = DBClasses.DBUtility.GetDataset("select distinct(category_abbr) from items", "Items", ConnBRE)
            For Each drItem As DataRow In ds.Tables(0).Rows
                ' The comparison is trimmed, so padded category codes from the database still
                ' match saved ones.
                If Not MyAdjustmentItems.Exists(Function(p) p.CatID.Trim() = drItem(0).ToString.Trim()) Then
                    Dim item As New CatAdjustment
                    item.CatID = drItem(0).ToString()
                    MyAdjustmentItems.Add(item)
                End If
            Next
            For Each item In MyAdjustmentItems
                ' The array order must match the grid columns, which CellValidating and Save index
                ' by position.
                dgvExclusions.Rows.Add({item.CatID, item.Update, item.PricePercent, item.TradePercent})
            Next
            Me.dgvExclusions.Sort(Me.dgvExclusions.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        Catch ex As Exception
            MsgBox("Error contacting database.", , "Error")
            Exit Sub
        End Try
    End Sub

    Private Sub dataGridView1_CellValidating(ByVal sender As Object, _
      ByVal e As DataGridViewCellValidatingEventArgs) Handles dgvExclusions.CellValidating

        ' Only the price and trade columns are checked, and e.Cancel keeps the user in the cell
        ' until the value passes.
        If e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 Then
            If Not IsNumeric(e.FormattedValue.ToString()) Then
                dgvExclusions.Rows(e.RowIndex).ErrorText = "Percentages must be a valid number"
                e.Cancel = True
            Else
                ' The accepted range is 0 to 30000 inclusive; Math.Round rounds fractions half to even,
                ' so 12.5 becomes 12.
                If Math.Round(CDbl(e.FormattedValue.ToString())) < 0 Then
                    dgvExclusions.Rows(e.RowIndex).ErrorText = "Percentages must be at least zero"
                    e.Cancel = True
                End If
                ' Both checks use the rounded value, so 30000.5 rounds to 30000 and passes, while
                ' 30000.6 fails.
                If Math.Round(CDbl(e.FormattedValue.ToString())) > 30000 Then
                    dgvExclusions.Rows(e.RowIndex).ErrorText = "Percentages must be less than 30000%"
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub dataGridView1_CellEndEdit(ByVal sender As Object, _
        ByVal e As DataGridViewCellEventArgs) Handles dgvExclusions.CellEndEdit

        ' This clears the message that validation set on the row once the edit is accepted.
        dgvExclusions.Rows(e.RowIndex).ErrorText = String.Empty
    End Sub
End Class
''' <summary>
''' The field defaults are what categories first found in the database receive.
''' </summary>
Public Class CatAdjustment
    Public CatID As String
    Public TradePercent As Integer = 100
    Public PricePercent As Integer = 100
    Public Update As Boolean = True
End Class
