' Wraps a CorpPOCO.Task for COM callers, mapping its members to read/write properties and letting
' callers attach assigned tasks one at a time.
Imports Clients.Credentials
Imports Microsoft.VisualBasic
<Microsoft.VisualBasic.ComClass("9dd1265a-caa2-45f1-a0e9-9ada885140f1", "22073aaa-3e5e-45a7-b3e8-87c5cb9db56d", "9cc963e7-900e-44cb-99e0-ece049fc1714")> _
Public Class Task
	''' <summary>
	''' COM Class Id for Task
	''' </summary>
	Public Const ClassId As String = "9dd1265a-caa2-45f1-a0e9-9ada885140f1"
	''' <summary>
	''' COM Class Interface Id for Task
	''' </summary>
	Public Const InterfaceId As String = "22073aaa-3e5e-45a7-b3e8-87c5cb9db56d"
	''' <summary>
	''' COM Class Events Interface Id for Task
	''' </summary>
	Public Const EventsId As String = "9cc963e7-900e-44cb-99e0-ece049fc1714"
	Public myTask As CorpPOCO.Task

	Sub New()
		myTask = New CorpPOCO.Task
	End Sub
	Sub New(pTask As CorpPOCO.Task)
		myTask = New CorpPOCO.Task
		myTask = pTask
	End Sub
  ''' <summary>
  ''' Each assignment appends value's inner AssignedTask to the list rather than replacing it, so
  ''' setting it twice with the same object adds two entries. COM callers cannot read or remove
  ''' entries through this property, and a Nothing value raises NullReferenceException.
  ''' </summary>
  WriteOnly Property AssignedTasks As AssignedTask
    Set(value As AssignedTask)
      myTask.AssignedTasks.Add(value.myAssignedTask)
    End Set
  End Property

  ''' <summary>
  ''' Exposed as TaskDate and TaskObject because Date and Object are Visual Basic keywords. The
  ''' inner members are reached as myTask.Date and myTask.Object.
  ''' </summary>
  Property TaskDate As Date
    Get
			Return myTask.Date
		End Get
		Set(ByVal value As Date)
			myTask.Date = value
		End Set
	End Property
	Property TaskObject As String
		Get
			Return myTask.Object
		End Get
		Set(ByVal value As String)
			myTask.Object = value
		End Set
	End Property
	Property ObjectID As String
		Get
			Return myTask.ObjectID
		End Get
		Set(ByVal value As String)
			myTask.ObjectID = value
		End Set
	End Property
	Property Source As String
		Get
			Return myTask.Source
		End Get
		Set(ByVal value As String)
			myTask.Source = value
		End Set
	End Property
	Property TaskID As Integer
		Get
			Return myTask.TaskID
		End Get
		Set(ByVal value As Integer)
			myTask.TaskID = value
		End Set
	End Property
	Property Type As String
		Get
			Return myTask.Type
		End Get
		Set(ByVal value As String)
			myTask.Type = value
		End Set
	End Property

End Class
