Partial Class Calibrator
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.LabelInstruction = New System.Windows.Forms.Label
        Me.ButtonBack = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonNext = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelInstruction
        '
        Me.LabelInstruction.Location = New System.Drawing.Point(15, 147)
        Me.LabelInstruction.Name = "LabelInstruction"
        Me.LabelInstruction.Size = New System.Drawing.Size(288, 50)
        Me.LabelInstruction.TabIndex = 0
        Me.LabelInstruction.Text = "Instructions"
        '
        'ButtonBack
        '
        Me.ButtonBack.Location = New System.Drawing.Point(16, 204)
        Me.ButtonBack.Name = "ButtonBack"
        Me.ButtonBack.Size = New System.Drawing.Size(75, 24)
        Me.ButtonBack.TabIndex = 1
        Me.ButtonBack.Text = "Back"
        Me.ButtonBack.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(122, 204)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 24)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonNext
        '
        Me.ButtonNext.Location = New System.Drawing.Point(228, 204)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(75, 24)
        Me.ButtonNext.TabIndex = 3
        Me.ButtonNext.Text = "Next"
        Me.ButtonNext.UseVisualStyleBackColor = True
        '
        'Calibrator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ButtonNext)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonBack)
        Me.Controls.Add(Me.LabelInstruction)
        Me.Name = "Calibrator"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelInstruction As System.Windows.Forms.Label
    Friend WithEvents ButtonBack As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button

End Class
