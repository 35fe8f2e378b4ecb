''' <summary>
''' Modal prompt whose caption and message come from setParameter before it is shown; the OK button
''' closes it reporting OK.
''' </summary>
Public Class OkCancelDialog

    Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    Public Sub setParameter(ByVal title As String, message As String)
        Me.Text = title
        MessageLabel.Text = message
    End Sub
    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles okButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
