''' <summary>
''' Runs a new Form2 as the main window and holds screen-capture prompt texts.
''' </summary>
Module Module1
    Public txtcaptareatxt As String = "Hold the left mouse button and drag over the area to capture"
    Public txtcaptareaabort As String = "Press the right mouse button to abort"

    Sub Main()
        Application.Run(New Form2)
    End Sub
End Module
