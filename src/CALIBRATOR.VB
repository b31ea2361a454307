Option Explicit On 

<System.Runtime.InteropServices.Guid("380D72FF-E072-4b43-8480-4ED61278D986")> _
Partial Public Class Calibrator
    Implements CPLPageCommon

#Region "Local Enum & Constants"
    Private Enum CalibratorState
        CS_INVALID
        CS_INITIAL
        CS_RANGE_TEST
        CS_DEAD_ZONE
        CS_CONFIRM
        CS_LAST = CS_CONFIRM
    End Enum
    Private Const THRESHOLD_DEBOUNCE_SEC As Long = 1
    'Range per axis must be wider than 1/4 of physical range
    Private Const THRESHOLD_RANGE As Double = 1 / 4
    'Center must be within 1/8 of physical range
    Private Const THRESHOLD_CENTER As Double = 1 / 8
    'Dead zone must be narrower than 1/2 of physcial range
    Private Const THRESHOLD_DEAD As Double = 1 / 2
#End Region

#Region "Private Vars & Property"
    'Local states'
    Private WithEvents JoystickMonitor As JoystickTester
    Private m_Owner As CPLPageOwner
    Private m_State As CalibratorState
    Private m_CalData As CPLPageOwner.CalibrationData

    Private m_ButtonPressedHandling As Boolean

    Private m_DebounceTime As Date
    'UI Strings'
    Private m_STR_Back As String, m_STR_Cancel As String, m_STR_Next As String, m_STR_Start As String, m_STR_Finish As String
    Private m_STR_Warning As String
    Private m_STR_WarningRetry As String
    Private m_STR_Instruction() As String

#End Region

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This call provides a hook for you to add your own initialization code.
        Me.InitializeComponentEx()

        ' One instruction per state, and calibration data for each axis.
        ReDim Me.m_STR_Instruction(CalibratorState.CS_LAST)
        Me.m_CalData = New CPLPageOwner.CalibrationData(CPLPageOwner.AxisIndex.IDX_MAX)

        Me.LoadDefaultStrings()
    End Sub

    Private Sub InitializeComponentEx()
        Me.SuspendLayout()

        'Create Monitor
        Me.JoystickMonitor = New JoystickTester
        With Me.JoystickMonitor
            .CalibrationMode = True
            .Location = New System.Drawing.Point(0, 0)
        End With
        Me.Controls.Add(Me.JoystickMonitor)
        Me.ResumeLayout(False)

    End Sub

    Public Property Owner() As CPLPage.CPLPageOwner Implements CPLPageCommon.Owner
        Get
            Return (Me.m_Owner)
        End Get
        Set(ByVal Value As CPLPage.CPLPageOwner)
            Me.JoystickMonitor.Owner = Value
            Me.m_Owner = Value
            LoadDefaultStrings()
            Me.OnVisibleChanged(Nothing)
        End Set
    End Property
    Sub CalibrationNotify() Implements CPLPageCommon.CalibrationNotify
        'NO-OP
    End Sub
    Sub UpdateUI(ByVal forceUpdate As Boolean) Implements CPLPageCommon.UpdateUI
        'NO-OP
    End Sub
#Region "Event Handlers"
    Private Sub ButtonBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBack.Click
        If m_State > CalibratorState.CS_INITIAL Then
            BeginState(CType(m_State - 1, CalibratorState))
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        If (Me.m_Owner IsNot Nothing) Then
            Me.JoystickMonitor.Visible = False
            Me.m_Owner.CloseCalibrator(0)
        End If
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext.Click
        EndState()
    End Sub

    Private Sub JoystickMonitor_ButtonPressed(ByVal idButton As Integer) Handles JoystickMonitor.ButtonPressed
        If Not Me.m_ButtonPressedHandling And _
            Me.ButtonNext.Enabled And _
            DateTime.Now - Me.m_DebounceTime >= TimeSpan.FromSeconds(THRESHOLD_DEBOUNCE_SEC) Then
            Me.m_ButtonPressedHandling = True
            EndState()
            Me.m_ButtonPressedHandling = False
        End If
        Me.m_DebounceTime = DateTime.Now
    End Sub
#End Region

    Protected Shadows Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
    End Sub

    Private Sub LoadDefaultStrings()
        If (Me.m_Owner Is Nothing) Then
            Me.m_STR_Back = "Back"
            Me.m_STR_Cancel = "Cancel"
            Me.m_STR_Next = "Next"
            Me.m_STR_Finish = "Finish"
            Me.m_STR_Start = "Start"
            Me.m_STR_Warning = "Warning"
            Me.m_STR_WarningRetry = "Improper operation or hardware error. Must be in analog mode."
            Me.m_STR_Instruction(0) = "Error!"
            Me.m_STR_Instruction(1) = "Please return both joysticks to the center position." + vbCrLf + _
                "Click a button on the JoyPad to start calibration."
            Me.m_STR_Instruction(2) = "Please move both joysticks around in a circle." + vbCrLf + _
                "Then return them to the center position." + vbCrLf + _
                "Click a button on the JoyPad to continue."
            Me.m_STR_Instruction(3) = "Please leave both joysticks at the center for a few seconds." + vbCrLf + _
                "Click a button on the JoyPad to continue."
            Me.m_STR_Instruction(4) = "Click 'Finish' or press any buttons on the Joypad to complete the calibration process."
        Else
            Me.m_STR_Back = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_BACK)
            Me.m_STR_Cancel = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CANCEL)
            Me.m_STR_Next = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_NEXT)
            Me.m_STR_Finish = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_FINISH)
            Me.m_STR_Start = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_START)
            Me.m_STR_Instruction(0) = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_INVALID)
            Me.m_STR_Instruction(1) = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_INITIAL)
            Me.m_STR_Instruction(2) = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_RANGE_TEST)
            Me.m_STR_Instruction(3) = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_DEAD_ZONE)
            Me.m_STR_Instruction(4) = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_CONFIRM)
            Me.m_STR_Warning = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_WANRING)
            Me.m_STR_WarningRetry = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_WARNING_RETRY)
        End If
        Me.BeginState(CalibratorState.CS_INITIAL)
    End Sub

#Region "Calibration Workflow"
    Private Sub BeginState(ByVal newState As CalibratorState)
        Me.m_State = newState

        ButtonBack.Text = Me.m_STR_Back
        Me.ButtonBack.Enabled = Me.m_State > CalibratorState.CS_INITIAL

        ButtonCancel.Text = Me.m_STR_Cancel
        Me.ButtonCancel.Enabled = True

        If (Me.m_State = CalibratorState.CS_CONFIRM) Then
            Me.ButtonNext.Text = Me.m_STR_Finish
        Else
            Me.ButtonNext.Text = Me.m_STR_Next
        End If
        Me.ButtonNext.Enabled = Me.m_State >= CalibratorState.CS_INITIAL

        If Me.m_State >= LBound(Me.m_STR_Instruction) And Me.m_State <= UBound(Me.m_STR_Instruction) Then
            Me.LabelInstruction.Text = Me.m_STR_Instruction(CInt(Me.m_State))
        End If
        Me.JoystickMonitor.Range = Nothing
        Me.m_DebounceTime = DateTime.Now
    End Sub

    Private Sub EndState()
        'Cleanup step stuff'
        Select Case Me.m_State
            Case CalibratorState.CS_INITIAL
                BeginState(CType(m_State + 1, CalibratorState))
            Case CalibratorState.CS_RANGE_TEST
                If (DoRangeTest()) Then
                    BeginState(CType(m_State + 1, CalibratorState))
                Else
                    MsgBox(Me.m_STR_WarningRetry, MsgBoxStyle.Exclamation, Me.m_STR_Warning)
                    BeginState(CalibratorState.CS_RANGE_TEST)
                End If
            Case CalibratorState.CS_DEAD_ZONE
                If (DoDeadZone()) Then
                    BeginState(CType(m_State + 1, CalibratorState))
                Else
                    MsgBox(Me.m_STR_WarningRetry, MsgBoxStyle.Exclamation, Me.m_STR_Warning)
                    BeginState(CalibratorState.CS_RANGE_TEST)
                End If
            Case CalibratorState.CS_CONFIRM
                If (Me.m_Owner IsNot Nothing) Then
                    Me.m_Owner.SaveCalibrationData(Me.m_CalData)
                    Me.JoystickMonitor.Visible = False
                    Me.m_Owner.CloseCalibrator(0)
                End If
        End Select
    End Sub

    Private Function DoRangeTest() As Boolean
        Dim uSucc As Boolean, info() As JoystickTester.RangeInfo, ii As Long
        info = Me.JoystickMonitor.Range()
        uSucc = True
        For ii = 0 To CPLPageOwner.AxisIndex.IDX_MAX
            If (info(ii) Is Nothing) Then
                Me.m_CalData.HasVal(ii) = False
            Else
                Me.m_CalData.HasVal(ii) = True
                Me.m_CalData.MinVal(ii) = info(ii).ReadMin
                Me.m_CalData.MaxVal(ii) = info(ii).ReadMax

                If ((info(ii).ReadMax - info(ii).ReadMin + 1) / (info(ii).PhyMax - info(ii).PhyMin + 1)) < THRESHOLD_RANGE Then
                    uSucc = False    'Need certain range'
                End If
            End If
        Next
        DoRangeTest = uSucc
    End Function

    Private Function DoDeadZone() As Boolean
        Dim uSucc As Boolean, info() As JoystickTester.RangeInfo, ii As Long, lPhyRange As Long, lReadRange As Long
        info = Me.JoystickMonitor.Range()
        uSucc = True

        For ii = 0 To CPLPageOwner.AxisIndex.IDX_MAX
            If (info(ii) Is Nothing) Then
                Me.m_CalData.HasVal(ii) = False
            Else
                Me.m_CalData.HasVal(ii) = True
                lPhyRange = Me.m_CalData.MaxVal(ii) - Me.m_CalData.MinVal(ii) + 1
                lReadRange = info(ii).ReadMax - info(ii).ReadMin + 1
                'Tests'
                If lReadRange < 1 Or _
                 (lReadRange / lPhyRange) > THRESHOLD_DEAD Or _
                 (Me.m_CalData.MaxVal(ii) - info(ii).ReadMax) / lPhyRange < THRESHOLD_CENTER Or _
                 (info(ii).ReadMin - Me.m_CalData.MinVal(ii)) / lPhyRange < THRESHOLD_CENTER Then
                    uSucc = False
                End If
                'Mid Val calc'
                If lPhyRange > lReadRange Then
                    'Extrapolate'
                    Me.m_CalData.MidVal(ii) = (info(ii).ReadMin * lPhyRange - Me.m_CalData.MinVal(ii) * lReadRange) \ (lPhyRange - lReadRange)
                Else
                    'Average'
                    Me.m_CalData.MidVal(ii) = (info(ii).ReadMin + info(ii).ReadMax) \ 2
                End If
                'Dead_zone'
                Me.m_CalData.DeadZone(ii) = (lReadRange * 100) \ lPhyRange
            End If
        Next
        DoDeadZone = uSucc
    End Function
#End Region
End Class
