''' <summary>
''' Checks the host from the pages' side. The Settings page's Reset and Calibration buttons are
''' tested against the saved calibration, and the About page's fields against the first game
''' controller. The pages' captions are checked both from the owner's strings and, with no owner, in
''' English. Every test but the last shows the sheet through ShowSheet with the gamepad centred.
''' </summary>
Public Class PropertySheetTests
    <Fact>
    Sub SettingsResetClearsTheSavedCalibration()
        Using sheet As PropertySheet = ShowSheet(2)
            ' Seeds a saved calibration, so a HasVal of Nothing after the click can only come from
            ' the reset.
            sheet.SaveCalibrationData(New CPLPageOwner.CalibrationData(CPLPageOwner.AxisIndex.IDX_MAX))
            Assert.Equal("calibration data reset", Output(Sub() Find(Of Button)(sheet, "ButtonReset").PerformClick()).TrimEnd())
            Assert.Null(sheet.SavedCalibration.HasVal)
        End Using
    End Sub

    <Fact>
    Sub SettingsCalibrationResetsThenOpensTheCalibrator()
        Using sheet As PropertySheet = ShowSheet(2)
            sheet.SaveCalibrationData(New CPLPageOwner.CalibrationData(CPLPageOwner.AxisIndex.IDX_MAX))
            Dim resetFirst As Boolean, calibrator As Calibrator = Nothing
            Gamepad.DuringModal(Sub() Find(Of Button)(sheet, "ButtonCalibration").PerformClick(),
                                Sub(dialog)
                                    ' Checked inside the dialog, which shows that the reset
                                    ' happens before the calibrator opens, not after it closes.
                                    resetFirst = sheet.SavedCalibration.HasVal Is Nothing
                                    calibrator = dialog.Controls.OfType(Of Calibrator)().Single()
                                    Find(Of Button)(dialog, "ButtonCancel").PerformClick()
                                End Sub)
            Assert.True(resetFirst)
            ' The calibrator is given the same owner as the pages.
            Assert.Same(sheet, calibrator.Owner)
        End Using
    End Sub

    <Fact>
    Sub AboutShowsTheHostsGamepad()
        Using sheet As PropertySheet = ShowSheet(3)
            Dim device As DeviceInstance = Manager.GetDevices(DeviceClass.GameControl, EnumDevicesFlags.AllDevices)(0)
            Assert.Equal(device.InstanceGuid.ToString(), Find(Of TextBox)(sheet, "TextGUID").Text)
            ' This is the version of the pages' assembly, passed on through the host's
            ' StringVersion.
            Assert.Equal("1.0.0.0", Find(Of TextBox)(sheet, "TextVersion").Text)
            Assert.Equal(device.InstanceName, Find(Of TextBox)(sheet, "TextPort").Text)
            Assert.Equal(device.ProductName, Find(Of TextBox)(sheet, "TextProduct").Text)
        End Using
    End Sub

    <Fact>
    Sub PagesShowTheOwnersStringsAndEnglishWithoutOne()
        ' The sheet is never shown, so the owner's captions must already be in place once the
        ' constructor has set each page's Owner.
        Using sheet As New PropertySheet
            Dim captions As Func(Of Control, String()) = Function(parent) {
                Find(Of GroupBox)(parent, "FrameButton").Text, Find(Of GroupBox)(parent, "FrameVibration").Text,
                Find(Of Label)(parent, "LabelInstruction").Text}
            Assert.Equal({sheet.UIString(CPLPageOwner.UIStringID.UI_JOYTEST_FRAME_BUTTONS),
                          sheet.UIString(CPLPageOwner.UIStringID.UI_EFFECT_FRAME_VIBRATION),
                          sheet.UIString(CPLPageOwner.UIStringID.UI_SETTING_INSTRUCTION)}, captions(sheet))

            Using bare As New Form
                ' Pages added to a plain form get no Owner and fall back to their English
                ' captions.
                bare.Controls.AddRange({New JoystickTester, New EffectTester, New PageSetting})
                Assert.Equal({"Buttons", "Vibration", "If your game controller is not functioning properly on the Test page, it may need to be calibrated. Click Calibrate and follow the instructions to calibrate the controller."}, captions(bare))
            End Using
        End Using
    End Sub
End Class
