' Wraps a CorpPOCO.StoreTransferItem for COM callers as pass-through properties for one item in a
' transfer: its ID, its new and used costs, and its new and used quantities, both sent and
' received.
Imports Clients.Credentials
Imports Microsoft.VisualBasic
<Microsoft.VisualBasic.ComClass("4bac1c20-334e-4bae-a255-d1dc1f0c08ba", "28e16272-d7b5-449c-8729-bbcbc6f82171", "ec7af1cc-26a9-4f64-8015-3a8757fb3912")> _
Public Class StoreTransferItem
  ''' <summary>
  ''' COM Class Id for StoreTransferItem
  ''' </summary>
  Public Const ClassId As String = "4bac1c20-334e-4bae-a255-d1dc1f0c08ba"
  ''' <summary>
  ''' COM Class Interface Id for StoreTransferItem
  ''' </summary>
  Public Const InterfaceId As String = "28e16272-d7b5-449c-8729-bbcbc6f82171"
  ''' <summary>
  ''' COM Class Events Interface Id for StoreTransferItem
  ''' </summary>
  Public Const EventsId As String = "ec7af1cc-26a9-4f64-8015-3a8757fb3912"
  Public myStoreTransferItem As CorpPOCO.StoreTransferItem

  Sub New()
    myStoreTransferItem = New CorpPOCO.StoreTransferItem
  End Sub
  ''' <summary>
  ''' Keeps pStoreTransferItem itself; the instance made on the previous line is discarded.
  ''' </summary>
  Sub New(pStoreTransferItem As CorpPOCO.StoreTransferItem)
    myStoreTransferItem = New CorpPOCO.StoreTransferItem
    myStoreTransferItem = pStoreTransferItem
  End Sub
  Property ItemID As String
    Get
      Return myStoreTransferItem.ItemID
    End Get
    Set(ByVal value As String)
      myStoreTransferItem.ItemID = value
    End Set
  End Property
  Property NewCost As Double
    Get
      Return myStoreTransferItem.NewCost
    End Get
    Set(ByVal value As Double)
      myStoreTransferItem.NewCost = value
    End Set
  End Property
  ''' <summary>
  ''' Quantities are Single while costs are Double, so quantities keep only about seven significant
  ''' digits. For example, setting 1234567.8 stores 1234567.75.
  ''' </summary>
  Property NewQuantityReceived As Single
    Get
      Return myStoreTransferItem.NewQuantityReceived
    End Get
    Set(ByVal value As Single)
      myStoreTransferItem.NewQuantityReceived = value
    End Set
  End Property
  Property NewQuantity As Single
    Get
      Return myStoreTransferItem.NewQuantity
    End Get
    Set(ByVal value As Single)
      myStoreTransferItem.NewQuantity = value
    End Set
  End Property
  ''' <summary>
  ''' Holds the same kind of integer key as StoreTransfer.StoreTransferID. Nothing here checks that
  ''' it refers to an existing transfer.
  ''' </summary>
  Property StoreTransferID As Integer
    Get
      Return myStoreTransferItem.StoreTransferID
    End Get
    Set(ByVal value As Integer)
      myStoreTransferItem.StoreTransferID = value
    End Set
  End Property
  ''' <summary>
  ''' None of these setters validate their input, so negative or zero costs and quantities reach the
  ''' wrapped object unchanged.
  ''' </summary>
  Property UsedCost As Double
    Get
      Return myStoreTransferItem.UsedCost
    End Get
    Set(ByVal value As Double)
      myStoreTransferItem.UsedCost = value
    End Set
  End Property
  Property UsedQuantity As Single
    Get
      Return myStoreTransferItem.UsedQuantity
    End Get
    Set(ByVal value As Single)
      myStoreTransferItem.UsedQuantity = value
    End Set
  End Property
  Property UsedQuantityReceived As Single
    Get
      Return myStoreTransferItem.UsedQuantityReceived
    End Get
    Set(ByVal value As Single)
      myStoreTransferItem.UsedQuantityReceived = value
    End Set
  End Property
End Class
