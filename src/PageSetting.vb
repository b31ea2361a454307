' Shows calibration and reset buttons with an instruction label. The text comes from the owner
' once one is set, and from fixed English defaults before that. Both buttons reset calibration
' data through the owner, passing the handle of a hidden form. The calibrate button then also
' starts the calibrator. Setting Owner reloads the strings and calls OnVisibleChanged so the page
' refreshes.
Imports System.Runtime.InteropServices 'GuidAttribute

'=============================================================================
'
'                             PageSetting.vb 
'
'=============================================================================
<GuidAttribute("380D72FF-E072-4b43-8480-4ED61278D984")> _
Partial Public Class PageSetting
    Implements CPLPageCommon

    ''' <summary>
    ''' Hidden form created in InitializeComponentEx; only its window handle is used, as the
    ''' argument to ResetCalibrationData.
    ''' </summary>
    Private InvisibleForm As Form
    Private m_Owner As CPLPageOwner

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' This call provides a hook for you to add your own initialization code.
        Me.InitializeComponentEx()

        ' No owner exists yet at construction, so this shows the default English strings.
        Me.LoadDefaultStrings()
    End Sub

    Private Sub InitializeComponentEx()
        Me.SuspendLayout()

        InvisibleForm = New Form()
        Me.InvisibleForm.Visible = False

        Me.ResumeLayout(False)
    End Sub

    Public Property Owner() As CPLPageOwner Implements CPLPageCommon.Owner
        Get
            Return Me.m_Owner
        End Get
        Set(ByVal Value As CPLPageOwner)
            ' The owner must be stored before LoadDefaultStrings, which checks m_Owner to choose
            ' between owner strings and defaults.
            Me.m_Owner = Value
            Me.LoadDefaultStrings()

            ' Tell this page to update itself based on Owner's information.
            Me.OnVisibleChanged(Nothing)
        End Set
    End Property

    Public Sub UpdateUI(ByVal forceUpdate As Boolean) Implements CPLPageCommon.UpdateUI
    End Sub

    Public Sub CalibrationNotify() Implements CPLPageCommon.CalibrationNotify
    End Sub

    ''' <summary>
    ''' Does nothing while no owner is set; otherwise it clears the old calibration data before
    ''' starting the calibrator.
    ''' </summary>
    Private Sub ButtonCalibration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCalibration.Click
        If Me.m_Owner Is Nothing Then
            Return
        End If

        ' Reset
        Me.m_Owner.ResetCalibrationData(Me.InvisibleForm.Handle)

        ' Calibration
        Me.m_Owner.StartCalibrator()
    End Sub

    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click
        If Me.m_Owner Is Nothing Then
            Return
        End If

        ' Same reset as the calibrate button, without starting the calibrator.
        Me.m_Owner.ResetCalibrationData(Me.InvisibleForm.Handle)
    End Sub


    '*************************************************************************

    Protected Shadows Sub OnParentChanged(ByVal e As System.EventArgs)
        MyBase.OnParentChanged(e)
    End Sub

    Private Sub LoadDefaultStrings()
        ' Each control's text is looked up from the owner by its UIStringID.
        If Me.m_Owner Is Nothing Then
            ButtonCalibration.Text = "Calibration"
            ButtonReset.Text = "Reset"
            LabelInstruction.Text = "If your game controller is not functioning properly on the Test page, it may need to be calibrated. Click Calibrate and follow the instructions to calibrate the controller."
        Else
            ButtonCalibration.Text = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_SETTING_CALIBRATION)
            ButtonReset.Text = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_SETTING_RESET)
            LabelInstruction.Text = Me.m_Owner.UIString(CPLPageOwner.UIStringID.UI_SETTING_INSTRUCTION)
        End If
    End Sub
End Class
