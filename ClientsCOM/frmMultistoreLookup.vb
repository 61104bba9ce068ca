' Shows the new and used stock held at each store for one item number, read from the corporate
' server. loadGrid runs on Load and on the Lookup button, which first clears the item number so
' the user is asked again.
Imports Clients

Public Class frmMultistoreLookup
    Private myItemNum As String
    Private Shared mySet As DataSet
    Private entSettings As New EnterpriseSettings

    Public Sub New(ByVal pentSettings As EnterpriseSettings, Optional ByVal pItemNum As String = "")
        InitializeComponent()
        entSettings = pentSettings
        myItemNum = pItemNum
    End Sub
    Private Sub loadGrid()
        Try
            Dim myCorpsclient = New Clients.CorpSClient _
                            (entSettings.CorpServerIP, entSettings.CorpPort, _
                            New Clients.Credentials(entSettings.UserName, entSettings.Password, entSettings.SC, entSettings.Password))
            myCorpsclient.Open()
            Dim myItem As CorpPOCO.Item

            ' A new DataSet is built on every load so rows from an earlier lookup never pile up,
            ' and it must exist before MultistoreStockCheck adds rows to Tables(0).
            mySet = New DataSet()
            mySet.Tables.Add("ItemLookup")
            ' Columns added by name only are String typed, so sorting the grid on NewStock orders
            ' text, putting "10" before "9".
            mySet.Tables(0).Columns.Add("StoreNumber")
            mySet.Tables(0).Columns.Add("StoreDesc")
            mySet.Tables(0).Columns.Add("NewStock")
            mySet.Tables(0).Columns.Add("UsedStock")


            If myItemNum = "" Then
                ' InputBox returns "" when the user cancels, and the lookup then goes ahead with a
                ' blank item number.
                myItemNum = InputBox("Enter Item Number:")
            End If

            MultistoreStockCheck(myCorpsclient)
            myItem = myCorpsclient.GetItem("", myItemNum)
            lblResults.Text = "Item: " + myItemNum
            ' A failure reading the item name, such as GetItem returning Nothing, is swallowed so
            ' the label keeps just the item number.
            Try
                If Not myItem.Name = "" Then
                    lblResults.Text += ", " & myItem.Name
                End If
            Catch
                'Don't include item name in Results Text
            End Try

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub frmMultistoreLookup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call loadGrid()
    End Sub
    Private Sub MultistoreStockCheck(ByVal myCorpsclient As Clients.CorpSClient)

        Dim myItemStoreInfo = myCorpsclient.GetItemInformation("", myItemNum)
        Dim mystore = New CorpPOCO.Store()
        Dim mystorelist = myCorpsclient.GetStores("")
        For Each loopitem In myItemStoreInfo
            Dim myStoreID As String = loopitem.StoreID
            mystore = mystorelist.Find(Function(i) i.StoreID = myStoreID)
            Dim myrow As DataRow = mySet.Tables(0).NewRow
            myrow("StoreNumber") = loopitem.StoreID
            myrow("StoreDesc") = mystore.Description
            myrow("NewStock") = loopitem.NewQuantity
            myrow("UsedStock") = loopitem.UsedQuantity
            mySet.Tables(0).Rows.Add(myrow)
        Next

        Me.DataGridView1.DataSource = mySet.Tables(0)

    End Sub

    Private Sub Datagridview_sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnLookup_Click(sender As Object, e As EventArgs) Handles btnLookup.Click
        myItemNum = ""
        loadGrid()
    End Sub
End Class
