''' <summary>
''' This is a COM wrapper around CorpPOCO.Customer. Every property reads and writes straight through
''' to myCustomer, so edits made here are what SaveCustomer and UpdateCustomer send.
''' </summary>
<ComClass(Customer.ClassId, Customer.InterfaceId, Customer.EventsId)> _
Public Class Customer

    ''' <summary>
    ''' These three values are what the ComClass attribute on this class reads as its class,
    ''' interface and event identifiers, so a registered COM caller keeps finding Customer only
    ''' while all three stay the same.
    ''' </summary>
    Public Const ClassId As String = "22239dfb-d74e-452f-bd74-86b856caa199"
    Public Const InterfaceId As String = "6d56475b-d11e-4aa8-81be-b5e2b1528bbc"
    Public Const EventsId As String = "7b717aba-9e3e-442f-bab8-147fac1dccdc"
    ''' <summary>
    ''' The field is public so CorpSClient can pass the inner object to the service. It starts as a
    ''' new instance, so a Customer built with the parameterless constructor is empty but usable.
    ''' </summary>
    Public myCustomer As New CorpPOCO.Customer
    ''' <summary>
    ''' Like every plain property below, this passes the value straight through without checks, so
    ''' an empty string or Nothing is stored as given and goes out unchanged on the next save.
    ''' </summary>
    Public Property DCNumber As String
        Get
            Return myCustomer.DCNumber
        End Get
        Set(value As String)
            myCustomer.DCNumber = value
        End Set
    End Property

    ''' <summary>
    ''' COM creates objects through a public parameterless constructor. The field initializer has
    ''' already built a fresh inner customer, so a caller can fill in properties and pass this
    ''' object to SaveCustomer without further setup.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The given object is wrapped, not copied, so later edits change the caller's instance too. If
    ''' it is Nothing, every property access throws.
    ''' </summary>
    Public Sub New(pCustomer As CorpPOCO.Customer)
        ' The field initializer has already run at this point, so the empty customer it built is
        ' replaced here and dropped. CorpSClient.GetCustomer takes this path only when the service
        ' returned an object.
        myCustomer = pCustomer

    End Sub
    Public Property DCItemID As String
        Get
            Return myCustomer.DCItemID
        End Get
        Set(value As String)
            myCustomer.DCItemID = value
        End Set
    End Property

    ''' <summary>
    ''' GetValueOrDefault gives the same result as the explicit check in DateOpened: an expiry with
    ''' no value reads as Date.MinValue, and writing that back stores Date.MinValue instead of
    ''' leaving the expiry empty.
    ''' </summary>
    Public Property DCExpDate As Date
        Get
            Return myCustomer.DCExpDate.GetValueOrDefault()
        End Get
        Set(value As Date)
            myCustomer.DCExpDate = value
        End Set
    End Property

    ''' <summary>
    ''' CorpSClient.SearchCustomer takes the CustomerID from the search result and fetches the full
    ''' customer by it through GetCustomer, so this value is the key those lookups match on.
    ''' </summary>
    Public Property CustomerID As String
        Get
            Return myCustomer.CustomerID

        End Get
        Set(value As String)
            myCustomer.CustomerID = value
        End Set
    End Property

    Public Property FirstName As String
        Get
            Return myCustomer.FirstName
        End Get

        Set(value As String)
            myCustomer.FirstName = value
        End Set
    End Property

    ''' <summary>
    ''' A read followed by a write changes the data. With no stored balance the getter returns 0,
    ''' and assigning that 0 back makes HasValue true, so the next save sends 0 rather than no
    ''' value.
    ''' </summary>
    Public Property Balance As Double
        Get
            ' A customer with no stored balance reads as 0.
            If Not myCustomer.Balance.HasValue Then
                Return 0

            Else : Return myCustomer.Balance.GetValueOrDefault()
            End If
        End Get
        Set(value As Double)
            myCustomer.Balance = value
        End Set
    End Property

    Public Property Company As String
        Get
            Return myCustomer.Company
        End Get
        Set(value As String)
            myCustomer.Company = value
        End Set
    End Property

    ''' <summary>
    ''' The setter always wraps the Double as a value, so once a credit limit is set there is no way
    ''' to clear it back to no value through this wrapper.
    ''' </summary>
    Public Property CreditLimit As Double
        Get
            ' The credit limit follows the same rule as Balance: none stored reads as 0.
            If Not myCustomer.CreditLimit.HasValue Then
                Return 0

            Else : Return myCustomer.CreditLimit.GetValueOrDefault()
            End If
        End Get
        Set(value As Double)
            myCustomer.CreditLimit = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike DateOpened, this getter has no HasValue check and returns the inner member directly.
    ''' </summary>
    Public Property DateCreated As Date
        Get
            Return myCustomer.DateCreated
        End Get
        Set(value As Date)
            myCustomer.DateCreated = value
        End Set
    End Property

    Public Property DateOpened As Date
        Get
            ' A COM Date cannot be null, so a missing DateOpened comes back as the default Date
            ' (Date.MinValue). Callers must treat that value as "not set".
            If Not myCustomer.DateOpened.HasValue Then Return New Date
            Return myCustomer.DateOpened.Value
        End Get
        Set(value As Date)
            ' The setter always stores a value. Assigning the default Date saves Date.MinValue
            ' rather than clearing the field back to no value.
            myCustomer.DateOpened = value
        End Set
    End Property

    ''' <summary>
    ''' DiscountLevel and DiscountPercent are separate inner members. Setting one does not change
    ''' the other, and neither is checked against a range or list here.
    ''' </summary>
    Public Property DiscountLevel As String
        Get
            Return myCustomer.DiscountLevel
        End Get
        Set(value As String)
            myCustomer.DiscountLevel = value
        End Set
    End Property

    Public Property DiscountPercent As Single
        Get
            Return myCustomer.DiscountPercent
        End Get
        Set(value As Single)
            myCustomer.DiscountPercent = value
        End Set
    End Property

    Public Property LastName As String
        Get
            Return myCustomer.LastName
        End Get
        Set(value As String)
            myCustomer.LastName = value
        End Set
    End Property

    Public Property LocationCreated As String
        Get
            Return myCustomer.LocationCreated
        End Get
        Set(value As String)
            myCustomer.LocationCreated = value
        End Set
    End Property

    ''' <summary>
    ''' On this side a Boolean has no missing state, so whatever the inner object holds is returned
    ''' and every assignment overwrites it.
    ''' </summary>
    Public Property TaxExempt As Boolean
        Get
            Return myCustomer.TaxExempt
        End Get
        Set(value As Boolean)
            myCustomer.TaxExempt = value
        End Set
    End Property

    Public Property AccountActive As Boolean
        Get
            Return myCustomer.AccountActive
        End Get
        Set(value As Boolean)
            myCustomer.AccountActive = value
        End Set
    End Property

    ''' <summary>
    ''' Active and AccountActive map to two different inner members, so setting one leaves the other
    ''' as it was.
    ''' </summary>
    Public Property Active As Boolean
        Get
            Return myCustomer.Active
        End Get
        Set(value As Boolean)
            myCustomer.Active = value
        End Set
    End Property

    Public Property Address1 As String
        Get
            Return myCustomer.Address1
        End Get
        Set(value As String)
            myCustomer.Address1 = value
        End Set
    End Property

    Public Property Address2 As String
        Get
            Return myCustomer.Address2
        End Get
        Set(value As String)
            myCustomer.Address2 = value
        End Set
    End Property

    Public Property City As String
        Get
            Return myCustomer.City
        End Get
        Set(value As String)
            myCustomer.City = value
        End Set
    End Property

    ''' <summary>
    ''' Email and phone values are stored as given, with no format check and no trimming.
    ''' </summary>
    Public Property Email1 As String
        Get
            Return myCustomer.Email1
        End Get
        Set(value As String)
            myCustomer.Email1 = value
        End Set
    End Property

    Public Property Email2 As String
        Get
            Return myCustomer.Email2
        End Get
        Set(value As String)
            myCustomer.Email2 = value
        End Set
    End Property

    Public Property Fax As String
        Get
            Return myCustomer.Fax
        End Get
        Set(value As String)
            myCustomer.Fax = value
        End Set
    End Property

    Public Property Notes As String
        Get
            Return myCustomer.Notes
        End Get
        Set(value As String)
            myCustomer.Notes = value
        End Set
    End Property

    Public Property Phone1 As String
        Get
            Return myCustomer.Phone1
        End Get
        Set(value As String)
            myCustomer.Phone1 = value
        End Set
    End Property

    Public Property Phone2 As String
        Get
            Return myCustomer.Phone2
        End Get
        Set(value As String)
            myCustomer.Phone2 = value
        End Set
    End Property

    Public Property Phone3 As String
        Get
            Return myCustomer.Phone3
        End Get
        Set(value As String)
            myCustomer.Phone3 = value
        End Set
    End Property

    ''' <summary>
    ''' The billing fields above and the Shipping fields from here down are stored separately, each
    ''' with its own name and company. Nothing copies one set into the other, so a caller that wants
    ''' both filled must set both.
    ''' </summary>
    Public Property ShippingAddress1 As String
        Get
            Return myCustomer.ShippingAddress1
        End Get
        Set(value As String)
            myCustomer.ShippingAddress1 = value
        End Set
    End Property

    Public Property ShippingAddress2 As String
        Get
            Return myCustomer.ShippingAddress2
        End Get
        Set(value As String)
            myCustomer.ShippingAddress2 = value
        End Set
    End Property

    Public Property ShippingCity As String
        Get
            Return myCustomer.ShippingCity
        End Get
        Set(value As String)
            myCustomer.ShippingCity = value
        End Set
    End Property

    Public Property ShippingCompany As String
        Get
            Return myCustomer.ShippingCompany
        End Get
        Set(value As String)
            myCustomer.ShippingCompany = value
        End Set
    End Property

    Public Property ShippingFirstName As String
        Get
            Return myCustomer.ShippingFirstName
        End Get
        Set(value As String)
            myCustomer.ShippingFirstName = value
        End Set
    End Property

    Public Property ShippingLastName As String
        Get
            Return myCustomer.ShippingLastName
        End Get
        Set(value As String)
            myCustomer.ShippingLastName = value
        End Set
    End Property

    Public Property ShippingState As String
        Get
            Return myCustomer.ShippingState
        End Get
        Set(value As String)
            myCustomer.ShippingState = value
        End Set
    End Property

    Public Property ShippingZip As String
        Get
            Return myCustomer.ShippingZip
        End Get
        Set(value As String)
            myCustomer.ShippingZip = value
        End Set
    End Property

    Public Property State As String
        Get
            Return myCustomer.State
        End Get
        Set(value As String)
            myCustomer.State = value
        End Set
    End Property

    Public Property Website As String
        Get
            Return myCustomer.Website
        End Get
        Set(value As String)
            myCustomer.Website = value
        End Set
    End Property

    ''' <summary>
    ''' Zip, like ShippingZip, is a string, so leading zeros and any postal format are kept exactly
    ''' as typed.
    ''' </summary>
    Public Property Zip As String
        Get
            Return myCustomer.Zip
        End Get
        Set(value As String)
            myCustomer.Zip = value
        End Set
    End Property
End Class
