' Lists the store server's orders, loads the chosen order's shipments, and opens report files
' filtered to that order's items or to one shipment. Loading the form creates the store client and
' pages every order into the order combo. Choosing an order fetches it in full into currFullOrder
' and fills the packing-slip combo with its shipments. Each report button takes the ID before the
' first colon of its combo's text and appends it to the report's record filter. If loading or
' selecting fails, a message is shown and the form closes.
Imports CommercePOCO
Imports Clients
Imports VBForms.[Global]
Imports garlerex

Public Class frmOrderReports
    Dim Shipments As List(Of Shipment)

    Private myStoreS As StoreSClient
    ''' <summary>
    ''' Set by the order selection handler and read by the item report button, so it holds the last
    ''' order picked.
    ''' </summary>
    Dim currFullOrder As Order
    Dim OutstandingOrders As List(Of Order)

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnShowItemsOnReport_Click(sender As Object, e As EventArgs) Handles btnShowItemsOnReport.Click
        ' The filter reads currFullOrder, not the combo text, so an order must have been selected
        ' before this gives a meaningful ID.
        If cboOrderToDisplay.Text <> "" Then
            Dim rpt As New garlerex.garlerex

            rpt.ViewReport(System.Windows.Forms.Application.StartupPath & "\BCItemList.rpt", Settings.DatabaseServerName, "EPOSCommerce", Settings.Integrated, Settings.SQLUserName, Settings.SQLPassword, "{OrderItems.OrderID} = " & currFullOrder.OrderID)
        End If
    End Sub

    Private Sub cboOrderToDisplay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOrderToDisplay.SelectedIndexChanged
        Try
            ClientUtility.Refresh(myStoreS)
            Dim errm As String = ""

            ' Entries are built as "ID: date", so piece 0 is the order ID; "42: <date>" yields 42
            ' for CInt.
            Dim ordsplit() As String = cboOrderToDisplay.Text.Split(New Char() {":"c})
            currFullOrder = myStoreS.GetOrder(errm, CInt(ordsplit(0)))
            ' Cleared first so shipments from a previously chosen order don't linger.
            cboPackingSlip.Items.Clear()
            cboPackingSlip.Text = ""
            For Each ship As Shipment In currFullOrder.Shipments
                ' The "ID: carrier tracking" layout lets the packing slip button split the
                ' shipment ID back out.
                cboPackingSlip.Items.Add(ship.ShipmentID & ": " & ship.Carrier & " " & ship.TrackingNumber)
            Next
        Catch
            If myEnterpriseSettings.StoreServerIP = "" Then
                MsgBox("Store Server Settings have not initialized.  Do this from Administrator Functions.", MsgBoxStyle.OkOnly, "Error")
            Else
                MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            End If
            Me.Close()
        End Try
    End Sub

    Private Sub frmOrderReports_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'create the storeS object
            myStoreS = New StoreSClient(myEnterpriseSettings.StoreServerIP, myEnterpriseSettings.StorePort, New Credentials(myEnterpriseSettings.UserName, myEnterpriseSettings.Password, myEnterpriseSettings.SC, ""))
            Dim errmsg As String = ""

            ' Starting at 100 makes the loop run at least once. With 250 matching orders, pages
            ' start at 0, 100 and 200, and the loop stops once startingPageItem reaches 300.
            Dim totalRows As Integer = 100
            Dim startingPageItem As Integer = 0

            Dim ofil As New EPOSStoreServiceS.OrderFilter

            OutstandingOrders = New List(Of Order)
            ' Loads pages of 100 until startingPageItem reaches totalRows, which each call sets to
            ' the number of orders that match the filter.
            Do While startingPageItem < totalRows
                OutstandingOrders.AddRange(myStoreS.GetOrders(errmsg, totalRows, ofil, startingPageItem, 100))
                startingPageItem += 100
            Loop

            For Each order As Order In OutstandingOrders
                cboOrderToDisplay.Items.Add(order.OrderID & ": " & order.DateOrdered)
            Next


        Catch
            If myEnterpriseSettings.StoreServerIP = "" Then
                MsgBox("Store Server Settings have not initialized.  Do this from Administrator Functions.", MsgBoxStyle.OkOnly, "Error")
            Else
                MsgBox("Store Server could not be reached.  Check that it is running, check your settings, and then try again.", MsgBoxStyle.OkOnly, "Error")
            End If
            Me.Close()
        End Try

    End Sub

    Private Sub btnPackingSlip_Click(sender As Object, e As EventArgs) Handles btnPackingSlip.Click
        Dim rpt As New garlerex.garlerex
        If cboPackingSlip.Text <> "" Then
            Dim ordparts() As String = cboPackingSlip.Text.Split(New Char() {":"c})
            ' The ID stays a string and is joined straight into the report filter text.
            Dim shipmentID As String = ordparts(0)

            rpt.ViewReport(System.Windows.Forms.Application.StartupPath & "\BCShipmentSlip.rpt", Settings.DatabaseServerName, "EPOSCommerce", Settings.Integrated, Settings.SQLUserName, Settings.SQLPassword, "{shipmentitems.ShipmentID} = " & shipmentID)
        End If
    End Sub
End Class
