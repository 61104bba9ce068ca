' Runs the BRE maintenance screen and hands each user action to one BREdb instance: it checks for
' a BRE update, downloads it and applies it, then lets the user adjust prices universally or per
' category, round cents, queue labels and push the results into the store database. The store
' update, change report and both adjustment actions first confirm through garlerex.DBExists that
' the BRE database exists on mServerName. EnableButtons disables the buttons while each long call
' runs. mUpdated, set only after a successful update, holds cents adjustment back until then.
' Option states load from My.Settings on Load and are saved as they change.
Option Strict On
Option Explicit On

Imports VendorClasses
Public Class frmBRE
    ''' <summary>
    ''' Built once in the constructor and shared by every handler, so the update, adjustment and
    ''' report calls all work against the same server and license.
    ''' </summary>
    Private WithEvents BRE As BREdb
    Private Conn As SqlClient.SqlConnection
    Private mServerName As String
    ''' <summary>
    ''' Becomes True only after a full check, download and apply succeeds, and never resets for the
    ''' life of the form; EnableButtons reads it to decide whether cents adjustment may be
    ''' re-enabled.
    ''' </summary>
    Private mUpdated As Boolean

    Public Sub New(Servername As String, ByVal License As eposl.License)
        BRE = New BREdb(FileIO.SpecialDirectories.MyDocuments, Application.StartupPath, Servername, License)
        Conn = Utilities.Database.CreateConnection(Servername, "BRE", "sa", "YOUR_DB_PASSWORD")
        ' A form must stop being top-level before it can be added as a child control, and with no
        ' border it fits inside its host container.
        Me.TopLevel = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        mServerName = Servername
        InitializeComponent()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub btnUpdates_Click(sender As Object, e As EventArgs) Handles btnUpdates.Click
        EnableButtons(False)
        lblStatus.Text = My.Resources.DBMResources.rsBRECheckingforUpdates
        ' Only the results 0 and 1 lead on to a download; any other value is reported as a
        ' checking error.
        Select Case BRE.CheckForUpdate
            ' With no update needed, answering Yes forces the update anyway by falling through to
            ' the download below; answering No stops here.
            Case 0
                If MessageBox.Show(My.Resources.DBMResources.rsBRENoUpdateNecessary & vbNewLine & My.Resources.DBMResources.rsBREForceUpdate,
                                   "BRE Manager",
                                    MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    lblStatus.Text = My.Resources.DBMResources.rsBRENoUpdateNecessary
                    EnableButtons(True)
                    Exit Sub
                End If
            Case 1
                If MessageBox.Show(My.Resources.DBMResources.rsBREUpdatePrompt, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    EnableButtons(True)
                    Exit Sub
                End If
            Case Else
                lblStatus.Text = My.Resources.DBMResources.rsBREErrorChecking
                EnableButtons(True)
                Exit Sub
        End Select
        lblStatus.Text = My.Resources.DBMResources.rsBREDownloading
        ' Each failure after this point calls Cleanup before returning, so a partial download or
        ' update does not remain once the buttons are re-enabled.
        If Not (BRE.DownloadFile(True)) Then
            BRE.Cleanup()
            EnableButtons(True)
            lblStatus.Text = My.Resources.DBMResources.rsBREUnabletoDownload
            Exit Sub
        End If
        If Not BRE.UpdateFile Then
            BRE.Cleanup()
            EnableButtons(True)
            lblStatus.Text = My.Resources.DBMResources.rsBREUnabletoUpdate
            Exit Sub
        End If
        lblStatus.Text = My.Resources.DBMResources.rsSuccessfullyCompletedBREUpdate
        ' Set before EnableButtons(True) so that call also re-enables cents adjustment.
        mUpdated = True
        btnAdjustPricing.Enabled = True
        btnAdjustCents.Enabled = True
        EnableButtons(True)
    End Sub

    ''' <summary>
    ''' Setting Checked on these controls can raise their CheckedChanged handlers, so loading the
    ''' screen may also write and save settings; both adjustment buttons start disabled until an
    ''' update succeeds.
    ''' </summary>
    Private Sub frmBRE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblStatus.Text = ""
        numUsedPricePercent.Value = My.Settings.UniversalUsed
        numTradePricePercent.Value = My.Settings.UniversalTradeIn
        btnAdjustPricing.Enabled = False
        btnAdjustCents.Enabled = False
        If My.Settings.UseCats Then
            rdoCategory.Checked = True
        Else
            rdoUniversal.Checked = True
        End If
        If My.Settings.UseCatFilter Then
            chkCategoryFilter.Checked = True
        Else
            chkCategoryFilter.Checked = False
        End If
        If My.Settings.UpdateTradeins Then
            chkTradeIn.Checked = True
        Else
            chkTradeIn.Checked = False
        End If
        If My.Settings.UpdateUsed Then
            chkUsed.Checked = True
        Else
            chkUsed.Checked = False
        End If
        ' Same rule as the two checkbox handlers: the store update is useful only when at least
        ' one of trade-in or used prices is selected.
        If chkTradeIn.Checked Or chkUsed.Checked Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
    End Sub

    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        Dim dn  as new garlerex.garlerex
        If dn.DBExists(mServerName, "BRE") <> ExistsResult.Success then
            msgbox("The BRE database does not exist and must be created")
            Exit Sub
        End If

        EnableButtons(False)
        If chkUsed.Checked Then
            ' Yes queues labels and then updates, No skips label queuing but still updates the
            ' store, and Cancel aborts both.
            Select Case MsgBox(My.Resources.DBMResources.rsBREPromptLabels, MsgBoxStyle.YesNoCancel, "FenvoTia")
                Case MsgBoxResult.Yes
                    Dim items As Integer
                    items = BRE.QueueLabels(chkCategoryFilter.Checked)
                    ' The count decides the message: negative is an error, zero means nothing
                    ' matched, and a positive value such as 25 is shown as "25" followed by the
                    ' queued text.
                    Select Case items
                        Case Is < 0
                            MsgBox(My.Resources.DBMResources.rsBREErrorQueueingLabels, MsgBoxStyle.OkOnly, "FenvoTia")
                        Case Is = 0
                            MsgBox(My.Resources.DBMResources.rsBRENoLabels, MsgBoxStyle.OkOnly, "FenvoTia")
                        Case Is > 0
                            MsgBox(items.ToString & My.Resources.DBMResources.rsBREItemsQueued, MsgBoxStyle.OkOnly, "FenvoTia")
                    End Select
                Case MsgBoxResult.Cancel
                    EnableButtons(True)
                    Exit Sub
            End Select
        End If
        Dim UpdateCount As Integer
        UpdateCount = BRE.UpdateStoreDB(chkTradeIn.Checked, chkUsed.Checked, chkCategoryFilter.Checked)
        ' Only -1 counts as failure here, so any other value, including other negatives, is
        ' reported as an item count.
        If UpdateCount <> -1 Then
            MsgBox(My.Resources.DBMResources.rsBRESuccessUpdatedStore & vbNewLine & UpdateCount.ToString & My.Resources.DBMResources.rsBREItemsUpdated, MsgBoxStyle.OkOnly, "FenvoTia")
        Else
            MsgBox(My.Resources.DBMResources.rsBREUnabletoUpdateStore, MsgBoxStyle.OkOnly, "FenvoTia")
        End If
        EnableButtons(True)

    End Sub

    Private Sub chkTradeIn_CheckedChanged(sender As Object, e As EventArgs) Handles chkTradeIn.CheckedChanged
        If chkTradeIn.Checked Or chkUsed.Checked Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
        My.Settings.Save()
    End Sub

    Private Sub chkUsed_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsed.CheckedChanged
        If chkTradeIn.Checked Or chkUsed.Checked Then
            btnUpdate.Enabled = True
        Else
            btnUpdate.Enabled = False
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' btnAdjustPricing is not handled here; its enabled state is managed by the update and
    ''' adjustment handlers themselves.
    ''' </summary>
    Private Sub EnableButtons(Val As Boolean)
        btnUpdate.Enabled = Val
        btnUpdates.Enabled = Val
        ' Cents adjustment stays disabled on re-enable until an update has succeeded, even when
        ' Val is True.
        btnAdjustCents.Enabled = Val AndAlso mUpdated
    End Sub

    Private Sub btnChangeReport_Click(sender As Object, e As EventArgs) Handles btnChangeReport.Click
        Dim dn As New garlerex.garlerex
        If dn.DBExists(mServerName, "BRE") <> ExistsResult.Success then
            Msgbox("The BRE database does not exist and must be " & _
                   "created", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        End If

        BRE.PriceChangeReport()
    End Sub

    Private Sub btnAdjustPricing_Click(sender As Object, e As EventArgs) Handles btnAdjustPricing.Click
        Dim dn  as new garlerex.garlerex
        If dn.DBExists(mServerName, "BRE") <> ExistsResult.Success then
            msgbox("The BRE database does not exist and must be " & _
                   "created", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        End If
        btnAdjustPricing.Enabled = False
        btnAdjustCents.Enabled = False
        EnableButtons(False)
        'First if changed then save.
        If numUsedPricePercent.Value <> My.Settings.UniversalUsed Or numTradePricePercent.Value <> My.Settings.UniversalTradeIn Then
            My.Settings.UniversalTradeIn = CInt(numTradePricePercent.Value)
            My.Settings.UniversalUsed = CInt(numUsedPricePercent.Value)
            My.Settings.Save()
        End If
        If rdoCategory.Checked Then
            'First pull the array from settings
            If Not IsNothing(VendorClasses.My.Settings.CatPercents) Then
                For Each cat As String In VendorClasses.My.Settings.CatPercents
                    'Parse it further
                    Dim arr() As String
                    ' Each CatPercents entry is tab-separated: the name comes first, then two
                    ' integer fields. For example "Games<tab>40<tab>60" calls
                    ' AdjustPricingForCategory(60, 40, "Games").
                    arr = cat.Split(CChar(vbTab))
                    ' A three-field entry is always applied; a longer entry is applied only when
                    ' its fourth field converts to True.
                    If arr.Length = 3 Then
                        BRE.AdjustPricingForCategory(CInt(arr(2)), CInt(arr(1)), arr(0))
                    Else
                        If CBool(arr(3)) Then
                            BRE.AdjustPricingForCategory(CInt(arr(2)), CInt(arr(1)), arr(0))
                        End If
                    End If
                Next
            End If
        Else
            BRE.AdjustPricing(CInt(numTradePricePercent.Value), CInt(numUsedPricePercent.Value))
        End If
        EnableButtons(True)
        btnAdjustCents.Enabled = True
    End Sub

    Private Sub btnAdjustCents_Click(sender As Object, e As EventArgs) Handles btnAdjustCents.Click
        Dim dn  as new garlerex.garlerex
        If dn.DBExists(mServerName, "BRE") <> ExistsResult.Success then
            msgbox("The BRE database does not exist and must be created", MsgBoxStyle.OkOnly, "FenvoTia")
            Exit Sub
        End If
        btnAdjustCents.Enabled = False
        Dim Val As Boolean
        ' Remember whether pricing adjustment was available so it can be restored afterwards
        ' rather than being turned on by this action.
        Val = btnAdjustPricing.Enabled
        btnAdjustPricing.Enabled = False
        EnableButtons(False)
        MsgBox(BRE.AdjustCents(CInt(numUsedCents.Value)).ToString & "Items Updated", MsgBoxStyle.OkOnly, "FenvoTia")
        EnableButtons(True)
        ' Set explicitly because EnableButtons(True) would leave it disabled when mUpdated is
        ' still False.
        btnAdjustCents.Enabled = True
        btnAdjustPricing.Enabled = Val

    End Sub

    Private Sub btnCatAdjustment_Click(sender As Object, e As EventArgs) Handles btnCatAdjustment.Click
        frmCategoryAdjustments.Show()
    End Sub

    Private Sub rdoUniversal_CheckedChanged(sender As Object, e As EventArgs) Handles rdoUniversal.CheckedChanged
        Panel1.Enabled = rdoUniversal.Checked
        ' This is the only radio handler, so UseCats always mirrors the inverse of rdoUniversal,
        ' and Panel1 is editable only in universal mode.
        My.Settings.UseCats = Not rdoUniversal.Checked
        My.Settings.Save()
    End Sub

    Private Sub chkCategoryFilter_CheckedChanged(sender As Object, e As EventArgs) Handles chkCategoryFilter.CheckedChanged
        My.Settings.UseCatFilter = chkCategoryFilter.Checked
        My.Settings.Save()
    End Sub

    Private Sub PriceAdjust_Enter(sender As Object, e As EventArgs) Handles PriceAdjust.Enter

    End Sub
End Class
