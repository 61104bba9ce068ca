' Wraps a CorpPOCO.StoreTransfer for COM callers, exposing its received date, source, destination
' and ID as read/write properties that go straight to the wrapped object.
Imports Clients.Credentials
Imports Microsoft.VisualBasic
<Microsoft.VisualBasic.ComClass("752b758b-9c12-4609-8962-983d97f00ca8", "a5fe33cf-8552-495e-a73b-2357ce73cb54", "a1b10907-4432-4356-bf58-594b285c7087")> _
Public Class StoreTransfer
  ''' <summary>
  ''' COM Class Id for StoreTransfer
  ''' </summary>
  Public Const ClassId As String = "752b758b-9c12-4609-8962-983d97f00ca8"
  ''' <summary>
  ''' COM Class Interface Id for StoreTransfer
  ''' </summary>
  Public Const InterfaceId As String = "a5fe33cf-8552-495e-a73b-2357ce73cb54"
  ''' <summary>
  ''' COM Class Events Interface Id for StoreTransfer
  ''' </summary>
  Public Const EventsId As String = "a1b10907-4432-4356-bf58-594b285c7087"
  Public myStoreTransfer As CorpPOCO.StoreTransfer

  Sub New()
    myStoreTransfer = New CorpPOCO.StoreTransfer
  End Sub
  ''' <summary>
  ''' The instance created first is replaced at once by pStoreTransfer, so the wrapper reads and
  ''' writes the object it was given.
  ''' </summary>
  Sub New(pStoreTransfer As CorpPOCO.StoreTransfer)
    myStoreTransfer = New CorpPOCO.StoreTransfer
    myStoreTransfer = pStoreTransfer
  End Sub
  ''' <summary>
  ''' The inner value is nullable. When it has no value, the getter returns Date.MinValue. The
  ''' setter always stores a value, so a COM caller cannot clear it back to empty.
  ''' </summary>
  Property DateReceived As Date
    Get
      Return myStoreTransfer.DateReceived.GetValueOrDefault()
    End Get
    Set(ByVal value As Date)
      myStoreTransfer.DateReceived = value
    End Set
  End Property
  Property Destination As String
    Get
      Return myStoreTransfer.Destination
    End Get
    Set(ByVal value As String)
      myStoreTransfer.Destination = value
    End Set
  End Property
  Property Source As String
    Get
      Return myStoreTransfer.Source
    End Get
    Set(ByVal value As String)
      myStoreTransfer.Source = value
    End Set
  End Property
  Property StoreTransferID As Integer
    Get
      Return myStoreTransfer.StoreTransferID
    End Get
    Set(ByVal value As Integer)
      myStoreTransfer.StoreTransferID = value
    End Set
  End Property
End Class
