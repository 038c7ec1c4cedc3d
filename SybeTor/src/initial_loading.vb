Namespace SybeTor
''' <summary>
''' The splash form that Form1_Load shows while the client starts and closes when the start is done.
''' </summary>
Public Class initial_loading

End Class
End Namespace
