''' <summary>
''' Single-button message box centred on its parent; setParameter fills its caption and message, and
''' every close reports OK.
''' </summary>
Public Class OkDialog

    Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterParent

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub setParameter(ByVal title As String, message As String)
        Me.Text = title
        MessageLabel.Text = message
    End Sub

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        Me.Close()
    End Sub

    Private Sub OkDialog_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Set here rather than in the button handler, so closing through the window frame also
        ' returns OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
End Class
