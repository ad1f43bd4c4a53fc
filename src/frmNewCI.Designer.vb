<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewCI
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtUnits As System.Windows.Forms.TextBox
    Friend WithEvents txtLow As System.Windows.Forms.TextBox
    Friend WithEvents txtHigh As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkTemperature As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtUnits = New System.Windows.Forms.TextBox
        Me.txtLow = New System.Windows.Forms.TextBox
        Me.txtHigh = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkTemperature = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(38, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Units"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(38, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Low"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(38, 163)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 17)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "High"
        Me.Label4.Visible = False
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(115, 30)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(119, 22)
        Me.txtName.TabIndex = 4
        '
        'txtUnits
        '
        Me.txtUnits.Location = New System.Drawing.Point(115, 61)
        Me.txtUnits.Name = "txtUnits"
        Me.txtUnits.Size = New System.Drawing.Size(119, 22)
        Me.txtUnits.TabIndex = 5
        '
        'txtLow
        '
        Me.txtLow.Location = New System.Drawing.Point(115, 126)
        Me.txtLow.Name = "txtLow"
        Me.txtLow.Size = New System.Drawing.Size(119, 22)
        Me.txtLow.TabIndex = 6
        Me.txtLow.Visible = False
        '
        'txtHigh
        '
        Me.txtHigh.Location = New System.Drawing.Point(115, 163)
        Me.txtHigh.Name = "txtHigh"
        Me.txtHigh.Size = New System.Drawing.Size(119, 22)
        Me.txtHigh.TabIndex = 7
        Me.txtHigh.Visible = False
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(312, 30)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(84, 47)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'chkTemperature
        '
        Me.chkTemperature.AutoSize = True
        Me.chkTemperature.Location = New System.Drawing.Point(41, 89)
        Me.chkTemperature.Name = "chkTemperature"
        Me.chkTemperature.Size = New System.Drawing.Size(186, 21)
        Me.chkTemperature.TabIndex = 9
        Me.chkTemperature.Text = "Temperature Dependent"
        Me.chkTemperature.UseVisualStyleBackColor = True
        '
        'frmNewCI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 202)
        Me.Controls.Add(Me.chkTemperature)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtHigh)
        Me.Controls.Add(Me.txtLow)
        Me.Controls.Add(Me.txtUnits)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmNewCI"
        Me.Text = "Add Controlling Item"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
