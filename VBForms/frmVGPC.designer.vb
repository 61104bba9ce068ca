<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVGPC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVGPC))
        Me.btnUpdates = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnChangeReport = New System.Windows.Forms.Button()
        Me.chkUsed = New System.Windows.Forms.CheckBox()
        Me.chkTradeIn = New System.Windows.Forms.CheckBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.PriceAdjust = New System.Windows.Forms.GroupBox()
        Me.btnAdjustPricing = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numTradePricePercent = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numUsedPricePercent = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnAdjustCents = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numUsedCents = New System.Windows.Forms.NumericUpDown()
        Me.chkNewPrices = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.PriceAdjust.SuspendLayout()
        CType(Me.numTradePricePercent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numUsedPricePercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.numUsedCents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnUpdates
        '
        resources.ApplyResources(Me.btnUpdates, "btnUpdates")
        Me.btnUpdates.Name = "btnUpdates"
        Me.btnUpdates.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNewPrices)
        Me.GroupBox1.Controls.Add(Me.btnChangeReport)
        Me.GroupBox1.Controls.Add(Me.chkUsed)
        Me.GroupBox1.Controls.Add(Me.chkTradeIn)
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'btnChangeReport
        '
        resources.ApplyResources(Me.btnChangeReport, "btnChangeReport")
        Me.btnChangeReport.Name = "btnChangeReport"
        Me.btnChangeReport.UseVisualStyleBackColor = True
        '
        'chkUsed
        '
        resources.ApplyResources(Me.chkUsed, "chkUsed")
        Me.chkUsed.Name = "chkUsed"
        Me.chkUsed.UseVisualStyleBackColor = True
        '
        'chkTradeIn
        '
        resources.ApplyResources(Me.chkTradeIn, "chkTradeIn")
        Me.chkTradeIn.Checked = True
        Me.chkTradeIn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTradeIn.Name = "chkTradeIn"
        Me.chkTradeIn.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        resources.ApplyResources(Me.btnUpdate, "btnUpdate")
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'PriceAdjust
        '
        Me.PriceAdjust.Controls.Add(Me.btnAdjustPricing)
        Me.PriceAdjust.Controls.Add(Me.Label2)
        Me.PriceAdjust.Controls.Add(Me.numTradePricePercent)
        Me.PriceAdjust.Controls.Add(Me.Label1)
        Me.PriceAdjust.Controls.Add(Me.numUsedPricePercent)
        resources.ApplyResources(Me.PriceAdjust, "PriceAdjust")
        Me.PriceAdjust.Name = "PriceAdjust"
        Me.PriceAdjust.TabStop = False
        '
        'btnAdjustPricing
        '
        resources.ApplyResources(Me.btnAdjustPricing, "btnAdjustPricing")
        Me.btnAdjustPricing.Name = "btnAdjustPricing"
        Me.btnAdjustPricing.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'numTradePricePercent
        '
        Me.numTradePricePercent.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.numTradePricePercent, "numTradePricePercent")
        Me.numTradePricePercent.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numTradePricePercent.Name = "numTradePricePercent"
        Me.numTradePricePercent.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'numUsedPricePercent
        '
        Me.numUsedPricePercent.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.numUsedPricePercent, "numUsedPricePercent")
        Me.numUsedPricePercent.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numUsedPricePercent.Name = "numUsedPricePercent"
        Me.numUsedPricePercent.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnAdjustCents)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.numUsedCents)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'btnAdjustCents
        '
        resources.ApplyResources(Me.btnAdjustCents, "btnAdjustCents")
        Me.btnAdjustCents.Name = "btnAdjustCents"
        Me.btnAdjustCents.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'numUsedCents
        '
        resources.ApplyResources(Me.numUsedCents, "numUsedCents")
        Me.numUsedCents.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.numUsedCents.Name = "numUsedCents"
        Me.numUsedCents.Value = New Decimal(New Integer() {99, 0, 0, 0})
        '
        'chkNewPrices
        '
        resources.ApplyResources(Me.chkNewPrices, "chkNewPrices")
        Me.chkNewPrices.Name = "chkNewPrices"
        Me.chkNewPrices.UseVisualStyleBackColor = True
        '
        'frmVGPC
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PriceAdjust)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnUpdates)
        Me.Name = "frmVGPC"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PriceAdjust.ResumeLayout(False)
        Me.PriceAdjust.PerformLayout()
        CType(Me.numTradePricePercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUsedPricePercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numUsedCents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnUpdates As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnUpdate As Button
    Friend WithEvents chkUsed As CheckBox
    Friend WithEvents chkTradeIn As CheckBox
    Friend WithEvents btnChangeReport As Button
    Friend WithEvents PriceAdjust As GroupBox
    Friend WithEvents numUsedPricePercent As NumericUpDown
    Friend WithEvents btnAdjustPricing As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents numTradePricePercent As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnAdjustCents As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents numUsedCents As NumericUpDown
    Friend WithEvents chkNewPrices As CheckBox
End Class
