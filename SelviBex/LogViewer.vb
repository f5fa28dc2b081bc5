''' <summary>
''' Its load handler is empty, so loading this class runs no setup code of its own.
''' </summary>
Public Class LogViewer

    Private Sub LogViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
