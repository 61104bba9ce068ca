''' <summary>
''' This is a COM wrapper around CorpPOCO.Category. Both properties pass straight through to
''' myCategory, and the second constructor wraps the given object without copying it.
''' </summary>
<ComClass(Category.ClassId, Category.InterfaceId, Category.EventsId)> _
Public Class Category

    Public myCategory As New CorpPOCO.Category
    Public Const ClassId As String = "e4810cd4-0f29-44e9-aa03-af729adb23a1"
    Public Const InterfaceId As String = "8816194e-1020-4c30-b79c-f22397ed3350"
    Public Const EventsId As String = "1545da7e-5e87-4ddc-9b44-bcd51b509f64"

    Public Sub New()

    End Sub
    Public Sub New(pCategory As CorpPOCO.Category)
        myCategory = pCategory
    End Sub
    Public Property CategoryID As String
        Get
            Return myCategory.CategoryID
        End Get
        Set(value As String)
            myCategory.CategoryID = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return myCategory.Name
        End Get
        Set(value As String)
            myCategory.Name = value
        End Set
    End Property
End Class
