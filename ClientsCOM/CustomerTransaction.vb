''' <summary>
''' Wraps a CorpPOCO.CustomerTransaction so COM callers can build or read one; every property reads
''' or writes the wrapped object, and CorpSClient.SaveCustomerTransaction sends that inner object,
''' not the wrapper. A wrapper made with no argument starts with a new empty POCO; one made from an
''' existing POCO holds the value passed in.
''' </summary>
<ComClass(CustomerTransaction.ClassId, CustomerTransaction.InterfaceId, CustomerTransaction.EventsId)> _
Public Class CustomerTransaction

    Public Const ClassId As String = "685cb52f-c663-4a40-b3ce-6b2e5f162876"
    Public Const InterfaceId As String = "e11af40c-1b7f-44d7-8c08-52e4ffb07150"
    Public Const EventsId As String = "dd08fb3a-d49f-4a72-93a5-f1bf26c38f15"
    Public myCustomerTransaction As New CorpPOCO.CustomerTransaction

    Public Sub New()

    End Sub
    Public Sub New(pCustomerTransaction As CorpPOCO.CustomerTransaction)
        myCustomerTransaction = pCustomerTransaction
    End Sub
    Public Property Amount As Double
        Get
            Return myCustomerTransaction.Amount
        End Get
        Set(value As Double)
            myCustomerTransaction.Amount = value
        End Set
    End Property

    Public Property CustomerID As String
        Get
            Return myCustomerTransaction.CustomerID
        End Get
        Set(value As String)
            myCustomerTransaction.CustomerID = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the POCO's Date member under the name TransactionDate.
    ''' </summary>
    Public Property TransactionDate As Date
        Get
            Return myCustomerTransaction.Date
        End Get
        Set(value As Date)
            myCustomerTransaction.Date = value
        End Set
    End Property

    Public Property StoreID As String
        Get
            Return myCustomerTransaction.StoreID
        End Get
        Set(value As String)
            myCustomerTransaction.StoreID = value
        End Set
    End Property

    Public Property TransactionID As Integer
        Get
            Return myCustomerTransaction.TransactionID
        End Get
        Set(value As Integer)
            myCustomerTransaction.TransactionID = value
        End Set
    End Property

    Public Property InvoiceID As Integer
        Get
            ' InvoiceID is nullable in the POCO: with no value the getter returns 0, and the
            ' setter always stores a value, so this wrapper cannot clear it back to none.
            Return myCustomerTransaction.InvoiceID.GetValueOrDefault()
        End Get
        Set(value As Integer)
            myCustomerTransaction.InvoiceID = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return myCustomerTransaction.Type
        End Get
        Set(value As String)
            myCustomerTransaction.Type = value
        End Set
    End Property
End Class
