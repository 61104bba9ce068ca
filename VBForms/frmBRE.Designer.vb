Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBRE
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBRE))
        Me.btnUpdates = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkCategoryFilter = New System.Windows.Forms.CheckBox()
        Me.btnChangeReport = New System.Windows.Forms.Button()
        Me.chkUsed = New System.Windows.Forms.CheckBox()
        Me.chkTradeIn = New System.Windows.Forms.CheckBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.PriceAdjust = New System.Windows.Forms.GroupBox()
        Me.rdoCategory = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.numTradePricePercent = New System.Windows.Forms.NumericUpDown()
        Me.numUsedPricePercent = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdoUniversal = New System.Windows.Forms.RadioButton()
        Me.btnAdjustPricing = New System.Windows.Forms.Button()
        Me.btnCatAdjustment = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnAdjustCents = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.numUsedCents = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox1.SuspendLayout()
        Me.PriceAdjust.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.GroupBox1.Controls.Add(Me.chkCategoryFilter)
        Me.GroupBox1.Controls.Add(Me.btnChangeReport)
        Me.GroupBox1.Controls.Add(Me.chkUsed)
        Me.GroupBox1.Controls.Add(Me.chkTradeIn)
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'chkCategoryFilter
        '
        resources.ApplyResources(Me.chkCategoryFilter, "chkCategoryFilter")
        Me.chkCategoryFilter.Name = "chkCategoryFilter"
        Me.chkCategoryFilter.UseVisualStyleBackColor = True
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
        Me.PriceAdjust.Controls.Add(Me.rdoCategory)
        Me.PriceAdjust.Controls.Add(Me.Panel1)
        Me.PriceAdjust.Controls.Add(Me.rdoUniversal)
        Me.PriceAdjust.Controls.Add(Me.btnAdjustPricing)
        resources.ApplyResources(Me.PriceAdjust, "PriceAdjust")
        Me.PriceAdjust.Name = "PriceAdjust"
        Me.PriceAdjust.TabStop = False
        '
        'rdoCategory
        '
        resources.ApplyResources(Me.rdoCategory, "rdoCategory")
        Me.rdoCategory.Name = "rdoCategory"
        Me.rdoCategory.TabStop = True
        Me.rdoCategory.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.numTradePricePercent)
        Me.Panel1.Controls.Add(Me.numUsedPricePercent)
        Me.Panel1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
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
        'numUsedPricePercent
        '
        Me.numUsedPricePercent.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.numUsedPricePercent, "numUsedPricePercent")
        Me.numUsedPricePercent.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numUsedPricePercent.Name = "numUsedPricePercent"
        Me.numUsedPricePercent.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'rdoUniversal
        '
        resources.ApplyResources(Me.rdoUniversal, "rdoUniversal")
        Me.rdoUniversal.Name = "rdoUniversal"
        Me.rdoUniversal.TabStop = True
        Me.rdoUniversal.UseVisualStyleBackColor = True
        '
        'btnAdjustPricing
        '
        resources.ApplyResources(Me.btnAdjustPricing, "btnAdjustPricing")
        Me.btnAdjustPricing.Name = "btnAdjustPricing"
        Me.btnAdjustPricing.UseVisualStyleBackColor = True
        '
        'btnCatAdjustment
        '
        resources.ApplyResources(Me.btnCatAdjustment, "btnCatAdjustment")
        Me.btnCatAdjustment.Name = "btnCatAdjustment"
        Me.btnCatAdjustment.UseVisualStyleBackColor = True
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
        'frmBRE
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCatAdjustment)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PriceAdjust)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnUpdates)
        Me.Name = "frmBRE"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PriceAdjust.ResumeLayout(False)
        Me.PriceAdjust.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.numTradePricePercent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numUsedPricePercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numUsedCents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnUpdates As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents chkUsed As System.Windows.Forms.CheckBox
    Friend WithEvents chkTradeIn As System.Windows.Forms.CheckBox
    Friend WithEvents btnChangeReport As System.Windows.Forms.Button
    Friend WithEvents PriceAdjust As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdjustPricing As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAdjustCents As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numUsedCents As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnCatAdjustment As System.Windows.Forms.Button
    Friend WithEvents rdoCategory As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents numTradePricePercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents numUsedPricePercent As System.Windows.Forms.NumericUpDown
    Friend WithEvents rdoUniversal As System.Windows.Forms.RadioButton
    Friend WithEvents chkCategoryFilter As System.Windows.Forms.CheckBox
End Class
