''' <summary>
''' Exposes a CorpPOCO.GiftCardTransaction to COM callers, with each property forwarding to the
''' wrapped myGiftCardTransaction. The parameterless constructor keeps the empty transaction made by
''' the field initializer; the other constructor wraps the one given.
''' </summary>
<ComClass(GiftCardTransaction.ClassId, GiftCardTransaction.InterfaceId, GiftCardTransaction.EventsId)> _
Public Class GiftCardTransaction
    Public Const ClassId As String = "7aaba369-7c3d-4959-bd57-2110d4759b1c"
    Public Const InterfaceId As String = "c97eaae5-bed0-462e-84dd-fa3ec9e2fb82"
    Public Const EventsId As String = "6bf9be75-0cf2-46b8-9c88-38b7414b1130"

    Public myGiftCardTransaction As New CorpPOCO.GiftCardTransaction
    Sub New()

    End Sub
    Sub New(pGiftCardTransaction As CorpPOCO.GiftCardTransaction)
        myGiftCardTransaction = pGiftCardTransaction
    End Sub
    Property Amount As Double
        Get
            Return myGiftCardTransaction.Amount
        End Get
        Set(value As Double)
            myGiftCardTransaction.Amount = value
        End Set
    End Property
    Property GiftCardID As String
        Get
            Return myGiftCardTransaction.GiftCardID
        End Get
        Set(value As String)
            myGiftCardTransaction.GiftCardID = value
        End Set
    End Property
    ''' <summary>
    ''' Maps to the wrapped object's Date member under a different name, so COM callers see it as
    ''' TransactionDate.
    ''' </summary>
    Property TransactionDate As DateTime
        Get
            Return myGiftCardTransaction.Date
        End Get
        Set(value As DateTime)
            myGiftCardTransaction.Date = value
        End Set
    End Property
    Property StoreID As String
        Get
            Return myGiftCardTransaction.StoreID
        End Get
        Set(value As String)
            myGiftCardTransaction.StoreID = value
        End Set
    End Property
    Property TransactionID As Integer
        Get
            Return myGiftCardTransaction.TransactionID
        End Get
        Set(value As Integer)
            myGiftCardTransaction.TransactionID = value
        End Set
    End Property
    ''' <summary>
    ''' InvoiceID is nullable on the wrapped object, and GetValueOrDefault turns a missing invoice
    ''' into 0, so a caller cannot tell "no invoice" from invoice 0. The setter always stores a
    ''' value, so this class cannot set the field back to empty.
    ''' </summary>
    Property InvoiceID As Integer
        Get
            Return myGiftCardTransaction.InvoiceID.GetValueOrDefault()
        End Get
        Set(value As Integer)
            myGiftCardTransaction.InvoiceID = value
        End Set
    End Property
    Property Type As String
        Get
            Return myGiftCardTransaction.Type
        End Get
        Set(value As String)
            myGiftCardTransaction.Type = value
        End Set
    End Property

End Class
