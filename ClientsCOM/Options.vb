Imports Clients.Credentials
Imports Microsoft.VisualBasic
''' <summary>
''' These three IDs must match the constants below and stay fixed, because COM clients bind to them
''' and a change needs re-registration.
''' </summary>
<Microsoft.VisualBasic.ComClass("2cfba22a-8f79-42b9-9688-4018978f7d36", "a381926c-14c7-4c3b-ad36-ec3be4774ad2", "528a65ea-bec4-4f67-8bfb-8dab74bec775")> _
Public Class Options
  ''' <summary>
  ''' COM Class Id for Options
  ''' </summary>
  Public Const ClassId As String = "2cfba22a-8f79-42b9-9688-4018978f7d36"
  ''' <summary>
  ''' COM Class Interface Id for Options
  ''' </summary>
  Public Const InterfaceId As String = "a381926c-14c7-4c3b-ad36-ec3be4774ad2"
  ''' <summary>
  ''' COM Class Events Interface Id for Options
  ''' </summary>
  Public Const EventsId As String = "528a65ea-bec4-4f67-8bfb-8dab74bec775"
  Public myOption As CorpPOCO.Option

  Sub New()
    myOption = New CorpPOCO.Option
  End Sub
  ''' <summary>
  ''' The wrapper keeps pOption itself, so later sets change the caller's object, and passing
  ''' Nothing leaves every property throwing.
  ''' </summary>
  Sub New(pOption As CorpPOCO.Option)
    myOption = New CorpPOCO.Option
    myOption = pOption
  End Sub

  Property Value As String
    Get
      Return myOption.Value
    End Get
    Set(ByVal value As String)
      myOption.Value = value
    End Set
  End Property
  Property Name As String
    Get
      Return myOption.Name
    End Get
    Set(ByVal value As String)
      myOption.Name = value
    End Set
  End Property
End Class
