''' <summary>
''' Turns on visual styles, then runs the example form's message loop until that form closes.
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New ExampleForm())
    End Sub
End Module
