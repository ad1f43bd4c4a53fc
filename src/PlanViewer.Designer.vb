<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlanViewer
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
        Me.picPlans = New System.Windows.Forms.PictureBox()
        Me.cmdView = New System.Windows.Forms.Button()
        CType(Me.picPlans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picPlans
        '
        Me.picPlans.BackColor = System.Drawing.Color.White
        Me.picPlans.Location = New System.Drawing.Point(3, 3)
        Me.picPlans.Name = "picPlans"
        Me.picPlans.Size = New System.Drawing.Size(914, 401)
        Me.picPlans.TabIndex = 0
        Me.picPlans.TabStop = False
        '
        'cmdView
        '
        Me.cmdView.Location = New System.Drawing.Point(926, 5)
        Me.cmdView.Name = "cmdView"
        Me.cmdView.Size = New System.Drawing.Size(54, 32)
        Me.cmdView.TabIndex = 1
        Me.cmdView.Text = "View"
        Me.cmdView.UseVisualStyleBackColor = True
        '
        'PlanViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(989, 412)
        Me.Controls.Add(Me.cmdView)
        Me.Controls.Add(Me.picPlans)
        Me.Name = "PlanViewer"
        Me.Text = "PlanViewer"
        CType(Me.picPlans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picPlans As System.Windows.Forms.PictureBox
    Friend WithEvents cmdView As System.Windows.Forms.Button
End Class
