' Exposes the .NET Clients.CorpSClient to COM callers. Initialize builds the inner client from
' EnterpriseSettings and must run first, because the other methods except ShowStoreLookup hand
' their work to it. Read methods wrap each returned CorpPOCO object in the matching COM wrapper
' class, and save methods pass the wrapper's inner POCO to the server. Read methods leave the
' server message in the private Response field, whereas write methods return it through a ByRef
' argument.
Imports CorpPOCO
Imports Clients
<ComClass(CorpSClient.ClassId, CorpSClient.InterfaceId, CorpSClient.EventsId)> _
Public Class CorpSClient

    ''' <summary>
    ''' ComClass takes these GUIDs as the COM class, interface and event IDs; changing one breaks
    ''' clients registered against the old value.
    ''' </summary>
    Public Const ClassId As String = "0145e9c3-0d2e-43bf-978f-caa4cc5c6b9f"
    Public Const InterfaceId As String = "0649264a-93d6-4a85-8cf0-5cdd0e732379"
    Public Const EventsId As String = "3dbcffd9-cc6c-4d7b-9d95-0f1ceb1e195d"
    Dim myCorpSClient As Clients.CorpSClient
    ''' <summary>
    ''' Holds the server message from read calls; no member hands it back, since the write methods'
    ''' Response parameters shadow it.
    ''' </summary>
    Dim Response As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Calling it again replaces the inner client, so later calls use the new server address and
    ''' credentials.
    ''' </summary>
    Public Sub Initialize(pEnterpriseSettings As EnterpriseSettings)

        myCorpSClient = New Clients.CorpSClient(pEnterpriseSettings.CorpServerIP, pEnterpriseSettings.CorpPort, New Credentials(pEnterpriseSettings.UserName, pEnterpriseSettings.Password, pEnterpriseSettings.SC, pEnterpriseSettings.Password))
    End Sub

    ''' <summary>
    ''' Shows the form modelessly and returns at once; it uses the passed settings, not the inner
    ''' client, so Initialize is not needed.
    ''' </summary>
    Public Sub ShowStoreLookup(pEntSettings As EnterpriseSettings, Optional myItemNum As String = "")
        Dim frm As New frmMultistoreLookup(pEntSettings, myItemNum)

        frm.Show()
    End Sub

    Public Function SearchItem() As Item
        Dim mySearch As New SearchScreens.clsSearch
        ' The search result supplies only the ID. The full item is then fetched again from the
        ' server; a cancelled search gives an empty Item, as a lookup that finds nothing does.
        Return GetItem(mySearch.DoSearch(myCorpSClient)?.ItemID)
    End Function

    Public Function SearchCustomer() As Customer
        Dim mySearch As New SearchScreens.clsSearch
        ' As in SearchItem, ?. turns a cancelled search into a Nothing ID for GetCustomer.
        Return GetCustomer(mySearch.CustSearch(myCorpSClient)?.CustomerID)
    End Function

    Public Function GetCustomer(CustomerID As String) As Customer
        Dim myC As CorpPOCO.Customer = myCorpSClient.GetCustomer(Response, CustomerID)
        ' A Nothing result becomes an empty Customer, so COM callers always get an object;
        ' GetGiftCard, GetItem and GetVendor do the same.
        If Not IsNothing(myC) Then
            Return New Customer(myC)
        Else
            Return New Customer
        End If

    End Function

    Public Function GetOptions() As Options()
        Dim opts As List(Of CorpPOCO.Option) = myCorpSClient.GetOptions(Response)
        ' For three options the upper bound is 2 and slots 0 to 2 fill in list order; an empty
        ' list gives bound -1, a zero-length array.
        Dim myResult(opts.Count - 1) As Options
        Dim count As Integer = 0
        For Each op As CorpPOCO.Option In opts
            myResult(count) = New Options(op)
            count += 1
        Next
        Return myResult
    End Function
    Public Sub Refresh()
        ClientUtility.Refresh(myCorpSClient)
    End Sub

    Public Function GetCustomerBalance(CustomerID As String) As Double
        Return myCorpSClient.GetCustomerBalance(Response, CustomerID)
    End Function

    Public Function GetGiftCard(GiftCardID As String) As GiftCard
        Dim myGC As CorpPOCO.GiftCard = myCorpSClient.GetGiftCard(Response, GiftCardID)
        If Not IsNothing(myGC) Then
            Return New GiftCard(myGC)
        Else
            Return New GiftCard
        End If
    End Function

    Public Function GetGiftCardBalance(GiftCardID As String) As Double
        Return myCorpSClient.GetGiftCardBalance(Response, GiftCardID)
    End Function
    Public Function GetItem(ItemID As String) As Item
        Dim myItem As CorpPOCO.Item = myCorpSClient.GetItem(Response, ItemID)
        If Not IsNothing(myItem) Then
            Return New Item(myItem)
        Else
            Return New Item
        End If
    End Function

    Public Function GetVendor(VendorID As String) As Vendor
        Dim myVendor As CorpPOCO.Vendor = myCorpSClient.GetVendor(Response, VendorID)
        If Not IsNothing(myVendor) Then
            Return New Vendor(myVendor)
        Else
            Return New Vendor
        End If
    End Function

    Public Function Notify(ByRef Response As String, Request As String) As Boolean
        Return myCorpSClient.Notify(Response, Request)
    End Function

    Public Function SaveCustomer(ByRef Response As String, myCustomer As Customer) As Boolean
        Return myCorpSClient.SaveCustomer(Response, myCustomer.myCustomer)
    End Function

    Public Function UpdateCustomer(ByRef Response As String, myCustomer As Customer, myStoreID As String) As Boolean
        Return myCorpSClient.UpdateCustomer(Response, myCustomer.myCustomer, myStoreID)
    End Function

    Public Function SaveCustomerTransaction(ByRef Response As String, myTrans As CustomerTransaction) As Boolean
        ' The only save method that catches exceptions: failure becomes False with the message in
        ' Response, while the others let exceptions reach the caller.
        Try
            Return myCorpSClient.SaveCustomerTransaction(Response, myTrans.myCustomerTransaction)
        Catch ex As Exception
            Response = ex.Message
            Return False
        End Try
    End Function

    Public Function SaveGiftCard(ByRef Response As String, myGC As GiftCard) As Boolean
        Return myCorpSClient.SaveGiftCard(Response, myGC.myGiftCard)
    End Function

    Public Function SaveGiftCardTransaction(ByRef Response As String, myTrans As GiftCardTransaction) As Boolean
        Return myCorpSClient.SaveGiftCardTransaction(Response, myTrans.myGiftCardTransaction)
    End Function

    Public Function SaveItem(ByRef Response As String, myItem As Item) As Boolean
        Return myCorpSClient.SaveItem(Response, myItem.myItem)
    End Function

    Public Function Test(ByRef Response As String) As Boolean
        Return myCorpSClient.Test(Response)
    End Function

End Class
