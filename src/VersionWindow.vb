''' <summary>
''' Dialog that shows caller-supplied editor and firmware versions via setVersionText, paints a
''' fixed three-line notice on Panel1, and closes on OK.
''' </summary>
Public Class VersionWindow

#Region "フォームコンストラクタ"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "イベント"


    '[OK]ボタン
    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles okButton.Click
        Me.Close()
    End Sub

    Public Sub setVersionText(softVersion As String, firmVersion As String)
        softVersionLabel.Text = "Editor version：" + softVersion
        firmVersionLabel.Text = "Firm version：" + firmVersion
    End Sub

    Private Sub Panel1_Paint_1(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

        Dim g As Graphics = e.Graphics
        ' A new font is made on every paint and disposed afterwards; the lines sit 12 pixels
        ' apart, at y = 5, 17 and 29.
        Dim font As New Font("MS UI Gothic", 9.0F)

        g.DrawString("本ソフトウェアは、日本国において制定又は批准されている著作権法および著", font, Brushes.Black, 0, 5)
        g.DrawString("作権に関する条約をはじめ、その他の知的財産権に関する法律ならびに条約によ", font, Brushes.Black, 0, 17)
        g.DrawString("って保護されています。", font, Brushes.Black, 0, 29)
        font.Dispose()
    End Sub

#End Region



End Class
