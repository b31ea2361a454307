Public Class EffectTesterTests
    <Fact>
    Sub StartPlaysTheChosenEffectAndStopStopsIt()
        Using sheet As PropertySheet = ShowSheet(1)
            Find(Of DomainUpDown)(sheet, "DomainUpDownDirection").SelectedIndex = 0
            Find(Of TrackBar)(sheet, "SliderMagnitude").Value = 7000
            Dim duration As TrackBar = Find(Of TrackBar)(sheet, "SliderDuration")
            ' The test expects a slider value of 2500 to show as 2.5 s and to reach the effect as
            ' 2500000 microseconds.
            duration.Value = 2500
            Dim start As Action = Sub() Find(Of Button)(sheet, "CommandStart").PerformClick()

            Assert.EndsWith("force feedback: start magnitude=7000 duration=2500000 axes=1 direction=-1", Output(start).TrimEnd())
            Assert.Equal("Strength: 70%", Find(Of Label)(sheet, "LabelMagnitude").Text)
            Assert.Equal("Length: 2.5 s", Find(Of Label)(sheet, "LabelDuration").Text)
            Dim progress As ProgressBar = Find(Of ProgressBar)(sheet, "ProgressBar")
            Gamepad.Pump(500)
            ' After 500 ms of a 2.5 s effect, the bar must be partway, neither empty nor full.
            Assert.InRange(progress.Value, 1, progress.Maximum - 1)

            Assert.Contains("force feedback: stop", Output(Sub() Find(Of Button)(sheet, "CommandStop").PerformClick()))
            Assert.Equal(0, progress.Value)

            ' The last position of the duration slider plays until stopped.
            duration.Value = duration.Maximum
            Assert.Contains("duration=-1 ", Output(start))
        End Using
    End Sub
End Class
