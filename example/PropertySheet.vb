' Example host: does the control panel applet's part for the pages. It shows them as a property
' sheet and hands itself to each as their CPLPageOwner.
Public Class PropertySheet
    Inherits Form
    Implements CPLPageOwner

    ''' <summary>
    ''' Every page that AddPage adds, in tab order; CloseCalibrator tells each of them that
    ''' calibration has ended.
    ''' </summary>
    Private ReadOnly m_Pages As New List(Of CPLPageCommon)
    ''' <summary>
    ''' UIString's table, keyed by UIStringID names as read from UIStrings.txt and filled once in
    ''' the constructor.
    ''' </summary>
    Private ReadOnly m_Strings As New Dictionary(Of String, String)
    ''' <summary>
    ''' Set by StartCalibrator; CloseCalibrator closes it, so CloseCalibrator is only meant to run
    ''' while that dialog is open.
    ''' </summary>
    Private m_CalibratorDialog As Form
    ' The calibration data last saved, cleared by a reset.
    Public SavedCalibration As CPLPageOwner.CalibrationData

    Public Property InstanceGuid As String = "" Implements CPLPageOwner.InstanceGuid
    ''' <summary>
    ''' The version of the assembly that holds CPLPageCommon, passed on to the pages as their
    ''' version.
    ''' </summary>
    Public Property StringVersion As String = GetType(CPLPageCommon).Assembly.GetName().Version.ToString() Implements CPLPageOwner.StringVersion
    Public Property PortDisplayName As String = "" Implements CPLPageOwner.PortDisplayName
    Public Shadows Property ProductName As String = "" Implements CPLPageOwner.ProductName

    Public Sub New()
        ' UIStrings.txt, beside the host: a line per UIStringID name, then = and its text.
        For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UIStrings.txt"))
            ' Splits at the first = only, so "UI_FINISH=a=b" gives the text "a=b"; a line without
            ' = is skipped, and a later line with the same name wins.
            Dim pair() As String = line.Split(New Char() {"="c}, 2)
            If pair.Length = 2 Then m_Strings(pair(0)) = pair(1)
        Next
        ' Takes the first game controller found, if any; with none attached, the three identity
        ' properties stay empty strings.
        For Each device As DeviceInstance In Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AllDevices)
            InstanceGuid = device.InstanceGuid.ToString()
            ProductName = device.ProductName
            PortDisplayName = device.InstanceName
            Exit For
        Next

        SuspendLayout()
        Text = "Gamepad Properties"
        ' Sized for the pages' 320 x 240, scaled like them by the font.
        AutoScaleDimensions = New Drawing.SizeF(6, 12)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Drawing.Size(336, 270)
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        AddPage(tabs, "Test", New JoystickTester)
        AddPage(tabs, "Vibration", New EffectTester)
        AddPage(tabs, "Settings", New PageSetting)
        AddPage(tabs, "About", New PageAbout)
        Controls.Add(tabs)
        ResumeLayout(False)
    End Sub

    Private Sub AddPage(ByVal tabs As TabControl, ByVal title As String, ByVal page As UserControl)
        Dim tab As New TabPage(title)
        tab.Controls.Add(page)
        tabs.TabPages.Add(tab)
        ' Every page must also be a CPLPageCommon, or this cast throws an InvalidCastException.
        m_Pages.Add(CType(page, CPLPageCommon))
        CType(page, CPLPageCommon).Owner = Me
    End Sub

    Public Function UIString(ByVal id As CPLPageOwner.UIStringID) As String Implements CPLPageOwner.UIString
        ' Throws a KeyNotFoundException for an id whose name UIStrings.txt does not give.
        Return m_Strings(id.ToString())
    End Function

    ''' <summary>
    ''' Runs the calibrator as a modal dialog centred on the sheet; ShowDialog returns once
    ''' CloseCalibrator or the user closes it, and the dialog is then disposed.
    ''' </summary>
    Public Sub StartCalibrator() Implements CPLPageOwner.StartCalibrator
        Dim calibrator As New Calibrator
        m_CalibratorDialog = New Form With {.Text = "Calibration", .ClientSize = calibrator.Size, .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
        m_CalibratorDialog.Controls.Add(calibrator)
        calibrator.Owner = Me
        m_CalibratorDialog.ShowDialog(Me)
        m_CalibratorDialog.Dispose()
    End Sub

    Public Sub CloseCalibrator(ByVal rc As Long) Implements CPLPageOwner.CloseCalibrator
        ' Closing lets StartCalibrator's ShowDialog return; after that, every page, in tab order,
        ' gets CalibrationNotify.
        m_CalibratorDialog.Close()
        For Each page As CPLPageCommon In m_Pages
            page.CalibrationNotify()
        Next
    End Sub

    Public Function SaveCalibrationData(ByRef CalData As CPLPageOwner.CalibrationData) As Boolean Implements CPLPageOwner.SaveCalibrationData
        SavedCalibration = CalData
        ' Logs one line per axis from 0 to IDX_MAX inclusive, so each of CalData's arrays needs at
        ' least IDX_MAX + 1 elements; the result is always True.
        For ii As Integer = 0 To CPLPageOwner.AxisIndex.IDX_MAX
            Console.WriteLine("axis {0}: HasVal={1} MinVal={2} MaxVal={3} MidVal={4} DeadZone={5}", CType(ii, CPLPageOwner.AxisIndex), _
                CalData.HasVal(ii), CalData.MinVal(ii), CalData.MaxVal(ii), CalData.MidVal(ii), CalData.DeadZone(ii))
        Next
        Return True
    End Function

    Public Sub ResetCalibrationData(ByVal hWnd As IntPtr) Implements CPLPageOwner.ResetCalibrationData
        ' Nothing resets every field, so HasVal becomes Nothing, which the tests check after a
        ' reset.
        SavedCalibration = Nothing
        Console.WriteLine("calibration data reset")
    End Sub

    Public Sub CloseRootWindow(ByVal hWnd As IntPtr) Implements CPLPageOwner.CloseRootWindow
        ' Closing the form ends Application.Run in Main; hWnd is not looked at, and
        ' ClosePropertySheet does the same.
        Close()
    End Sub

    Public Sub ClosePropertySheet() Implements CPLPageOwner.ClosePropertySheet
        Close()
    End Sub
End Class
