' Windows form that drives a VGPCdb object: it checks for, downloads and applies an updated file,
' pushes prices into the store database, queues labels and adjusts prices. TopLevel is False and
' the border is removed, so a parent container hosts it rather than it opening as its own window.
' The update, store and pricing handlers call EnableButtons(False) first and EnableButtons(True)
' on every exit path. btnAdjustPricing is the exception: it starts disabled, is enabled only after
' a completed file update, and disables itself once used. The server name given to the constructor
' feeds the VGPCdb object, the SQL connection and the database-existence check.
Option Strict Off
Option Explicit On
Imports VendorClasses
Imports Utilities
Partial Public Class frmVGPC
    Inherits System.Windows.Forms.Form

    Private WithEvents VGPC As VGPCdb
    Private Conn As SqlClient.SqlConnection
    Private mServerName As String
    Dim UseAltFeed As Boolean

    ''' <summary>
    ''' The user's Documents folder, the application startup folder, the server, the license and the
    ''' alternate-feed flag all go to VGPCdb. The server name is also kept in mServerName for the
    ''' later existence check.
    ''' </summary>
    Public Sub New(ByVal Servername As String, License As eposl.License, Optional pUseAltFeed As Boolean = False)
        MyBase.New()
        VGPC = New VGPCdb(FileIO.SpecialDirectories.MyDocuments, Application.StartupPath, Servername, License, pUseAltFeed)
        Conn = Database.CreateConnection(Servername, "VGPC", "sa", "YOUR_DB_PASSWORD")
        Me.TopLevel = False
        mServerName = Servername
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        UseAltFeed = pUseAltFeed
    End Sub

    Private Sub btnExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnUpdates_Click(sender As Object, e As EventArgs) Handles btnUpdates.Click
        EnableButtons(False)
        lblStatus.Text = My.Resources.DBMResources.rsVGPCCheckingforUpdates
        ' A result of 0 means the file is current, but answering Yes forces the download anyway by
        ' falling out of the Select. A result of 1 asks for confirmation. Any other value is
        ' treated as a check failure and stops here.
        Select Case VGPC.CheckForUpdate
            Case 0 'File up to Date
                If MessageBox.Show(My.Resources.DBMResources.rsVPDNoUpdateNecessary & vbCrLf &
                                   My.Resources.DBMResources.rsVPDForceUpdate, "VGPC Manager",
                                   MessageBoxButtons.YesNo) = DialogResult.No Then
                    lblStatus.Text = My.Resources.DBMResources.rsVGPCNoUpdateNecessary
                    EnableButtons(True)
                    Exit Sub
                End If
            Case 1 'File not up to date
                If MessageBox.Show(My.Resources.DBMResources.rsVGPCUpdatePrompt, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    EnableButtons(True)
                    Exit Sub
                End If
            Case Else
                lblStatus.Text = My.Resources.DBMResources.rsVGPCErrorChecking
                EnableButtons(True)
                Exit Sub
        End Select

        lblStatus.Text = My.Resources.DBMResources.rsVGPCDownloading

        ' The download must succeed before UpdateFile runs. On either failure, Cleanup is called
        ' before the buttons are re-enabled.
        If VGPC.DownloadFile(True) = False Then
            VGPC.Cleanup()
            lblStatus.Text = My.Resources.DBMResources.rsVGPCUnabletoDownload
            EnableButtons(True)
            Exit Sub
        End If

        If VGPC.UpdateFile = False Then
            VGPC.Cleanup()
            lblStatus.Text = My.Resources.DBMResources.rsVGPCUnabletoUpdate
            EnableButtons(True)
            Exit Sub
        End If

        lblStatus.Text = My.Resources.DBMResources.rsSuccessfullyCompletedVGPCUpdate
        ' Only this success path unlocks price adjustment, because EnableButtons never touches
        ' btnAdjustPricing.
        btnAdjustPricing.Enabled = True
        EnableButtons(True)
    End Sub

    Private Sub frmVGPC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblStatus.Text = ""
        ' Pricing adjustment stays locked until btnUpdates completes an update in this session.
        btnAdjustPricing.Enabled = False
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim result As Integer
        Dim Total As Integer
        EnableButtons(False)
        ' Labels are offered only for used or new prices; trade-in alone skips the prompt. Cancel
        ' aborts everything. No skips queueing but still runs the store update below.
        If chkUsed.Checked = True Or chkNewPrices.Checked = True Then 'Prompt to queue Labels
            Select Case (MsgBox(My.Resources.DBMResources.rsVGPCPromptLabels, MsgBoxStyle.YesNoCancel, "FenvoTia"))
                Case MsgBoxResult.Cancel
                    EnableButtons(True)
                    Exit Sub
                Case MsgBoxResult.Yes
                    Dim Queued As Integer
                    Dim QueueFailed As Boolean = False
                    If chkUsed.Checked Then
                        Queued = VGPC.QueueUsedLabels()
                        If Queued < 0 Then QueueFailed = True Else Total += Queued
                    End If
                    If chkNewPrices.Checked Then
                        Queued = VGPC.QueueNewLabels()
                        If Queued < 0 Then QueueFailed = True Else Total += Queued
                    End If
                    ' Total adds the successful queue counts, and a failure of either queue call is
                    ' reported as a queueing error.
                    If QueueFailed Then Total = -1
                    ' For example, if used labels return 5 and new labels return 3, Total is 8. If
                    ' used returns -1 and new returns 3, Total becomes -1 and only the error
                    ' message is shown.
                    Select Case Total
                        Case Is < 0
                            MsgBox(My.Resources.DBMResources.rsVGPCErrorQueueingLabels, MsgBoxStyle.OkOnly, "FenvoTia")
                        Case 0
                            MsgBox(My.Resources.DBMResources.rsVGPCNoLabels, MsgBoxStyle.OkOnly, "FenvoTia")
                        Case Is > 0
                            MsgBox(Total.ToString & My.Resources.DBMResources.rsVGPCItemsQueued, MsgBoxStyle.OkOnly, "FenvoTia")
                    End Select
            End Select
        End If
        ' This runs after Yes or No, or when no label prompt was shown. A result of -1 is the only
        ' failure value; any other number is reported as the count of updated items.
        result = VGPC.UpdateStoreDB(chkTradeIn.Checked, chkUsed.Checked, chkNewPrices.Checked)

        If result <> -1 Then
            MsgBox(My.Resources.DBMResources.rsVGPCSuccessUpdatedStore + vbCrLf + result.ToString +
                   My.Resources.DBMResources.rsVGPCItemsUpdated, MsgBoxStyle.OkOnly, "FenvoTia")
        Else
            MsgBox(My.Resources.DBMResources.rsVGPCUnabletoUpdateStore, MsgBoxStyle.OkOnly, "FenvoTia")
        End If
        EnableButtons(True)
    End Sub

    Private Sub chkTradeIn_CheckedChanged(sender As Object, e As EventArgs) Handles chkTradeIn.CheckedChanged
        ' btnUpdate is usable only while at least one of the three boxes is checked.
        ' chkUsed_CheckedChanged applies the same test for the other two boxes.
        If chkTradeIn.Checked = True Or chkUsed.Checked = True Or chkNewPrices.Checked = True Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
    End Sub

    Private Sub chkUsed_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsed.CheckedChanged, chkNewPrices.CheckedChanged
        If chkTradeIn.Checked = True Or chkUsed.Checked = True Or chkNewPrices.Checked = True Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
    End Sub
    Private Sub EnableButtons(Val As Boolean)
        btnUpdate.Enabled = Val
        btnUpdates.Enabled = Val
    End Sub

    Private Sub btnChangeReport_Click(sender As Object, e As EventArgs) Handles btnChangeReport.Click
        ' The report is requested only if DBExists reports Success for a VGPC database on the
        ' stored server.
        Dim dnfuncs As New garlerex.garlerex()
        ' Any DBExists result other than Success is treated as a missing database.
        If dnfuncs.DBExists(mServerName, "VGPC") <> ExistsResult.Success Then
            MsgBox("The VGPC database does not exist and must be created", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        End If
        VGPC.PriceChangeReport()
    End Sub

    Private Sub btnAdjustPricing_Click(sender As Object, e As EventArgs) Handles btnAdjustPricing.Click
        Dim result As Integer
        ' The button disables itself and is not re-enabled in this handler, so each further
        ' adjustment needs another successful run of btnUpdates.
        btnAdjustPricing.Enabled = False
        EnableButtons(False)
        ' Convert.ToInt32 rounds the decimal Value half to even, so 12.5 becomes 12 and 13.5
        ' becomes 14.
        result = VGPC.AdjustPricing(Convert.ToInt32(numTradePricePercent.Value), Convert.ToInt32(numUsedPricePercent.Value))
        ' A zero count takes the error branch, the same as a negative result.
        If result > 0 Then
            MsgBox(My.Resources.DBMResources.rsVGPCAdjusted & result.ToString & My.Resources.DBMResources.rsVGPCItemsUpdated, MsgBoxStyle.OkOnly, "FenvoTia")
        Else
            MsgBox("Error updating pricing - make certain database has been created successfully", MsgBoxStyle.OkOnly)
        End If
        EnableButtons(True)
    End Sub

    Private Sub btnAdjustCents_Click(sender As Object, e As EventArgs) Handles btnAdjustCents.Click
        Dim result As Integer
        btnAdjustCents.Enabled = False
        ' The pricing button's state is saved here and restored at the end, so a cents adjustment
        ' neither unlocks nor uses up the pending pricing adjustment.
        Dim CurPricingButtonValue As Boolean = btnAdjustPricing.Enabled
        btnAdjustPricing.Enabled = False
        EnableButtons(False)
        ' The cents value is rounded half to even by Convert.ToInt32 before it reaches
        ' AdjustCents. As with pricing, only a positive count is reported as success.
        result = VGPC.AdjustCents(Convert.ToInt32(numUsedCents.Value))
        If result > 0 Then
            MsgBox(result.ToString + " Items Updated", MsgBoxStyle.OkOnly, "FenvoTia")
        Else
            MsgBox("Error updating pricing - Make certain database has been created successfully", MsgBoxStyle.OkOnly)
        End If
        EnableButtons(True)
        btnAdjustCents.Enabled = True
        btnAdjustPricing.Enabled = CurPricingButtonValue
    End Sub

End Class
