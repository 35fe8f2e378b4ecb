''' <summary>
''' Edits three settings as combo-box indexes: setParameters preselects them from stored values, and
''' the send button converts the selections and passes them to the MainForm given at construction.
''' </summary>
Public Class ParameterSetDialog
    Dim main As MainForm
    Sub New(ByVal _main As MainForm)

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()
        main = _main
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub ParameterSetDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Sub setParameters(ByVal level As Object, ByVal gamma As Object, freq As Object)
        ' CInt fails on non-numeric input; out-of-range indexes throw.
        LevelComboBox.SelectedIndex = CInt(level)
        GammaComboBox.SelectedIndex = CInt(gamma)
        FrequencyComboBox.SelectedIndex = CInt(freq)
    End Sub
    Private Sub sendButton_Click(sender As System.Object, e As System.EventArgs) Handles sendButton.Click
        Dim level As Integer = 0
        Dim gamma As Integer = 0
        Dim frequency As Integer = 0
        level = LevelComboBox.SelectedIndex
        ' Gamma is offset by 10: index 2 is sent as 12, and no selection (-1) as 9.
        gamma = 10 + GammaComboBox.SelectedIndex
        ' Frequency is one-based: index 0 is sent as 1.
        frequency = 1 + FrequencyComboBox.SelectedIndex

        main.sendSettingParameter(level, gamma, frequency)

    End Sub

End Class
