Public Class TimePatternOptionWindow
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '選択されているラジオボタンを返す
    Public Function getOptionMode() As Integer

        ' Start time returns 1 and end time returns 2; the current reference, or no checked
        ' button, falls through to 0.
        If optionRadioButton_0.Checked = True Then
            Return 1
        End If

        If optionRadioButton_1.Checked = True Then
            Return 2
        End If

        Return 0
    End Function
End Class
