Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

''' <summary>
''' CWS.CWS against the Ingram companion stand-in (started by the test command; its data folder is
''' INGRAM_CWS_DATA), with the store's Ingram account in ESC_V20 as the quick import reads it.
''' </summary>
Public Class CWSTests

    Private Const Server As String = "localhost"

    Public Sub New()
        Assert.True(Utilities.SQLServer.CheckDB(Server))
        Dim data As String = Environment.GetEnvironmentVariable("INGRAM_CWS_DATA")
        File.WriteAllLines(Path.Combine(data, "accounts.tsv"), {"20123" & vbTab & "s3cret"})
        File.WriteAllLines(Path.Combine(data, "products.tsv"), {
            "EAN	ISBN	UPC	Title	Contributor	Category	Format	Publisher	PubDate	Status	ListPrice",
            "9780306406157	0306406152		The Quiet Garden	Ann Lee	GAR0001	Paperback	Hill Press	2019-04-02	Active	14.95",
            "9781234567897	1234567897	012345678905	Garden Birds	Tom Ray	NAT0002	Hardcover	Vale Books	2020-09-15	Active	24.00"})
    End Sub

    Private Shared Sub SetAccount(ByVal user As String, ByVal password As String)
        Using conn As New SqlConnection("Data Source=" & Server & ";Initial Catalog=ESC_V20;Integrated Security=True")
            conn.Open()
            Dim cmd As New SqlCommand("delete from Setup_Expanded where Parameter in ('IngramFTPUsername', 'IngramAccountPassword'); " &
                "insert into Setup_Expanded (Store_ID, Parameter, Value) values ('1001', 'IngramFTPUsername', @user), ('1001', 'IngramAccountPassword', @password)", conn)
            cmd.Parameters.AddWithValue("@user", user)
            cmd.Parameters.AddWithValue("@password", password)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>As QuickImporter.GetFromCWS: query types 1 to 4 in turn until one finds the item.</summary>
    Private Shared Function Lookup(ByVal cwsobj As CWS.CWS, ByVal itemid As String) As String
        Dim strRet As String = ""
        Dim i As Integer = 1
        While i < 5 AndAlso strRet = ""
            strRet = cwsobj.QuickSearch(itemid, i)
            i += 1
        End While
        Return strRet
    End Function

    <Fact>
    Public Sub QuickSearchFindsTheItemByEanIsbnOrUpcWithTheStoresAccount()
        SetAccount("20123", "s3cret")
        Dim cwsobj As New CWS.CWS()
        cwsobj.Initialize(Server, "ESC_V20", True, "sa", "YOUR_DB_PASSWORD", False, False)

        Assert.Equal("9780306406157|0306406152||The Quiet Garden|Ann Lee|GAR0001|Paperback|Hill Press|2019-04-02|Active|14.95", Lookup(cwsobj, "0306406152"))
        Assert.Equal("9781234567897", Lookup(cwsobj, "012345678905").Split("|"c)(0))
        Assert.Equal("", Lookup(cwsobj, "9999999999999"))
    End Sub

    <Fact>
    Public Sub AnAccountTheServiceRefusesFailsTheLoginAndTheSearch()
        SetAccount("20123", "wrong")
        Dim cwsobj As New CWS.CWS()
        Assert.False(cwsobj.Initialize(Server, "ESC_V20", True, "sa", "YOUR_DB_PASSWORD", False, True))
        Assert.ThrowsAny(Of Exception)(Function() cwsobj.QuickSearch("0306406152", 2))
    End Sub
End Class
