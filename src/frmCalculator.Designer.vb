<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculator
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.lblQuanUnit = New System.Windows.Forms.Label
        Me.lblProdUnit = New System.Windows.Forms.Label
        Me.lblDurUnit = New System.Windows.Forms.Label
        Me.txtQuantity = New System.Windows.Forms.TextBox
        Me.txtProduction = New System.Windows.Forms.TextBox
        Me.txtDuration = New System.Windows.Forms.TextBox
        Me.txtDistance = New System.Windows.Forms.TextBox
        Me.lblDistUnit = New System.Windows.Forms.Label
        Me.lblX1 = New System.Windows.Forms.Label
        Me.lblX2 = New System.Windows.Forms.Label
        Me.lblX3 = New System.Windows.Forms.Label
        Me.txtNum1 = New System.Windows.Forms.TextBox
        Me.txtNum2 = New System.Windows.Forms.TextBox
        Me.txtNum3 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label2"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(73, 69)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(109, 24)
        Me.ComboBox1.TabIndex = 2
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(73, 99)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(109, 24)
        Me.ComboBox2.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 133)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 17)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Label3"
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(73, 130)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(109, 24)
        Me.ComboBox3.TabIndex = 5
        '
        'lblQuanUnit
        '
        Me.lblQuanUnit.AutoSize = True
        Me.lblQuanUnit.Location = New System.Drawing.Point(105, 15)
        Me.lblQuanUnit.Name = "lblQuanUnit"
        Me.lblQuanUnit.Size = New System.Drawing.Size(22, 17)
        Me.lblQuanUnit.TabIndex = 6
        Me.lblQuanUnit.Text = "cy"
        '
        'lblProdUnit
        '
        Me.lblProdUnit.AutoSize = True
        Me.lblProdUnit.Location = New System.Drawing.Point(316, 15)
        Me.lblProdUnit.Name = "lblProdUnit"
        Me.lblProdUnit.Size = New System.Drawing.Size(39, 17)
        Me.lblProdUnit.TabIndex = 7
        Me.lblProdUnit.Text = "cy/hr"
        '
        'lblDurUnit
        '
        Me.lblDurUnit.AutoSize = True
        Me.lblDurUnit.Location = New System.Drawing.Point(515, 15)
        Me.lblDurUnit.Name = "lblDurUnit"
        Me.lblDurUnit.Size = New System.Drawing.Size(21, 17)
        Me.lblDurUnit.TabIndex = 8
        Me.lblDurUnit.Text = "hr"
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(19, 12)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(80, 22)
        Me.txtQuantity.TabIndex = 9
        '
        'txtProduction
        '
        Me.txtProduction.Location = New System.Drawing.Point(208, 12)
        Me.txtProduction.Name = "txtProduction"
        Me.txtProduction.Size = New System.Drawing.Size(80, 22)
        Me.txtProduction.TabIndex = 10
        '
        'txtDuration
        '
        Me.txtDuration.Location = New System.Drawing.Point(406, 12)
        Me.txtDuration.Name = "txtDuration"
        Me.txtDuration.Size = New System.Drawing.Size(80, 22)
        Me.txtDuration.TabIndex = 11
        '
        'txtDistance
        '
        Me.txtDistance.Location = New System.Drawing.Point(579, 12)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(80, 22)
        Me.txtDistance.TabIndex = 12
        '
        'lblDistUnit
        '
        Me.lblDistUnit.AutoSize = True
        Me.lblDistUnit.Location = New System.Drawing.Point(675, 15)
        Me.lblDistUnit.Name = "lblDistUnit"
        Me.lblDistUnit.Size = New System.Drawing.Size(16, 17)
        Me.lblDistUnit.TabIndex = 13
        Me.lblDistUnit.Text = "ft"
        '
        'lblX1
        '
        Me.lblX1.AutoSize = True
        Me.lblX1.Location = New System.Drawing.Point(188, 75)
        Me.lblX1.Name = "lblX1"
        Me.lblX1.Size = New System.Drawing.Size(14, 17)
        Me.lblX1.TabIndex = 14
        Me.lblX1.Text = "x"
        '
        'lblX2
        '
        Me.lblX2.AutoSize = True
        Me.lblX2.Location = New System.Drawing.Point(188, 106)
        Me.lblX2.Name = "lblX2"
        Me.lblX2.Size = New System.Drawing.Size(14, 17)
        Me.lblX2.TabIndex = 15
        Me.lblX2.Text = "x"
        '
        'lblX3
        '
        Me.lblX3.AutoSize = True
        Me.lblX3.Location = New System.Drawing.Point(188, 133)
        Me.lblX3.Name = "lblX3"
        Me.lblX3.Size = New System.Drawing.Size(14, 17)
        Me.lblX3.TabIndex = 16
        Me.lblX3.Text = "x"
        '
        'txtNum1
        '
        Me.txtNum1.Location = New System.Drawing.Point(222, 72)
        Me.txtNum1.Name = "txtNum1"
        Me.txtNum1.Size = New System.Drawing.Size(39, 22)
        Me.txtNum1.TabIndex = 17
        Me.txtNum1.Text = "1"
        '
        'txtNum2
        '
        Me.txtNum2.Location = New System.Drawing.Point(222, 99)
        Me.txtNum2.Name = "txtNum2"
        Me.txtNum2.Size = New System.Drawing.Size(39, 22)
        Me.txtNum2.TabIndex = 18
        Me.txtNum2.Text = "1"
        '
        'txtNum3
        '
        Me.txtNum3.Location = New System.Drawing.Point(222, 128)
        Me.txtNum3.Name = "txtNum3"
        Me.txtNum3.Size = New System.Drawing.Size(39, 22)
        Me.txtNum3.TabIndex = 19
        Me.txtNum3.Text = "1"
        '
        'frmCalculator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 255)
        Me.Controls.Add(Me.txtNum3)
        Me.Controls.Add(Me.txtNum2)
        Me.Controls.Add(Me.txtNum1)
        Me.Controls.Add(Me.lblX3)
        Me.Controls.Add(Me.lblX2)
        Me.Controls.Add(Me.lblX1)
        Me.Controls.Add(Me.lblDistUnit)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.txtDuration)
        Me.Controls.Add(Me.txtProduction)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.lblDurUnit)
        Me.Controls.Add(Me.lblProdUnit)
        Me.Controls.Add(Me.lblQuanUnit)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmCalculator"
        Me.Text = "frmCalculator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuanUnit As System.Windows.Forms.Label
    Friend WithEvents lblProdUnit As System.Windows.Forms.Label
    Friend WithEvents lblDurUnit As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtProduction As System.Windows.Forms.TextBox
    Friend WithEvents txtDuration As System.Windows.Forms.TextBox
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents lblDistUnit As System.Windows.Forms.Label
    Friend WithEvents lblX1 As System.Windows.Forms.Label
    Friend WithEvents lblX2 As System.Windows.Forms.Label
    Friend WithEvents lblX3 As System.Windows.Forms.Label
    Friend WithEvents txtNum1 As System.Windows.Forms.TextBox
    Friend WithEvents txtNum2 As System.Windows.Forms.TextBox
    Friend WithEvents txtNum3 As System.Windows.Forms.TextBox
End Class
