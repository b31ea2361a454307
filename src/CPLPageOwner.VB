'Control Panel Applet Interface
Option Explicit On 

Imports System
Imports System.Runtime.InteropServices

<Guid("380D72FF-E072-4b43-8480-4ED61278D980")> _
Public Interface CPLPageOwner
    Structure CalibrationData
        Public HasVal() As Boolean
        Public MinVal() As Long
        Public MaxVal() As Long
        Public MidVal() As Long
        Public DeadZone() As Long
        Public Sub New(ByVal n As Long)
            ReDim HasVal(n)
            ReDim MinVal(n)
            ReDim MaxVal(n)
            ReDim MidVal(n)
            ReDim DeadZone(n)
        End Sub
    End Structure
    Enum UIStringID
        UI_BACK
        UI_NEXT
        UI_FINISH
        UI_START
        UI_CANCEL
        UI_WANRING
        UI_ABOUT_COPYRIGHT
        UI_CALIBRATOR_INSTRUCTION_INVALID
        UI_CALIBRATOR_INSTRUCTION_INITIAL
        UI_CALIBRATOR_INSTRUCTION_RANGE_TEST
        UI_CALIBRATOR_INSTRUCTION_DEAD_ZONE
        UI_CALIBRATOR_INSTRUCTION_CONFIRM
        UI_CALIBRATOR_WARNING_RETRY
        UI_EFFECT_FRAME_VIBRATION
        UI_EFFECT_DIRECTION
        UI_EFFECT_BOTH
        UI_EFFECT_LEFT
        UI_EFFECT_RIGHT
        UI_EFFECT_START
        UI_EFFECT_STOP
        UI_EFFECT_MAGNITUDE
        UI_EFFECT_DURATION
        UI_EFFECT_SECONDS
        UI_EFFECT_INFINITE
        UI_JOYTEST_FRAME_COORDINATES
        UI_JOYTEST_FRAME_BUTTONS
        UI_JOYTEST_SLASH
        UI_JOYTEST_AXIS_X
        UI_JOYTEST_AXIS_Y
        UI_JOYTEST_AXIS_Z
        UI_JOYTEST_AXIS_R
        UI_JOYTEST_POV
        UI_JOYTEST_BUTTON
        UI_JOYTEST_POV_NA
        UI_JOYTEST_WARNING_UNPLUG
        UI_JOYTEST_WARNING_DXERR
        UI_SETTING_INSTRUCTION
        UI_SETTING_CALIBRATION
        UI_SETTING_RESET
    End Enum
    Enum AxisIndex
        IDX_X = 0
        IDX_Y = 1
        IDX_Z = 2
        IDX_R = 3
        IDX_MIN = IDX_X
        IDX_MAX = IDX_R
    End Enum

    Sub ClosePropertySheet()
    Sub StartCalibrator()
    Sub CloseCalibrator(ByVal rc As Long)
    Function SaveCalibrationData(ByRef CalData As CalibrationData) As Boolean
    Sub ResetCalibrationData(ByVal hWnd As IntPtr)
    Sub CloseRootWindow(ByVal hWnd As IntPtr)

    Function UIString(ByVal id As UIStringID) As String
    Property InstanceGuid() As String
    Property StringVersion() As String
    Property PortDisplayName() As String
    Property ProductName() As String
End Interface
