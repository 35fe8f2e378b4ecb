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

        ' Start time returns OBJ_START and end time OBJ_END; the current reference, or no checked
        ' button, falls through to NOW_TIME.
        If optionRadioButton_0.Checked = True Then
            Return Def.CHANGE_TIME_PATTERN_OPTION.OBJ_START
        End If

        If optionRadioButton_1.Checked = True Then
            Return Def.CHANGE_TIME_PATTERN_OPTION.OBJ_END
        End If

        Return Def.CHANGE_TIME_PATTERN_OPTION.NOW_TIME
    End Function
End Class
