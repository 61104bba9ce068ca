Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Xml.Serialization

' The head of the companion service proxy (Reference.vb holds the rest): the service contract,
' the UserInfo sign-in header and the message classes of the query-type 1-4, 5 and 6 searches.

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", ConfigurationName:="CWSReference.companionSoap"),  _
 System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
Public Interface companionSoap
    
    ''' <summary>
    ''' The Action string, not the method name, picks the operation at the service, so renaming
    ''' SearchRequest leaves the wire call unchanged while editing the Action breaks it. ReplyAction
    ''' "*" accepts a reply whatever its action header. QuickSearch calls this operation.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestTypes1234", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequest(ByVal request As SearchRequestTypes1234) As SearchRequestTypes12341
    
    ''' <summary>
    ''' The numeric suffix only keeps the method names apart within one interface. The Action ending
    ''' SearchRequestType5 is what routes the call, and the message classes for this search are
    ''' below.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestType5", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequest1(ByVal request As SearchRequestType5) As SearchRequestType51
    
    ''' <summary>
    ''' This search sends an isbn part in place of query and has no sort field, so it cannot share
    ''' the query-type 1-4 message class.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestType6", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequest2(ByVal request As SearchRequestType6) As SearchRequestType61
    
    ''' <summary>
    ''' This follows the same pattern as the calls above. A call of SearchRequest3 reaches the type
    ''' 7 search only because of its Action string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestType7", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequest3(ByVal request As SearchRequestType7) As SearchRequestType71
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestType10", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequest4(ByVal request As SearchRequestType10) As SearchRequestType101
    
    ''' <summary>
    ''' The enhanced variant has its own Action and message pair, so its replies never come back
    ''' through SearchRequestTypes12341.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestTypes12349Enhanced", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequestEnhanced(ByVal request As SearchRequestTypes12349Enhanced) As SearchRequestTypes12349Enhanced1
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/SearchRequestType6Enhanced", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function SearchRequestEnhanced1(ByVal request As SearchRequestType6Enhanced) As SearchRequestType6Enhanced1
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/DocumentMnemonics", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function DocumentMnemonics(ByVal request As DocumentMnemonicsRequest) As DocumentMnemonicsResponse
    
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/CreateSlice", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function CreateSlice(ByVal request As CreateSliceRequest) As CreateSliceResponse
    
    ''' <summary>
    ''' Initialize sends the account here when TestLogin is set, and it accepts the account only
    ''' when testLoginResult equals 1.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute(Action:="http://ingrambook.com/CompDataAccess/companion/testLogin", ReplyAction:="*"),  _
     System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
    Function testLogin(ByVal request As testLoginRequest) As testLoginResponse
End Interface

''' <summary>
''' The account sign-in that every request carries as its SOAP header. Mono's WCF writes message
''' headers with the DataContractSerializer even under XmlSerializerFormat, so the class carries
''' both mappings, giving the same XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
Partial Public Class UserInfo
    
    ''' <summary>
    ''' Initialize fills this from the database row for the user name. If that row is absent, it
    ''' stays Nothing.
    ''' </summary>
    Private userNameField As String
    
    Private passwordField As String
    
    ''' <summary>
    ''' Both attributes give UserName Order 0 and Password Order 1, so the XmlSerializer mapping and
    ''' the DataContractSerializer mapping write the two elements in the same sequence. Changing one
    ''' Order without the other would make the header differ by serializer.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0), System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set
            Me.userNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Order:=1), System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set
            Me.passwordField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestTypes1234", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestTypes1234
    
    ''' <summary>
    ''' The sign-in travels in the SOAP header, not inside the body wrapper. QuickSearch passes the
    ''' same mUser object on every call, so each request carries what Initialize last read.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    ''' <summary>
    ''' With IsWrapped true, the body parts go inside a SearchRequestTypes1234 element in the given
    ''' namespace. The Order values fix their sequence as queryType, query, startRecord, endRecord,
    ''' sortField, liveUpdate. QuickSearch puts its SearchType argument here.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public queryType As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public query As String
    
    ''' <summary>
    ''' QuickSearch passes startRecord 1 and endRecord 1, asking for a single record. That is why it
    ''' reads only the first Product node.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public startRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public endRecord As Integer
    
    ''' <summary>
    ''' QuickSearch sends an empty string here.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public sortField As String
    
    ''' <summary>
    ''' This carries the "Y" or "N" that Initialize stored in mLiveUpdate from its LiveUpdate flag.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=5)>  _
    Public liveUpdate As String
    
    ''' <summary>
    ''' The serializer needs a parameterless constructor to create the message when it reads one.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The parameters follow the body Order sequence, with the header first. Me. is required on
    ''' each assignment because every parameter has the same name as the field it sets.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal query As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal sortField As String, ByVal liveUpdate As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.query = query
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.sortField = sortField
        Me.liveUpdate = liveUpdate
    End Sub
End Class

''' <summary>
''' The response is unwrapped from an element named SearchRequestTypes1234Response. The trailing 1
''' in the class name only keeps it distinct from the request class.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestTypes1234Response", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestTypes12341
    
    ''' <summary>
    ''' The result arrives as a raw XmlNode rather than typed objects. QuickSearch finds Product by
    ''' local-name() so namespace prefixes do not matter, and it returns "" when this field is
    ''' Nothing.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestTypes1234Result As System.Xml.XmlNode
    
    ''' <summary>
    ''' This constructor lets the serializer build the reply before it fills the result field.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestTypes1234Result As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestTypes1234Result = SearchRequestTypes1234Result
    End Sub
End Class

''' <summary>
''' This has the same header and six body parts as SearchRequestTypes1234. Only the wrapper element
''' name differs, so the service tells the two apart by that name and the Action.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType5", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType5
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public queryType As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public query As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public startRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public endRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public sortField As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=5)>  _
    Public liveUpdate As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal query As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal sortField As String, ByVal liveUpdate As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.query = query
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.sortField = sortField
        Me.liveUpdate = liveUpdate
    End Sub
End Class

''' <summary>
''' The type 5 result is also untyped XML. Any caller must navigate it the way QuickSearch does.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType5Response", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType51
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestType5Result As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestType5Result As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestType5Result = SearchRequestType5Result
    End Sub
End Class

''' <summary>
''' Only five body parts are sent here, Order 0 to 4, so liveUpdate moves up to Order 4. Reusing a
''' 1-4 style constructor call with a sort field would not fit this class.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType6", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType6
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public queryType As Integer
    
    ''' <summary>
    ''' This part takes the place of query at Order 1. Its element name is isbn, so the service
    ''' reads the value under that name.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public isbn As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public startRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public endRecord As Integer
    
    ''' <summary>
    ''' Here liveUpdate sits at Order 4, not 5, because no sortField comes before it.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public liveUpdate As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The six parameters match the header plus the five body parts in Order sequence. As in the
    ''' other messages, each field is set through Me. because the parameter shares its name.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal isbn As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal liveUpdate As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.isbn = isbn
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.liveUpdate = liveUpdate
    End Sub
End Class
