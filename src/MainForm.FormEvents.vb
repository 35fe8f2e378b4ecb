' Sets up and tears down the main editing window and handles its keyboard and resize events. Load
' builds every graph-view, timeline, palette and simulation field, then fills the shared
' byteBuffer from two binary files in the application data folder through readFile and parses
' palette colours and file history out of it. Closing asks for confirmation, then packs the
' palette history and user colours back into byteBuffer in the same layout and writes them with
' saveFile. openBinaryFile and closeBinaryFile are a pair that keep a writer open in the stream
' and binaryWriter fields between calls.
Imports System.IO


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "FormEvent"


    ''' <summary>
    ''' ファイルを開きアプリケーションを初期化する。
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        'ウィンドウサイズの倍率と元サイズ
        windowWidthMag = Size.Width / 1177
        ' Scale factors against a 1177x758 base size: a form 2354 pixels wide gives windowWidthMag
        ' 2.0, so the 480-pixel graph panel below becomes 960 wide.
        windowHeightMag = Size.Height / 758

        '初期化終了フラグを解除
        loadComp = False

        'バージョンウィンドウを取得
        versionWindow = New VersionWindow

        '色パレットウィンドウを取得
        paletteWindow = New ColorPaletteWindow(Me)
        ' Image.FromFile throws if palette.png is absent from the executable folder, which ends
        ' the load here.
        paletteWindow.setImage(Image.FromFile(IO.Path.Combine(Common.getAppExePath(), "palette.png")))

        'FormのオブジェクトをmainFormに格納
        frmMy = Me

        'メニュー項目をクリア
        Me.ToolStripMenuItem_Setting_GraphShape_Ellipse.Checked = False
        Me.ToolStripMenuItem_Setting_GraphShape_TrueCircle.Checked = True

        'サイズ変更
        graphAreaPanel.Size = New Size(480 * windowWidthMag, 480 * windowHeightMag)
        ' Centres the graph panel in its base panel: a base 600 wide and a panel 480 wide give x =
        ' 300 - 240 = 60.
        graphAreaPanel.Location = New Point(graphAreaBasePanel.Size.Width / 2 - graphAreaPanel.Size.Width / 2, _
                                            graphAreaBasePanel.Size.Height / 2 - graphAreaPanel.Size.Height / 2)
        TimeMoveLeftButton.Location = New Point(275 * windowWidthMag, 43 * windowHeightMag)
        TimeMoveRightButton.Location = New Point(308 * windowWidthMag, 43 * windowHeightMag)

        'イニシャライズ
        refreshView()                                   'グラフ画面をイニシャライズ
        fadeType = 0                                    'カラーパターンを「急上昇」に
        SimpleColorObjectPropertyControl.setParam(Me)   '色オブジェクトプロパティ用コントロールを初期化 

        'フォントを取得
        ft = New Font("MS UI Gothic", 8)

        'バイトバッファを初期化
        byteBuffer = New ByteBuffer(0)

        'タイムラインの初期設定
        timeline_start = 0
        timeline_end = Common.timeCodeStringToInteger("24:0:0:0")
        ' The timeline spans zero to the integer value of the 24-hour time code, so timeline_len
        ' equals timeline_end.
        timeline_len = timeline_end - timeline_start
        graphScrollBar.Value = 0
        updateGraphHtrackBar()

        'グラフビュー関連のフラグ等を初期化
        preSelectObjectId = Def.NONE              '前に選択されていたオブジェクトのIDをクリア
        isGrabColor = False                 '滴ツールを使用していないフラグ
        selectObjectId = Def.NONE                 '選択オブジェクトを初期化
        grabObjectId = Def.NONE                   '滴ツールで選択したオブジェクトを初期化

        '滴ツール用色領域を初期化
        Me.SuspendLayout()
        ' Eyedropper swatch: a hidden 20x20 panel painted by grabColorPanel_paint, added inside
        ' SuspendLayout/ResumeLayout so the form lays out once.
        grabColorPanel = New Panel
        grabColorPanel.Size = New Size(20, 20)
        AddHandler grabColorPanel.Paint, AddressOf grabColorPanel_paint
        grabColorPanel.Visible = False
        Me.Controls.Add(grabColorPanel)
        Me.ResumeLayout()

        'オブジェクトリストを初期化
        colorObjectList = New List(Of Object)

        'グラフビュー制御用フラグとタイマーを初期化
        fTimerScrollRun = False
        scrollTimer.Interval = 300
        scrollTimer.Enabled = True

        'カラーパレットアイコンをロード
        palette_icon = Image.FromFile(IO.Path.Combine(Common.getAppExePath(), "palette.png"))

        'コンテクストメニューをグラフ画面のコンテクストメニューstripにセット
        graphAreaPanel.ContextMenuStrip = graphAreaPanelContextMenuStrip

        closeContextMenu = False

        'レンジ選択用のリストを初期化
        rangeObjectList = New List(Of Integer)

        'コピーバッファを初期化
        copyColorObjectList = New List(Of Object)

        '状態表示領域にUSB接続ステータス表示用のオブジェクトを追加し、未接続と表示
        statusLabel = New ToolStripStatusLabel
        statusLabel.Text = SYSTEM_NOT_CONNECTION
        statusLabel.ForeColor = Color.Red
        StatusStrip.Items.Add(statusLabel)

        'USB接続チェック用タイマーのインターバルを設定。起動
        tmrUsbCheckTime.Enabled = True
        ' A 5 ms interval takes effect immediately although Enabled was set first.
        tmrUsbCheckTime.Interval = 5

        'カラーシミュレーション関連の初期設定
        alwaysSimulate = False              'シミュレートはオフ

        'ファイルパス初期化
        filePath = "無題"                   '無題として登録
        updateFormTitle()                   'ウィンドウのタイトルを更新

        'カラーシミュレート関連パラメータを初期化
        setSimulateColor(Color.Black)       '色黒をセット
        simulateCurrentColorIndex = Def.NONE      '現在のオブジェクト位置は「-1」＝色黒

        '表示オブジェクト関連
        viewObjectRectList = New List(Of Rectangle)             '円表示エリアを初期化
        viewObjectIndexList = New List(Of Integer)              'インデックス値
        viewObjectPieParamList = New List(Of PieParam)          'パイ描画用パラメータを初期化

        '□コントロールパネル関連
        '時間関連
        Me.SimulationControlPanel.updateTimeCode(0)

        '初期化終了
        loadComp = True

        'ライブラリウィンドウ関連の値を初期化
        isSimulate = False                  'シミュレートはオフ
        fInputpropertyCtrl = False          'キー入力オブジェクトのプロパティコントロール受付はオフ

        '! レンジ仮パラメータを初期化
        rangeStart = Def.NONE                     'レンジスタート地点を初期化
        rangeEnd = Def.NONE                       'レンジエンド地点を初期化

        'パレットイメージを生成
        palette_bmp = New Bitmap(colorBox.Width, colorBox.Height)
        ' palette_bmp is palette_icon stretched to the size of colorBox; the Graphics object is
        ' disposed once drawing is done.
        Dim g As Graphics = Graphics.FromImage(palette_bmp)
        g.DrawImage(palette_icon, 0, 0, palette_bmp.Width, palette_bmp.Height)
        g.Dispose()

        'データフォルダを確認しなかったら生成
        If Not Directory.Exists(GetAppPath()) Then
            Directory.CreateDirectory(GetAppPath())
        End If

        'パレットデータを読み込み
        Dim i As Integer = 0
        Dim j As Integer
        Dim remainOffset As Integer
        ' An empty history file is created when missing so readFile does not throw; an empty file
        ' gives Count 0 and skips all parsing.
        If Not File.Exists(GetAppPath() & "\" & historyFile) Then
            Using fs As FileStream = File.Create(GetAppPath() & "\" & historyFile)
            End Using
        End If
        Me.readFile(GetAppPath() & "\" & historyFile)
        ' Layout: byte 0 is the history count N, then N RGB triples, then a count M and M triples
        ' of user colours. Bytes 2,255,0,0,0,0,255,1,0,255,0 give red and blue history entries,
        ' leave i at 7, and index 7 then gives one green user colour. Alpha is always forced to
        ' 255.
        If byteBuffer.Count > 0 Then
            i = 1
            For j = 0 To byteBuffer.getValue(0) - 1
                Dim c As Color = Color.FromArgb(255, byteBuffer.getValue(i + 0), byteBuffer.getValue(i + 1), byteBuffer.getValue(i + 2))
                paletteWindow.addHistory(c)
                i += 3
            Next

        End If

        '残りのバッファを調査が終わるまで続ける。
        If i < byteBuffer.Count Then
            remainOffset = byteBuffer.getValue(i)      'ユーザー定義パレット生成数を取得
            i += 1                                      'オフセット増やす
            For j = 0 To remainOffset - 1
                Dim c As Color = Color.FromArgb(255, byteBuffer.getValue(i + 0), byteBuffer.getValue(i + 1), byteBuffer.getValue(i + 2))
                paletteWindow.addUserColor(c)
                i += 3
            Next
        End If

        'ヒストリー用ファイルがなかったら生成
        'ファイルヒストリーを読み込み
        If Not File.Exists(GetAppPath() & "\" & fileHistoryFile) Then
            Using fs As FileStream = File.Create(GetAppPath() & "\" & fileHistoryFile)
            End Using
        End If

        'ヒストリーデータを読み込み
        Me.readFile(GetAppPath() & "\" & fileHistoryFile)
        ' Byte 0 is the number of stored file paths, and each path is decoded by readString from
        ' the raw buffer starting at offset i; a file of fewer than two bytes loads no history.
        i = 0
        If byteBuffer.Count > 1 Then
            remainOffset = byteBuffer.getValue(i)       'ユーザー定義パレット生成数を取得
            i += 1                                      'オフセット増やす
            For j = 0 To remainOffset - 1
                fileHistory.Add(readString(byteBuffer.Buffer, i))
            Next
        End If

        'フェード関連の初期値
        fSort = True                        '昇順
        firstFadeColor = Color.Black        'フェードスタートカラーを黒に
        colorOffset = Color.Black           'フェード補正カラーを黒に

        'エントリーの補正分布コントロールにリスナを登録
        AddHandler Me.ColorOffsetRedNumericUpDown.Leave, AddressOf RGB_Leave
        AddHandler Me.ColorOffsetGreenNumericUpDown.Leave, AddressOf RGB_Leave
        AddHandler Me.ColorOffsetBlueNumericUpDown.Leave, AddressOf RGB_Leave
        AddHandler Me.ColorOffsetRedNumericUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler Me.ColorOffsetGreenNumericUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler Me.ColorOffsetBlueNumericUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler Me.ColorOffsetRedNumericUpDown.Enter, AddressOf RGB_Enter
        AddHandler Me.ColorOffsetGreenNumericUpDown.Enter, AddressOf RGB_Enter
        AddHandler Me.ColorOffsetBlueNumericUpDown.Enter, AddressOf RGB_Enter

        'フェードタイプのデフォルトをセット
        TimePatternButton_6.Checked = True

        'ユニット単位の値を初期化する
        getUnitsTimeCodeString(2000, False)

        RangeLabel.Visible = False

        'ツールチップを登録
        graphAreaToolTip.SetToolTip(graphAreaPanel, "")

        '強制ドラッグ解除用のフラグを解除
        fForcingMouseUp = False

        'グラフ再生タイムバーの初期位置を設定
        beforIndexOfTimeLine = Def.NONE

        '倍率初期化
        simulateMagnification = 1

        'カラーシミュレート用レコードインデックス
        simulateLoopIndex = Def.NONE

        'ファイル履歴アイテムを更新
        updateFileHistoryDropDownList()

    End Sub

    ''' <summary>
    ''' Pauses a running simulation before asking to quit; on Cancel it restarts playback and
    ''' cancels the close, otherwise it saves the palette and releases the device.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim paletteColor As Color

        '再生中なら停止
        Dim fSimulate As Boolean = isSimulate
        If fSimulate Then stopSimulateTimer(False)

        '終了ダイアログ表示
        okCancelDialog.setParameter("", "アプリケーションを終了します。よろしいですか？")
        Dim r As DialogResult = okCancelDialog.ShowDialog
        If r = Windows.Forms.DialogResult.Cancel Then
            '再生中なら再生再開して終了をキャンセル
            If fSimulate Then Me.setSimulateStartStatus(True)
            e.Cancel = True
            Exit Sub
        End If

        Me.clearByteBuffer()
        ' CByte raises an OverflowException for more than 255 entries, so each list must stay
        ' within one byte's count.
        byteBuffer.add(CByte(paletteWindow.history.Count))
        Dim i As Integer
        For i = 0 To paletteWindow.history.Count - 1
            paletteColor = paletteWindow.history(i)
            byteBuffer.add(paletteColor.R)
            byteBuffer.add(paletteColor.G)
            byteBuffer.add(paletteColor.B)
        Next

        byteBuffer.add(CByte(paletteWindow.userColorList.Count))
        For i = 0 To paletteWindow.userColorList.Count - 1
            paletteColor = paletteWindow.userColorList(i)
            byteBuffer.add(paletteColor.R)
            byteBuffer.add(paletteColor.G)
            byteBuffer.add(paletteColor.B)
        Next

        ' With both lists empty the buffer still holds the two zero count bytes, so the file is
        ' still rewritten.
        If byteBuffer.Count > 1 Then
            Me.saveFile(byteBuffer.toArray, GetAppPath() & "\" & historyFile, byteBuffer.Count)
        End If

        'デバイスを開放
        If myDeviceDetected Then
            ' alwaysSimulate is cleared first so setColorSimurateMode switches the connected
            ' device out of simulation.
            Me.alwaysSimulate = False
            Me.setColorSimurateMode()
        End If

    End Sub

    ''' <summary>
    ''' Writes the first dataSize bytes of buffer, replacing any existing file because
    ''' FileMode.Create truncates; a Nothing buffer leaves an empty file. The writer and stream are
    ''' closed in Finally even when writing throws.
    ''' </summary>
    Private Sub saveFile(ByVal buffer As Byte(), ByVal fileName As String, ByVal dataSize As Integer)
        Dim outStream As Stream = Nothing
        Dim binary As BinaryWriter = Nothing
        Try
            outStream = File.Open(fileName, FileMode.Create, FileAccess.Write)
            binary = New BinaryWriter(outStream)
            If buffer IsNot Nothing Then
                binary.Write(buffer, 0, dataSize)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If binary IsNot Nothing Then
                binary.Close()
            End If

            If outStream IsNot Nothing Then
                outStream.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens filePath for writing and leaves the writer in the binaryWriter field for later writes;
    ''' the caller must finish with closeBinaryFile. The default mode truncates an existing file.
    ''' </summary>
    Private Sub openBinaryFile(ByVal filePath As String, Optional ByVal mode As FileMode = FileMode.Create)
        stream = Nothing
        binaryWriter = Nothing
        Try
            openBinaryFilePath = filePath
            stream = File.Open(filePath, mode, FileAccess.Write)
            binaryWriter = New BinaryWriter(stream)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The stream and binaryWriter fields keep their references after closing, so openBinaryFile
    ''' must run again before further writes.
    ''' </summary>
    Private Sub closeBinaryFile()
        If stream IsNot Nothing Then stream.Close()
        If binaryWriter IsNot Nothing Then binaryWriter.Close()
    End Sub

    ''' <summary>
    ''' A readSize of -1 reads the whole file. The shared byteBuffer is resized through
    ''' clearByteBuffer, filled from offset 0, and Count is set to readFileSize, the requested
    ''' length. Errors propagate as exceptions, so the result is always True.
    ''' </summary>
    Private Function readFile(ByVal sourcePath As String, Optional ByVal readSize As Integer = -1) As Boolean
        Dim fs As FileStream = Nothing
        Try
            fs = New FileStream(sourcePath, FileMode.Open, FileAccess.Read)
            Dim readFileSize As Integer
            If readSize = -1 Then
                readFileSize = fs.Length
            Else
                readFileSize = readSize
            End If
            clearByteBuffer(readFileSize)
            fs.Read(byteBuffer.Buffer, 0, readFileSize)
            byteBuffer.Count = (readFileSize)
        Catch ex As Exception
            Throw ex
        Finally
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()

        Return True
    End Function

    ''' <summary>
    ''' byteBuffer.clear receives one less than the requested size; the default size is
    ''' Def.BYTEBUFFER_DEFAULT.
    ''' </summary>
    Private Sub clearByteBuffer(Optional ByVal bufferSize As Integer = Def.BYTEBUFFER_DEFAULT)
        byteBuffer.clear(bufferSize - 1)
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Key shortcuts are ignored while fInputpropertyCtrl is set; the view is redrawn after every
    ''' key unless a range deletion is cancelled.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        'キー入力
        If Not fInputpropertyCtrl Then

            ' rangeObjectList holds indices into colorObjectList, so the dialog shows the start of
            ' the first ranged object and the end of the last.
            If (e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back) Then
                'オブジェクト削除
                If rangeObjectList.Count > 0 Then
                    'レンジ選択されていたら削除するかたずねる
                    okCancelDialog.setParameter("", "[" & Common.timeCodeIntegerToString(colorObjectList(rangeObjectList(0)).StartTime, "H:m:s:f") & "]から" & _
                                                    Common.timeCodeIntegerToString(colorObjectList(rangeObjectList(rangeObjectList.Count - 1)).EndTime, "H:m:s:f") & "]に含まれるオブジェクトを削除します。" & vbCrLf & _
                                                    "よろしいですか？")
                    Dim r As DialogResult = okCancelDialog.ShowDialog
                    If r = Windows.Forms.DialogResult.Cancel Then
                        Exit Sub
                    End If
                    ' Removing from the highest index down keeps the remaining lower indices in
                    ' rangeObjectList pointing at the same objects.
                    For i As Integer = rangeObjectList.Count - 1 To 0 Step -1
                        'selectObjectIdを変えないためredrawをfalseに
                        removeColorObject(rangeObjectList(i), False)
                    Next
                    rangeObjectList.Clear()
                Else
                    If selectObjectId > Def.NONE Then
                        'selectObjectIdを変えないためredrawをfalseに
                        removeColorObject(selectObjectId, False)
                    End If
                End If
                ' Selection, range and property panel are cleared after either delete path, even
                ' when nothing was selected.
                selectObjectId = Def.NONE
                rangeObjectList.Clear()
                SimpleColorObjectPropertyControl.clearObjectProperty()
            ElseIf e.KeyCode = Keys.Escape Then
                ' Escape also clears the range-selection display through clearRangeSelectInfo.
                selectObjectId = Def.NONE
                rangeObjectList.Clear()
                clearRangeSelectInfo()
                SimpleColorObjectPropertyControl.clearObjectProperty()
            End If

        End If

        refreshView()

    End Sub

    Private Sub MainForm_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        'キーリリース
    End Sub

    ''' <summary>
    ''' Recomputes the graph-area rectangles before redrawing so drawing uses the new bounds.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As System.EventArgs) Handles Me.SizeChanged

        'サイズ変更後の最小サイズ制限
        updateAreaRectangle()

        refreshView()

    End Sub
#End Region

#Region "Public Metods"

    Private Sub updateAreaRectangle()
        ' InitializeComponent raises SizeChanged before the panel exists.
        If graphAreaPanel Is Nothing Then Return
        ' The previous bounds are kept in beforGraphAreaRect before graphAreaRect takes the
        ' panel's current bounds.
        beforGraphAreaRect = graphAreaRect
        graphAreaRect = graphAreaPanel.Bounds
    End Sub


    ''' <summary>
    ''' Returns the folder containing the running executable, as reported by My.Application.Info.
    ''' </summary>
    Private Function getAppExePath() As String
        Return My.Application.Info.DirectoryPath.ToString
    End Function

#End Region


End Class
