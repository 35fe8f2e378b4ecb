Public Class SimulationControlPanel
    Public playButtonState As Integer
    Public fastPlayButtonState As Integer
    Private playMagnification As Double
    Private ft As Font
    Public updateTimeCodeDeg As Object = New updateTimeCodeDelegate(AddressOf Me.updateTimeCode)
    Public Delegate Sub updateTimeCodeDelegate(ByVal time As Integer)

    Public Sub New()
        InitializeComponent()
        ' fastPlayButtonState keeps its default of 0, PLAY, so both buttons start in the stopped state.
        playButtonState = Def.PLAYBUTTON_STATE.PLAY
        playMagnification = 1
        ' This font draws the A/B captions in the paint handlers below.
        Me.ft = New Font("MS UI Gothic", 9)
    End Sub

#Region "Event"

    'Play/Stop button クリックイベント
    Event playButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'FastPlay/Stop button クリックイベント
    Event fastPlayButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'Aボタンクリックイベント
    Event aButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'Bボタンクリックイベント
    Event bButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    'ToStartボタンクリックイベント
    Event toStartButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

#End Region

#Region "Click Button"

    ''' <summary>
    ''' The event is raised before the image toggle, so handlers calling getPlayButtonState still
    ''' see the old state: PLAY means playback is about to start, STOP_ means it is about to stop. Fast
    ''' play is then enabled only when the toggle has left this button stopped.
    ''' </summary>
    Private Sub playButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles playButton.Click

        'playButtonが押されたことを知らせる。イベントへ伝達
        RaiseEvent playButtonClick(sender, e)

        'ボタンイメージの切り替え
        changePlayButtonImage()

        'fastPlayButtonの有効無効の切り替え
        changeFastPlayButtonEnabled((Me.playButtonState = Def.PLAYBUTTON_STATE.PLAY))

    End Sub

    ''' <summary>
    ''' Same order as playButton_Click: handlers see the fast play state before the toggle. The play
    ''' button is usable only while fast play is stopped, so the two modes never run together.
    ''' </summary>
    Private Sub fastPlayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fastPlayButton.Click

        'fastPlayButtonが押されたことを知らせる。イベントへ伝達
        RaiseEvent fastPlayButtonClick(sender, e)

        'ボタンイメージの切り替え
        changeFastPlayButtonImage()

        'playButtonの有効無効の切り替え
        changePlayButtonEnabled((fastPlayButtonState = Def.PLAYBUTTON_STATE.PLAY))


    End Sub

#End Region

#Region "Status Change"

    Public Sub changePlayButtonEnabled(ByVal flag As Boolean)

        Me.playButton.Enabled = flag

    End Sub

    ''' <summary>
    ''' fastPlayButtonの有効無効フラグをセットする
    ''' </summary>
    ''' <param name="flag">
    ''' ・true  ... 押下可能
    ''' ・false ... 押下不可
    ''' </param>
    Public Sub changeFastPlayButtonEnabled(ByVal flag As Boolean)

        Me.fastPlayButton.Enabled = flag

    End Sub

#End Region

#Region "Change Image"


    ''' <summary>
    ''' playButtonのイメージを変更する
    ''' </summary>
    Public Sub changePlayButtonImage()

        ' PLAY means stopped, with the play image showing. Image.FromFile throws if the file is
        ' missing beside the executable, and the state assignment after it is then skipped, so the
        ' state changes only when the image loads.
        Dim oldImage As Image = Me.playButton.Image
        If (Me.playButtonState = Def.PLAYBUTTON_STATE.PLAY) Then

            '現在停止状態のため再生状態へ移行
            Me.playButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "stop.jpg"))
            Me.playButtonState = Def.PLAYBUTTON_STATE.STOP_

        Else

            '再生中のため停止状態へ移行
            Me.playButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "play.jpg"))
            Me.playButtonState = Def.PLAYBUTTON_STATE.PLAY

        End If
        ' The image it replaces is released, with the file it was read from.
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub


    ''' <summary>
    ''' Sets the image from an explicit state instead of toggling. Any value but PLAY is treated as
    ''' playing and stored as STOP_.
    ''' </summary>
    Public Sub changePlayButtonImage(ByVal state As Integer)

        Dim oldImage As Image = Me.playButton.Image
        If (state = Def.PLAYBUTTON_STATE.PLAY) Then

            Me.playButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "play.jpg"))
            Me.playButtonState = Def.PLAYBUTTON_STATE.PLAY

        Else

            Me.playButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "stop.jpg"))
            Me.playButtonState = Def.PLAYBUTTON_STATE.STOP_

        End If
        If oldImage IsNot Nothing Then oldImage.Dispose()


    End Sub


    ''' <summary>
    ''' fastPlayButtonのイメージを変更する
    ''' </summary>
    Public Sub changeFastPlayButtonImage()

        Dim oldImage As Image = Me.fastPlayButton.Image
        If (Me.fastPlayButtonState = Def.PLAYBUTTON_STATE.PLAY) Then

            '現在停止状態のため再生状態へ移行
            Me.fastPlayButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "stop.jpg"))
            Me.fastPlayButtonState = Def.PLAYBUTTON_STATE.STOP_

        Else

            '再生中のため停止状態へ移行
            Me.fastPlayButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "fastplay.jpg"))
            Me.fastPlayButtonState = Def.PLAYBUTTON_STATE.PLAY

        End If
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

    ''' <summary>
    ''' Any state but PLAY is stored as STOP_, showing the stop image.
    ''' </summary>
    Public Sub changeFastPlayButtonImage(ByVal state As Integer)

        Dim oldImage As Image = Me.fastPlayButton.Image
        If (state = Def.PLAYBUTTON_STATE.PLAY) Then

            Me.fastPlayButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "fastplay.jpg"))
            Me.fastPlayButtonState = Def.PLAYBUTTON_STATE.PLAY

        Else

            Me.fastPlayButton.Image = Image.FromFile(IO.Path.Combine(Common.getAppExePath, "stop.jpg"))
            Me.fastPlayButtonState = Def.PLAYBUTTON_STATE.STOP_

        End If
        If oldImage IsNot Nothing Then oldImage.Dispose()

    End Sub

#End Region

#Region "文字列出力"

    ''' <summary>
    ''' timeCodeTextBoxの文字列を更新する。
    ''' </summary>
    Public Sub updateTimeCode(ByVal time As Integer)

        'timeCodeTextBoxへフレーム数を設定する
        Me.timeCodeTextBox.Text = Common.timeCodeIntegerToString(time, "H:m:s:f")

    End Sub

#End Region

#Region "Get Value"

    ''' <summary>
    ''' playButtonの状態を取得する
    ''' </summary>
    ''' <returns>playButtonの状態</returns>
    Public Function getPlayButtonState() As Integer

        ' PLAY means stopped, STOP_ means playing.
        Return playButtonState

    End Function


    ''' <summary>
    ''' fastPlayButtonの状態を取得する
    ''' </summary>
    ''' <returns>FastPlayButtonの状態</returns>
    Public Function getFastPlayButtonState() As Integer

        Return fastPlayButtonState

    End Function


    ''' <summary>
    ''' mod A/B のAボタンの状態を取得する
    ''' </summary>
    ''' <returns>Mode A/Bの状態</returns>
    Public Function getAbuttonStatus() As Boolean

        Return Me.aButton.Checked

    End Function

    ''' <summary>
    ''' mod A/B のBボタンの状態を取得する
    ''' </summary>
    ''' <returns>Mode A/Bの状態</returns>
    Public Function getBbuttonStatus() As Boolean

        Return Me.bButton.Checked

    End Function

#End Region

#Region "mode A/B button"

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, including changes made from code, so
    ''' aButtonClick is not limited to user clicks.
    ''' </summary>
    Private Sub aButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aButton.CheckedChanged

        RaiseEvent aButtonClick(sender, e)

    End Sub

    Private Sub bButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bButton.CheckedChanged

        RaiseEvent bButtonClick(sender, e)

    End Sub

#End Region

#Region "toStart button"

    ''' <summary>
    ''' toStart Buttonclick
    ''' </summary>
    Private Sub toStartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toStartButton.Click

        'イベントを発生させる
        RaiseEvent toStartButtonClick(sender, e)

    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' Aボタンの描画を行う。
    ''' </summary>
    Private Sub aButton_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles aButton.Paint

        Dim gr = e.Graphics

        '選択状態かどうか
        If (Me.getAbuttonStatus = True) Then

            Using br As New SolidBrush(Color.FromArgb(230, 230, 230))
                gr.FillRectangle(br, gr.VisibleClipBounds)
            End Using

            ' &HF is 15 pixels, the top half of a 30-pixel button, shaded darker toward the top.
            Dim rect = New Rectangle(0, 0, Me.aButton.Width, &HF)
            Dim gb = New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(180, 180, 180), Color.FromArgb(230, 230, 230), Drawing2D.LinearGradientMode.Vertical)

            gr.FillRectangle(gb, rect)
            gb.Dispose()

            ' Subtracting 1 keeps the right and bottom edges of the 1-pixel outline inside the
            ' control.
            gr.DrawRectangle(Pens.Black, 0, 0, Me.aButton.Width - 1, Me.aButton.Height - 1)
            ' For a 30-pixel button this draws at 15 - 6 = 9, against 8 when unchecked, so the
            ' caption shifts 1 pixel down-right to look pressed.
            gr.DrawString("A", Me.ft, Brushes.Black, (Me.aButton.Width >> 1) - 6, (Me.aButton.Height >> 1) - 6)
        Else

            Dim gb = New SolidBrush(Color.FromArgb(&HFF, &HFF, &HFF))

            gr.FillRectangle(gb, 0, 0, Me.aButton.Width, Me.aButton.Height)
            gb.Dispose()
            gr.DrawRectangle(Pens.Black, 0, 0, Me.aButton.Width - 1, Me.aButton.Height - 1)
            gr.DrawString("A", Me.ft, Brushes.Black, (Me.aButton.Width >> 1) - 7, (Me.aButton.Height >> 1) - 7)
        End If

    End Sub

    ''' <summary>
    ''' Bボタンの描画を行う。
    ''' </summary>
    Private Sub bButton_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles bButton.Paint

        Dim gr = e.Graphics

        '選択状態かどうか
        If (Me.getBbuttonStatus = True) Then

            Using br As New SolidBrush(Color.FromArgb(230, 230, 230))
                gr.FillRectangle(br, gr.VisibleClipBounds)
            End Using

            Dim rect = New Rectangle(0, 0, Me.aButton.Width, &HF)
            Dim gb = New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(180, 180, 180), Color.FromArgb(230, 230, 230), Drawing2D.LinearGradientMode.Vertical)

            gr.FillRectangle(gb, rect)
            gb.Dispose()

            gr.DrawRectangle(Pens.Black, 0, 0, Me.bButton.Width - 1, Me.bButton.Height - 1)
            gr.DrawString("B", Me.ft, Brushes.Black, (Me.bButton.Width >> 1) - 6, (Me.bButton.Height >> 1) - 6)

        Else

            Dim gb = New SolidBrush(Color.FromArgb(&HFF, &HFF, &HFF))

            gr.FillRectangle(gb, 0, 0, Me.bButton.Width, Me.bButton.Height)
            gb.Dispose()
            gr.DrawRectangle(Pens.Black, 0, 0, Me.bButton.Width - 1, Me.bButton.Height - 1)
            gr.DrawString("B", Me.ft, Brushes.Black, (Me.bButton.Width >> 1) - 7, (Me.bButton.Height >> 1) - 7)

        End If

    End Sub

#End Region

End Class
