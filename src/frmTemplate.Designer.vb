<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTemplate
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
        Me.Label1a = New System.Windows.Forms.Label()
        Me.Label2a = New System.Windows.Forms.Label()
        Me.Label3a = New System.Windows.Forms.Label()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.vsbActs = New System.Windows.Forms.VScrollBar()
        Me.Label4a = New System.Windows.Forms.Label()
        Me.Label5a = New System.Windows.Forms.Label()
        Me.Label6a = New System.Windows.Forms.Label()
        Me.Label7a = New System.Windows.Forms.Label()
        Me.chkCalcProd = New System.Windows.Forms.CheckBox()
        Me.lstAddDelete = New System.Windows.Forms.ListBox()
        Me.cmdProductionRateSource = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1a
        '
        Me.Label1a.AutoSize = True
        Me.Label1a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1a.Location = New System.Drawing.Point(15, 15)
        Me.Label1a.Name = "Label1a"
        Me.Label1a.Size = New System.Drawing.Size(87, 25)
        Me.Label1a.TabIndex = 1
        Me.Label1a.Text = "Number"
        '
        'Label2a
        '
        Me.Label2a.AutoSize = True
        Me.Label2a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2a.Location = New System.Drawing.Point(133, 15)
        Me.Label2a.Name = "Label2a"
        Me.Label2a.Size = New System.Drawing.Size(82, 25)
        Me.Label2a.TabIndex = 2
        Me.Label2a.Text = "Activity"
        '
        'Label3a
        '
        Me.Label3a.AutoSize = True
        Me.Label3a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3a.Location = New System.Drawing.Point(317, 15)
        Me.Label3a.Name = "Label3a"
        Me.Label3a.Size = New System.Drawing.Size(144, 25)
        Me.Label3a.TabIndex = 3
        Me.Label3a.Text = "Predecessors"
        '
        'cmdAccept
        '
        Me.cmdAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAccept.Location = New System.Drawing.Point(19, 715)
        Me.cmdAccept.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(95, 39)
        Me.cmdAccept.TabIndex = 4
        Me.cmdAccept.Text = "Accept"
        Me.cmdAccept.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(125, 715)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 39)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Enabled = False
        Me.cmdSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(236, 715)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(252, 39)
        Me.cmdSave.TabIndex = 6
        Me.cmdSave.Text = "Save Revised Template"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'vsbActs
        '
        Me.vsbActs.LargeChange = 1
        Me.vsbActs.Location = New System.Drawing.Point(760, 117)
        Me.vsbActs.Name = "vsbActs"
        Me.vsbActs.Size = New System.Drawing.Size(29, 321)
        Me.vsbActs.TabIndex = 7
        Me.vsbActs.Visible = False
        '
        'Label4a
        '
        Me.Label4a.AutoSize = True
        Me.Label4a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4a.Location = New System.Drawing.Point(522, 15)
        Me.Label4a.Name = "Label4a"
        Me.Label4a.Size = New System.Drawing.Size(93, 25)
        Me.Label4a.TabIndex = 8
        Me.Label4a.Text = "Quantity"
        '
        'Label5a
        '
        Me.Label5a.AutoSize = True
        Me.Label5a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5a.Location = New System.Drawing.Point(710, 15)
        Me.Label5a.Name = "Label5a"
        Me.Label5a.Size = New System.Drawing.Size(61, 25)
        Me.Label5a.TabIndex = 9
        Me.Label5a.Text = "Units"
        '
        'Label6a
        '
        Me.Label6a.AutoSize = True
        Me.Label6a.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6a.Location = New System.Drawing.Point(850, 15)
        Me.Label6a.Name = "Label6a"
        Me.Label6a.Size = New System.Drawing.Size(169, 25)
        Me.Label6a.TabIndex = 10
        Me.Label6a.Text = "Daily Production"
        '
        'Label7a
        '
        Me.Label7a.AutoSize = True
        Me.Label7a.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7a.Location = New System.Drawing.Point(494, 725)
        Me.Label7a.Name = "Label7a"
        Me.Label7a.Size = New System.Drawing.Size(42, 20)
        Me.Label7a.TabIndex = 11
        Me.Label7a.Text = "AAA"
        '
        'chkCalcProd
        '
        Me.chkCalcProd.AutoSize = True
        Me.chkCalcProd.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalcProd.Location = New System.Drawing.Point(647, 722)
        Me.chkCalcProd.Name = "chkCalcProd"
        Me.chkCalcProd.Size = New System.Drawing.Size(214, 29)
        Me.chkCalcProd.TabIndex = 12
        Me.chkCalcProd.Text = "Calculate Production"
        Me.chkCalcProd.UseVisualStyleBackColor = True
        '
        'lstAddDelete
        '
        Me.lstAddDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAddDelete.FormattingEnabled = True
        Me.lstAddDelete.ItemHeight = 25
        Me.lstAddDelete.Location = New System.Drawing.Point(917, 434)
        Me.lstAddDelete.Name = "lstAddDelete"
        Me.lstAddDelete.Size = New System.Drawing.Size(143, 79)
        Me.lstAddDelete.TabIndex = 13
        Me.lstAddDelete.Visible = False
        '
        'cmdProductionRateSource
        '
        Me.cmdProductionRateSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdProductionRateSource.Location = New System.Drawing.Point(939, 717)
        Me.cmdProductionRateSource.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdProductionRateSource.Name = "cmdProductionRateSource"
        Me.cmdProductionRateSource.Size = New System.Drawing.Size(156, 39)
        Me.cmdProductionRateSource.TabIndex = 14
        Me.cmdProductionRateSource.Text = "BDE Average"
        Me.cmdProductionRateSource.UseVisualStyleBackColor = True
        '
        'frmTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1130, 760)
        Me.Controls.Add(Me.cmdProductionRateSource)
        Me.Controls.Add(Me.lstAddDelete)
        Me.Controls.Add(Me.chkCalcProd)
        Me.Controls.Add(Me.Label7a)
        Me.Controls.Add(Me.Label6a)
        Me.Controls.Add(Me.Label5a)
        Me.Controls.Add(Me.Label4a)
        Me.Controls.Add(Me.vsbActs)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.Label3a)
        Me.Controls.Add(Me.Label2a)
        Me.Controls.Add(Me.Label1a)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "frmTemplate"
        Me.Text = "Template Review"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1a As System.Windows.Forms.Label
    Friend WithEvents Label2a As System.Windows.Forms.Label
    Friend WithEvents Label3a As System.Windows.Forms.Label
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents vsbActs As System.Windows.Forms.VScrollBar
    Friend WithEvents Label4a As System.Windows.Forms.Label
    Friend WithEvents Label5a As System.Windows.Forms.Label
    Friend WithEvents Label6a As System.Windows.Forms.Label
    Friend WithEvents Label7a As System.Windows.Forms.Label
    Friend WithEvents chkCalcProd As System.Windows.Forms.CheckBox
    Friend WithEvents lstAddDelete As System.Windows.Forms.ListBox
    Friend WithEvents cmdProductionRateSource As System.Windows.Forms.Button
End Class
