''' <summary>
''' Fulfils the Amazon orders: as frmFulfillOrder, with the item completed in frmImportAmazonItem
''' (which marks it as an Amazon item).
''' </summary>
Public Class frmFulfillOrderAmazon
    Inherits frmFulfillOrder

    Public Sub New()
        MyBase.New()
        Me.Name = "frmFulfillOrderAmazon"
        Me.Text = "Fulfill Amazon Orders"
    End Sub

    Protected Overrides Function ImportItem(StoreItem As CorpPOCO.Item) As Boolean
        Dim ShopItem As New CommercePOCO.AZItem
        CopyItem(StoreItem, ShopItem)
        Return New frmImportAmazonItem(ShopItem).ShowDialog() = DialogResult.OK
    End Function
End Class
