''' <summary>
''' Declares the Application class; this declaration itself adds no members or behavior.
''' </summary>
Class Application
End Class
