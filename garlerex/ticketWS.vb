Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports System.Xml.Serialization

'The LeadsOnline ticket service reference (ticketWS.asmx): the contract, the client and the types
'that SendLeadsOnline fills, with only the members it uses.
Namespace ticketWS

    ''' <summary>
    ''' ConfigurationName names a configuration endpoint, though the client below takes its binding
    ''' and address from its caller.
    ''' </summary>
    <ServiceContract([Namespace]:="http://www.leadsonline.com/", ConfigurationName:="ticketWS.ticketWSSoap")>
    Public Interface ticketWSSoap
        ''' <summary>
        ''' XmlSerializerFormat builds the SOAP body from the public fields of the classes below;
        ''' ReplyAction "*" accepts any reply action, and as a Sub it reads no result.
        ''' </summary>
        <OperationContract(Action:="http://www.leadsonline.com/SubmitTransaction", ReplyAction:="*"), XmlSerializerFormat>
        Sub SubmitTransaction(login As LoginInfo, ticket As Ticket)
    End Interface

    ''' <summary>
    ''' Forwards each call to the channel that ClientBase builds from the binding and address.
    ''' </summary>
    Public Class ticketWSSoapClient
        Inherits ClientBase(Of ticketWSSoap)
        Implements ticketWSSoap

        ''' <summary>
        ''' This is its only constructor, so every caller must supply both the binding and the
        ''' endpoint address.
        ''' </summary>
        Public Sub New(binding As System.ServiceModel.Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Sub SubmitTransaction(login As LoginInfo, ticket As Ticket) Implements ticketWSSoap.SubmitTransaction
            ' Service faults and transport errors come back as exceptions thrown from this call.
            Channel.SubmitTransaction(login, ticket)
        End Sub
    End Class

    ''' <summary>
    ''' Places the type in the service's XML namespace; field names become element names, so
    ''' renaming a field changes what is sent.
    ''' </summary>
    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Class LoginInfo
        Public userName As String
        Public password As String
        Public storeId As Integer
    End Class

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Class Ticket
        Public key As TicketKey
        Public customer As Customer
        ''' <summary>
        ''' Serialized as one wrapper element holding an element for each Item.
        ''' </summary>
        Public items As Item()
    End Class

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Class TicketKey
        Public ticketNumber As String
        Public ticketDateTime As DateTime
        Public ticketType As TicketType
    End Class

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Enum TicketType
        ''' <summary>
        ''' Sent as its name, so Buy is the only ticket type the contract can carry.
        ''' </summary>
        Buy
    End Enum

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Class Customer
        Public fname As String
        Public lname As String
        Public address1 As String
        Public address2 As String
        Public city As String
        Public state As String
        Public postalCode As String
        Public phone As String
        Public idNumber As String
        Public idType As String
        Public race As String
        Public sex As String
        ''' <summary>
        ''' A non-nullable DateTime is always serialized, and one never set goes out as
        ''' DateTime.MinValue.
        ''' </summary>
        Public dob As DateTime
        Public height As String
        Public weight As String
        Public hairColor As String
        Public eyeColor As String
    End Class

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Enum ItemType
        Other
    End Enum

    <XmlType([Namespace]:="http://www.leadsonline.com/")>
    Public Class Item
        Public itemType As ItemType
        Public description As String
        Public make As String
        Public serialNumber As String
        ''' <summary>
        ''' Serialized as xs:double.
        ''' </summary>
        Public amount As Double
        Public employee As String
    End Class

End Namespace
