' Example host: starts the property sheet.
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New PropertySheet)
    End Sub
End Module
