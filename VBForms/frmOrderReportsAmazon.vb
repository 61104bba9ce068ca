''' <summary>
''' The Amazon order reports: the store server's orders with their item list and packing slips, as
''' frmOrderReports shows them.
''' </summary>
Public Class frmOrderReportsAmazon
    Inherits frmOrderReports

    Public Sub New()
        MyBase.New()
        Me.Name = "frmOrderReportsAmazon"
        Me.Text = "Amazon Order Reports"
    End Sub
End Class
