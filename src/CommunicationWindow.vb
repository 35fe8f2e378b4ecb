''' <summary>
''' A form whose FormClosing handler has an empty body, so closing proceeds unchanged.
''' </summary>
Public Class CommunicationWindow
    Private Sub CommunicationWindow_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub
End Class
