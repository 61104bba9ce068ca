''' <summary>
''' Exposes a CorpPOCO.GiftCard to COM callers. Every property reads and writes the matching member
''' of the wrapped myGiftCard, so this class keeps no state of its own.
''' </summary>
<ComClass(GiftCard.ClassId, GiftCard.InterfaceId, GiftCard.EventsId)> _
Public Class GiftCard
    Public Const ClassId As String = "dfe4a29f-1899-434e-afd5-b69328881abc"
    Public Const InterfaceId As String = "283ccaec-e1ee-468e-85da-96dbe41eaa88"
    Public Const EventsId As String = "8b2e9350-ca1d-445b-86ea-e7654eed662f"

    Public myGiftCard As New CorpPOCO.GiftCard
    Sub New()

    End Sub
    ''' <summary>
    ''' Wraps an existing gift card in place of the empty one made by the field initializer; the
    ''' parameterless constructor keeps that empty one.
    ''' </summary>
    Sub New(pGiftCard As CorpPOCO.GiftCard)
        myGiftCard = pGiftCard
    End Sub
    Property GiftCardID As String
        Get
            Return myGiftCard.GiftCardID
        End Get
        Set(value As String)
            myGiftCard.GiftCardID = value
        End Set
    End Property
    ''' <summary>
    ''' Balance passes straight through as a Double, with no rounding or range check at this level.
    ''' </summary>
    Property Balance As Double
        Get
            Return myGiftCard.Balance
        End Get
        Set(value As Double)
            myGiftCard.Balance = value
        End Set
    End Property
    Property DateCreated As DateTime
        Get
            Return myGiftCard.DateCreated
        End Get
        Set(value As DateTime)
            myGiftCard.DateCreated = value
        End Set
    End Property
    Property StoreID As String
        Get
            Return myGiftCard.StoreID
        End Get
        Set(value As String)
            myGiftCard.StoreID = value
        End Set
    End Property
End Class
