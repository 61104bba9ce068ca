''' <summary>
''' Wraps a CorpPOCO.Department for COM callers; DepartmentID and Name read and write the wrapped
''' object, which starts as a new empty Department unless the constructor is given one.
''' </summary>
<ComClass(Department.ClassId, Department.InterfaceId, Department.EventsId)> _
Public Class Department

    Public myDepartment As New CorpPOCO.Department
    Public Const ClassId As String = "014c2d4f-61c6-4d79-987f-90ed9227de54"
    Public Const InterfaceId As String = "afb44638-90f6-4b63-88dd-4c22e185543b"
    Public Const EventsId As String = "faa1e3fe-7828-4b96-a326-5a628cddf8ba"

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Replaces the default empty Department created by the field initializer with the one
    ''' supplied.
    ''' </summary>
    Public Sub New(pDepartment As CorpPOCO.Department)
        myDepartment = pDepartment
    End Sub
    Public Property DepartmentID As String
        Get
            Return myDepartment.DepartmentID
        End Get
        Set(value As String)
            myDepartment.DepartmentID = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return myDepartment.Name
        End Get
        Set(value As String)
            myDepartment.Name = value
        End Set
    End Property
End Class
