Public Class CalibratorTests
    ' Clicks Calibration on the host's Settings page and runs the script in the calibrator's dialog.
    Private Shared Sub Calibrate(ByVal sheet As PropertySheet, ByVal script As Action(Of Form))
        Gamepad.DuringModal(Sub() Find(Of Button)(sheet, "ButtonCalibration").PerformClick(), script)
    End Sub

    Private Shared Sub MoveAllAxes(ByVal value As Integer)
        ' Sets all four axes to the same value and waits for the pages to read it, so every axis
        ' gets the same calibration.
        Gamepad.Plug("x=" & value, "y=" & value, "z=" & value, "rz=" & value)
    End Sub

    <Fact>
    Sub TheWizardSavesTheMeasuredRangeAndDeadZone()
        Using sheet As PropertySheet = ShowSheet(2)
            Dim closed As Boolean
            Calibrate(sheet, Sub(dialog)
                                 Dim nextButton As Button = Find(Of Button)(dialog, "ButtonNext")
                                 nextButton.PerformClick()
                                 ' The range step measures the extremes 0 and 65535; a Plug with
                                 ' no readings then re-centres the axes at 32767.
                                 MoveAllAxes(0)
                                 MoveAllAxes(65535)
                                 Gamepad.Plug()
                                 nextButton.PerformClick()
                                 ' These centre-step readings, 31000, 34000 and the re-centred
                                 ' 32767, are what the assertions below expect to become MidVal
                                 ' 32487 and DeadZone 4.
                                 MoveAllAxes(31000)
                                 MoveAllAxes(34000)
                                 Gamepad.Plug()
                                 nextButton.PerformClick()
                                 ' After the last step, the Next button shows the owner's
                                 ' UI_FINISH string, and one more click saves and closes the
                                 ' dialog.
                                 Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_FINISH), nextButton.Text)
                                 nextButton.PerformClick()
                                 closed = Not dialog.Visible
                             End Sub)
            Assert.True(closed)
            Dim data As CPLPageOwner.CalibrationData = sheet.SavedCalibration
            For ii As Integer = 0 To CPLPageOwner.AxisIndex.IDX_MAX
                Assert.True(data.HasVal(ii))
                Assert.Equal({0L, 65535L, 32487L, 4L}, {data.MinVal(ii), data.MaxVal(ii), data.MidVal(ii), data.DeadZone(ii)})
            Next
        End Using
    End Sub

    <Fact>
    Sub AGamepadButtonAdvancesAStepAndBackReturns()
        Using sheet As PropertySheet = ShowSheet(2)
            Calibrate(sheet, Sub(dialog)
                                 Dim instruction As Label = Find(Of Label)(dialog, "LabelInstruction")
                                 ' A press counts a second after the step began.
                                 Gamepad.Pump(1100)
                                 Gamepad.Plug("buttons=1")
                                 Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_RANGE_TEST), instruction.Text)
                                 Gamepad.Plug()
                                 ' Back returns the dialog from the range step to the initial
                                 ' instruction.
                                 Find(Of Button)(dialog, "ButtonBack").PerformClick()
                                 Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_INITIAL), instruction.Text)
                             End Sub)
        End Using
    End Sub

    <Fact>
    Sub ATooNarrowRangeIsRefusedWithAWarning()
        Using sheet As PropertySheet = ShowSheet(2)
            Calibrate(sheet, Sub(dialog)
                                 Dim nextButton As Button = Find(Of Button)(dialog, "ButtonNext")
                                 nextButton.PerformClick()
                                 MoveAllAxes(20000)
                                 Gamepad.Plug()
                                 Dim warning As String = Nothing
                                 ' The refusal opens a message box, a second modal loop nested in
                                 ' the dialog; its text is read there, and DuringModal closes the
                                 ' box.
                                 Gamepad.DuringModal(Sub() nextButton.PerformClick(), Sub(box) warning = box.Text)
                                 Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_WANRING), warning)
                                 Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_CALIBRATOR_INSTRUCTION_RANGE_TEST), Find(Of Label)(dialog, "LabelInstruction").Text)
                             End Sub)
            ' Nothing was saved, so HasVal is still Nothing from the reset that opening the
            ' calibrator does.
            Assert.Null(sheet.SavedCalibration.HasVal)
        End Using
    End Sub
End Class
