<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCALTALIA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCALTALIA))
        Me.cmdNewProject = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdOpenProject = New System.Windows.Forms.Button()
        Me.cmdData = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtActivationCode = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdNewProject
        '
        Me.cmdNewProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewProject.Location = New System.Drawing.Point(17, 50)
        Me.cmdNewProject.Name = "cmdNewProject"
        Me.cmdNewProject.Size = New System.Drawing.Size(165, 45)
        Me.cmdNewProject.TabIndex = 2
        Me.cmdNewProject.Text = "New Project"
        Me.cmdNewProject.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(549, 25)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Evronia Construction Scheduling Expert System (CALTALIA)"
        '
        'cmdOpenProject
        '
        Me.cmdOpenProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenProject.Location = New System.Drawing.Point(17, 112)
        Me.cmdOpenProject.Name = "cmdOpenProject"
        Me.cmdOpenProject.Size = New System.Drawing.Size(165, 45)
        Me.cmdOpenProject.TabIndex = 4
        Me.cmdOpenProject.Text = "Open Project"
        Me.cmdOpenProject.UseVisualStyleBackColor = True
        '
        'cmdData
        '
        Me.cmdData.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdData.Location = New System.Drawing.Point(17, 211)
        Me.cmdData.Name = "cmdData"
        Me.cmdData.Size = New System.Drawing.Size(165, 45)
        Me.cmdData.TabIndex = 5
        Me.cmdData.Text = "Data"
        Me.cmdData.UseVisualStyleBackColor = True
        Me.cmdData.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 183)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Activation Code:"
        Me.Label2.Visible = False
        '
        'txtActivationCode
        '
        Me.txtActivationCode.Location = New System.Drawing.Point(130, 183)
        Me.txtActivationCode.Name = "txtActivationCode"
        Me.txtActivationCode.Size = New System.Drawing.Size(100, 22)
        Me.txtActivationCode.TabIndex = 7
        Me.txtActivationCode.Visible = False
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(252, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(341, 184)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'frmCALTALIA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 255)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtActivationCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdData)
        Me.Controls.Add(Me.cmdOpenProject)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdNewProject)
        Me.Name = "frmCALTALIA"
        Me.Text = "CALTALIA"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdNewProject As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOpenProject As System.Windows.Forms.Button
    Friend WithEvents cmdData As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtActivationCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
