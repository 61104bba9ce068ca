''' <summary>
''' Exposes a vendor record to COM clients by wrapping a CorpPOCO.Vendor and forwarding each
''' property's get and set straight to it. The wrapper stores no field values of its own, so every
''' read and write goes through the myVendor instance. That instance is either a fresh object from
''' the parameterless constructor or one handed in by .NET code through the second constructor.
''' Decimal money fields are converted to Double, since COM callers work with that type.
''' </summary>
<ComClass(Vendor.ClassId, Vendor.InterfaceId, Vendor.EventsId)>
Public Class Vendor

    ''' <summary>
    ''' These three GUIDs fix the COM class, interface and event identities. Changing any of them
    ''' breaks clients that bound to the registered ones.
    ''' </summary>
    Public Const ClassId As String = "bd692480-e7ae-4e2f-850b-e95c9be6147f"
    Public Const InterfaceId As String = "6fed728d-2205-4ddb-92b9-bc7fcd130459"
    Public Const EventsId As String = "d8a846a5-2291-4efd-bbf4-e35a89715c45"

    ''' <summary>
    ''' Public field that holds all of the wrapper's state. Each property below reads and writes
    ''' this object's fields.
    ''' </summary>
    Public myVendor As New CorpPOCO.Vendor
    ''' <summary>
    ''' COM creation needs a public parameterless constructor. Objects made this way start with the
    ''' empty vendor from the field initializer.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Wraps the caller's object in place of the default one. If pVendor is Nothing, every property
    ''' access afterwards fails with a NullReferenceException.
    ''' </summary>
    Public Sub New(pVendor As CorpPOCO.Vendor)
        myVendor = pVendor
    End Sub
    Public Property VendorID As String
        Get
            Return myVendor.VendorID
        End Get
        Set(value As String)
            myVendor.VendorID = value
        End Set
    End Property
    Public Property Address As String
        Get
            Return myVendor.Address
        End Get
        Set(value As String)
            myVendor.Address = value
        End Set
    End Property
    Public Property Address2 As String
        Get
            Return myVendor.Address2
        End Get
        Set(value As String)
            myVendor.Address2 = value
        End Set
    End Property
    Public Property City As String
        Get
            Return myVendor.City
        End Get
        Set(value As String)
            myVendor.City = value
        End Set
    End Property
    Public Property Email As String
        Get
            Return myVendor.Email
        End Get
        Set(value As String)
            myVendor.Email = value
        End Set
    End Property
    Public Property Company As String
        Get
            Return myVendor.Company
        End Get
        Set(value As String)
            myVendor.Company = value
        End Set
    End Property

    Public Property Phone As String
        Get
            Return myVendor.Phone
        End Get
        Set(value As String)
            myVendor.Phone = value
        End Set
    End Property

    Public Property State As String
        Get
            Return myVendor.State
        End Get
        Set(value As String)
            myVendor.State = value
        End Set
    End Property
    Public Property Zip As String
        Get
            Return myVendor.Zip
        End Get
        Set(value As String)
            myVendor.Zip = value
        End Set
    End Property
    ''' <summary>
    ''' A missing Commission reads as 0 through GetValueOrDefault. Setting a value always stores a
    ''' number, so once 0 is read back and assigned, the missing value cannot be restored.
    ''' </summary>
    Public Property Commission As Double
        Get
            Return Convert.ToDouble(myVendor.Commission.GetValueOrDefault())
        End Get
        Set(value As Double)
            ' CDec throws an OverflowException for NaN, infinity, or values outside the Decimal
            ' range.
            myVendor.Commission = CDec(value)
        End Set
    End Property
    Public Property DefaultDiscount As Double
        Get
            ' Unlike Commission and Rent, this getter converts the value directly without
            ' GetValueOrDefault.
            Return CDbl(myVendor.DefaultDiscount)
        End Get
        Set(value As Double)
            myVendor.DefaultDiscount = CDec(value)
        End Set
    End Property
    ''' <summary>
    ''' Rent follows the same rules as Commission: a missing value reads as 0, and set values pass
    ''' through CDec.
    ''' </summary>
    Public Property Rent As Double
        Get
            Return Convert.ToDouble(myVendor.Rent.GetValueOrDefault())
        End Get
        Set(value As Double)
            myVendor.Rent = CDec(value)
        End Set
    End Property
    Public Property Email2 As String
        Get
            Return myVendor.Email2
        End Get
        Set(value As String)
            myVendor.Email2 = value
        End Set
    End Property
    Public Property Fax As String
        Get
            Return myVendor.Fax
        End Get
        Set(value As String)
            myVendor.Fax = value
        End Set
    End Property
    Public Property FirstName As String
        Get
            Return myVendor.FirstName
        End Get
        Set(value As String)
            myVendor.FirstName = value
        End Set
    End Property
    Public Property LastName As String
        Get
            Return myVendor.LastName
        End Get
        Set(value As String)
            myVendor.LastName = value
        End Set
    End Property
    Public Property Phone2 As String
        Get
            Return myVendor.Phone2
        End Get
        Set(value As String)
            myVendor.Phone2 = value
        End Set
    End Property
    Public Property Phone3 As String
        Get
            Return myVendor.Phone3
        End Get
        Set(value As String)
            myVendor.Phone3 = value
        End Set
    End Property
    Public Property Terms As String
        Get
            Return myVendor.Terms
        End Get
        Set(value As String)
            myVendor.Terms = value
        End Set
    End Property
    ''' <summary>
    ''' The COM name VendorTaxID maps to the underlying TaxID field.
    ''' </summary>
    Public Property VendorTaxID As String
        Get
            Return myVendor.TaxID
        End Get
        Set(value As String)
            myVendor.TaxID = value
        End Set
    End Property

    ''' <summary>
    ''' The COM name UsedVendorDiscount maps to the underlying UseDiscount flag.
    ''' </summary>
    Public Property UsedVendorDiscount As Boolean
        Get
            Return myVendor.UseDiscount
        End Get
        Set(value As Boolean)
            myVendor.UseDiscount = value
        End Set
    End Property
End Class
