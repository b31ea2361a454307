' Stand-in for Managed DirectX's DirectInput: the simulated gamepad's device, its objects, and the
' readings it takes from the gamepad file.

<Flags()> Public Enum CooperativeLevelFlags
    Exclusive = 1
    Background = 2
End Enum

<Flags()> Public Enum DeviceObjectTypeFlags
    Axis = 1
    AbsoluteAxis = 2
    Button = 4
    PointOfView = 8
End Enum

Public Enum ParameterHow
    ById
End Enum

Public Enum ForceFeedbackCommand
    StopAll
End Enum

Public NotInheritable Class ObjectTypeGuid
    ''' <summary>
    ''' These are new GUIDs on each run, unlike DirectInput's object type GUIDs, which are fixed
    ''' constants.
    ''' </summary>
    Public Shared ReadOnly XAxis As Guid = Guid.NewGuid()
    Public Shared ReadOnly YAxis As Guid = Guid.NewGuid()
    Public Shared ReadOnly ZAxis As Guid = Guid.NewGuid()
    Public Shared ReadOnly RzAxis As Guid = Guid.NewGuid()
End Class

Public Class DeviceObjectInstance
    ' 1: the object is a force-feedback actuator.
    Public Flags As Integer
    Public ObjectType As Guid
    Public ObjectId As Integer
    Public Name As String
    Friend Kind As DeviceObjectTypeFlags
End Class

Public Structure InputRange
    Public Min As Integer
    Public Max As Integer
    Public Sub New(ByVal min As Integer, ByVal max As Integer)
        Me.Min = min
        Me.Max = max
    End Sub
End Structure

Public Class DeviceProperties
    Public AxisModeAbsolute As Boolean
    Public AutoCenter As Boolean
    Friend ReadOnly Ranges As New Dictionary(Of Integer, InputRange)
    Friend ReadOnly PhysicalRanges As New Dictionary(Of Integer, InputRange)

    Public Function GetPhysicalRange(ByVal how As ParameterHow, ByVal id As Integer) As InputRange
        Return PhysicalRanges(id)
    End Function

    Public Sub SetRange(ByVal how As ParameterHow, ByVal id As Integer, ByVal range As InputRange)
        Ranges(id) = range
    End Sub
End Class

Public Class JoystickState
    Public X As Integer, Y As Integer, Z As Integer, Rz As Integer
    Friend POV() As Integer = {-1, -1, -1, -1}
    Friend Buttons(31) As Byte

    Public Function GetPointOfView() As Integer()
        Return POV
    End Function

    Public Function GetButtons() As Byte()
        Return Buttons
    End Function
End Class

Public Class Device
    Implements IDisposable

    Public ReadOnly Properties As New DeviceProperties
    Private ReadOnly m_Objects As New List(Of DeviceObjectInstance)

    Public Sub New(ByVal instance As Guid)
        If instance <> Manager.GamepadGuid OrElse Manager.GamepadFile() Is Nothing Then
            Throw New ArgumentException("The device is not attached.")
        End If
        ' Object ids 1 to 4 are the axes X, Y, Z and Rz, read by CurrentJoystickState.
        Dim axis As DeviceObjectTypeFlags = DeviceObjectTypeFlags.Axis Or DeviceObjectTypeFlags.AbsoluteAxis
        AddObject(axis, ObjectTypeGuid.XAxis, "X", 1)
        AddObject(axis, ObjectTypeGuid.YAxis, "Y", 0)
        AddObject(axis, ObjectTypeGuid.ZAxis, "Z", 0)
        AddObject(axis, ObjectTypeGuid.RzAxis, "Rz", 0)
        ' Each axis's physical range, fixed while the device is open: 0 to 65535, unless the
        ' gamepad file gives the axis another, e.g. yrange=0..255.
        Dim values As Dictionary(Of String, String) = GamepadValues(Manager.GamepadFile())
        For id As Integer = 1 To 4
            Dim range As String = Nothing
            If Not values.TryGetValue({"x", "y", "z", "rz"}(id - 1) & "range", range) Then range = "0..65535"
            Dim bounds() As String = range.Split(New String() {".."}, StringSplitOptions.None)
            Properties.PhysicalRanges(id) = New InputRange(CInt(bounds(0)), CInt(bounds(1)))
        Next
        AddObject(DeviceObjectTypeFlags.PointOfView, Guid.Empty, "Hat Switch", 0)
        For ii As Integer = 1 To 12
            AddObject(DeviceObjectTypeFlags.Button, Guid.Empty, "Button " & ii, 0)
        Next
    End Sub

    Private Sub AddObject(ByVal kind As DeviceObjectTypeFlags, ByVal type As Guid, ByVal name As String, ByVal flags As Integer)
        m_Objects.Add(New DeviceObjectInstance With {.Kind = kind, .ObjectType = type, .Name = name, .Flags = flags, .ObjectId = m_Objects.Count + 1})
    End Sub

    ''' <summary>
    ''' Does nothing in this stub, whatever the window and flags; DirectInput sets the device's
    ''' cooperative level here.
    ''' </summary>
    Public Sub SetCooperativeLevel(ByVal window As System.Windows.Forms.Control, ByVal flags As CooperativeLevelFlags)
    End Sub

    ''' <summary>
    ''' Only checks that the gamepad file exists; Unacquire and Dispose do nothing here, unlike
    ''' DirectInput, which releases the device.
    ''' </summary>
    Public Sub Acquire()
        If Manager.GamepadFile() Is Nothing Then Throw New InvalidOperationException("The device is not attached.")
    End Sub

    Public Sub Unacquire()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Public Function GetObjects(ByVal flags As DeviceObjectTypeFlags) As List(Of DeviceObjectInstance)
        Return m_Objects.FindAll(Function(o) (o.Kind And flags) <> 0)
    End Function

    ''' <summary>
    ''' Ignores the effect type and always lists one constant-force effect, whereas DirectInput
    ''' lists the device's effects of that type.
    ''' </summary>
    Public Function GetEffects(ByVal type As EffectType) As List(Of EffectInformation)
        Return New List(Of EffectInformation) From {New EffectInformation With {.EffectGuid = EffectInformation.ConstantForceGuid}}
    End Function

    ''' <summary>
    ''' Ignores the command and only writes a line, where DirectInput sends the command to the
    ''' device.
    ''' </summary>
    Public Sub SendForceFeedbackCommand(ByVal command As ForceFeedbackCommand)
        Console.WriteLine("force feedback: stop")
    End Sub

    ' The gamepad file's key=value lines, by key in lower case.
    Private Shared Function GamepadValues(ByVal path As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        For Each line As String In IO.File.ReadAllLines(path)
            Dim pair() As String = line.Split("="c)
            If pair.Length = 2 Then values(pair(0).Trim().ToLowerInvariant()) = pair(1).Trim()
        Next
        Return values
    End Function

    ' The readings in the gamepad file: x, y, z and rz, pov (hundredths of a degree, -1 when
    ' centred) and buttons (the numbers, from 1, of the buttons held down).
    Public ReadOnly Property CurrentJoystickState() As JoystickState
        Get
            Dim path As String = Manager.GamepadFile()
            If path Is Nothing Then Throw New InvalidOperationException("The device is not attached.")
            Dim state As New JoystickState
            For Each pair As KeyValuePair(Of String, String) In GamepadValues(path)
                Dim value As String = pair.Value
                Select Case pair.Key
                    Case "x" : state.X = Reading(1, value)
                    Case "y" : state.Y = Reading(2, value)
                    Case "z" : state.Z = Reading(3, value)
                    Case "rz" : state.Rz = Reading(4, value)
                    Case "pov" : state.POV(0) = CInt(value)
                    Case "buttons"
                        For Each number As String In value.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                            state.Buttons(CInt(number) - 1) = 128
                        Next
                End Select
            Next
            Return state
        End Get
    End Property

    ' An axis reading, scaled from the physical range into the range that SetRange gave the axis.
    Private Function Reading(ByVal id As Integer, ByVal value As String) As Integer
        Dim phy As InputRange = Properties.GetPhysicalRange(ParameterHow.ById, id)
        Dim range As InputRange
        If Not Properties.Ranges.TryGetValue(id, range) Then Return CInt(value)
        Return range.Min + CInt((CLng(value) - phy.Min) * (range.Max - range.Min) \ (phy.Max - phy.Min))
    End Function
End Class
