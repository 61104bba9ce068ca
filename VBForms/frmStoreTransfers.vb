' Hosts an embedded, borderless panel that stores the corporate and store connection parameters
' and the SQL Server database settings passed in, then acts as a launcher that opens the transfer
' generation, receiving and viewing forms.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Management
Imports System.ServiceProcess
Public Class frmStoreTransfers

    Public Sub New(mCorpServerIP As String, mCorpPort As String, mStoreServerIP As String, mStorePort As String, mSC As String, mUsername As String, mPassword As String, Servername As String)
        ' A form with TopLevel False can be added to another control's Controls collection, so the
        ' caller can host this one inside its own window.
        Me.TopLevel = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None

        InitializeComponent()

        'setup my enterprise settings

        myEnterpriseSettings = New ClientsCOM.EnterpriseSettings

        myEnterpriseSettings.CorpServerIP = mCorpServerIP
        myEnterpriseSettings.CorpPort = mCorpPort

        myEnterpriseSettings.StoreServerIP = mStoreServerIP
        myEnterpriseSettings.StorePort = mStorePort

        myEnterpriseSettings.SC = mSC
        myEnterpriseSettings.UserName = mUsername
        myEnterpriseSettings.Password = mPassword

        'setup database settings needed for database class

        Settings = New AppSettings

        Settings.DatabaseServerName = Servername
        ' Non-integrated mode means SQL authentication, which is why a user name and password are
        ' set next.
        Settings.Integrated = False
        Settings.SQLPassword = "<SQL_PASSWORD>"
        Settings.SQLUserName = "sa"
        ' GConn targets the esc_v20 database on the same server as Settings.
        GConn = Utilities.Database.CreateConnection(Servername, "esc_v20", "sa", "<SQL_PASSWORD>")



    End Sub


    Private Sub btnExit_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click

        ' Show is modeless and returns at once, so this panel stays usable while the other form is
        ' open.
        frmGenerate.Show()


    End Sub

    
    Private Sub btnReceive_Click(sender As Object, e As EventArgs) Handles btnReceive.Click
        frmReceive.Show()
    End Sub

    Private Sub btnViewTransfers_Click(sender As Object, e As EventArgs) Handles btnViewTransfers.Click

        frmViewPrintTransfers.Show()

    End Sub
End Class
