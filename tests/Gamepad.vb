' Test helpers: drive the stand-in gamepad through its file, and run the pages' message loop.
Module Gamepad
    Private ReadOnly FilePath As String = IO.Path.GetTempFileName()

    Sub New()
        ' An exception in a page's event handler fails the test instead of opening a dialog.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
    End Sub

    ' Plugs the gamepad in with these key=value readings (what they leave out is centred), and
    ' lets the pages read them.
    Sub Plug(ByVal ParamArray readings() As String)
        IO.File.WriteAllLines(FilePath, {"x=32767", "y=32767", "z=32767", "rz=32767", "pov=-1"}.Concat(readings))
        Environment.SetEnvironmentVariable("DIRECTINPUT_GAMEPAD", FilePath)
        Pump(200)
    End Sub

    Sub Unplug()
        IO.File.Delete(FilePath)
    End Sub

    ' Runs the message loop for a while, so the pages' timers tick.
    Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ' Runs the action inside the modal loop (a dialog or a message box) that opening starts, with
    ' that modal form; closes it if the action leaves it open, and hands on what the action threw.
    Sub DuringModal(ByVal opening As Action, ByVal action As Action(Of Form))
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim modal As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Modal)
                                   Try
                                       action(modal)
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   If modal.Visible Then modal.Close()
                               End Sub
        timer.Start()
        opening()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ' Console output written while the action runs.
    Function Output(ByVal action As Action) As String
        Dim saved As IO.TextWriter = Console.Out
        Dim written As New IO.StringWriter
        Console.SetOut(written)
        Try
            action()
        Finally
            Console.SetOut(saved)
        End Try
        Return written.ToString()
    End Function

    Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ' Plugs the gamepad in centred and shows the host's property sheet on one of its tabs: 0 Test,
    ' 1 Vibration, 2 Settings, 3 About.
    Function ShowSheet(ByVal tab As Integer) As PropertySheet
        Plug()
        Dim sheet As New PropertySheet
        sheet.Show()
        CType(sheet.Controls(0), TabControl).SelectedIndex = tab
        Pump(200)
        Return sheet
    End Function
End Module
