<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageSetting
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            InvisibleForm.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButtonCalibration = New System.Windows.Forms.Button
        Me.ButtonReset = New System.Windows.Forms.Button
        Me.LabelInstruction = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ButtonCalibration
        '
        Me.ButtonCalibration.Location = New System.Drawing.Point(204, 161)
        Me.ButtonCalibration.Name = "ButtonCalibration"
        Me.ButtonCalibration.Size = New System.Drawing.Size(100, 26)
        Me.ButtonCalibration.TabIndex = 1
        Me.ButtonCalibration.Text = "Calibration"
        Me.ButtonCalibration.UseVisualStyleBackColor = True
        '
        'ButtonReset
        '
        Me.ButtonReset.Location = New System.Drawing.Point(204, 197)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(100, 26)
        Me.ButtonReset.TabIndex = 2
        Me.ButtonReset.Text = "Reset"
        Me.ButtonReset.UseVisualStyleBackColor = True
        '
        'LabelInstruction
        '
        Me.LabelInstruction.Location = New System.Drawing.Point(16, 32)
        Me.LabelInstruction.Name = "LabelInstruction"
        Me.LabelInstruction.Size = New System.Drawing.Size(288, 120)
        Me.LabelInstruction.TabIndex = 3
        Me.LabelInstruction.Text = "Instructions"
        '
        'PageSetting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelInstruction)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.ButtonCalibration)
        Me.Name = "PageSetting"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonCalibration As System.Windows.Forms.Button
    Friend WithEvents ButtonReset As System.Windows.Forms.Button
    Friend WithEvents LabelInstruction As System.Windows.Forms.Label

End Class
