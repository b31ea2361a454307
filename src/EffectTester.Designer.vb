<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EffectTester
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing Then InvisibleForm.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FrameVibration = New System.Windows.Forms.GroupBox
        Me.DomainUpDownDirection = New System.Windows.Forms.DomainUpDown
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.CommandStop = New System.Windows.Forms.Button
        Me.CommandStart = New System.Windows.Forms.Button
        Me.SliderDuration = New System.Windows.Forms.TrackBar
        Me.SliderMagnitude = New System.Windows.Forms.TrackBar
        Me.LabelDuration = New System.Windows.Forms.Label
        Me.LabelMagnitude = New System.Windows.Forms.Label
        Me.m_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FrameVibration.SuspendLayout()
        CType(Me.SliderDuration, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SliderMagnitude, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameVibration
        '
        Me.FrameVibration.Controls.Add(Me.DomainUpDownDirection)
        Me.FrameVibration.Controls.Add(Me.ProgressBar)
        Me.FrameVibration.Controls.Add(Me.CommandStop)
        Me.FrameVibration.Controls.Add(Me.CommandStart)
        Me.FrameVibration.Controls.Add(Me.SliderDuration)
        Me.FrameVibration.Controls.Add(Me.SliderMagnitude)
        Me.FrameVibration.Controls.Add(Me.LabelDuration)
        Me.FrameVibration.Controls.Add(Me.LabelMagnitude)
        Me.FrameVibration.Location = New System.Drawing.Point(3, 3)
        Me.FrameVibration.Name = "FrameVibration"
        Me.FrameVibration.Size = New System.Drawing.Size(314, 234)
        Me.FrameVibration.TabIndex = 0
        Me.FrameVibration.TabStop = False
        Me.FrameVibration.Text = "Vibration"
        '
        'DomainUpDownDirection
        '
        Me.DomainUpDownDirection.BackColor = System.Drawing.SystemColors.Window
        Me.DomainUpDownDirection.Location = New System.Drawing.Point(8, 21)
        Me.DomainUpDownDirection.Name = "DomainUpDownDirection"
        Me.DomainUpDownDirection.ReadOnly = True
        Me.DomainUpDownDirection.Size = New System.Drawing.Size(120, 22)
        Me.DomainUpDownDirection.TabIndex = 1
        Me.DomainUpDownDirection.Text = "DomainUpDown1"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(6, 173)
        Me.ProgressBar.Maximum = 10000
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(302, 20)
        Me.ProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar.TabIndex = 6
        '
        'CommandStop
        '
        Me.CommandStop.Location = New System.Drawing.Point(184, 202)
        Me.CommandStop.Name = "CommandStop"
        Me.CommandStop.Size = New System.Drawing.Size(75, 24)
        Me.CommandStop.TabIndex = 8
        Me.CommandStop.Text = "Stop"
        Me.CommandStop.UseVisualStyleBackColor = True
        '
        'CommandStart
        '
        Me.CommandStart.Location = New System.Drawing.Point(61, 202)
        Me.CommandStart.Name = "CommandStart"
        Me.CommandStart.Size = New System.Drawing.Size(75, 24)
        Me.CommandStart.TabIndex = 7
        Me.CommandStart.Text = "Start"
        Me.CommandStart.UseVisualStyleBackColor = True
        '
        'SliderDuration
        '
        Me.SliderDuration.Location = New System.Drawing.Point(6, 129)
        Me.SliderDuration.Name = "SliderDuration"
        Me.SliderDuration.Size = New System.Drawing.Size(302, 42)
        Me.SliderDuration.TabIndex = 5
        '
        'SliderMagnitude
        '
        Me.SliderMagnitude.Location = New System.Drawing.Point(6, 69)
        Me.SliderMagnitude.Name = "SliderMagnitude"
        Me.SliderMagnitude.Size = New System.Drawing.Size(302, 42)
        Me.SliderMagnitude.TabIndex = 3
        '
        'LabelDuration
        '
        Me.LabelDuration.AutoSize = True
        Me.LabelDuration.Location = New System.Drawing.Point(6, 114)
        Me.LabelDuration.Name = "LabelDuration"
        Me.LabelDuration.Size = New System.Drawing.Size(46, 12)
        Me.LabelDuration.TabIndex = 4
        Me.LabelDuration.Text = "Duration"
        '
        'LabelMagnitude
        '
        Me.LabelMagnitude.AutoSize = True
        Me.LabelMagnitude.Location = New System.Drawing.Point(6, 54)
        Me.LabelMagnitude.Name = "LabelMagnitude"
        Me.LabelMagnitude.Size = New System.Drawing.Size(55, 12)
        Me.LabelMagnitude.TabIndex = 2
        Me.LabelMagnitude.Text = "Magnitude"
        '
        'm_Timer
        '
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 500
        Me.ToolTip.InitialDelay = 500
        Me.ToolTip.ReshowDelay = 100
        Me.ToolTip.ShowAlways = True
        '
        'EffectTester
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.FrameVibration)
        Me.Name = "EffectTester"
        Me.Size = New System.Drawing.Size(320, 240)
        Me.FrameVibration.ResumeLayout(False)
        Me.FrameVibration.PerformLayout()
        CType(Me.SliderDuration, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SliderMagnitude, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelMagnitude As System.Windows.Forms.Label
    Friend WithEvents SliderMagnitude As System.Windows.Forms.TrackBar
    Friend WithEvents SliderDuration As System.Windows.Forms.TrackBar
    Friend WithEvents LabelDuration As System.Windows.Forms.Label
    Friend WithEvents CommandStop As System.Windows.Forms.Button
    Friend WithEvents CommandStart As System.Windows.Forms.Button
    Friend WithEvents m_Timer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents FrameVibration As System.Windows.Forms.GroupBox
    Friend WithEvents DomainUpDownDirection As System.Windows.Forms.DomainUpDown

End Class
