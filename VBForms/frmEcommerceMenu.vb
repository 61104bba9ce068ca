' Builds a menu for e-commerce order handling that is meant to sit inside another window. The
' constructor copies the corporate and store connection details and credentials into the shared
' Global enterprise settings. It also sets the database server and SQL login in Global.Settings
' and creates the shared connection to the esc_v20 database. Each button then shows a fulfilment
' or report form for regular or Amazon orders.
Imports System.Data.SqlClient
Public Class frmEcommerceMenu

    Public Sub New(ByVal mCorpServerIP As String, ByVal mCorpPort As String, mStoreServerIP As String, ByVal mStorePort As String, ByVal mSC As String, ByVal mUsername As String, ByVal mPassword As String, Servername As String)

        ' This call is required by the designer.
        Me.TopLevel = False
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        [Global].myEnterpriseSettings = New ClientsCOM.EnterpriseSettings()
        [Global].myEnterpriseSettings.CorpServerIP = mCorpServerIP
        [Global].myEnterpriseSettings.CorpPort = mCorpPort
        [Global].myEnterpriseSettings.StoreServerIP = mStoreServerIP
        [Global].myEnterpriseSettings.StorePort = mStorePort
        [Global].myEnterpriseSettings.SC = mSC
        [Global].myEnterpriseSettings.UserName = mUsername
        [Global].myEnterpriseSettings.Password = mPassword
        ' Global state is filled only in this constructor, so it is set before any button can open
        ' a form.
        [Global].Settings = New AppSettings
        [Global].Settings.DatabaseServerName = Servername
        [Global].Settings.Integrated = False
        [Global].Settings.SQLPassword = "YOUR_SQL_PASSWORD"
        [Global].Settings.SQLUserName = "sa"
        [Global].GConn = Utilities.Database.CreateConnection(Servername, "esc_v20", "sa", "YOUR_SQL_PASSWORD")

    End Sub


    Private Sub btnFulfillOrders_Click(sender As Object, e As EventArgs) Handles btnFulfillOrders.Click
        ' Show on a form's default instance reuses that instance rather than creating a new window
        ' on every click.
        frmFulfillOrder.Show()
    End Sub

    Private Sub btnOrderReports_Click(sender As Object, e As EventArgs) Handles btnOrderReports.Click
        frmOrderReports.Show()
    End Sub

    Private Sub btnFulfillAmazon_Click(sender As Object, e As EventArgs) Handles btnFulfillAmazon.Click
        frmFulfillOrderAmazon.Show()
    End Sub

    Private Sub btnAmazonReports_Click(sender As Object, e As EventArgs) Handles btnAmazonReports.Click
        frmOrderReportsAmazon.Show()
    End Sub
End Class
