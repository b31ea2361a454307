Partial Class JoystickTester
    Inherits System.Windows.Forms.UserControl

    'UserControl は Dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            InvisibleForm.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents FrameButton As System.Windows.Forms.GroupBox
    Friend WithEvents LabelPOV As System.Windows.Forms.Label
    Friend WithEvents LabelZR As System.Windows.Forms.Label
    Friend WithEvents LabelXY As System.Windows.Forms.Label
    Friend WithEvents PicturePOV As System.Windows.Forms.PictureBox
    Friend WithEvents PictureZR As System.Windows.Forms.PictureBox
    Friend WithEvents PictureXY As System.Windows.Forms.PictureBox
    Friend WithEvents FrameCoord As System.Windows.Forms.GroupBox
    Friend WithEvents m_Timer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FrameCoord = New System.Windows.Forms.GroupBox
        Me.PicturePOV = New System.Windows.Forms.PictureBox
        Me.PictureZR = New System.Windows.Forms.PictureBox
        Me.PictureXY = New System.Windows.Forms.PictureBox
        Me.LabelPOV = New System.Windows.Forms.Label
        Me.LabelZR = New System.Windows.Forms.Label
        Me.LabelXY = New System.Windows.Forms.Label
        Me.FrameButton = New System.Windows.Forms.GroupBox
        Me.m_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrameCoord.SuspendLayout()
        CType(Me.PicturePOV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureZR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureXY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameCoord
        '
        Me.FrameCoord.Controls.Add(Me.PicturePOV)
        Me.FrameCoord.Controls.Add(Me.PictureZR)
        Me.FrameCoord.Controls.Add(Me.PictureXY)
        Me.FrameCoord.Controls.Add(Me.LabelPOV)
        Me.FrameCoord.Controls.Add(Me.LabelZR)
        Me.FrameCoord.Controls.Add(Me.LabelXY)
        Me.FrameCoord.Location = New System.Drawing.Point(3, 3)
        Me.FrameCoord.Name = "FrameCoord"
        Me.FrameCoord.Size = New System.Drawing.Size(314, 129)
        Me.FrameCoord.TabIndex = 0
        Me.FrameCoord.TabStop = False
        Me.FrameCoord.Text = "Coordinates"
        Me.FrameCoord.Visible = False
        '
        'PicturePOV
        '
        Me.PicturePOV.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PicturePOV.BackColor = System.Drawing.Color.White
        Me.PicturePOV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicturePOV.Location = New System.Drawing.Point(220, 35)
        Me.PicturePOV.Name = "PicturePOV"
        Me.PicturePOV.Size = New System.Drawing.Size(86, 86)
        Me.PicturePOV.TabIndex = 1
        Me.PicturePOV.TabStop = False
        '
        'PictureZR
        '
        Me.PictureZR.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PictureZR.BackColor = System.Drawing.Color.White
        Me.PictureZR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureZR.Location = New System.Drawing.Point(114, 35)
        Me.PictureZR.Name = "PictureZR"
        Me.PictureZR.Size = New System.Drawing.Size(86, 86)
        Me.PictureZR.TabIndex = 1
        Me.PictureZR.TabStop = False
        '
        'PictureXY
        '
        Me.PictureXY.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.PictureXY.BackColor = System.Drawing.Color.White
        Me.PictureXY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureXY.Location = New System.Drawing.Point(8, 35)
        Me.PictureXY.Name = "PictureXY"
        Me.PictureXY.Size = New System.Drawing.Size(86, 86)
        Me.PictureXY.TabIndex = 1
        Me.PictureXY.TabStop = False
        '
        'LabelPOV
        '
        Me.LabelPOV.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LabelPOV.Location = New System.Drawing.Point(218, 18)
        Me.LabelPOV.Name = "LabelPOV"
        Me.LabelPOV.Size = New System.Drawing.Size(90, 16)
        Me.LabelPOV.TabIndex = 0
        Me.LabelPOV.Text = "Hat Switch"
        Me.LabelPOV.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelZR
        '
        Me.LabelZR.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LabelZR.Location = New System.Drawing.Point(112, 18)
        Me.LabelZR.Name = "LabelZR"
        Me.LabelZR.Size = New System.Drawing.Size(90, 16)
        Me.LabelZR.TabIndex = 0
        Me.LabelZR.Text = "Slider/Rz"
        Me.LabelZR.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LabelXY
        '
        Me.LabelXY.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.LabelXY.Location = New System.Drawing.Point(6, 18)
        Me.LabelXY.Name = "LabelXY"
        Me.LabelXY.Size = New System.Drawing.Size(90, 16)
        Me.LabelXY.TabIndex = 0
        Me.LabelXY.Text = "X/Y"
        Me.LabelXY.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'FrameButton
        '
        Me.FrameButton.BackColor = System.Drawing.SystemColors.Control
        Me.FrameButton.Location = New System.Drawing.Point(3, 138)
        Me.FrameButton.Name = "FrameButton"
        Me.FrameButton.Size = New System.Drawing.Size(314, 99)
        Me.FrameButton.TabIndex = 0
        Me.FrameButton.TabStop = False
        Me.FrameButton.Text = "Buttons"
        Me.FrameButton.Visible = False
        '
        'm_Timer
        '
        Me.m_Timer.Interval = 50
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 500
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.ReshowDelay = 100
        Me.ToolTip.ShowAlways = True
        '
        'JoystickTester
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FrameButton)
        Me.Controls.Add(Me.FrameCoord)
        Me.Name = "JoystickTester"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.FrameCoord.ResumeLayout(False)
        CType(Me.PicturePOV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureZR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureXY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
