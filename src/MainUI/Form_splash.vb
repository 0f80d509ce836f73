''' <summary>
''' Declares the splash form; its Load handler is empty and does nothing.
''' </summary>
Public Class Form_splash

    Private Sub Form_splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
