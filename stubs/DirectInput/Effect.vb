' Stand-in for Managed DirectX's DirectInput: the simulated gamepad's force feedback, written as
' lines on standard output.

Public Enum EffectType
    ConstantForce
End Enum

Public Enum EffectStartFlags
    NoDownload
End Enum

Public Class EffectInformation
    Friend Shared ReadOnly ConstantForceGuid As Guid = Guid.NewGuid()
    Public EffectGuid As Guid
End Class

Public Class Condition
End Class

Public Structure ConstantForce
    Public Magnitude As Integer
End Structure

Public Structure Effect
    Public Constant As ConstantForce
    ' In microseconds; -1 plays until stopped.
    Public Duration As Integer
    Friend Axes() As Integer
    Friend Direction() As Integer

    ' The object ids of the axes the force acts on, and its direction on each.
    Public Sub SetAxes(ByVal axes() As Integer)
        Me.Axes = axes
    End Sub

    Public Sub SetDirection(ByVal direction() As Integer)
        Me.Direction = direction
    End Sub
End Structure

Public Class EffectObject
    Implements IDisposable

    Private ReadOnly m_Param As Effect

    Public Sub New(ByVal effectGuid As Guid, ByVal param As Effect, ByVal dev As Device)
        If effectGuid <> EffectInformation.ConstantForceGuid Then Throw New ArgumentException("The device has no such effect.")
        m_Param = param
    End Sub

    Public Sub Start(ByVal iterations As Integer, ByVal flags As EffectStartFlags)
        Console.WriteLine("force feedback: start magnitude={0} duration={1} axes={2} direction={3}", m_Param.Constant.Magnitude, m_Param.Duration, _
            String.Join(",", If(m_Param.Axes, {})), String.Join(",", If(m_Param.Direction, {})))
    End Sub

    Public Sub Unload()
        Console.WriteLine("force feedback: stop")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
