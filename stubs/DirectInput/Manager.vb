' Stand-in for Managed DirectX's DirectInput: one simulated gamepad, attached while the file named
' by the environment variable DIRECTINPUT_GAMEPAD exists.

Public Enum DeviceClass
    GameControl
End Enum

Public Enum EnumDevicesFlags
    AllDevices
End Enum

Public Class DeviceInstance
    Public InstanceGuid As Guid
    Public ProductName As String
    Public InstanceName As String
End Class

Public NotInheritable Class Manager
    Friend Shared ReadOnly GamepadGuid As New Guid("5c1e0d2a-7b41-4e8f-9a63-0d2f4b8c1a71")

    ' The file that holds the gamepad's readings; Nothing while the gamepad is unplugged.
    Friend Shared Function GamepadFile() As String
        Dim path As String = Environment.GetEnvironmentVariable("DIRECTINPUT_GAMEPAD")
        If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return Nothing
        Return path
    End Function

    Public Shared Function GetDevices(ByVal deviceType As DeviceClass, ByVal flags As EnumDevicesFlags) As List(Of DeviceInstance)
        Dim devices As New List(Of DeviceInstance)
        If GamepadFile() IsNot Nothing Then
            devices.Add(New DeviceInstance With {.InstanceGuid = GamepadGuid, .ProductName = "Stand-in Gamepad", .InstanceName = "Stand-in Gamepad (Port 1)"})
        End If
        Return devices
    End Function
End Class
