<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class JoystickTesterTests
    <Fact>
    Sub ShowsTheLiveAxesHatAndButtons()
        Gamepad.Plug()
        Using form As New Form
            Dim page As New JoystickTester
            form.Controls.Add(page)
            form.Show()
            ' x=65535 is the right end of the default 0..65535 range, pov 9000 is 90 degrees, and
            ' buttons=3 presses the third button, whose label is named LabelButton 2, so the
            ' labels count from 0.
            Gamepad.Plug("x=65535", "pov=9000", "buttons=3")

            Dim xy As PictureBox = Find(Of PictureBox)(page, "PictureXY")
            Dim cross As Control = xy.Controls(0)
            ' The cross is centred on the right edge and halfway down, since Y is left centred at
            ' 32767.
            Assert.Equal(xy.ClientSize.Width, cross.Left + cross.Width \ 2)
            Assert.Equal(xy.ClientSize.Height \ 2, cross.Top + cross.Height \ 2)
            ' The hat's arrow points right, at 90 degrees.
            Dim pov As Bitmap = CType(Find(Of PictureBox)(page, "PicturePOV").Image, Bitmap)
            Assert.Equal(Color.Red.ToArgb(), pov.GetPixel(pov.Width * 3 \ 4, pov.Height \ 2).ToArgb())
            Assert.Equal(Color.White, Find(Of Label)(page, "LabelButton 2").ForeColor)
            Assert.Equal(Color.Black, Find(Of Label)(page, "LabelButton 1").ForeColor)
        End Using
    End Sub

    <Fact>
    Sub EachCrossFollowsItsOwnAxesAndRanges()
        ' Y reads 0 to 255 while X keeps 0 to 65535; Z moves the second cross across.
        Gamepad.Plug("yrange=0..255", "y=255", "z=65535")
        Using form As New Form
            Dim page As New JoystickTester
            form.Controls.Add(page)
            form.Show()

            Dim xy As PictureBox = Find(Of PictureBox)(page, "PictureXY")
            ' y=255 is the top of Y's own 0..255 range, so the XY cross centres on the bottom
            ' edge; Y grows downward on screen.
            Assert.Equal(xy.ClientSize.Height, xy.Controls(0).Top + xy.Controls(0).Height \ 2)
            Dim zr As PictureBox = Find(Of PictureBox)(page, "PictureZR")
            Dim cross As Control = zr.Controls(0)
            ' Z at 65535 puts the second cross on the right edge, and Rz, left centred, keeps it
            ' halfway down.
            Assert.Equal(New Point(zr.ClientSize.Width, zr.ClientSize.Height \ 2), New Point(cross.Left + cross.Width \ 2, cross.Top + cross.Height \ 2))
        End Using
    End Sub

    ' Unplugged, the device cannot be opened again; with an unreadable reading it opens, but every
    ' read fails.
    <Theory>
    <InlineData(Nothing)>
    <InlineData("x=unreadable")>
    Sub ALostGamepadIsReportedAndTheSheetClosed(ByVal reading As String)
        Using sheet As PropertySheet = ShowSheet(0)
            Dim warning As String = Nothing
            Gamepad.DuringModal(Sub()
                                    If reading Is Nothing Then Gamepad.Unplug() Else Gamepad.Plug(reading)
                                    Gamepad.Pump(500)
                                End Sub,
                                Sub(box) warning = box.Text)
            Assert.Equal(sheet.UIString(CPLPageOwner.UIStringID.UI_WANRING), warning)
            ' After the warning, the page has closed the whole sheet through its owner.
            Assert.False(sheet.Visible)
        End Using
    End Sub
End Class
