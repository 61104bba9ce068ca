<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServerSelect))
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboServer = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.rdoEPServer = New System.Windows.Forms.RadioButton()
        Me.rdoOtherServer = New System.Windows.Forms.RadioButton()
        Me.rdoInstallServer = New System.Windows.Forms.RadioButton()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.SuspendLayout
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'cboServer
        '
        Me.cboServer.FormattingEnabled = true
        resources.ApplyResources(Me.cboServer, "cboServer")
        Me.cboServer.Name = "cboServer"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = true
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = true
        '
        'rdoEPServer
        '
        resources.ApplyResources(Me.rdoEPServer, "rdoEPServer")
        Me.rdoEPServer.Name = "rdoEPServer"
        Me.rdoEPServer.UseVisualStyleBackColor = true
        '
        'rdoOtherServer
        '
        resources.ApplyResources(Me.rdoOtherServer, "rdoOtherServer")
        Me.rdoOtherServer.Name = "rdoOtherServer"
        Me.rdoOtherServer.UseVisualStyleBackColor = true
        '
        'rdoInstallServer
        '
        resources.ApplyResources(Me.rdoInstallServer, "rdoInstallServer")
        Me.rdoInstallServer.Name = "rdoInstallServer"
        Me.rdoInstallServer.UseVisualStyleBackColor = true
        '
        'btnRefresh
        '
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = true
        '
        'frmServerSelect
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = false
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.rdoInstallServer)
        Me.Controls.Add(Me.rdoOtherServer)
        Me.Controls.Add(Me.rdoEPServer)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cboServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmServerSelect"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents rdoEPServer As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOtherServer As System.Windows.Forms.RadioButton
    Friend WithEvents rdoInstallServer As System.Windows.Forms.RadioButton
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
End Class
