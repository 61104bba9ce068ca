Imports Clients.Credentials
Imports Microsoft.VisualBasic
''' <summary>
''' Keep these IDs equal to the constants below and unchanged, or COM clients that are already
''' registered stop finding the class.
''' </summary>
<Microsoft.VisualBasic.ComClass("d42e1c0d-a6b3-40b2-9658-cbe4f67b9728", "ea0087ab-779f-4300-b840-8190743248d4", "fbb6741e-a00b-4344-9257-c45fea7c6c38")> _
Public Class Store
	''' <summary>
	''' COM Class Id for Store
	''' </summary>
	Public Const ClassId As String = "d42e1c0d-a6b3-40b2-9658-cbe4f67b9728"
	''' <summary>
	''' COM Class Interface Id for Store
	''' </summary>
	Public Const InterfaceId As String = "ea0087ab-779f-4300-b840-8190743248d4"
	''' <summary>
	''' COM Class Events Interface Id for Store
	''' </summary>
	Public Const EventsId As String = "fbb6741e-a00b-4344-9257-c45fea7c6c38"
	Public myStore As CorpPOCO.Store

	Sub New()
		myStore = New CorpPOCO.Store
	End Sub
	''' <summary>
	''' Holds pStore itself, not a copy, so edits made here show up in the caller's object.
	''' </summary>
	Sub New(pStore As CorpPOCO.Store)
		myStore = New CorpPOCO.Store
		myStore = pStore
	End Sub

	Property StoreID As String
		Get
			Return myStore.StoreID
		End Get
		Set(ByVal value As String)
			myStore.StoreID = value
		End Set
	End Property
	Property Description As String
		Get
			Return myStore.Description
		End Get
		Set(ByVal value As String)
			myStore.Description = value
		End Set
	End Property

End Class
