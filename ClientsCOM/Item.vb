''' <summary>
''' Exposes an inventory item to COM clients by wrapping a CorpPOCO.Item held in myItem and
''' forwarding nearly every property read and write straight to it. Scalar properties pass values
''' through. Nullable fields on the wrapped item are flattened to plain COM types on read: missing
''' numbers and flags come back as 0 or False, and missing dates come back as Date.MinValue. The
''' SetDepartment, SetCategory and SetVendor methods build fresh CorpPOCO child objects from plain
''' values or from this assembly's Vendor wrapper. The read-only Department and Category properties
''' go the other way and return new wrapper snapshots. Every member depends on myItem being
''' non-Nothing, which both constructors arrange.
''' </summary>
<ComClass(Item.ClassId, Item.InterfaceId, Item.EventsId)>
Public Class Item

    ''' <summary>
    ''' These three GUIDs are handed to the ComClass attribute and become the registered class,
    ''' interface and event-source identities, so existing COM clients bound to them stop resolving
    ''' if any value changes.
    ''' </summary>
    Public Const ClassId As String = "dc52a1ea-b65a-4ca1-9d32-788d9a47cf6e"
    Public Const InterfaceId As String = "ee342aef-cee8-4526-9d05-920e7ad1879d"
    Public Const EventsId As String = "24522887-8b0f-44cb-bd20-4bc7041bcebd"

    ''' <summary>
    ''' This is the one piece of state that every property and method works on. It is public, so
    ''' other .NET code can reach the underlying CorpPOCO.Item directly, bypassing the flattening
    ''' done by the getters here.
    ''' </summary>
    Public myItem As CorpPOCO.Item

    ''' <summary>
    ''' COM needs a public parameterless constructor to create the class, so this one starts from an
    ''' empty CorpPOCO.Item.
    ''' </summary>
    Public Sub New()
        myItem = New CorpPOCO.Item()
    End Sub

    Public Sub New(ByVal pItem As CorpPOCO.Item)
        myItem = New CorpPOCO.Item
        ' This replaces the object created on the line above, so the wrapper shares pItem by
        ' reference: every setter here changes the caller's object, and a Nothing pItem makes
        ' later member access throw NullReferenceException.
        myItem = pItem
    End Sub

    ''' <summary>
    ''' This replaces the whole Department object instead of editing the existing one. It does not
    ''' touch myItem.DepartmentID, so the DepartmentID property and Department.DepartmentID can hold
    ''' different values unless the caller sets both.
    ''' </summary>
    Public Sub SetDepartment(ByVal mDeptID As String, ByVal mDeptDesc As String)
        myItem.Department = New CorpPOCO.Department
        myItem.Department.DepartmentID = mDeptID
        myItem.Department.Name = mDeptDesc
    End Sub

    ''' <summary>
    ''' This works like SetDepartment: it creates a new Category and leaves the separate CategoryID
    ''' property unchanged.
    ''' </summary>
    Public Sub SetCategory(ByVal mCatID As String, ByVal mCatDesc As String)
        myItem.Category = New CorpPOCO.Category
        myItem.Category.CategoryID = mCatID
        myItem.Category.Name = mCatDesc
    End Sub

    ''' <summary>
    ''' This copies the COM Vendor's fields into a new CorpPOCO.Vendor in the item's Vendor slot and
    ''' sets the matching VendorID, so the item holds a copy rather than a reference. Later edits to
    ''' mVendor are not seen, and a Nothing mVendor throws on the first read.
    ''' </summary>
    Public Sub SetVendor1(ByVal mVendor As Vendor)
        myItem.Vendor = New CorpPOCO.Vendor
        myItem.Vendor.Address = mVendor.Address
        myItem.Vendor.Address2 = mVendor.Address2
        myItem.Vendor.City = mVendor.City
        myItem.Vendor.Commission = mVendor.Commission
        myItem.Vendor.Company = mVendor.Company
        myItem.Vendor.DefaultDiscount = mVendor.DefaultDiscount
        myItem.Vendor.Email = mVendor.Email
        myItem.Vendor.Email2 = mVendor.Email2
        myItem.Vendor.Fax = mVendor.Fax
        myItem.Vendor.FirstName = mVendor.FirstName
        myItem.Vendor.LastName = mVendor.LastName
        myItem.Vendor.Phone = mVendor.Phone
        myItem.Vendor.Phone2 = mVendor.Phone2
        myItem.Vendor.Phone3 = mVendor.Phone3
        myItem.Vendor.Rent = mVendor.Rent
        myItem.Vendor.State = mVendor.State
        ' Some field names differ between the two Vendor types: VendorTaxID maps to TaxID, and
        ' UsedVendorDiscount maps to UseDiscount two lines below.
        myItem.Vendor.TaxID = mVendor.VendorTaxID
        myItem.Vendor.Terms = mVendor.Terms
        myItem.Vendor.UseDiscount = mVendor.UsedVendorDiscount
        myItem.Vendor.VendorID = mVendor.VendorID
        myItem.Vendor.Zip = mVendor.Zip
        ' The item's own VendorID is kept in step with the nested vendor's ID, unlike
        ' SetDepartment and SetCategory, which leave the item-level IDs alone.
        myItem.VendorID = mVendor.VendorID
    End Sub

    ''' <summary>
    ''' This is the same copy as SetVendor1, but the POCO slots are offset by one: the second vendor
    ''' goes into Vendor1 and its ID into VendorID2.
    ''' </summary>
    Public Sub SetVendor2(ByVal mVendor As Vendor)
        myItem.Vendor1 = New CorpPOCO.Vendor
        myItem.Vendor1.Address = mVendor.Address
        myItem.Vendor1.Address2 = mVendor.Address2
        myItem.Vendor1.City = mVendor.City
        myItem.Vendor1.Commission = mVendor.Commission
        myItem.Vendor1.Company = mVendor.Company
        myItem.Vendor1.DefaultDiscount = mVendor.DefaultDiscount
        myItem.Vendor1.Email = mVendor.Email
        myItem.Vendor1.Email2 = mVendor.Email2
        myItem.Vendor1.Fax = mVendor.Fax
        myItem.Vendor1.FirstName = mVendor.FirstName
        myItem.Vendor1.LastName = mVendor.LastName
        myItem.Vendor1.Phone = mVendor.Phone
        myItem.Vendor1.Phone2 = mVendor.Phone2
        myItem.Vendor1.Phone3 = mVendor.Phone3
        myItem.Vendor1.Rent = mVendor.Rent
        myItem.Vendor1.State = mVendor.State
        myItem.Vendor1.TaxID = mVendor.VendorTaxID
        myItem.Vendor1.Terms = mVendor.Terms
        myItem.Vendor1.UseDiscount = mVendor.UsedVendorDiscount
        myItem.Vendor1.VendorID = mVendor.VendorID
        myItem.Vendor1.Zip = mVendor.Zip
        myItem.VendorID2 = mVendor.VendorID
    End Sub

    ''' <summary>
    ''' The third vendor goes into the Vendor2 slot and its ID into VendorID3, following the same
    ''' offset as SetVendor2.
    ''' </summary>
    Public Sub SetVendor3(ByVal mVendor As Vendor)
        myItem.Vendor2 = New CorpPOCO.Vendor
        myItem.Vendor2.Address = mVendor.Address
        myItem.Vendor2.Address2 = mVendor.Address2
        myItem.Vendor2.City = mVendor.City
        myItem.Vendor2.Commission = mVendor.Commission
        myItem.Vendor2.Company = mVendor.Company
        myItem.Vendor2.DefaultDiscount = mVendor.DefaultDiscount
        myItem.Vendor2.Email = mVendor.Email
        myItem.Vendor2.Email2 = mVendor.Email2
        myItem.Vendor2.Fax = mVendor.Fax
        myItem.Vendor2.FirstName = mVendor.FirstName
        myItem.Vendor2.LastName = mVendor.LastName
        myItem.Vendor2.Phone = mVendor.Phone
        myItem.Vendor2.Phone2 = mVendor.Phone2
        myItem.Vendor2.Phone3 = mVendor.Phone3
        myItem.Vendor2.Rent = mVendor.Rent
        myItem.Vendor2.State = mVendor.State
        myItem.Vendor2.TaxID = mVendor.VendorTaxID
        myItem.Vendor2.Terms = mVendor.Terms
        myItem.Vendor2.UseDiscount = mVendor.UsedVendorDiscount
        myItem.Vendor2.VendorID = mVendor.VendorID
        myItem.Vendor2.Zip = mVendor.Zip
        myItem.VendorID3 = mVendor.VendorID
    End Sub

    Public Property ItemID() As String
        Get
            Return myItem.ItemID
        End Get
        Set(ByVal Value As String)
            myItem.ItemID = Value
        End Set
    End Property
    Public Property CategoryID() As String
        Get
            Return myItem.CategoryID
        End Get
        Set(ByVal Value As String)
            myItem.CategoryID = Value
        End Set
    End Property
    Public Property DateCreated() As Date
        Get
            Return myItem.DateCreated
        End Get
        Set(ByVal Value As Date)
            myItem.DateCreated = Value
        End Set
    End Property
    Public Property Cost() As Double
        Get
            Return myItem.Cost
        End Get
        Set(ByVal Value As Double)
            myItem.Cost = Value
        End Set
    End Property
    Public Property DepartmentID() As String
        Get
            Return myItem.DepartmentID
        End Get
        Set(ByVal Value As String)
            myItem.DepartmentID = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return myItem.Description
        End Get
        Set(ByVal Value As String)
            myItem.Description = Value
        End Set
    End Property
    ''' <summary>
    ''' A missing weight reads as 0. The setter always stores a real value, so once a weight has
    ''' been written through this wrapper it cannot be put back to empty.
    ''' </summary>
    Public Property Weight() As Double
        Get
            Return myItem.Weight.GetValueOrDefault()
        End Get
        Set(ByVal Value As Double)
            myItem.Weight = Value
        End Set
    End Property
    Public Property Description2() As String
        Get
            Return myItem.Description2
        End Get
        Set(ByVal Value As String)
            myItem.Description2 = Value
        End Set
    End Property
    Public Property ItemID2() As String
        Get
            Return myItem.ItemID2
        End Get
        Set(ByVal Value As String)
            myItem.ItemID2 = Value
        End Set
    End Property
    Public Property ItemID3() As String
        Get
            Return myItem.ItemID3
        End Get
        Set(ByVal Value As String)
            myItem.ItemID3 = Value
        End Set
    End Property
    Public Property LocationCreated() As String
        Get
            Return myItem.LocationCreated
        End Get
        Set(ByVal Value As String)
            myItem.LocationCreated = Value
        End Set
    End Property
    Public Property Manufacturer() As String
        Get
            Return myItem.Manufacturer
        End Get
        Set(ByVal Value As String)
            myItem.Manufacturer = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return myItem.Name
        End Get
        Set(ByVal Value As String)
            myItem.Name = Value
        End Set
    End Property
    Public Property Preorder() As Boolean
        Get
            Return myItem.Preorder
        End Get
        Set(ByVal Value As Boolean)
            myItem.Preorder = Value
        End Set
    End Property
    ''' <summary>
    ''' COM dates cannot be null, so a missing preorder date reads as Date.MinValue. Writing
    ''' Date.MinValue back stores it as a real value rather than clearing the field, yet it reads
    ''' back the same as a missing date.
    ''' </summary>
    Public Property PreorderDate() As Date
        Get
            If Not myItem.PreorderDate.HasValue Then
                Return Date.MinValue
            Else
                Return myItem.PreorderDate.Value
            End If
        End Get
        Set(ByVal Value As Date)
            myItem.PreorderDate = Value
        End Set
    End Property
    Public Property PreorderMinPayment() As Double
        Get
            ' A stored value of exactly 1 reads back as 0. If the field is empty, comparing it
            ' with 1 gives Nothing, which If treats as False, so the Else branch returns the
            ' default of 0. For example, 1 reads as 0, 1.5 reads as 1.5, and an empty field reads
            ' as 0.
            If myItem.PreorderMinPayment = 1 Then
                Return 0
            Else
                Return myItem.PreorderMinPayment.GetValueOrDefault()
            End If
        End Get
        Set(ByVal Value As Double)
            myItem.PreorderMinPayment = Value
        End Set
    End Property
    Public Property Price() As Double
        Get
            Return myItem.Price
        End Get
        Set(ByVal Value As Double)
            myItem.Price = Value
        End Set
    End Property
    Public Property SerialNumbered() As Boolean
        Get
            Return myItem.SerialNumbered
        End Get
        Set(ByVal Value As Boolean)
            myItem.SerialNumbered = Value
        End Set
    End Property
    Public Property Service() As Boolean
        Get
            Return myItem.Service
        End Get
        Set(ByVal Value As Boolean)
            myItem.Service = Value
        End Set
    End Property
    Public Property TradeinPrice() As Double
        Get
            Return myItem.TradeinPrice
        End Get
        Set(ByVal Value As Double)
            myItem.TradeinPrice = Value
        End Set
    End Property
    Public Property TradeinPrice2() As Double
        Get
            Return myItem.TradeinPrice2
        End Get
        Set(ByVal Value As Double)
            myItem.TradeinPrice2 = Value
        End Set
    End Property
    Public Property TradeinPriceCash() As Double
        Get
            Return myItem.TradeinPriceCash
        End Get
        Set(ByVal Value As Double)
            myItem.TradeinPriceCash = Value
        End Set
    End Property
    Public Property TradeinPriceCash2() As Double
        Get
            Return myItem.TradeinPriceCash2
        End Get
        Set(ByVal Value As Double)
            myItem.TradeinPriceCash2 = Value
        End Set
    End Property
    Public Property UsedCost() As Double
        Get
            Return myItem.UsedCost
        End Get
        Set(ByVal Value As Double)
            myItem.UsedCost = Value
        End Set
    End Property
    Public Property UsedPrice() As Double
        Get
            Return myItem.UsedPrice
        End Get
        Set(ByVal Value As Double)
            myItem.UsedPrice = Value
        End Set
    End Property
    Public Property UsedPrice2() As Double
        Get
            Return myItem.UsedPrice2
        End Get
        Set(ByVal Value As Double)
            myItem.UsedPrice2 = Value
        End Set
    End Property
    Public Property VendorCost() As Double
        Get
            ' This follows the same rule as PreorderMinPayment: a stored 1 reads as 0 and an empty
            ' field reads as 0. So setting 1 and then reading gives 0, not the value just written.
            If myItem.VendorCost = 1 Then
                Return 0
            Else
                Return myItem.VendorCost.GetValueOrDefault()
            End If
        End Get
        Set(ByVal Value As Double)
            myItem.VendorCost = Value
        End Set
    End Property
    Public Property VendorCost2() As Double
        Get
            ' This applies the same 1-reads-as-0 and empty-reads-as-0 rule to the second vendor
            ' cost.
            If myItem.VendorCost2 = 1 Then
                Return 0
            Else
                Return myItem.VendorCost2.GetValueOrDefault()
            End If
        End Get
        Set(ByVal Value As Double)
            myItem.VendorCost2 = Value
        End Set
    End Property
    Public Property VendorCost3() As Double
        Get
            ' This applies the same 1-reads-as-0 and empty-reads-as-0 rule to the third vendor
            ' cost.
            If myItem.VendorCost3 = 1 Then
                Return 0
            Else
                Return myItem.VendorCost3.GetValueOrDefault()
            End If
        End Get
        Set(ByVal Value As Double)
            myItem.VendorCost3 = Value
        End Set
    End Property
    Public Property VendorID() As String
        Get
            Return myItem.VendorID
        End Get
        Set(ByVal Value As String)
            myItem.VendorID = Value
        End Set
    End Property
    Public Property VendorID2() As String
        Get
            Return myItem.VendorID2
        End Get
        Set(ByVal Value As String)
            myItem.VendorID2 = Value
        End Set
    End Property
    Public Property VendorID3() As String
        Get
            Return myItem.VendorID3
        End Get
        Set(ByVal Value As String)
            myItem.VendorID3 = Value
        End Set
    End Property
    Public Property CustomerDisplay1() As String
        Get
            Return myItem.CustomerDisplay1
        End Get
        Set(ByVal Value As String)
            myItem.CustomerDisplay1 = Value
        End Set
    End Property
    Public Property CustomerDisplay2() As String
        Get
            Return myItem.CustomerDisplay2
        End Get
        Set(ByVal Value As String)
            myItem.CustomerDisplay2 = Value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return myItem.Location
        End Get
        Set(ByVal Value As String)
            myItem.Location = Value
        End Set
    End Property
    Public Property Manufacturer2() As String
        Get
            Return myItem.Manufacturer2
        End Get
        Set(ByVal Value As String)
            myItem.Manufacturer2 = Value
        End Set
    End Property
    Public Property Note() As String
        Get
            Return myItem.Note
        End Get
        Set(ByVal Value As String)
            myItem.Note = Value
        End Set
    End Property
    ''' <summary>
    ''' This COM name is backed by the item's NewMin field, not by a field called ReorderLevel.
    ''' </summary>
    Public Property ReorderLevel() As Double
        Get
            Return myItem.NewMin
        End Get
        Set(ByVal Value As Double)
            myItem.NewMin = Value
        End Set
    End Property
    Public Property ReorderQuantity() As Double
        Get
            Return myItem.ReorderQuantity
        End Get
        Set(ByVal Value As Double)
            myItem.ReorderQuantity = Value
        End Set
    End Property
    Public Property VendorPartNum() As String
        Get
            Return myItem.VendorPartNum
        End Get
        Set(ByVal Value As String)
            myItem.VendorPartNum = Value
        End Set
    End Property
    Public Property VendorPartNum2() As String
        Get
            Return myItem.VendorPartNum2
        End Get
        Set(ByVal Value As String)
            myItem.VendorPartNum2 = Value
        End Set
    End Property
    Public Property VendorPartNum3() As String
        Get
            Return myItem.VendorPartNum3
        End Get
        Set(ByVal Value As String)
            myItem.VendorPartNum3 = Value
        End Set
    End Property
    Public ReadOnly Property Department() As Department
        Get
            ' This returns a new Department wrapper filled from myItem.Department, so changing the
            ' returned object does not change the item. It needs myItem.Department to be set, for
            ' example by SetDepartment; if it is Nothing, reading this property throws
            ' NullReferenceException.
            Dim v As New Department
            v.DepartmentID = myItem.Department.DepartmentID
            v.Name = myItem.Department.Name
            Return v
        End Get
    End Property
    Public ReadOnly Property Category() As Category
        Get
            ' This is the same snapshot copy as Department and has the same need for
            ' myItem.Category to be non-Nothing.
            Dim v As New Category
            v.CategoryID = myItem.Category.CategoryID
            v.Name = myItem.Category.Name
            Return v
        End Get
    End Property
    Public Property Active() As Boolean
        Get
            Return myItem.Active
        End Get
        Set(ByVal Value As Boolean)
            myItem.Active = Value
        End Set
    End Property
    Public Property Online() As Boolean
        Get
            Return myItem.Online
        End Get
        Set(ByVal Value As Boolean)
            myItem.Online = Value
        End Set
    End Property
    Public Property Rated() As Boolean
        Get
            Return myItem.Rated
        End Get
        Set(ByVal Value As Boolean)
            myItem.Rated = Value
        End Set
    End Property
    Public Property Returnable() As Boolean
        Get
            Return myItem.Returnable
        End Get
        Set(ByVal Value As Boolean)
            myItem.Returnable = Value
        End Set
    End Property
    Public Property UseVendorDiscount() As Boolean
        Get
            ' An unset flag reads as False. Writing False stores an explicit False, which reads
            ' back the same as an unset flag.
            Return myItem.UseVendorDiscount.GetValueOrDefault()
        End Get
        Set(ByVal Value As Boolean)
            myItem.UseVendorDiscount = Value
        End Set
    End Property
    Public Property UsedMax() As Double
        Get
            Return myItem.UsedMax
        End Get
        Set(ByVal Value As Double)
            myItem.UsedMax = Value
        End Set
    End Property
    ''' <summary>
    ''' The COM name has an underscore, but the value is stored in the item's RetailPrice field.
    ''' </summary>
    Public Property Retail_Price() As Double
        Get
            Return myItem.RetailPrice
        End Get
        Set(ByVal Value As Double)
            myItem.RetailPrice = Value
        End Set
    End Property
    Public Property VendorDiscount() As Double
        Get
            ' A missing discount reads as 0, so COM clients cannot tell an unset discount from a
            ' zero one. The same holds for VendorDiscount2 and VendorDiscount3 below.
            Return myItem.VendorDiscount.GetValueOrDefault()
        End Get
        Set(ByVal Value As Double)
            myItem.VendorDiscount = Value
        End Set
    End Property
    Public Property VendorDiscount2() As Double
        Get
            Return myItem.VendorDiscount2.GetValueOrDefault()
        End Get
        Set(ByVal Value As Double)
            myItem.VendorDiscount2 = Value
        End Set
    End Property
    Public Property VendorDiscount3() As Double
        Get
            Return myItem.VendorDiscount3.GetValueOrDefault()
        End Get
        Set(ByVal Value As Double)
            myItem.VendorDiscount3 = Value
        End Set
    End Property
    Public Property StreetDate() As Date
        Get
            If Not myItem.StreetDate.HasValue Then
                Return Date.MinValue
            Else
                Return myItem.StreetDate.Value
            End If
        End Get
        Set(ByVal Value As Date)
            myItem.StreetDate = Value
        End Set
    End Property
    Public Property CutOutDate() As Date
        Get
            If Not myItem.CutOutDate.HasValue Then
                Return Date.MinValue
            Else
                Return myItem.CutOutDate.Value
            End If
        End Get
        Set(ByVal Value As Date)
            myItem.CutOutDate = Value
        End Set
    End Property

    Public Property UsedMin() As Integer
        Get
            ' The value is exposed to COM as an Integer. If the stored value has a fraction, CInt
            ' rounds half to even, so 2.5 reads as 2 and 3.5 reads as 4.
            Return CInt(myItem.UsedMin)
        End Get
        Set(ByVal Value As Integer)
            myItem.UsedMin = Value
        End Set
    End Property

    Public Property NewMax() As Integer
        Get
            ' This applies the same CInt conversion as UsedMin, so a fractional stored maximum
            ' reads back rounded half to even.
            Return CInt(myItem.NewMax)
        End Get
        Set(ByVal Value As Integer)
            myItem.NewMax = Value
        End Set
    End Property

End Class
