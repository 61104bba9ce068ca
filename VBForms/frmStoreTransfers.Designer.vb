<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStoreTransfers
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
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.btnReceive = New System.Windows.Forms.Button()
        Me.btnViewTransfers = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnGenerate
        '
        Me.btnGenerate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnGenerate.Location = New System.Drawing.Point(38, 12)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(129, 44)
        Me.btnGenerate.TabIndex = 22
        Me.btnGenerate.Text = "Send Store Transfer"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'btnReceive
        '
        Me.btnReceive.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnReceive.Location = New System.Drawing.Point(38, 74)
        Me.btnReceive.Name = "btnReceive"
        Me.btnReceive.Size = New System.Drawing.Size(129, 44)
        Me.btnReceive.TabIndex = 23
        Me.btnReceive.Text = "Receive Store Transfer"
        Me.btnReceive.UseVisualStyleBackColor = True
        '
        'btnViewTransfers
        '
        Me.btnViewTransfers.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnViewTransfers.Location = New System.Drawing.Point(38, 135)
        Me.btnViewTransfers.Name = "btnViewTransfers"
        Me.btnViewTransfers.Size = New System.Drawing.Size(129, 44)
        Me.btnViewTransfers.TabIndex = 24
        Me.btnViewTransfers.Text = "View Past Transfers"
        Me.btnViewTransfers.UseVisualStyleBackColor = True
        '
        'frmStoreTransfers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(215, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnViewTransfers)
        Me.Controls.Add(Me.btnReceive)
        Me.Controls.Add(Me.btnGenerate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmStoreTransfers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Store Transfers"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnGenerate As Button
    Friend WithEvents btnReceive As Button
    Friend WithEvents btnViewTransfers As Button
End Class
