<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskNode
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.txtDuration = New System.Windows.Forms.TextBox()
        Me.lblTaskNo = New System.Windows.Forms.Label()
        Me.lblTaskName = New System.Windows.Forms.Label()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.txtProduction = New System.Windows.Forms.TextBox()
        Me.lblQuanUnit = New System.Windows.Forms.Label()
        Me.lblProdUnit = New System.Windows.Forms.Label()
        Me.lblDurUnit = New System.Windows.Forms.Label()
        Me.cmdCalculator = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtDuration
        '
        Me.txtDuration.Location = New System.Drawing.Point(11, 82)
        Me.txtDuration.Name = "txtDuration"
        Me.txtDuration.Size = New System.Drawing.Size(56, 22)
        Me.txtDuration.TabIndex = 0
        Me.txtDuration.Text = "Duration"
        '
        'lblTaskNo
        '
        Me.lblTaskNo.AutoSize = True
        Me.lblTaskNo.Location = New System.Drawing.Point(8, 6)
        Me.lblTaskNo.Name = "lblTaskNo"
        Me.lblTaskNo.Size = New System.Drawing.Size(37, 17)
        Me.lblTaskNo.TabIndex = 1
        Me.lblTaskNo.Text = "Num"
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Location = New System.Drawing.Point(51, 6)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(45, 17)
        Me.lblTaskName.TabIndex = 2
        Me.lblTaskName.Text = "Name"
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(11, 26)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(56, 22)
        Me.txtQuantity.TabIndex = 3
        Me.txtQuantity.Text = "Quantity"
        '
        'txtProduction
        '
        Me.txtProduction.Location = New System.Drawing.Point(11, 54)
        Me.txtProduction.Name = "txtProduction"
        Me.txtProduction.Size = New System.Drawing.Size(56, 22)
        Me.txtProduction.TabIndex = 4
        Me.txtProduction.Text = "Production"
        '
        'lblQuanUnit
        '
        Me.lblQuanUnit.AutoSize = True
        Me.lblQuanUnit.Location = New System.Drawing.Point(73, 31)
        Me.lblQuanUnit.Name = "lblQuanUnit"
        Me.lblQuanUnit.Size = New System.Drawing.Size(22, 17)
        Me.lblQuanUnit.TabIndex = 5
        Me.lblQuanUnit.Text = "cy"
        '
        'lblProdUnit
        '
        Me.lblProdUnit.AutoSize = True
        Me.lblProdUnit.Location = New System.Drawing.Point(73, 57)
        Me.lblProdUnit.Name = "lblProdUnit"
        Me.lblProdUnit.Size = New System.Drawing.Size(39, 17)
        Me.lblProdUnit.TabIndex = 6
        Me.lblProdUnit.Text = "cy/hr"
        '
        'lblDurUnit
        '
        Me.lblDurUnit.AutoSize = True
        Me.lblDurUnit.Location = New System.Drawing.Point(73, 87)
        Me.lblDurUnit.Name = "lblDurUnit"
        Me.lblDurUnit.Size = New System.Drawing.Size(21, 17)
        Me.lblDurUnit.TabIndex = 7
        Me.lblDurUnit.Text = "hr"
        '
        'cmdCalculator
        '
        Me.cmdCalculator.Location = New System.Drawing.Point(11, 110)
        Me.cmdCalculator.Name = "cmdCalculator"
        Me.cmdCalculator.Size = New System.Drawing.Size(80, 35)
        Me.cmdCalculator.TabIndex = 8
        Me.cmdCalculator.Text = "Calculator"
        Me.cmdCalculator.UseVisualStyleBackColor = True
        '
        'TaskNode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Controls.Add(Me.cmdCalculator)
        Me.Controls.Add(Me.lblDurUnit)
        Me.Controls.Add(Me.lblProdUnit)
        Me.Controls.Add(Me.lblQuanUnit)
        Me.Controls.Add(Me.txtProduction)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.lblTaskName)
        Me.Controls.Add(Me.lblTaskNo)
        Me.Controls.Add(Me.txtDuration)
        Me.Name = "TaskNode"
        Me.Size = New System.Drawing.Size(136, 148)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblTaskNo As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtProduction As System.Windows.Forms.TextBox
    Friend WithEvents lblQuanUnit As System.Windows.Forms.Label
    Friend WithEvents lblProdUnit As System.Windows.Forms.Label
    Friend WithEvents lblDurUnit As System.Windows.Forms.Label
    Friend WithEvents cmdCalculator As System.Windows.Forms.Button

End Class
