Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' CWS.CWS against the Ingram companion stand-in (started by the test command; its data folder is
''' INGRAM_CWS_DATA), with the store's Ingram account in ESC_V20. The lookup itself is tested through
''' QuickImporter.GetFromCWS (CSharp.Tests QuickImporterTests).
''' </summary>
Public Class CWSTests

    Private Const Server As String = "localhost"

    Public Sub New()
        ' Under Mono, once System.Web is loaded in the process (Microsoft.VisualBasic's CreateObject, which
        ' the Datacap tests reach, loads it) its configuration may take over ConfigurationManager, whose
        ' AppSettings then come from an empty web configuration; CWS.CWS reads its service address from
        ' this assembly's configuration file, so the test puts the client configuration back.
        Dim ConfigSystem As FieldInfo = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.NonPublic Or BindingFlags.Static)
        If ConfigSystem.GetValue(Nothing).GetType().Name <> "ClientConfigurationSystem" Then
            ConfigSystem.SetValue(Nothing, Activator.CreateInstance(ConfigSystem.FieldType.Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True))
        End If
        Assert.True(Utilities.SQLServer.CheckDB(Server))
        Dim data As String = Environment.GetEnvironmentVariable("INGRAM_CWS_DATA")
        File.WriteAllLines(Path.Combine(data, "accounts.tsv"), {"20123" & vbTab & "s3cret"})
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

    <Fact>
    Public Sub InitializeWithTestLoginTellsWhetherTheServiceTakesTheStoresAccount()
        SetAccount("20123", "s3cret")
        Assert.True(New CWS.CWS().Initialize(Server, "ESC_V20", True, "sa", "YOUR_DB_PASSWORD", False, True))
        SetAccount("20123", "wrong")
        Assert.False(New CWS.CWS().Initialize(Server, "ESC_V20", True, "sa", "YOUR_DB_PASSWORD", False, True))
    End Sub
End Class
