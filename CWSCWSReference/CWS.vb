Imports System.Configuration
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Xml

Namespace Global.CWS

    ''' <summary>
    ''' Looks one title up at the Ingram companion service for the quick import. Initialize reads
    ''' the store's Ingram account from the store database (Setup_Expanded IngramFTPUsername and
    ''' IngramAccountPassword); QuickSearch sends a query-type 1-4 search and gives the first product
    ''' found as one '|'-separated record, or "" when the service finds nothing.
    ''' The service address is the appSettings key IngramCompanionAddress of the program's config,
    ''' by default the service's own address.
    ''' </summary>
    Public Class CWS

        Private Const DefaultAddress As String = "http://ingrambook.com/CompDataAccess/companion"

        ''' <summary>
        ''' The product elements that make up a QuickSearch record, in record order:
        ''' 0 EAN, 1 ISBN, 2 UPC, 3 title, 4 contributor, 5 category, 6 format, 7 publisher,
        ''' 8 publication date, 9 status, 10 list price.
        ''' </summary>
        Private Shared ReadOnly RecordFields() As String = {"EAN", "ISBN", "UPC", "Title", "Contributor", "Category", "Format", "Publisher", "PubDate", "Status", "ListPrice"}

        Private mUser As CWSReference.UserInfo
        Private mLiveUpdate As String = "N"

        ''' <summary>
        ''' Reads the Ingram account from the store database. With TestLogin the account is also
        ''' checked at the service. Returns False when the database or the service cannot be read,
        ''' or the service refuses the account.
        ''' </summary>
        Public Function Initialize(ByVal Server As String, ByVal Database As String, ByVal IntegratedSecurity As Boolean, ByVal UserName As String, ByVal Password As String, ByVal LiveUpdate As Boolean, ByVal TestLogin As Boolean) As Boolean
            Dim csb As New SqlConnectionStringBuilder()
            csb.DataSource = Server
            csb.InitialCatalog = Database
            csb.IntegratedSecurity = IntegratedSecurity
            If Not IntegratedSecurity Then
                csb.UserID = UserName
                csb.Password = Password
            End If
            mUser = New CWSReference.UserInfo()
            mLiveUpdate = If(LiveUpdate, "Y", "N")
            Try
                Using conn As New SqlConnection(csb.ConnectionString)
                    conn.Open()
                    Dim cmd As New SqlCommand("select Parameter, Value from Setup_Expanded where Parameter in ('IngramFTPUsername', 'IngramAccountPassword')", conn)
                    Using rdr As SqlDataReader = cmd.ExecuteReader()
                        While rdr.Read()
                            If rdr.GetString(0) = "IngramFTPUsername" Then
                                mUser.UserName = rdr(1).ToString()
                            Else
                                mUser.Password = rdr(1).ToString()
                            End If
                        End While
                    End Using
                End Using
                If TestLogin Then
                    Dim client As CWSReference.companionSoapClient = NewClient()
                    Try
                        Return client.testLogin(New CWSReference.testLoginRequest(mUser)).testLoginResult = 1
                    Finally
                        client.Abort()
                    End Try
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Searches ItemID with the given query type (1-4) and returns the first product as a
        ''' '|'-separated record (see RecordFields), or "" when nothing is found. Service and
        ''' transport faults reach the caller as exceptions.
        ''' </summary>
        Public Function QuickSearch(ByVal ItemID As String, ByVal SearchType As Integer) As String
            Dim client As CWSReference.companionSoapClient = NewClient()
            Try
                Dim reply As CWSReference.SearchRequestTypes12341 = client.SearchRequest(New CWSReference.SearchRequestTypes1234(mUser, SearchType, ItemID, 1, 1, "", mLiveUpdate))
                If reply.SearchRequestTypes1234Result Is Nothing Then Return ""
                Dim product As XmlNode = reply.SearchRequestTypes1234Result.SelectSingleNode("descendant-or-self::*[local-name()='Product']")
                If product Is Nothing Then Return ""
                Dim fields As New List(Of String)
                For Each name As String In RecordFields
                    Dim node As XmlNode = product.SelectSingleNode("*[local-name()='" & name & "']")
                    fields.Add(If(node Is Nothing, "", node.InnerText))
                Next
                Return String.Join("|", fields)
            Finally
                client.Abort()
            End Try
        End Function

        Private Shared Function NewClient() As CWSReference.companionSoapClient
            Dim address As String = ConfigurationManager.AppSettings("IngramCompanionAddress")
            If String.IsNullOrEmpty(address) Then address = DefaultAddress
            Return New CWSReference.companionSoapClient(New BasicHttpBinding(), New EndpointAddress(address))
        End Function
    End Class
End Namespace
