' Implements a joystick test page that polls a DirectInput game controller and draws its live
' state: a crosshair for the X/Y axes, one for Z/Rz, a hat-switch arrow and a grid of button
' lamps. Showing the control acquires the device and loads its axes, hat and buttons into the UI,
' then starts the timer that feeds UpdateJoystickState; hiding it releases the device. Each tick
' reads a State snapshot and compares it with m_LastState so only changed indicators are redrawn.
' The same tick widens the per-axis read ranges and raises ButtonPressed on press transitions.
' Read failures cause a re-acquire, and repeated failures cause a warning and a request to close
' the owner's window.
Imports Microsoft.DirectX.DirectInput
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

<System.Runtime.InteropServices.Guid("380D72FF-E072-4b43-8480-4ED61278D982")> _
Public Class JoystickTester
    Implements CPLPageCommon

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' The designer controls must exist before InitializeComponentEx adds the crosshairs and button
    ''' labels into them, and before LoadDefaultStrings sets the frame captions.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        InitializeComponentEx()
        LoadDefaultStrings()
        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub

    Private Sub InitializeComponentEx()
        Me.SuspendLayout()
        CrossBitmap = NewCrossBitmap(New Pen(Color.DarkRed, 2))
        CrossXY = NewCrossPicture()
        CrossZR = NewCrossPicture()
        PictureXY.Controls.Add(CrossXY)
        PictureZR.Controls.Add(CrossZR)
        CrossXY.Image = CrossBitmap
        CrossZR.Image = CrossBitmap
        ArrowPath = NewArrowPath(POVArrowAngle, POVArrowLength)
        ButtonDownBitmap = NewCircleBitmap(Brushes.DarkRed, ButtonSize)
        ButtonUpBitmap = NewCircleBitmap(Brushes.White, ButtonSize)
        PicturePOV.Image = New Bitmap(PicturePOV.ClientSize.Width, PicturePOV.ClientSize.Height)

        Dim i As Long
        Dim x, y As Integer
        For i = LBound(Button) To UBound(Button)
            x = CInt(10 + 38 * (i Mod 8))
            y = CInt(24 + 38 * (i \ 8))
            Button(i) = New Label

            With Button(i)
                .Location = New System.Drawing.Point(x, y)
                .Name = "LabelButton " & i
                .Size = New System.Drawing.Size(ButtonSize, ButtonSize)
                .TabIndex = CInt(i + 1)
                .TabStop = False
                .Text = CStr(i + 1)
                .ForeColor = Color.Black
                .BackColor = Color.Transparent
                .TextAlign = ContentAlignment.MiddleCenter
                .Image = ButtonUpBitmap
            End With

            FrameButton.Controls.Add(Button(i))
        Next i
        InvisibleForm = New Form
        InvisibleForm.Visible = False
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Builds a square PictureBox of CrossSize pixels that serves as the movable crosshair inside
    ''' PictureXY or PictureZR.
    ''' </summary>
    Private Function NewCrossPicture() As PictureBox
        Dim o As New PictureBox
        CType(o, System.ComponentModel.ISupportInitialize).BeginInit()

        With o
            .BackColor = Color.White
            .Size = New Size(CrossSize, CrossSize)
            ' Negative offsets put the cross centre on the parent's top-left corner; with
            ' CrossSize 12 both Left and Top start at -6 until the first reading moves it.
            .Left = -.Width \ 2
            .Top = -.Height \ 2
        End With

        CType(o, System.ComponentModel.ISupportInitialize).EndInit()
        NewCrossPicture = o
    End Function

    ''' <summary>
    ''' Draws a centred plus sign; for a 12-pixel bitmap both lines sit at (12-1)/2 = 5.5, so the
    ''' 2-pixel pen straddles the middle pixels.
    ''' </summary>
    Private Function NewCrossBitmap(ByRef linePen As Pen) As Bitmap
        Dim bmp As New Bitmap(CrossSize, CrossSize)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim w, h As Single
        w = CSng(bmp.Width)
        h = CSng(bmp.Height)

        With g
            .SmoothingMode = SmoothingMode.HighQuality
            .DrawLine(linePen, 0, (h - 1) / 2, w, (h - 1) / 2)
            .DrawLine(linePen, (w - 1) / 2, 0, (w - 1) / 2, h)
        End With

        g.Dispose()
        NewCrossBitmap = bmp
    End Function

    'Create Circle with shades
    Private Function NewCircleBitmap(ByRef fillBrush As Brush, ByVal diameter As Integer) As Bitmap
        ' Draws a filled disc with a two-tone bevel; the result becomes ButtonUpBitmap or
        ' ButtonDownBitmap for the button labels.
        Dim bmp As New Bitmap(diameter, diameter)
        Dim w, h As Single
        w = CSng(bmp.Width)
        h = CSng(bmp.Height)

        Dim g As Graphics = Graphics.FromImage(bmp)

        'It is necessary to draw the tips of the arc a little bit longer else
        'A small gap will appear. Same reason why the size of the "fill"
        'is smaller than the "draw".
        g.SmoothingMode = SmoothingMode.HighQuality
        g.FillEllipse(fillBrush, 1, 1, w - 3, h - 3)
        ' GDI+ measures arc angles clockwise from the +X axis in y-down space, so 135 to 315 is
        ' the upper-left half (dark) and 315 to 135 is the lower-right half (light), which gives a
        ' sunken edge.
        g.DrawArc(New Pen(SystemColors.ControlDarkDark), 1, 1, w - 3, h - 3, 135, 180)
        g.DrawArc(New Pen(SystemColors.ControlLight), 1, 1, w - 3, h - 3, 315, 180)
        g.DrawArc(New Pen(SystemColors.ControlDark), 0, 0, w - 1, h - 1, 135, 180)
        g.DrawArc(New Pen(SystemColors.ControlLightLight), 0, 0, w - 1, h - 1, 315, 180)
        g.Dispose()
        NewCircleBitmap = bmp
    End Function

    ''' <summary>
    ''' Builds the hat arrow in unit coordinates pointing along +X: a hub circle plus two lines
    ''' meeting at the tip, later scaled and rotated by UpdatePOV.
    ''' </summary>
    Private Function NewArrowPath(ByVal angle As Single, ByVal length As Single) As GraphicsPath
        Dim gp As New GraphicsPath
        Dim theta As Single = CSng(angle * Math.PI / 180)

        ' Sets the hub and button radii that UpdatePOV also uses, so this must run before any POV
        ' drawing; with a 22.5 degree angle the hub radius is sin(11.25°) ≈ 0.195 and the button
        ' radius is about 0.117.
        POVArrowCenterRadius = CSng(Math.Sin(theta / 2))
        POVArrowButtonRadius = POVArrowCenterRadius * POVArrowButtonRadiusRatio
        ' The arc starts at 90 - 11.25 = 78.75° and sweeps 202.5°, ending at -78.75°, which leaves
        ' an opening toward +X for the arrow tip.
        gp.AddArc(-POVArrowCenterRadius, -POVArrowCenterRadius, 2 * POVArrowCenterRadius, 2 * POVArrowCenterRadius, 90 - angle / 2, 180 + angle)

        ' Reuses theta as the angle of the arc's end points, (180 - 22.5) / 2 = 78.75°, in
        ' radians.
        theta = CSng((Math.PI - theta) / 2)
        ' Runs from the arc's end point at -78.75° out to the tip (length, 0); the next line
        ' returns to the arc's start at +78.75°, and FillPath closes the outline.
        gp.AddLine(CSng(POVArrowCenterRadius * Math.Cos(-theta)), CSng(POVArrowCenterRadius * Math.Sin(-theta)), length, 0)
        gp.AddLine(length, 0, CSng(POVArrowCenterRadius * Math.Cos(theta)), CSng(POVArrowCenterRadius * Math.Sin(theta)))

        NewArrowPath = gp
    End Function

    ''' <summary>
    ''' Redraws the hat image in place; degree is the hat reading in degrees clockwise from up, and
    ''' a negative value means no direction is held.
    ''' </summary>
    Private Sub UpdatePOV(ByVal degree As Single)
        Dim unitX, unitY As Single
        With PicturePOV.Image
            unitX = CSng((.Width - 1) / 2)
            unitY = CSng((.Height - 1) / 2)
        End With

        ' The pen width is in unit coordinates, so after scaling by about unitX it comes out near
        ' one pixel on a square image.
        Dim outlinePen As New Pen(Color.DarkRed, 2 / (unitX + unitY))
        Dim g As Graphics
        g = Graphics.FromImage(PicturePOV.Image)

        g.SmoothingMode = SmoothingMode.HighQuality
        g.Clear(Color.White)
        g.ResetTransform()
        ' Appended scale then translate maps the unit square -1..1 onto the image's pixel range
        ' 0..width-1 with the origin at the centre.
        g.ScaleTransform(unitX, unitY, MatrixOrder.Append)
        g.TranslateTransform(unitX, unitY, MatrixOrder.Append)

        'Check Pressed state
        g.DrawEllipse(outlinePen, -0.95!, -0.95!, 1.9!, 1.9!)
        ' A centred hat draws only the hub disc, with no arrow.
        If degree < 0 Then
            g.FillEllipse(Brushes.Red, -POVArrowCenterRadius, -POVArrowCenterRadius, POVArrowCenterRadius * 2, POVArrowCenterRadius * 2)
            g.DrawEllipse(outlinePen, -POVArrowCenterRadius, -POVArrowCenterRadius, POVArrowCenterRadius * 2, POVArrowCenterRadius * 2)
        Else
            ' The arrow is built pointing right (90°), so rotating by degree - 90 makes 0 point up
            ' and 90 point right; prepending keeps the rotation in unit space before the scale.
            g.RotateTransform(degree - 90, MatrixOrder.Prepend)
            g.FillPath(Brushes.Red, ArrowPath)
            g.DrawPath(outlinePen, ArrowPath)
        End If
        ' The small dark dot is drawn last so it stays on top of either the arrow or the plain
        ' hub.
        g.FillEllipse(Brushes.DarkRed, -POVArrowButtonRadius, -POVArrowButtonRadius, POVArrowButtonRadius * 2, POVArrowButtonRadius * 2)

        g.Dispose()
        outlinePen.Dispose()
        ' Drawing into the Image bitmap does not repaint the PictureBox by itself.
        PicturePOV.Invalidate()
    End Sub

    ''' <summary>
    ''' Besides resizing the control, this flag turns off device autocentering in
    ''' InitializeDirectInputObject, hides the hat display in LoadDeviceCaps and suppresses the
    ''' unplug message box.
    ''' </summary>
    Public Property CalibrationMode() As Boolean
        Get
            CalibrationMode = m_CalibrationMode
        End Get
        Set(ByVal Value As Boolean)
            m_CalibrationMode = Value
            If (m_CalibrationMode) Then
                ' In calibration mode the control is cut off at the bottom of FrameCoord, so the
                ' button frame below it is clipped from view.
                Me.Height = FrameCoord.Top + FrameCoord.Height
            Else
                Me.Height = FrameButton.Top + FrameButton.Height
            End If

        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live array, so callers see ReadMin/ReadMax keep changing as ticks
    ''' arrive. Assigning rebuilds all four entries from the device's physical ranges, and entries
    ''' whose axis is absent become Nothing.
    ''' </summary>
    Public Property Range() As RangeInfo()
        Get
            Range = m_RangeInfo
        End Get
        Set(ByVal Value As RangeInfo())
            If (m_Device Is Nothing) Or (m_XAxisObjId < 0) Then
                m_RangeInfo(0) = Nothing
            Else
                m_RangeInfo(0) = New RangeInfo
                Dim inRange As InputRange
                inRange = m_Device.Properties.GetPhysicalRange(ParameterHow.ById, m_XAxisObjId)
                m_RangeInfo(0).PhyMax = inRange.Max
                m_RangeInfo(0).PhyMin = inRange.Min
                ' Read extremes start inverted, with ReadMax at the physical minimum and ReadMin
                ' at the maximum, so the first reading replaces both; for a 0..65535 axis a first
                ' read of 30000 sets ReadMax and ReadMin to 30000.
                m_RangeInfo(0).ReadMax = inRange.Min
                m_RangeInfo(0).ReadMin = inRange.Max
            End If

            If (m_Device Is Nothing) Or (m_YAxisObjId < 0) Then
                m_RangeInfo(1) = Nothing
            Else
                m_RangeInfo(1) = New RangeInfo
                Dim inRange As InputRange
                inRange = m_Device.Properties.GetPhysicalRange(ParameterHow.ById, m_YAxisObjId)
                m_RangeInfo(1).PhyMax = inRange.Max
                m_RangeInfo(1).PhyMin = inRange.Min
                m_RangeInfo(1).ReadMax = inRange.Min
                m_RangeInfo(1).ReadMin = inRange.Max
            End If

            If (m_Device Is Nothing) Or (m_ZAxisObjId < 0) Then
                m_RangeInfo(2) = Nothing
            Else
                m_RangeInfo(2) = New RangeInfo
                Dim inRange As InputRange
                inRange = m_Device.Properties.GetPhysicalRange(ParameterHow.ById, m_ZAxisObjId)
                m_RangeInfo(2).PhyMax = inRange.Max
                m_RangeInfo(2).PhyMin = inRange.Min
                m_RangeInfo(2).ReadMax = inRange.Min
                m_RangeInfo(2).ReadMin = inRange.Max
            End If

            If (m_Device Is Nothing) Or (m_RzAxisObjId < 0) Then
                m_RangeInfo(3) = Nothing
            Else
                m_RangeInfo(3) = New RangeInfo
                Dim inRange As InputRange
                inRange = m_Device.Properties.GetPhysicalRange(ParameterHow.ById, m_RzAxisObjId)
                m_RangeInfo(3).PhyMax = inRange.Max
                m_RangeInfo(3).PhyMin = inRange.Min
                m_RangeInfo(3).ReadMax = inRange.Min
                m_RangeInfo(3).ReadMin = inRange.Max
            End If

            ' Makes the next tick redraw every indicator and record the current values into the
            ' fresh read ranges.
            m_ForceUpdate = True
        End Set
    End Property

#End Region

#Region "Member variables"
    Private Const CrossSize As Integer = 12
    Private Const CrossThickness As Integer = 2

    Private Const ButtonSize As Integer = 27

    Private Const MaxButtons As Long = 18 'Device + DirectInput Limit

    Private Const POVOutlineLength As Single = 0.95!
    Private Const POVArrowAngle As Single = 22.5!
    Private Const POVArrowLength As Single = 0.9!
    Private Const POVArrowThickness As Single = 1.0!
    Private Const POVArrowButtonRadiusRatio As Single = 0.6!

    ''' <summary>
    ''' Hidden form used only as the window handle for the device's cooperative level, so
    ''' acquisition does not depend on this control's own window.
    ''' </summary>
    Private InvisibleForm As Form

    Private CrossBitmap As Bitmap
    Private ButtonDownBitmap As Bitmap
    Private ButtonUpBitmap As Bitmap
    ''' <summary>
    ''' Lamps are laid out eight per row, 38 pixels apart: index i sits at x = 10 + 38*(i Mod 8), y
    ''' = 24 + 38*(i \ 8), so button 9 is at (48, 62) and the 18 lamps fill rows of 8, 8 and 2.
    ''' </summary>
    Private Button(0 To MaxButtons - 1) As Label
    Private CrossXY As PictureBox
    Private CrossZR As PictureBox
    Private ArrowPath As GraphicsPath
    ''' <summary>
    ''' Set by NewArrowPath in unit coordinates, not pixels.
    ''' </summary>
    Private POVArrowCenterRadius As Single
    Private POVArrowButtonRadius As Single

#End Region

    ' 
    'Member Variables
    ' 

    'Joystick Device Stuff
    '_______________________________________________________________
    Private m_Device As Device
    ''' <summary>
    ''' When set, the next tick treats every indicator as changed; it is cleared once that tick uses
    ''' it.
    ''' </summary>
    Private m_ForceUpdate As Boolean

    ''' <summary>
    ''' The snapshot from the previous tick; Nothing after a release, which makes the next tick a
    ''' full redraw.
    ''' </summary>
    Private m_LastState As State
    ''' <summary>
    ''' A copy of the fields the page displays, taken from one DirectInput read so comparisons do
    ''' not depend on later reads.
    ''' </summary>
    Private Class State
        ' Compatible with DirectInput 7 above
        Public Sub New(ByRef s As JoystickState)
            X = s.X
            Y = s.Y
            Z = s.Z
            Rz = s.Rz
            ' Only element 0 of the hat array is displayed; in DirectInput hat values are in
            ' hundredths of a degree, with a negative value when centred.
            POV = s.GetPointOfView()
            Button = s.GetButtons()
        End Sub

        Public X As Integer
        Public Y As Integer
        Public Z As Integer
        Public Rz As Integer
        Public POV() As Integer
        Public Button() As Byte
    End Class

    Private m_CalibrationMode As Boolean = False

    ' Negative value means not used
    Private m_RangeInfo(0 To 3) As RangeInfo
    ''' <summary>
    ''' Per-axis record of the physical bounds and the extremes observed while the page was running.
    ''' </summary>
    <GuidAttribute("380D72FF-E072-4b43-8480-4ED61278D987")> Public Class RangeInfo
        Public PhyMin As Long
        ' These values are objects because we want to have the Nothing state, because Long doen't have a Nothing statement.
        Public PhyMax As Object
        Public ReadMax As Long
        Public ReadMin As Long
    End Class

    ''' <summary>
    ''' Each holds the DirectInput object id of the axis, or -1 when LoadDeviceCaps did not find it.
    ''' </summary>
    Private m_XAxisObjId As Integer
    Private m_YAxisObjId As Integer
    Private m_ZAxisObjId As Integer
    Private m_RzAxisObjId As Integer

    Private m_XAxisScaler As Scaler
    Private m_YAxisScaler As Scaler
    Private m_ZAxisScaler As Scaler
    Private m_RzAxisScaler As Scaler

    ''' <summary>
    ''' Linear map from a raw axis value to a crosshair pixel position (exec) and to a 0-100
    ''' percentage (exec100).
    ''' </summary>
    Private Class Scaler
        Private a, b, a100, b100 As Double
        Public Function exec(ByVal x As Integer) As Long
            ' This equals a*(x - min) - cursor/2 rounded, so the cursor's centre lands on the
            ' value's pixel; with a 0..65535 axis, a 100-pixel picture and a 12-pixel cross, x =
            ' 32768 gives 44.5, truncated to 44, which puts the centre at pixel 50.
            exec = CLng(Fix(a * x - b + 0.5))
        End Function
        Public Function exec100(ByVal x As Integer) As Long
            ' Gives 100*(x - min)/(max - min) plus 0.5, truncated; x = 16384 on 0..65535 gives
            ' 25.5, which becomes 25.
            exec100 = CLng(Fix(a100 * x - b100 + 0.5))
        End Function
        Public Sub New(ByVal dev As Device, ByVal id As Integer, ByVal disp_size As Integer, ByVal cursor_size As Integer)
            ' A missing axis parks the cursor centred: a = 0 makes exec return (disp - cursor)/2,
            ' for example 44 for 100 and 12. exec100 stays at 0 because a100 and b100 are left at
            ' zero.
            If (dev Is Nothing) Or (id < 0) Then
                a = 0
                b = (cursor_size - disp_size) / 2
            Else
                Dim inRange As InputRange
                inRange = dev.Properties.GetPhysicalRange(ParameterHow.ById, id)
                ' Setting the logical range to the physical range makes the device report raw
                ' physical units, which the formulas below assume.
                dev.Properties.SetRange(ParameterHow.ById, id, inRange)
                a = disp_size / (inRange.Max - inRange.Min)
                b = a * inRange.Min + cursor_size / 2
                a100 = 100 / (inRange.Max - inRange.Min)
                b100 = a100 * inRange.Min
            End If
        End Sub
    End Class

    'Joystick Strings
    '_______________________________________________________________
    Private m_STR_Slash As String
    ''' <summary>
    ''' These labels get English or owner-supplied text from LoadDefaultStrings, and LoadDeviceCaps
    ''' replaces them with names the device reports.
    ''' </summary>
    Private m_STR_AxisX As String
    Private m_STR_AxisY As String
    Private m_STR_AxisZ As String
    Private m_STR_RotZ As String
    Private m_STR_POV As String
    Private m_STR_Button As String

    Private m_STR_NoPOVVal As String

    Private m_STR_UnplugMessage As String
    Private m_STR_DirectXError As String
    Private m_STR_Warning As String


#Region "Overridden Methods"

    ' 
    'Overridden variables/methods
    ' 

    Private m_Owner As CPLPageOwner

    ''' <summary>
    ''' Raised once per tick for each button that went from released to pressed; it is never raised
    ''' on the full redraw after (re)acquisition.
    ''' </summary>
    Public Event ButtonPressed(ByVal idButton As Integer)

    ''' <summary>
    ''' Setting the owner reloads the labels from it and re-runs the visibility handling, so a
    ''' visible page reopens the device the owner names.
    ''' </summary>
    Public Property Owner() As CPLPageOwner Implements CPLPageCommon.Owner
        Get
            Owner = m_Owner
        End Get
        Set(ByVal Value As CPLPageOwner)
            m_Owner = Value
            LoadDefaultStrings()
            OnVisibleChanged(Nothing)
        End Set
    End Property

    Public Sub CalibrationNotify() Implements CPLPageCommon.CalibrationNotify
        ' We have to re-initalize DirectInput object to active the autocenter.
        OnVisibleChanged(Nothing)
    End Sub
    Public Sub UpdateUI(ByVal forceUpdate As Boolean) Implements CPLPageCommon.UpdateUI
        ' Not needed
    End Sub

    ''' <summary>
    ''' Runs the same acquire-and-load path as becoming visible, because the control may already be
    ''' visible when it loads.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        OnVisibleChanged(e)
    End Sub

    ''' <summary>
    ''' Visibility drives the device lifetime: showing opens the device and starts polling, and
    ''' hiding closes it and stops the timer.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            InitializeDirectInputObject()
            LoadDeviceCaps()
        Else
            ' We have to Release the Device when the Property Sheet(m_Owner) is closed or
            ' the Applet (CPL) is closed. We can't excpect the user to close JoystickTester.UserControl
            ' before close the whole CPL!
            ReleaseDirectInputObject()
        End If
    End Sub

    ''' <summary>
    ''' Each tick polls the device once; the timer runs only while a device is acquired.
    ''' </summary>
    Private Sub m_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        UpdateJoystickState()
    End Sub

    Protected Shadows Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
    End Sub

#End Region

#Region "Method for DirectInput"

    ''' <summary>
    ''' Opens the owner's device, or the first enumerated game controller when there is no owner,
    ''' and retries the whole release-and-open sequence up to 16 times before giving up.
    ''' </summary>
    Private Sub InitializeDirectInputObject()
        Dim errcount As Long = 0
' Each retry starts by releasing whatever a failed attempt left half-open.
Start:
        ReleaseDirectInputObject()
        Try
            Dim ID As String = ""
            If Not (m_Owner Is Nothing) Then
                ID = m_Owner.InstanceGuid
            Else
                Dim i As DeviceInstance
                ' Only the first enumerated controller is used; if none is attached, ID stays
                ' empty and no device is opened.
                For Each i In Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AllDevices)
                    ID = i.InstanceGuid.ToString()
                    Exit For
                Next i
            End If
            If Len(ID) <> 0 Then
                m_Device = New Device(New System.Guid(ID))
                ' Exclusive access with the background flag lets the device be read while the
                ' hidden form, not this control, holds the cooperative level.
                m_Device.SetCooperativeLevel(InvisibleForm, CooperativeLevelFlags.Exclusive Or CooperativeLevelFlags.Background)
                ' Autocentering is disabled during calibration so the stick rests where the user
                ' leaves it.
                m_Device.Properties.AutoCenter = Not (m_CalibrationMode)
                m_Device.Acquire()
            End If
        Catch e As Exception
            errcount = errcount + 1

            ' After 16 failures the device is released and the owner is asked to close its window;
            ' the warning appears only outside calibration mode.
            If errcount >= 16 Then
                If Not m_CalibrationMode Then MsgBox(m_STR_UnplugMessage, MsgBoxStyle.Exclamation, m_STR_Warning)
                ReleaseDirectInputObject()
                If Not (m_Owner Is Nothing) Then m_Owner.CloseRootWindow(Handle)
            Else
                GoTo Start
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Always stops polling and drops the device and the last snapshot, even if unacquire or
    ''' dispose throws.
    ''' </summary>
    Private Sub ReleaseDirectInputObject()
        Try
            If Not m_Device Is Nothing Then
                m_Device.Unacquire()
                m_Device.Dispose()
            End If
        Catch e As Exception
            ' We ignore all the error here, because nothing can done.
        Finally
            m_Timer.Enabled = False
            m_Device = Nothing
            m_LastState = Nothing
        End Try
    End Sub

#End Region

#Region "Load joystick properities"

    ''' <summary>
    ''' Without an owner, the labels and messages fall back to English text; with one, each comes
    ''' from the owner's string table. Either way this resets axis names that LoadDeviceCaps may
    ''' have replaced with device names.
    ''' </summary>
    Private Sub LoadDefaultStrings()
        If m_Owner Is Nothing Then
            FrameCoord.Text = "Coordinates"
            FrameButton.Text = "Buttons"

            m_STR_Slash = "/"
            m_STR_AxisX = "X Axis"
            m_STR_AxisY = "Y Axis"
            m_STR_AxisZ = "Z Axis"
            m_STR_RotZ = "Rz"
            m_STR_POV = "Hat Switch"
            m_STR_Button = "Button"
            m_STR_NoPOVVal = "N/A"
            m_STR_Warning = "Warning"
            m_STR_UnplugMessage = "Device has been removed."
            m_STR_DirectXError = "DirectX Error"
        Else
            FrameCoord.Text = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_FRAME_COORDINATES)
            FrameButton.Text = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_FRAME_BUTTONS)

            m_STR_Slash = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_SLASH)
            m_STR_AxisX = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_AXIS_X)
            m_STR_AxisY = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_AXIS_Y)
            m_STR_AxisZ = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_AXIS_Z)
            m_STR_RotZ = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_AXIS_R)
            m_STR_POV = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_POV)
            m_STR_Button = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_BUTTON)
            m_STR_NoPOVVal = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_POV_NA)
            m_STR_Warning = m_Owner.UIString(CPLPageOwner.UIStringID.UI_WANRING)
            m_STR_UnplugMessage = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_WARNING_UNPLUG)
            m_STR_DirectXError = m_Owner.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_WARNING_DXERR)
        End If
    End Sub

    ''' <summary>
    ''' Reads which axes, hat and buttons the open device has, sets the labels, tooltips, scalers
    ''' and visibility to match, then draws the first state and starts the timer.
    ''' </summary>
    Private Sub LoadDeviceCaps()
        FrameCoord.Visible = True
        FrameButton.Visible = True

        If Not (m_Device Is Nothing) Then
            ' Reset so an axis absent on this device is not left with an id from a previously
            ' opened one.
            m_XAxisObjId = -1
            m_YAxisObjId = -1
            m_ZAxisObjId = -1
            m_RzAxisObjId = -1

            Dim i As DeviceObjectInstance
            Dim j As Long
            Dim objtype As System.Guid

            ' Matches each axis by type GUID; a later object of the same type overwrites the
            ' earlier id and name.
            For Each i In m_Device.GetObjects(DeviceObjectTypeFlags.Axis)
                objtype = i.ObjectType
                If objtype = ObjectTypeGuid.XAxis Then
                    m_XAxisObjId = i.ObjectId
                    If Len(i.Name) <> 0 Then m_STR_AxisX = i.Name
                ElseIf objtype = ObjectTypeGuid.YAxis Then
                    m_YAxisObjId = i.ObjectId
                    If Len(i.Name) <> 0 Then m_STR_AxisY = i.Name
                ElseIf objtype = ObjectTypeGuid.ZAxis Then
                    m_ZAxisObjId = i.ObjectId
                    If Len(i.Name) <> 0 Then m_STR_AxisZ = i.Name
                ElseIf objtype = ObjectTypeGuid.RzAxis Then
                    m_RzAxisObjId = i.ObjectId
                    If Len(i.Name) <> 0 Then m_STR_RotZ = i.Name
                End If
            Next i

            PictureXY.Visible = (m_XAxisObjId > 0) Or (m_YAxisObjId > 0)
            LabelXY.Visible = PictureXY.Visible
            PictureZR.Visible = (m_ZAxisObjId > 0) Or (m_RzAxisObjId > 0)
            LabelZR.Visible = PictureZR.Visible


            If (m_XAxisObjId > 0) Then
                If (m_YAxisObjId > 0) Then
                    LabelXY.Text = m_STR_AxisX & m_STR_Slash & m_STR_AxisY
                Else
                    LabelXY.Text = m_STR_AxisX
                End If
            ElseIf m_YAxisObjId > 0 Then
                LabelXY.Text = m_STR_AxisY
            End If

            If (m_ZAxisObjId > 0) Then
                If (m_RzAxisObjId > 0) Then
                    LabelZR.Text = m_STR_AxisZ & m_STR_Slash & m_STR_RotZ
                Else
                    LabelZR.Text = m_STR_AxisZ
                End If
            ElseIf m_RzAxisObjId > 0 Then
                LabelZR.Text = m_STR_RotZ
            End If

            ' Scalers are rebuilt for each device because they hold that device's ranges and the
            ' current picture sizes.
            m_XAxisScaler = New Scaler(m_Device, m_XAxisObjId, PictureXY.ClientSize.Width, CrossXY.Width)
            m_YAxisScaler = New Scaler(m_Device, m_YAxisObjId, PictureXY.ClientSize.Height, CrossXY.Height)
            m_ZAxisScaler = New Scaler(m_Device, m_ZAxisObjId, PictureZR.ClientSize.Width, CrossZR.Width)
            m_RzAxisScaler = New Scaler(m_Device, m_RzAxisObjId, PictureZR.ClientSize.Height, CrossZR.Height)


            ' Only the first hat is shown, and in calibration mode the hat display stays hidden
            ' while its label text is still set.
            PicturePOV.Visible = False
            For Each i In m_Device.GetObjects(DeviceObjectTypeFlags.PointOfView)
                If Not m_CalibrationMode Then
                    PicturePOV.Visible = True
                End If
                If Len(i.Name) <> 0 Then
                    m_STR_POV = i.Name
                End If
                LabelPOV.Text = m_STR_POV
                Exit For
            Next i
            LabelPOV.Visible = PicturePOV.Visible

            ' Hide all lamps first so a device with fewer buttons does not leave stale ones
            ' visible.
            For j = LBound(Button) To UBound(Button)
                Button(j).Visible = False
            Next j

            j = 0
            ' Lamps are switched on in the order the device enumerates its buttons, up to the 18
            ' available; the tooltip uses the device's name or a numbered fallback.
            For Each i In m_Device.GetObjects(DeviceObjectTypeFlags.Button)
                If (j <= UBound(Button)) Then
                    Button(j).Visible = True
                    If Len(i.Name) <> 0 Then
                        ToolTip.SetToolTip(Button(j), i.Name)
                    Else
                        ToolTip.SetToolTip(Button(j), m_STR_Button & " " & CStr(j + 1))
                    End If
                Else
                    Exit For
                End If
                j = j + 1
            Next i

            ' Draws the initial state before polling starts; since m_LastState is Nothing here,
            ' this first call is a full redraw.
            UpdateJoystickState()
            m_Timer.Enabled = True
        End If
        ' Each frame is shown only if something inside it is visible; without a device, the button
        ' frame keeps the lamps' previous visibility.
        FrameCoord.Visible = PictureXY.Visible Or PictureZR.Visible Or PicturePOV.Visible
        FrameButton.Visible = Button(0).Visible
    End Sub

#End Region

#Region "Display current joystick state"

    ''' <summary>
    ''' Reads one state from the device, updates each changed indicator and the read ranges, then
    ''' raises press events. A failed read re-acquires the device and retries, and polling stops
    ''' after the 16th consecutive failure.
    ''' </summary>
    Private Sub UpdateJoystickState()
        ' Shared with the nested call that LoadDeviceCaps makes while retrying, so the retries
        ' stop after 16 failed reads in all.
        Static errcount As Long
        Dim newstate As State
Start:
        Try
            If (m_Device Is Nothing) Then
                m_Timer.Enabled = False
                Exit Sub
            End If

            Dim js As JoystickState
            js = m_Device.CurrentJoystickState
            newstate = New State(js)
            ' A successful read clears the failure count, so only consecutive failures add up to
            ' 16.
            errcount = 0

        Catch e As Exception

            errcount = errcount + 1
            If errcount >= 16 Then
                errcount = 0
                ReleaseDirectInputObject()
                If Not m_CalibrationMode Then MsgBox(m_STR_UnplugMessage, MsgBoxStyle.Exclamation, m_STR_Warning)
                If Not (m_Owner Is Nothing) Then m_Owner.CloseRootWindow(Handle)
                Exit Sub
            Else
                ' Try to re-initialize the device
                InitializeDirectInputObject()
                LoadDeviceCaps()
                GoTo Start
            End If
        End Try

        ' A full redraw happens when requested through m_ForceUpdate or when there is no previous
        ' snapshot.
        Dim force As Boolean = m_ForceUpdate
        If (m_LastState Is Nothing) Then
            m_LastState = newstate
            force = True
        End If

        ' Cleared before drawing, so the request is used by exactly one tick.
        If force Then m_ForceUpdate = False

        Dim Coord As String
        If PictureXY.Visible And _
             (force Or Not (m_LastState.X = newstate.X) Or _
                          Not (m_LastState.Y = newstate.Y)) Then
            ' The scaler gives the crosshair's top-left position; see Scaler.exec for the centring
            ' offset.
            CrossXY.Left = CInt(m_XAxisScaler.exec(newstate.X))
            CrossXY.Top = CInt(m_YAxisScaler.exec(newstate.Y))

            Coord = "(" & CStr(m_XAxisScaler.exec100(newstate.X)) & "%" & "," & CStr(m_YAxisScaler.exec100(newstate.Y)) & "%" & ")"
            ToolTip.SetToolTip(PictureXY, Coord)
            ToolTip.SetToolTip(CrossXY, Coord)

            ' Read ranges grow only on ticks where this picture is visible and X or Y changed or a
            ' full redraw was forced.
            If (Not (m_RangeInfo(0) Is Nothing)) Then
                With m_RangeInfo(0)
                    If newstate.X > .ReadMax Then .ReadMax = newstate.X
                    If newstate.X < .ReadMin Then .ReadMin = newstate.X
                End With
            End If

            If (Not (m_RangeInfo(1) Is Nothing)) Then
                With m_RangeInfo(1)
                    If newstate.Y > .ReadMax Then .ReadMax = newstate.Y
                    If newstate.Y < .ReadMin Then .ReadMin = newstate.Y
                End With
            End If
        End If

        If PictureZR.Visible And _
             (force Or Not (m_LastState.Z = newstate.Z) Or _
                          Not (m_LastState.Rz = newstate.Rz)) Then
            CrossZR.Left = CInt(m_ZAxisScaler.exec(newstate.Z))
            CrossZR.Top = CInt(m_RzAxisScaler.exec(newstate.Rz))

            Coord = "(" & CStr(m_ZAxisScaler.exec100(newstate.Z)) & "%" & "," & CStr(m_RzAxisScaler.exec100(newstate.Rz)) & "%" & ")"
            ToolTip.SetToolTip(PictureZR, Coord)
            ToolTip.SetToolTip(CrossZR, Coord)

            If (Not (m_RangeInfo(2) Is Nothing)) Then
                With m_RangeInfo(2)
                    If newstate.Z > .ReadMax Then .ReadMax = newstate.Z
                    If newstate.Z < .ReadMin Then .ReadMin = newstate.Z
                End With
            End If

            If (Not (m_RangeInfo(3) Is Nothing)) Then
                With m_RangeInfo(3)
                    If newstate.Rz > .ReadMax Then .ReadMax = newstate.Rz
                    If newstate.Rz < .ReadMin Then .ReadMin = newstate.Rz
                End With
            End If
        End If

        ' Only hat element 0 is compared and shown.
        If PicturePOV.Visible And _
             (force Or Not (m_LastState.POV(0) = newstate.POV(0))) Then
            ' Dividing hundredths by 100 gives degrees, for example 9000 gives 90 (arrow pointing
            ' right); a centred hat stays negative and draws only the hub.
            UpdatePOV(newstate.POV(0) / 100)
            If newstate.POV(0) < 0 Then
                ToolTip.SetToolTip(PicturePOV, m_STR_NoPOVVal)
            Else
                ' The tooltip uses integer degrees, for example 4500 shows "45".
                ToolTip.SetToolTip(PicturePOV, CStr(newstate.POV(0) \ 100))
            End If
        End If

        ' Events are collected here and raised after m_LastState is updated, so handlers see the
        ' new state already stored.
        Dim IsPressed(MaxButtons - 1) As Boolean 'Initialised to False automatically

        Dim i As Long
        For i = LBound(Button) To UBound(Button)
            IsPressed(i) = False

            ' Buttons are compared as pressed or released, so a change in the raw byte value alone
            ' does not trigger a redraw.
            If Button(i).Visible And _
               (force Or Not ((m_LastState.Button(i) <> 0) = (newstate.Button(i) <> 0))) Then

                If Not (newstate.Button(i) = 0) Then
                    Button(i).Image = ButtonDownBitmap
                    Button(i).ForeColor = Color.White
                    ' A forced redraw shows buttons already held but does not report them as new
                    ' presses.
                    IsPressed(i) = (force = False)
                Else
                    Button(i).Image = ButtonUpBitmap
                    Button(i).ForeColor = Color.Black
                End If

            End If
        Next i

        ' Stored only after every comparison, because each indicator above compares against the
        ' previous tick.
        m_LastState = newstate

        For i = LBound(IsPressed) To UBound(IsPressed)
            If IsPressed(i) Then RaiseEvent ButtonPressed(CInt(i))
        Next i
    End Sub

#End Region

End Class
