' Exposes a CorpPOCO.AssignedTask to COM clients. Each property reads and writes straight through
' to the object held in myAssignedTask, so a change made through COM shows on that object at once.
Imports Microsoft.VisualBasic
''' <summary>
''' These three GUIDs repeat ClassId, InterfaceId and EventsId below; change both places together.
''' </summary>
<Microsoft.VisualBasic.ComClass("462ee803-7246-484c-a4f6-90e2e6322297", "e0ce0c38-f03f-4ef6-bd37-cc524fcd88c7", "4dda5641-260d-4de3-977f-22a867c60e15")> _
Public Class AssignedTask
	''' <summary>
	''' COM Class Id for AssignedTask
	''' </summary>
	Public Const ClassId As String = "462ee803-7246-484c-a4f6-90e2e6322297"
	''' <summary>
	''' COM Class Interface Id for AssignedTask
	''' </summary>
	Public Const InterfaceId As String = "e0ce0c38-f03f-4ef6-bd37-cc524fcd88c7"
	''' <summary>
	''' COM Class Events Interface Id for AssignedTask
	''' </summary>
	Public Const EventsId As String = "4dda5641-260d-4de3-977f-22a867c60e15"
	''' <summary>
	''' Every property dereferences this field, so it must not be Nothing.
	''' </summary>
	Public myAssignedTask As CorpPOCO.AssignedTask

	Sub New()
		myAssignedTask = New CorpPOCO.AssignedTask
	End Sub
	''' <summary>
	''' Wraps the caller's instance itself, not a copy, so edits here reach whoever else holds it.
	''' </summary>
	Sub New(pAssignedTask As CorpPOCO.AssignedTask)
		myAssignedTask = pAssignedTask
	End Sub

	Property TaskID As Integer
		Get
			Return myAssignedTask.TaskID
		End Get
		Set(ByVal value As Integer)
			myAssignedTask.TaskID = value
		End Set
	End Property
	Property Source As String
		Get
			Return myAssignedTask.Source
		End Get
		Set(ByVal value As String)
			myAssignedTask.Source = value
		End Set
	End Property
	Property Destination As String
		Get
			Return myAssignedTask.Destination
		End Get
		Set(ByVal value As String)
			myAssignedTask.Destination = value
		End Set
	End Property
	Property Status As String
		Get
			Return myAssignedTask.Status
		End Get
		Set(ByVal value As String)
			myAssignedTask.Status = value
		End Set
	End Property
	Property Message As String
		Get
			Return myAssignedTask.Message
		End Get
		Set(ByVal value As String)
			myAssignedTask.Message = value
		End Set
	End Property

End Class
