' Lets the user pick a SQL Server for the application or install a local SQL Express instance.
' GetServerList asks SMO for visible servers, stores them in the shared Servers table, and decides
' which radio option starts enabled and checked. DisplayServers then fills the combo box from that
' same table, keeping only names with the tested suffix when rdoEPServer is checked. On OK, the
' install option runs the installer and returns Retry or Cancel. Otherwise the chosen server is
' connected to, given the ESC_V20 database if it lacks one, and saved to Settings before the
' dialog returns OK.
Imports Microsoft.SqlServer.Management.Smo
Public Class frmServerSelect
    Dim Servers As DataTable

    Private Sub GetServerList()
        ' Passing False searches the network rather than only local instances; column 0 of each
        ' row holds the server name used below.
        Servers = SmoApplication.EnumAvailableSqlServers(False)
        ' When no servers are found, installing is the only enabled choice and is preselected.
        If Servers.Rows.Count = 0 Then
            rdoEPServer.Enabled = false
            rdoInstallServer.Enabled = True
            rdoOtherServer.Enabled = false
            rdoInstallServer.Checked = true
        Else
            For Each R As DataRow In Servers.Rows
                Dim name As String = R(0).ToString()
                ' Case-insensitive suffix test on the server name. The length check keeps
                ' Substring from getting a negative start. "SHOP\FenvoTia" matches,
                ' "FENVOTIA2" does not.
                If name.Length >= "fenvotia".Length _
                    AndAlso name.Substring(name.Length - "fenvotia".Length).ToUpper() = "fenvotia".ToUpper() Then
                    rdoEPServer.Enabled = true
                    rdoInstallServer.Enabled = True
                    rdoOtherServer.Enabled = True
                    rdoEPServer.Checked = true
                    Return
                End If
            Next
            ' No name matched the suffix, so the filtered option is disabled and installing is
            ' preselected, while any listed server can still be chosen through rdoOtherServer.
            rdoEPServer.Enabled = false
            rdoInstallServer.Enabled = True
            rdoOtherServer.Enabled = True
            rdoInstallServer.Checked = True
       End If


    End Sub

    Private Sub DisplayServers()
        cboServer.Items.Clear()
        For Each R As DataRow In Servers.Rows
            Dim Name As String = R(0).ToString()
            ' Uses the same suffix test as GetServerList, so this filtered list matches the server
            ' that enabled rdoEPServer.
            If rdoEPServer.Checked Then
                If Name.Length >= "fenvotia".Length _
                    AndAlso Name.Substring(Name.Length - "fenvotia".Length).ToUpper() = "fenvotia".ToUpper Then
                    cboServer.Items.Add(Name)
                End If
            Else
                cboServer.Items.Add(Name)
            End If
        Next
        If cboServer.Items.Count() = 0 Then
            MsgBox(My.Resources.FormResources.rsNoServersFound, , "FenvoTia")
        Else
            cboServer.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmServerSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetDefaultColors(Me)
        GetServerList()
        DisplayServers()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If rdoInstallServer.Checked = True Then
            If MsgBox(My.Resources.FormResources.rsConfirmServerInstall, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
            MsgBox(My.Resources.FormResources.rsSQLWillInstall)
            Me.Hide()
            ' The form is hidden while the installer runs; Retry tells the caller that an install
            ' succeeded, as distinct from a normal OK.
            If InstallSQLExpress("fenvotia", True, "YOUR_DB_PASSWORD") = False Then
                MsgBox(My.Resources.FormResources.rsSQLServerInstallFailed)
                Me.DialogResult = DialogResult.Cancel
            Else
                Me.DialogResult = DialogResult.Retry
            End If
            Me.Close()
            Return
        End If

        If cboServer.Text = "" Then
            MsgBox(My.Resources.FormResources.rsNoServerSelected)
            Return
        End If

        Dim Server As Server = New Server(cboServer.Text)
        Try
            ' Initialize makes the Server object load from the server, so a connection failure
            ' surfaces inside this Try, before the database check.
            Server.Initialize
        Catch ex As Exception
            MsgBox(My.Resources.FormResources.rsServerConnectionFailed)
            Return
        End Try
        ' An existing ESC_V20 database means no setup is needed, so the server name is saved and
        ' the dialog returns OK at once.
        If Server.Databases.Contains("ESC_V20") Then
            Settings.DatabaseServerName = cboServer.Text
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Return
        End If
        ' If creating the database fails, the dialog returns Cancel without saving the server
        ' name.
        If DatabaseServer.CreateDatabase(Server.Name) = False Then
            MsgBox(My.Resources.FormResources.rsDatabaseMissingNoInstall)
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Return
        Else
            Settings.DatabaseServerName = cboServer.Text
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Changing either option rebuilds the combo box, because its filter depends on whether
    ''' rdoEPServer is checked.
    ''' </summary>
    Private Sub rdoEPServer_CheckedChanged(sender As Object, e As EventArgs) Handles rdoEPServer.CheckedChanged
        DisplayServers
    End Sub

    Private Sub rdoOtherServer_CheckedChanged(sender As Object, e As EventArgs) Handles rdoOtherServer.CheckedChanged
        DisplayServers
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' The whole form is disabled during the network search, so no option or button can be used
        ' until the list has been rebuilt.
        Me.Enabled = false
        GetServerList
        DisplayServers
        Me.Enabled = true
    End Sub
End Class
