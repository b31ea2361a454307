' Plays a constant-force vibration on a game controller through DirectInput, with direction,
' magnitude and duration chosen on the page. When the control becomes visible, it opens a device:
' the owner's instance GUID if there is an owner, otherwise the first attached game controller. It
' then finds the X axis and the first constant-force effect type. The slider and direction
' handlers write into the shared m_EffectParam, and StartEffect builds a new EffectObject from it.
' A timer then drives the progress bar from the start time and duration. Hiding the control
' releases the device, and repeated device errors end in a warning and a request for the owner to
' close its window.
Imports Microsoft.DirectX.DirectInput

<System.Runtime.InteropServices.Guid("380D72FF-E072-4b43-8480-4ED61278D983")> _
Public Class EffectTester
    Inherits System.Windows.Forms.UserControl
    Implements CPLPageCommon

    ' constant configurations
    Private Const SliderMagnitudeDefaultRatio As Single = 0.5!
    ''' <summary>
    ''' Divides the slider's millisecond value for the label and multiplies it into the effect
    ''' duration, so slider 2500 reads "2.5" seconds and plays for 2,500,000 microseconds.
    ''' </summary>
    Private Const SliderDurationSeconds As Long = 1000 ' 1000 = 1 second
    Private Const SliderDurationDefault As Long = 1000 ' 1000 = 1 second

    ' Invisible Form
    Private InvisibleForm As Form

    ' common objects
    Private m_Owner As CPLPageOwner

    ' device object
    Private m_Device As Device

    ' effect object
    Private m_Effect As EffectObject
    ''' <summary>
    ''' Shared parameter set: the handlers fill it and StartEffect reads it, so slider changes only
    ''' reach the hardware on the next Start.
    ''' </summary>
    Private m_EffectParam As Effect
    ''' <summary>
    ''' Guid.Empty means no constant-force effect was found, and StartEffect then plays nothing.
    ''' </summary>
    Private m_EffectGuid As Guid

    ''' <summary>
    ''' Object id of the X axis, or 0 when LoadDeviceCaps finds none.
    ''' </summary>
    Private m_EffectAxes(0) As Integer
    ''' <summary>
    ''' Direction value is the selected item index minus one: Left gives -1, Both 0 and Right 1.
    ''' </summary>
    Private m_EffectDirection(0) As Integer
    Private m_EffectCondition(0) As Condition

    Private m_EffectStartTime As Date
    ''' <summary>
    ''' Copied from the parameter duration at start; a negative value makes the timer show a marquee
    ''' instead of a fill.
    ''' </summary>
    Private m_EffectPlayingDuration As Long ' in microseconds. i.e. -1 for infinite
    Private m_EffectIsPlaying As Boolean


    ' string resources
    Private m_STR_Magnitude As String
    Private m_STR_Duration As String
    Private m_STR_Seconds As String
    Private m_STR_Infinite As String

    ' string resource shared with JoyTest
    Private m_STR_UnplugMessage As String
    Private m_STR_DirectXError As String
    Private m_STR_Warning As String

    Public Sub New()
        InitializeComponent()
        InitializeComponentEx()
        ' Built-in strings are loaded before any owner exists; the Owner setter reloads them.
        LoadDefaultStrings()
    End Sub

    Private Sub InitializeComponentEx()
        Me.SuspendLayout()

        ' Magnitude runs up to DirectInput's full 10000; duration is in milliseconds, and its last
        ' position, 10000, plays continuously.
        SliderMagnitude.Maximum = 10000
        SliderMagnitude.TickFrequency = 1000
        SliderMagnitude.SmallChange = 500
        SliderMagnitude.LargeChange = 1000
        SliderDuration.Maximum = 10000
        SliderDuration.TickFrequency = 1000
        SliderDuration.SmallChange = 500
        SliderDuration.LargeChange = 1000

        InvisibleForm = New Form
        InvisibleForm.Visible = False
        Me.ResumeLayout(False)
    End Sub

    Public Property Owner() As CPLPage.CPLPageOwner Implements CPLPageCommon.Owner
        Get
            Owner = m_Owner
        End Get
        Set(ByVal Value As CPLPage.CPLPageOwner)
            m_Owner = Value
            ' The owner's localized strings replace the built-in ones, then the device is reopened
            ' so the owner's instance GUID is used if the control is visible.
            LoadDefaultStrings()

            OnVisibleChanged(Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Required by CPLPageCommon; this page does no work on calibration notice.
    ''' </summary>
    Public Sub CalibrationNotify() Implements CPLPageCommon.CalibrationNotify

    End Sub

    Public Sub UpdateUI(ByVal forceUpdate As Boolean) Implements CPLPageCommon.UpdateUI

    End Sub

    '% OnLoad :
    '/?
    'The OnLoad method is overridden to provide automatic activation of the control
    'at load time.
    '?/
    '------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Running the visibility logic here opens the device for a control that is already visible
        ' when loaded.
        OnVisibleChanged(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)

        ' Visible opens the device and resets the controls; hidden stops any effect and gives up
        ' the exclusive device.
        If MyBase.Visible Then
            InitializeDirectInputObject()
            LoadDeviceCaps()
        Else
            ReleaseDirectInputObject()
        End If
    End Sub

    Private Sub DomainUpDownDirection_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles DomainUpDownDirection.SelectedItemChanged
        ' Relies on the item order set in LoadDefaultStrings: index 0, 1, 2 map to -1, 0, 1.
        m_EffectDirection(0) = (DomainUpDownDirection.SelectedIndex - 1)

    End Sub

    Private Sub SliderMagnitude_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderMagnitude.ValueChanged
        ' Integer percent of the range, e.g. 5000 * 100 \ 10000 = 50%.
        LabelMagnitude.Text = m_STR_Magnitude & ": " & ((SliderMagnitude.Value * 100) \ SliderMagnitude.Maximum) & "%"
        m_EffectParam.Constant.Magnitude = SliderMagnitude.Value

    End Sub

    Private Sub SliderDuration_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderDuration.ValueChanged
        ' The last slider position stands for continuous play and sets duration -1.
        If SliderDuration.Value = SliderDuration.Maximum Then
            LabelDuration.Text = m_STR_Duration & ": " & m_STR_Infinite
            m_EffectParam.Duration = -1

        Else
            ' Floating division, so 2500 shows as 2.5.
            LabelDuration.Text = m_STR_Duration & ": " & SliderDuration.Value / SliderDurationSeconds & " " & m_STR_Seconds
            m_EffectParam.Duration = CInt(SliderDuration.Value * CDbl(SliderDurationSeconds))
        End If
    End Sub

    Private Sub SliderMagnitude_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderMagnitude.Scroll
        ' Scroll also reaches the change handler so the label follows the thumb while dragging.
        SliderMagnitude_Change(sender, e)
    End Sub

    Private Sub SliderDuration_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles SliderDuration.Scroll
        SliderDuration_Change(sender, e)
    End Sub

    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        ' With nothing playing the bar resets and the timer turns itself off.
        If m_Effect Is Nothing Or Not m_EffectIsPlaying Then
            ProgressBar.Value = ProgressBar.Minimum
            m_Timer.Enabled = False
        ElseIf m_EffectPlayingDuration < 0 Then ' infinite
            ProgressBar.Style = ProgressBarStyle.Marquee
            ProgressBar.Value = ProgressBar.Minimum
        Else
            ProgressBar.Style = ProgressBarStyle.Continuous
            Dim progressRatio As Double
            ' Zero duration counts as finished at once, so the bar fills and the next tick stops
            ' the timer.
            If m_EffectPlayingDuration = 0 Then
                progressRatio = 1.0#
                m_EffectIsPlaying = False
            Else
                ' Microseconds are turned into seconds, then ticks; for 2,500,000 microseconds, 1
                ' second elapsed gives 0.4.
                progressRatio = (Date.Now - m_EffectStartTime).Ticks / TimeSpan.FromSeconds(m_EffectPlayingDuration / 1000000).Ticks
                ' Clamped to 0..1; reaching 1 clears the playing flag so the following tick
                ' disables the timer.
                If progressRatio < 0.0# Then
                    progressRatio = 0.0#
                ElseIf progressRatio >= 1.0# Then
                    progressRatio = 1.0#
                    m_EffectIsPlaying = False
                End If
            End If

            ' Maps the ratio into the bar's range, e.g. 0.4 on 0..100 gives 40.
            ProgressBar.Value = CInt(ProgressBar.Minimum + _
                    (ProgressBar.Maximum - ProgressBar.Minimum) * progressRatio)

        End If
    End Sub

    Private Sub CommandStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandStart.Click
        StartEffect()
    End Sub

    Private Sub CommandStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandStop.Click
        StopEffect()
    End Sub

    '------------------------------------------------------------------------------------------------
    Protected Overloads Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
    End Sub

    Private Sub InitializeDirectInputObject()
        Dim errcount As Long = 0
        ' Each attempt releases first, so a device left half-opened by a failed try is discarded.
        While True
            ReleaseDirectInputObject()

            Try
                Dim sGuid As String = ""
                If Me.m_Owner IsNot Nothing Then
                    sGuid = Me.m_Owner.InstanceGuid
                Else
                    Dim de As DeviceInstance
                    For Each de In Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AllDevices)
                        sGuid = de.InstanceGuid.ToString()
                        Exit For
                    Next
                End If

                ' With no GUID the device stays Nothing, so the property access below throws and
                ' the attempt counts as a failure.
                If Len(sGuid) Then
                    Me.m_Device = New Device(New Guid(sGuid))
                    ' The hidden form serves as the cooperative window, so exclusive access works
                    ' without a visible window of its own.
                    Me.m_Device.SetCooperativeLevel(InvisibleForm, CooperativeLevelFlags.Background Or CooperativeLevelFlags.Exclusive)

                End If

                ' adjust axis mode for ForceFeedback
                With m_Device.Properties
                    .AxisModeAbsolute = True
                End With

                Exit Sub ' success

                ' device not plugged in or unplugged
            Catch ex As System.Exception
                errcount += 1

                ' After 16 failed attempts the user is warned, the device is released and the
                ' owner is asked to close its root window.
                If errcount >= 16 Then
                    MsgBox(Me.m_STR_UnplugMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Me.m_STR_Warning)
                    ReleaseDirectInputObject()
                    If (Not m_Owner Is Nothing) Then
                        m_Owner.CloseRootWindow(Handle)
                    End If
                    Exit Sub
                End If
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Stops the effect first, then frees the device; errors are ignored and the Finally block
    ''' always clears the device, effect and effect GUID.
    ''' </summary>
    Private Sub ReleaseDirectInputObject()
        Try
            Me.StopEffect()
            If Me.m_Device Is Nothing = False Then
                Me.m_Device.Unacquire()
                Me.m_Device.Dispose()
            End If
        Catch ex As System.Exception
            ' object already disposed
        Finally
            Me.m_Device = Nothing
            Me.m_Effect = Nothing
            Me.m_EffectGuid = Guid.Empty
        End Try
    End Sub

    Private Sub LoadDefaultStrings()
        ' Item insertion order must stay Left, Both, Right, because the direction handler derives
        ' its value from the index.
        If m_Owner Is Nothing Then
            FrameVibration.Text = "Vibration"
            CommandStart.Text = "Start"
            CommandStop.Text = "Stop"
            DomainUpDownDirection.Items.Clear()
            DomainUpDownDirection.Items.Insert(0, "Left")
            DomainUpDownDirection.Items.Insert(1, "Both")
            DomainUpDownDirection.Items.Insert(2, "Right")
            ToolTip.SetToolTip(DomainUpDownDirection, "Force direction")

            m_STR_Magnitude = "Magnitude"
            m_STR_Duration = "Duration"
            m_STR_Seconds = "second(s)"
            m_STR_Infinite = "continuously"

            m_STR_Warning = "Warning"
            m_STR_UnplugMessage = "Device has been removed."
            m_STR_DirectXError = "DirectX Error"
        Else
            FrameVibration.Text = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_FRAME_VIBRATION)
            CommandStart.Text = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_START)
            CommandStop.Text = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_STOP)
            DomainUpDownDirection.Items.Clear()
            DomainUpDownDirection.Items.Insert(0, m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_LEFT))
            DomainUpDownDirection.Items.Insert(1, m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_BOTH))
            DomainUpDownDirection.Items.Insert(2, m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_RIGHT))
            ToolTip.SetToolTip(DomainUpDownDirection, m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_DIRECTION))

            m_STR_Magnitude = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_MAGNITUDE)
            m_STR_Duration = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_DURATION)
            m_STR_Seconds = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_SECONDS)
            m_STR_Infinite = m_Owner.UIString(CPLPageOwner.UIStringID.UI_EFFECT_INFINITE)

            m_STR_Warning = m_Owner.UIString(CPLPageOwner.UIStringID.UI_WANRING)
            m_STR_UnplugMessage = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_WARNING_UNPLUG)
            m_STR_DirectXError = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_WARNING_DXERR)
        End If
    End Sub

    Private Sub LoadDeviceCaps()
        ' Reset first, so a device without a matching axis leaves 0.
        m_EffectAxes(0) = 0
        If m_Device Is Nothing = False Then
            Dim effectInfo As EffectInformation

            Dim de As DeviceObjectInstance
            For Each de In m_Device.GetObjects(DeviceObjectTypeFlags.AbsoluteAxis Or DeviceObjectTypeFlags.Axis)
                ' The comparison yields True (-1) or False (0) in the numeric And, so this picks
                ' the first X axis whose flags have bit 0 set.
                If (de.Flags And 1L And de.ObjectType = ObjectTypeGuid.XAxis) Then
                    m_EffectAxes(0) = de.ObjectId
                    Exit For
                End If
            Next

            ' Only the first constant-force effect is kept; none leaves the GUID empty.
            For Each effectInfo In m_Device.GetEffects(EffectType.ConstantForce)
                m_EffectGuid = effectInfo.EffectGuid
                Exit For
            Next

        End If

        LabelMagnitude.Text = m_STR_Magnitude
        LabelDuration.Text = m_STR_Duration

        ' in C version, those lines are in WindowProc. Now in Form Load
        DomainUpDownDirection.Text = DomainUpDownDirection.Items(1)
        ' Selects the middle item, Both, giving direction 0.
        DomainUpDownDirection.SelectedIndex = 1


        ' 10000 * 0.5 = 5000, a 50% start.
        SliderMagnitude.Value = SliderMagnitude.Maximum * SliderMagnitudeDefaultRatio
        SliderDuration.Value = SliderDurationDefault

        ' Handlers are called directly because setting an unchanged value raises no ValueChanged,
        ' and the parameters must be rebuilt after every device load.
        DomainUpDownDirection_Change(Nothing, Nothing)
        SliderMagnitude_Change(Nothing, Nothing)
        SliderDuration_Change(Nothing, Nothing)
    End Sub

    Private Sub StartEffect()
        Dim errcount As Long = 0
        While True
            Try
                ' Any previous effect is stopped and disposed before a new one is created.
                StopEffect() ' release the effect before reload it

                ' Without a device or a constant-force effect, nothing plays, but the loop still
                ' exits as a success.
                If m_Device Is Nothing = False And m_EffectGuid.Equals(Guid.Empty) = False Then
                    m_Device.Acquire()

                    m_EffectParam.SetAxes(m_EffectAxes)
                    m_EffectParam.SetDirection(m_EffectDirection)
                    m_Effect = New EffectObject(m_EffectGuid, m_EffectParam, m_Device)
                    ' Plays one iteration.
                    m_Effect.Start(1, EffectStartFlags.NoDownload)
                End If

                Exit While ' success

                ' device not plugged in or unplugged
            Catch ex As System.Exception
                errcount += 1

                If errcount >= 16 Then
                    StopEffect()
                    MsgBox(Me.m_STR_UnplugMessage, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Me.m_STR_Warning)
                    If (Not m_Owner Is Nothing) Then
                        m_Owner.CloseRootWindow(Handle)
                    End If
                    Exit While

                Else
                    ' Reopens the device and reloads its caps before retrying; this resets
                    ' direction, magnitude and duration to their defaults.
                    InitializeDirectInputObject()
                    LoadDeviceCaps()
                End If
            End Try
        End While

        ' Runs even when nothing started; the first timer tick then finds no effect, resets the
        ' bar and stops.
        m_EffectStartTime = Date.Now
        m_EffectPlayingDuration = m_EffectParam.Duration
        m_EffectIsPlaying = True
        m_Timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops all forces and releases the effect; errors are ignored, and the Finally block always
    ''' stops the timer and empties the bar.
    ''' </summary>
    Private Sub StopEffect()
        Try
            If m_Device Is Nothing = False Then
                m_Device.SendForceFeedbackCommand(ForceFeedbackCommand.StopAll)

                m_Device.Unacquire()
            End If


            If m_Effect Is Nothing = False Then
                m_Effect.Unload()
                m_Effect.Dispose()
            End If

        Catch ex As System.Exception
            ' object already disposed
        Finally
            m_Timer.Enabled = False
            m_EffectIsPlaying = False
            m_Effect = Nothing
            ProgressBar.Style = Windows.Forms.ProgressBarStyle.Continuous
            ProgressBar.Value = ProgressBar.Minimum
        End Try
    End Sub

End Class
