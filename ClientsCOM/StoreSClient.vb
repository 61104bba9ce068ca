' Exposes a store-server client to COM callers. Initialize builds a Clients.StoreSClient from an
' EnterpriseSettings object, and every other method forwards to that client. Results are converted
' between CorpPOCO objects and the COM wrapper classes such as Options, Item or StoreTransfer.
' Getters wrap returned objects in fresh wrappers, and save methods pass on the CorpPOCO object
' held in each wrapper's public field. Initialize must run first: until then myStoreSClient is
' Nothing, so any other call raises NullReferenceException.
Imports Microsoft.VisualBasic
Imports Clients
<Microsoft.VisualBasic.ComClass("1216ab90-3ba5-4458-b1bc-935afbe323f7", "06aebdda-ba93-4842-8821-286679e0eb31", "1f2091b3-e861-4651-8489-eca84a66c80b")> _
Public Class StoreSClient
	''' <summary>
	''' COM Class Id for StoreSClient
	''' </summary>
	Public Const ClassId As String = "1216ab90-3ba5-4458-b1bc-935afbe323f7"
	''' <summary>
	''' COM Class Interface Id for StoreSClient
	''' </summary>
	Public Const InterfaceId As String = "06aebdda-ba93-4842-8821-286679e0eb31"
	''' <summary>
	''' COM Class Events Interface Id for StoreSClient
	''' </summary>
	Public Const EventsId As String = "1f2091b3-e861-4651-8489-eca84a66c80b"
	''' <summary>
	''' Underlying client, set only by Initialize, so every method that reaches it depends on
	''' Initialize having run first.
	''' </summary>
	Dim myStoreSClient As Clients.StoreSClient
  ''' <summary>
  ''' Passed as the response argument by the getters and GetServer, but never returned to the COM
  ''' caller. The save methods use their own ByRef parameter of the same name, which hides this
  ''' field.
  ''' </summary>
  Dim Response As String

  ''' <summary>
  ''' Builds a new client on each call, replacing any earlier one. The server address, the port and
  ''' all credential values come from the settings object.
  ''' </summary>
  Sub Initialize(pEnterpriseSettings As EnterpriseSettings)
    myStoreSClient = New Clients.StoreSClient(pEnterpriseSettings.StoreServerIP,
                                pEnterpriseSettings.StorePort,
                                New Credentials(pEnterpriseSettings.UserName,
                                                pEnterpriseSettings.Password,
                                                pEnterpriseSettings.SC,
                                                pEnterpriseSettings.Password
                                               )
                               )
  End Sub
  ''' <summary>
  ''' When the client returns Nothing, this returns an empty Category instead, so COM callers never
  ''' receive Nothing and see a missing category only as blank fields. GetCustomer, GetDepartment,
  ''' GetItem and GetVendor follow the same rule.
  ''' </summary>
  Function GetCategory(CategoryID As String) As Category
    Dim myCP As CorpPOCO.Category = myStoreSClient.GetCategory(Response, CategoryID)
    If Not IsNothing(myCP) Then
      Return New Category(myCP)
    Else
      Return New Category
    End If
  End Function
  Function CheckForNewOrders() As Integer
    Return myStoreSClient.NewOrdersReceived("")
  End Function

  Function GetCustomer(CustomerID As String) As Customer
    Dim myCP As CorpPOCO.Customer = myStoreSClient.GetCustomer(Response, CustomerID)
    If Not IsNothing(myCP) Then
      Return New Customer(myCP)
    Else
      Return New Customer
    End If
  End Function
  Function GetDepartment(DepartmentID As String) As Department
    Dim myCP As CorpPOCO.Department = myStoreSClient.GetDepartment(Response, DepartmentID)
    If Not IsNothing(myCP) Then
      Return New Department(myCP)
    Else
      Return New Department
    End If
  End Function
  Function GetItem(ItemID As String) As Item
    Dim myCP As CorpPOCO.Item = myStoreSClient.GetItem(Response, ItemID)
    If Not IsNothing(myCP) Then
      Return New Item(myCP)
    Else
      Return New Item
    End If
  End Function
  ''' <summary>
  ''' Sizes the array with upper bound Count - 1 and fills it in list order. Three options give
  ''' indices 0 to 2, and an empty list gives a zero-length array. A Nothing list raises
  ''' NullReferenceException when Count is read.
  ''' </summary>
  Function GetOptions() As Options()
    Dim myCPList As List(Of CorpPOCO.Option) = myStoreSClient.GetOptions(Response)
    Dim myOptions(myCPList.Count - 1) As Options
    Dim idx As Integer = 0
    For Each myCP As CorpPOCO.Option In myCPList
      myOptions(idx) = New Options(myCP)
      idx += 1
    Next
    Return myOptions
  End Function
  Function GetServer() As String
    Return myStoreSClient.GetServer(Response)
  End Function
  Function GetVendor(VendorID As String) As Vendor
    Dim myCP As CorpPOCO.Vendor = myStoreSClient.GetVendor(Response, VendorID)
    If Not IsNothing(myCP) Then
      Return New Vendor(myCP)
    Else
      Return New Vendor
    End If
  End Function
  Sub Refresh()
    ClientUtility.Refresh(myStoreSClient)
  End Sub

  Function SaveCorpAddress(ByRef Response As String, myIP As String, myPort As String) As Boolean
    Return myStoreSClient.SaveCorpAddress(Response, myIP, myPort)
  End Function

  ''' <summary>
  ''' Unwraps each Options into a new list in array order. The list holds the wrapped
  ''' CorpPOCO.Option objects themselves, with no copies made here, and an empty array sends an
  ''' empty list.
  ''' </summary>
  Function SaveOptions(ByRef Response As String, o() As Options) As Boolean
    Dim CPList As New List(Of CorpPOCO.Option)
    For Each myOption As Options In o
      CPList.Add(myOption.myOption)
    Next
    Return myStoreSClient.SaveOptions(Response, CPList)
  End Function
  ''' <summary>
  ''' Like the other save methods, this passes the wrapper's inner object and returns the client's
  ''' Boolean. A Nothing argument raises NullReferenceException when its field is read.
  ''' </summary>
  Function SaveStoreTransfer(ByRef Response As String, myST As StoreTransfer) As Boolean
    Return myStoreSClient.SaveStoreTransfer(Response, myST.myStoreTransfer)
  End Function
  Function SaveTask(ByRef Response As String, myTask As Task) As Boolean
    Return myStoreSClient.SaveTask(Response, myTask.myTask)
  End Function
  Function UpdateTaskStatus(ByRef Response As String, myTask As AssignedTask) As Boolean
    Return myStoreSClient.UpdateTaskStatus(Response, myTask.myAssignedTask)
  End Function

  Function SaveItem(ByRef Response As String, myItem As Item) As Boolean
    Return myStoreSClient.SaveItem(Response, myItem.myItem)
  End Function
  Function SaveCustomer(ByRef Response As String, myCustomer As Customer) As Boolean
    Return myStoreSClient.SaveCustomer(Response, myCustomer.myCustomer)
  End Function
  Function SaveCustomerTransaction(ByRef Response As String, myCustomerTransaction As CustomerTransaction) As Boolean
    Return myStoreSClient.SaveCustomerTransaction(Response, myCustomerTransaction.myCustomerTransaction)
  End Function
  Function SaveGiftCard(ByRef Response As String, myGiftCard As GiftCard) As Boolean
    Return myStoreSClient.SaveGiftCard(Response, myGiftCard.myGiftCard)
  End Function
  Function SaveGiftCardTransaction(ByRef Response As String, myGiftCardTransaction As GiftCardTransaction) As Boolean
    Return myStoreSClient.SaveGiftCardTransaction(Response, myGiftCardTransaction.myGiftCardTransaction)
  End Function

End Class
