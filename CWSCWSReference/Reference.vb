' Defines the SOAP message shapes and the client for a service with operations for searches,
' document mnemonic lookups, slice scheduling and a login test. Each request class sends UserInfo
' as a SOAP header and its other fields, in their Order sequence, inside a body element named by
' its WrapperName. Each reply class, whose name ends in 1 or Response, reads one result field back
' from the element named by its own WrapperName. A caller builds a request object and passes it to
' the matching companionSoapClient method, which sends it over the channel that ClientBase holds
' and returns the typed reply. Most results arrive as raw XmlNode values, so the caller must read
' the returned XML itself.
Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Xml.Serialization


''' <summary>
''' Reply to SearchRequest2, read from the SearchRequestType6Response wrapper element. The trailing
''' 1 in the class name marks a reply, not another request kind. The message format depends on
''' WrapperName and WrapperNamespace, not on the class name, so renaming the class leaves the
''' messages unchanged, while editing WrapperName changes which element is expected.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType6Response", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType61
    
    ''' <summary>
    ''' The whole result arrives as one XmlNode with no typed parsing, so any change in the reply's
    ''' XML layout reaches callers directly. Order 0 because it is the only body member.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestType6Result As System.Xml.XmlNode
    
    ''' <summary>
    ''' Leaves SearchRequestType6Result as Nothing; the other constructor fills it in one step.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestType6Result As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestType6Result = SearchRequestType6Result
    End Sub
End Class

''' <summary>
''' Request for SearchRequest3: one header plus four body members. Its reply is SearchRequestType71.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType7", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType7
    
    ''' <summary>
    ''' Sent as a SOAP header, outside the wrapper element. Every request class in this file carries
    ''' UserInfo this way, under the same namespace.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    ''' <summary>
    ''' The caller supplies a ready-built XML fragment here, and it becomes the first child of the
    ''' wrapper element. Nothing in this class checks its shape.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public products As System.Xml.XmlNode
    
    ''' <summary>
    ''' Orders 0 to 3 fix the sequence products, shipTo, bookmarcEncodingLevel, formatRequested
    ''' inside the wrapper. Swapping Order values changes the sequence the service receives even if
    ''' the declarations stay where they are.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public shipTo As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public bookmarcEncodingLevel As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public formatRequested As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Each argument is copied to the field of the same name with no checks, so Nothing or empty
    ''' strings go into the message unchanged.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal products As System.Xml.XmlNode, ByVal shipTo As String, ByVal bookmarcEncodingLevel As String, ByVal formatRequested As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.products = products
        Me.shipTo = shipTo
        Me.bookmarcEncodingLevel = bookmarcEncodingLevel
        Me.formatRequested = formatRequested
    End Sub
End Class

''' <summary>
''' Reply to SearchRequest3, read from the SearchRequestType7Response wrapper. Like the other search
''' replies, it exposes the result only as XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType7Response", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType71
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestType7Result As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestType7Result As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestType7Result = SearchRequestType7Result
    End Sub
End Class

''' <summary>
''' Request for SearchRequest4: a query with a numeric type, a record range, a sort field, a
''' liveUpdate flag held as a String, and reqID. Its reply is SearchRequestType101.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType10", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType10
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    ''' <summary>
    ''' Sent as an integer element. Which values the service accepts is not limited here, and any
    ''' Integer passes through.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public queryType As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public query As String
    
    ''' <summary>
    ''' startRecord and endRecord go out exactly as given. Nothing here checks that startRecord is
    ''' not above endRecord, so a range such as 25 to 1 is sent as is.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public startRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public endRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public sortField As String
    
    ''' <summary>
    ''' Held as a String rather than a Boolean, so the caller must supply the exact text the service
    ''' expects.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=5)>  _
    Public liveUpdate As String
    
    ''' <summary>
    ''' Order 6 is the last body member. SearchRequestTypes12349Enhanced puts dataRequest in this
    ''' same slot.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=6)>  _
    Public reqID As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Parameter order follows the Order values 0 to 6 after UserInfo, so positional calls line up
    ''' with the element sequence.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal query As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal sortField As String, ByVal liveUpdate As String, ByVal reqID As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.query = query
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.sortField = sortField
        Me.liveUpdate = liveUpdate
        Me.reqID = reqID
    End Sub
End Class

''' <summary>
''' Reply to SearchRequest4, read from the SearchRequestType10Response wrapper.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType10Response", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType101
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestType10Result As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestType10Result As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestType10Result = SearchRequestType10Result
    End Sub
End Class

''' <summary>
''' Request for SearchRequestEnhanced. Orders 0 to 5 match SearchRequestType10 field for field, and
''' Order 6 carries dataRequest instead of reqID. Code moving between the two types must swap that
''' last argument.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestTypes12349Enhanced", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestTypes12349Enhanced
    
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
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=6)>  _
    Public dataRequest As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal query As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal sortField As String, ByVal liveUpdate As String, ByVal dataRequest As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.query = query
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.sortField = sortField
        Me.liveUpdate = liveUpdate
        Me.dataRequest = dataRequest
    End Sub
End Class

''' <summary>
''' Reply to SearchRequestEnhanced, read from the SearchRequestTypes12349EnhancedResponse wrapper.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestTypes12349EnhancedResponse", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestTypes12349Enhanced1
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestTypes12349EnhancedResult As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestTypes12349EnhancedResult As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestTypes12349EnhancedResult = SearchRequestTypes12349EnhancedResult
    End Sub
End Class

''' <summary>
''' Request for SearchRequestEnhanced1. It has isbn at Order 1 where the other searches have query,
''' and it has no sortField, so liveUpdate moves to Order 4 and dataRequest to Order 5.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType6Enhanced", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType6Enhanced
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public queryType As Integer
    
    ''' <summary>
    ''' The ISBN is a plain String. No length or checksum test is made, so any text, including
    ''' Nothing, is sent.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public isbn As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public startRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public endRecord As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public liveUpdate As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=5)>  _
    Public dataRequest As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' No sortField parameter here. An argument list copied from SearchRequestTypes12349Enhanced
    ''' has one String too many and will not match this overload.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal queryType As Integer, ByVal isbn As String, ByVal startRecord As Integer, ByVal endRecord As Integer, ByVal liveUpdate As String, ByVal dataRequest As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.queryType = queryType
        Me.isbn = isbn
        Me.startRecord = startRecord
        Me.endRecord = endRecord
        Me.liveUpdate = liveUpdate
        Me.dataRequest = dataRequest
    End Sub
End Class

''' <summary>
''' Reply to SearchRequestEnhanced1, read from the SearchRequestType6EnhancedResponse wrapper.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="SearchRequestType6EnhancedResponse", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class SearchRequestType6Enhanced1
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public SearchRequestType6EnhancedResult As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal SearchRequestType6EnhancedResult As System.Xml.XmlNode)
        MyBase.New
        Me.SearchRequestType6EnhancedResult = SearchRequestType6EnhancedResult
    End Sub
End Class

''' <summary>
''' The class name adds Request, but the wrapper element on the wire is DocumentMnemonics, which
''' names the operation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="DocumentMnemonics", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class DocumentMnemonicsRequest
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    ''' <summary>
    ''' The only body member. An empty or Nothing mnemonic is sent unchanged, with no local check.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public mnemonic As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal UserInfo As UserInfo, ByVal mnemonic As String)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.mnemonic = mnemonic
    End Sub
End Class

''' <summary>
''' Wraps the DocumentMnemonicsResult node. The caller must read the XML to find the mnemonic data.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="DocumentMnemonicsResponse", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class DocumentMnemonicsResponse
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public DocumentMnemonicsResult As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal DocumentMnemonicsResult As System.Xml.XmlNode)
        MyBase.New
        Me.DocumentMnemonicsResult = DocumentMnemonicsResult
    End Sub
End Class

''' <summary>
''' Request for CreateSlice, with fifteen body members at Orders 0 to 14 after the UserInfo header.
''' It is the largest message in this file, so the Order values are the easiest to get out of step.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="CreateSlice", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class CreateSliceRequest
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public billUserId As String
    
    ''' <summary>
    ''' The date is a String, so no parsing or culture conversion happens here. Whatever format the
    ''' caller builds is sent unchanged.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=1)>  _
    Public startDate As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=2)>  _
    Public frequency As String
    
    ''' <summary>
    ''' Integer, unlike frequency, which is text. The two go out as separate elements at Orders 2
    ''' and 3.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=3)>  _
    Public repeatFreq As Integer
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=4)>  _
    Public allowedDays As String
    
    ''' <summary>
    ''' delimiter, quoteChar and recTerm are sent whatever delimited holds. Setting delimited to
    ''' False does not clear them.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=5)>  _
    Public delimited As Boolean
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=6)>  _
    Public delimiter As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=7)>  _
    Public quoteChar As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=8)>  _
    Public recTerm As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=9)>  _
    Public rtnType As String
    
    ''' <summary>
    ''' A String path or name passed through as given. This class neither checks nor creates any
    ''' file.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=10)>  _
    Public outputFile As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=11)>  _
    Public reqData As String
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=12)>  _
    Public reqQry As String
    
    ''' <summary>
    ''' translate and inclHdr are adjacent Booleans at Orders 13 and 14.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=13)>  _
    Public translate As Boolean
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=14)>  _
    Public inclHdr As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Sixteen positional parameters, many of them adjacent Strings or Booleans. Swapping translate
    ''' and inclHdr, or delimiter and quoteChar, still compiles but sends the wrong values, so named
    ''' arguments are the safer way to call this.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo, ByVal billUserId As String, ByVal startDate As String, ByVal frequency As String, ByVal repeatFreq As Integer, ByVal allowedDays As String, ByVal delimited As Boolean, ByVal delimiter As String, ByVal quoteChar As String, ByVal recTerm As String, ByVal rtnType As String, ByVal outputFile As String, ByVal reqData As String, ByVal reqQry As String, ByVal translate As Boolean, ByVal inclHdr As Boolean)
        MyBase.New
        Me.UserInfo = UserInfo
        Me.billUserId = billUserId
        Me.startDate = startDate
        Me.frequency = frequency
        Me.repeatFreq = repeatFreq
        Me.allowedDays = allowedDays
        Me.delimited = delimited
        Me.delimiter = delimiter
        Me.quoteChar = quoteChar
        Me.recTerm = recTerm
        Me.rtnType = rtnType
        Me.outputFile = outputFile
        Me.reqData = reqData
        Me.reqQry = reqQry
        Me.translate = translate
        Me.inclHdr = inclHdr
    End Sub
End Class

''' <summary>
''' Reply to CreateSlice. The outcome comes back as XML in CreateSliceResult.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="CreateSliceResponse", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class CreateSliceResponse
    
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public CreateSliceResult As System.Xml.XmlNode
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal CreateSliceResult As System.Xml.XmlNode)
        MyBase.New
        Me.CreateSliceResult = CreateSliceResult
    End Sub
End Class

''' <summary>
''' Request with no body members, so the wrapper element testLogin is empty and only the UserInfo
''' header carries data.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="testLogin", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class testLoginRequest
    
    <System.ServiceModel.MessageHeaderAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion")>  _
    Public UserInfo As UserInfo
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' UserInfo is the only input. A call made with the parameterless constructor sends the header
    ''' with a Nothing value.
    ''' </summary>
    Public Sub New(ByVal UserInfo As UserInfo)
        MyBase.New
        Me.UserInfo = UserInfo
    End Sub
End Class

''' <summary>
''' The one reply in this file whose result is an Integer rather than XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ServiceModel.MessageContractAttribute(WrapperName:="testLoginResponse", WrapperNamespace:="http://ingrambook.com/CompDataAccess/companion", IsWrapped:=true)>  _
Public Class testLoginResponse
    
    ''' <summary>
    ''' An Integer, which reads as 0 unless the reply or the constructor sets it.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://ingrambook.com/CompDataAccess/companion", Order:=0)>  _
    Public testLoginResult As Integer
    
    Public Sub New()
        MyBase.New
    End Sub
    
    Public Sub New(ByVal testLoginResult As Integer)
        MyBase.New
        Me.testLoginResult = testLoginResult
    End Sub
End Class

''' <summary>
''' The single entry point to the service. Each operation method forwards its request object to
''' MyBase.Channel and returns the reply unchanged, so every call shares the one channel that
''' ClientBase keeps. A client whose channel has faulted cannot be reused: abort it and create a new
''' instance.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Public Class companionSoapClient
    Inherits System.ServiceModel.ClientBase(Of Global.CWS.CWSReference.companionSoap)
    Implements Global.CWS.CWSReference.companionSoap
    
    ''' <summary>
    ''' Uses the endpoint for companionSoap taken from the application configuration.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Picks the named endpoint element from configuration, which is useful when several endpoints
    ''' share the contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding from the named configuration but sends to the given address, which is
    ''' parsed from the string.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Same as the string overload, but takes an EndpointAddress that is already built.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Builds the client entirely in code, with no configuration section needed.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Each operation method below has the same shape: no try or catch, so fault and communication
    ''' exceptions from the channel reach the caller unchanged.
    ''' </summary>
    Public Function SearchRequest(ByVal request As SearchRequestTypes1234) As SearchRequestTypes12341 Implements companionSoap.SearchRequest
        Return MyBase.Channel.SearchRequest(request)
    End Function
    
    ''' <summary>
    ''' SearchRequestType5 goes out and SearchRequestType51 comes back, following the same
    ''' request-to-reply-with-1 naming as the search types above.
    ''' </summary>
    Public Function SearchRequest1(ByVal request As SearchRequestType5) As SearchRequestType51 Implements companionSoap.SearchRequest1
        Return MyBase.Channel.SearchRequest1(request)
    End Function
    
    ''' <summary>
    ''' The request type SearchRequestType6 pairs with the reply class SearchRequestType61.
    ''' </summary>
    Public Function SearchRequest2(ByVal request As SearchRequestType6) As SearchRequestType61 Implements companionSoap.SearchRequest2
        Return MyBase.Channel.SearchRequest2(request)
    End Function
    
    ''' <summary>
    ''' Sends SearchRequestType7 and returns SearchRequestType71, whose result field holds the reply
    ''' XML.
    ''' </summary>
    Public Function SearchRequest3(ByVal request As SearchRequestType7) As SearchRequestType71 Implements companionSoap.SearchRequest3
        Return MyBase.Channel.SearchRequest3(request)
    End Function
    
    ''' <summary>
    ''' The method number and the type number differ: SearchRequest4 carries SearchRequestType10.
    ''' </summary>
    Public Function SearchRequest4(ByVal request As SearchRequestType10) As SearchRequestType101 Implements companionSoap.SearchRequest4
        Return MyBase.Channel.SearchRequest4(request)
    End Function
    
    ''' <summary>
    ''' The Enhanced methods take the request types that carry dataRequest.
    ''' </summary>
    Public Function SearchRequestEnhanced(ByVal request As SearchRequestTypes12349Enhanced) As SearchRequestTypes12349Enhanced1 Implements companionSoap.SearchRequestEnhanced
        Return MyBase.Channel.SearchRequestEnhanced(request)
    End Function
    
    Public Function SearchRequestEnhanced1(ByVal request As SearchRequestType6Enhanced) As SearchRequestType6Enhanced1 Implements companionSoap.SearchRequestEnhanced1
        Return MyBase.Channel.SearchRequestEnhanced1(request)
    End Function
    
    ''' <summary>
    ''' The result node is in the returned object's DocumentMnemonicsResult field.
    ''' </summary>
    Public Function DocumentMnemonics(ByVal request As DocumentMnemonicsRequest) As DocumentMnemonicsResponse Implements companionSoap.DocumentMnemonics
        Return MyBase.Channel.DocumentMnemonics(request)
    End Function
    
    ''' <summary>
    ''' Scheduling arguments go out exactly as set on the CreateSliceRequest, with no local checks.
    ''' </summary>
    Public Function CreateSlice(ByVal request As CreateSliceRequest) As CreateSliceResponse Implements companionSoap.CreateSlice
        Return MyBase.Channel.CreateSlice(request)
    End Function
    
    ''' <summary>
    ''' Returns the whole testLoginResponse. The caller reads testLoginResult from it to get the
    ''' Integer.
    ''' </summary>
    Public Function testLogin(ByVal request As testLoginRequest) As testLoginResponse Implements companionSoap.testLogin
        Return MyBase.Channel.testLogin(request)
    End Function
End Class
