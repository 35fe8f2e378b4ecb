''' <summary>
''' Edits one SimpleColorObject in a two-column grid whose rows are the members of Cells, with each
''' value cell holding text. setObjectProperty fills the rows; CellEnter records the cell and picks
''' a key filter mode; EditingControlShowing attaches that filter and raises
''' main.fInputpropertyCtrl, which the end-edit handler lowers again. That handler checks the typed
''' value against the other cues and the timeline length, then either restores the old text or
''' writes the value into the object and asks main to redraw. setParam must run before any edit,
''' since the handlers use main directly.
''' </summary>
Public Class SimpleColorEffectPropertyControl
    ''' <summary>
    ''' Each member doubles as a row index, so the order here must match CELL_STR_TABLE; MAX equals
    ''' the row count, 9.
    ''' </summary>
    Public Enum Cells
        OBJECT_TYPE
        START_TIME
        DURATION
        END_TIME
        FADE_IN_TIME
        BASE_COLOR
        BASE_COLOR_R
        BASE_COLOR_G
        BASE_COLOR_B
        MAX
    End Enum
    ''' <summary>
    ''' One label per row, indexed by Cells; CellPainting also redraws a selected label from this
    ''' table.
    ''' </summary>
    Private CELL_STR_TABLE As String() = {"オブジェクト", "スタート", "レンジ", "エンド", "フェードイン", "カラー", "カラー R", "カラー G", "カラー B"}
    Private Const OBJECT_TYPE_NAME As String = "シンプルカラー"
    Private img As Image											' サムネイル表示用イメージ
    Private main As MainForm
    Private viewObject As SimpleColorObject
    ''' <summary>
    ''' Passed to main.checkColorObjectTimeIntersects together with the time range being tested.
    ''' </summary>
    Public viewObjectId As Integer
    ''' <summary>
    ''' selectColumn, selectRow and inputMode are set by CellEnter and read later by the end-edit
    ''' handler and the key filter.
    ''' </summary>
    Private selectColumn As Integer
    Private selectRow As Integer
    Private inputMode As Integer
    Private okDialog As New OkDialog
    Private Sub SimpleColorObjectPropertyControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Every handler that reaches main depends on this call having been made first.
    ''' </summary>
    Public Sub setParam(ByVal _main As MainForm)
        main = _main
    End Sub

    '*******************************************
    ' クリアビューオブジェクトプロパティ
    '*******************************************
    Public Sub clearObjectProperty()
        Me.DataGridView.Rows.Clear()
    End Sub

    '*******************************************
    ' ビューオブジェクトプロパティ
    '*******************************************
    Public Sub setObjectProperty(ByVal obj As SimpleColorObject, ByVal index As Integer)
        ' Only the first two slots are filled; the grid takes the array as the row's cell values
        ' in column order.
        Dim StrTable(2) As String

        Me.viewObject = obj
        Me.viewObjectId = index

        ' Rows are rebuilt from nothing on each call, one per Cells member, so a row's index
        ' equals its enum value.
        With Me.DataGridView
            ' DataGridView1をクリア
            .Rows.Clear()
            ' データセット
            For i As Integer = 0 To Cells.MAX - 1
                StrTable(0) = CELL_STR_TABLE(i)
                StrTable(1) = ""
                .Rows.Add(StrTable)
            Next
            ' オブジェクトタイプ
            .Rows(Cells.OBJECT_TYPE).Cells(1).Value = OBJECT_TYPE_NAME
            ' The type label is fixed text and cannot be edited.
            .Rows(Cells.OBJECT_TYPE).Cells(1).ReadOnly = True
            ' スタート
            .Rows(Cells.START_TIME).Cells(1).Value = Common.timeCodeIntegerToString(Me.viewObject.StartTime, "H:m:s:x")
            ' デュレーション
            .Rows(Cells.DURATION).Cells(1).Value = Common.timeCodeIntegerToString(Me.viewObject.Duration, "H:m:s:x")
            ' エンド
            .Rows(Cells.END_TIME).Cells(1).Value = Common.timeCodeIntegerToString(Me.viewObject.EndTime, "H:m:s:x")
            ' フェードイン
            .Rows(Cells.FADE_IN_TIME).Cells(1).Value = Common.timeCodeIntegerToString(Me.viewObject.FadeInTime, "H:m:s:x")

            ' The colour row's value cell stays empty: CellPainting fills it with a swatch and a
            ' double-click opens the palette to change it.
            .Rows(Cells.BASE_COLOR).Cells(1).ReadOnly = True
            ' Given as text: Mono's grid takes a cell's type from its value, and a Byte cell would
            ' refuse 300 before the range check below could answer it.
            .Rows(Cells.BASE_COLOR_R).Cells(1).Value = obj.BaseColor.R.ToString()
            .Rows(Cells.BASE_COLOR_G).Cells(1).Value = obj.BaseColor.G.ToString()
            .Rows(Cells.BASE_COLOR_B).Cells(1).Value = obj.BaseColor.B.ToString()

        End With

    End Sub

    '********************************************
    '　選択されたグリッドの場所を指定する
    '********************************************
    Private Sub DataGridView_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellEnter
        ' The entered cell decides the row used by CellEndEdit and the key filter. SelectedCells
        ' is not read: under Mono it still holds the previous cell while CellEnter runs.
        selectRow = e.RowIndex
        selectColumn = e.ColumnIndex

        ' 入力モードの設定
        Select Case selectRow
            ' The three channel rows accept digits only; every other row, the type and colour
            ' swatch rows included, gets the time-code filter.
            Case Cells.BASE_COLOR_R, Cells.BASE_COLOR_G, Cells.BASE_COLOR_B
                inputMode = Def.PROPERTY_INPUT_MODE.INT_NUM	' 数字のみの入力モード
            Case Else
                inputMode = Def.PROPERTY_INPUT_MODE.TIME_CODE	' 全てのキーが入力できる入力モード
        End Select
    End Sub


    '**********************************************
    ' パラメータ用グリッド描画
    '**********************************************
    Private Sub DataGridView_CellPainting(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView.CellPainting
        ' Two cases are painted by hand: the colour swatch in the value column of the BASE_COLOR
        ' row, and a selected label cell, which is redrawn without the selection highlight.
        ' Anything else falls through to the grid's own painting because Handled stays False.
        Dim newPaintParts As DataGridViewPaintParts
        Dim g As Graphics = e.Graphics
        Dim selected As Boolean = False
        ' Header cells have index -1 and are skipped, as are paint passes that do not include the
        ' background.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex >= 0 AndAlso _
            (e.PaintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
            ' 左端のカラムの時
            If e.ColumnIndex = 0 Then
                ' A label cell counts as selected only when it is in the Selected state and the
                ' pass asks for the selection background.
                If (e.PaintParts And DataGridViewPaintParts.SelectionBackground) = DataGridViewPaintParts.SelectionBackground AndAlso (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                    ' スタイルを設定
                    selected = True
                End If
            Else
                ' 描画モード
                Dim drawFlag As Boolean = False
                Dim setColor As Color
                ' The swatch colour is read from viewObject on each paint, so a colour change
                ' shows as soon as the grid repaints.
                If e.RowIndex = Cells.BASE_COLOR Then
                    setColor = viewObject.BaseColor
                    drawFlag = True
                End If

                ' 描画
                If drawFlag Then
                    Using br As New SolidBrush(setColor)
                        ' The fill and the white outline are 2 pixels narrower and shorter than
                        ' the cell.
                        g.FillRectangle(br, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)
                    End Using
                    g.DrawRectangle(Pens.White, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)

                    ' 背景以外の描画を行う
                    newPaintParts = e.PaintParts And Not DataGridViewPaintParts.Background
                    ' セルを描画する
                    e.Paint(e.ClipBounds, newPaintParts)
                    ' Handled stops the grid painting its own background over the swatch; the
                    ' remaining parts were painted just above.
                    e.Handled = True
                End If

            End If

        End If

        ' Even rows take the default back colour and odd rows the alternating one, matching the
        ' unselected look; row 3, for example, uses AlternatingRowsDefaultCellStyle.
        If selected Then
            ' マスを通常の背景色で塗る
            If e.RowIndex Mod 2 = 0 Then
                Using br As New SolidBrush(DataGridView.DefaultCellStyle.BackColor)
                    g.FillRectangle(br, e.CellBounds)
                End Using
            Else
                Using br As New SolidBrush(DataGridView.AlternatingRowsDefaultCellStyle.BackColor)
                    g.FillRectangle(br, e.CellBounds)
                End Using
            End If
            ' The label is drawn by hand at a 1 by 4 pixel offset, since ContentForeground is left
            ' out of the e.Paint call below.
            g.DrawString(CELL_STR_TABLE(e.RowIndex), DataGridView.DefaultCellStyle.Font, Brushes.Black, New Point(e.CellBounds.X + 1, e.CellBounds.Y + 4))
            ' カーソルをマスに表示しない
            DataGridView.CurrentCell = Nothing
            ' 背景部を取り除く
            newPaintParts = e.PaintParts And Not DataGridViewPaintParts.Background
            ' ContentForeground部を取り除いた上でマスを描画
            newPaintParts = newPaintParts And Not DataGridViewPaintParts.ContentForeground
            ' セルを描画する
            e.Paint(e.ClipBounds, newPaintParts)
            ' イベント処理の成功を伝える
            e.Handled = True
        End If
    End Sub

    '************************************
    ' 選択（選択解除）された時
    '************************************
	Private Sub DataGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView.CellEndEdit
		' Although named for leaving a cell, it handles CellEndEdit. It saves the object's current
		' value as PreviewValue, reads the edited text, checks it, and then either puts
		' PreviewValue back or writes the new value into viewObject, updates the dependent rows
		' and calls main.refreshView.
		Dim PreviewValue As String												' 以前の値
		Dim strBuf() As String
		Dim strTime As String
		Dim errFlg As Boolean
		Dim strCheck As String
		Dim i As Integer, j As Integer
		Dim ary As New List(Of String)
		Dim timeBuf As Integer													' 時間計算用
		PreviewValue = ""
		errFlg = False

        ' Cleared at the end of every edit, pairing with the True set in EditingControlShowing.
        main.fInputpropertyCtrl = False

		' Both indices come from the last CellEnter, not from the event arguments.
		If selectColumn >= 0 Then
			If selectRow >= 0 Then

				' 選択されたグリッドの場所を特定
                If selectRow = Cells.START_TIME Then			' ビューオブジェクトのスタート位置なら
                    ' 時間を取得
                    PreviewValue = Common.timeCodeIntegerToString(Me.viewObject.StartTime, "H:m:s:f")
                ElseIf selectRow = Cells.DURATION Then					' ビューオブジェクトのデュレーションなら
                    ' 時間を取得
                    PreviewValue = Common.timeCodeIntegerToString(Me.viewObject.Duration, "H:m:s:f")
				ElseIf selectRow = Cells.END_TIME Then     ' ビューオブジェクトのエンド位置なら
                    ' 時間を取得
                    PreviewValue = Common.timeCodeIntegerToString(Me.viewObject.EndTime, "H:m:s:f")
                ElseIf selectRow = Cells.FADE_IN_TIME Then     ' ビューオブジェクトのFade IN位置なら
                    ' 時間を取得
                    PreviewValue = Common.timeCodeIntegerToString(Me.viewObject.FadeInTime, "H:m:s:f")
                ElseIf selectRow = Cells.BASE_COLOR_R Then
                    ' Channel rows keep the old value as plain decimal text, e.g. "128", which is
                    ' written back unchanged on error; time rows keep "H:m:s:f" text that is
                    ' reformatted to "H:m:s:x" when restored.
                    PreviewValue = CType(viewObject.BaseColor.R, String)
                ElseIf selectRow = Cells.BASE_COLOR_G Then
                    PreviewValue = CType(viewObject.BaseColor.G, String)
                ElseIf selectRow = Cells.BASE_COLOR_B Then
                    PreviewValue = CType(viewObject.BaseColor.B, String)

                End If

                ' Has the grid refresh its display of the edited cell before its value is read.
                DataGridView.UpdateCellValue(selectColumn, selectRow)

				'入力チェック
                strCheck = CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, String)

				' A cleared cell gives Nothing (or "" under Mono) and is treated as invalid input.
				If String.IsNullOrEmpty(strCheck) Then
					' An empty cell skips all checks and goes straight to the restore step.
					errFlg = True
				Else
					' 入力タイプに応じた処理判断
					If inputMode = Def.PROPERTY_INPUT_MODE.TIME_CODE Then

						' タイムコード編集
                        strTime = Common.analyzeStringToTimeCode(strCheck)

						' Split on ':' and then on '.', so "0:01:02.05" yields four parts and
						' passes, while "1:02" yields two and is refused.
						strBuf = strTime.Trim.Split(":"c)
						For i = 0 To strBuf.Length - 1
							If strBuf(i).IndexOf("."c) = -1 Then
								ary.Add(strBuf(i))
							Else
								Dim str2() As String = strBuf(i).Split("."c)
								For j = 0 To str2.Length - 1
									ary.Add(str2(j))
								Next
							End If
						Next

						If ary.Count <> 4 Then
							' 数値フォーマットが間違っていれは前回の入力値を設定する
							okDialog.setParameter("", "入力されたデータが不正です。")
							okDialog.ShowDialog()
                            ' The old value is restored and the handler returns here, so main is
                            ' not redrawn.
                            DataGridView.Rows(selectRow).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Common.timeCodeStringToInteger(PreviewValue), "H:m:s:x")
                            DataGridView.UpdateCellValue(selectColumn, selectRow)

							Return
                        Else
                            ' 選択されたグリッドの場所を特定
                            If selectRow = Cells.START_TIME Then			' ビューオブジェクトのスタート位置なら
                                ' タイムラインコマンド領域の相交判定
                                If main.checkColorObjectTimeIntersects(Common.timeCodeStringToInteger(strTime), Common.timeCodeStringToInteger(strTime) + Me.viewObject.Duration, Me.viewObjectId) Then
                                    ' 入力データの不正
                                    okDialog.setParameter("", "指定された時間には既にデータが存在します。")
                                    ' A new start keeps the current duration: start 100 with
                                    ' duration 50 is tested as 100 to 150 against the other cues,
                                    ' and its end against main.timeline_len.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                ElseIf (Common.timeCodeStringToInteger(strTime) + Me.viewObject.Duration) > main.timeline_len Then
                                    ' タイムラインコマンド領域の範囲チェック
                                    ' 入力データの不正
                                    okDialog.setParameter("", "指定された時間は配置可能な時間ではありません。")
                                    okDialog.ShowDialog()
                                    errFlg = True
                                End If
                            ElseIf selectRow = Cells.DURATION Then					' ビューオブジェクトのデュレーションなら
                                ' タイムラインコマンド領域の相交判定
                                If main.checkColorObjectTimeIntersects(Me.viewObject.StartTime, Me.viewObject.StartTime + Common.timeCodeStringToInteger(strTime), Me.viewObjectId) Then
                                    ' 入力データの不正
                                    okDialog.setParameter("", "指定された時間には既にデータが存在します。")
                                    ' A new duration keeps the start, so the range tested runs
                                    ' from the start to the start plus the new duration.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                    ' Fade InTimeより短くならない
                                ElseIf Common.timeCodeStringToInteger(strTime) < Me.viewObject.FadeInTime Then
                                    ' 入力データの不正
                                    okDialog.setParameter("", "全体の長さがFadeInTimeより小さくなります。")
                                    ' The duration may equal the fade-in time but not fall below
                                    ' it; with fade-in 30, a duration of 20 is refused.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                ElseIf (Me.viewObject.StartTime + Common.timeCodeStringToInteger(strTime)) > main.timeline_len Then
                                    ' タイムラインコマンド領域の範囲チェック
                                    okDialog.setParameter("", "指定された時間は配置可能な時間ではありません。")
                                    ' The end that the new duration gives may reach
                                    ' main.timeline_len but not pass it.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                End If
                            ElseIf selectRow = Cells.END_TIME Then     ' ビューオブジェクトのエンド位置なら
                                ' タイムラインコマンド領域の相交判定
                                If main.checkColorObjectTimeIntersects(Common.timeCodeStringToInteger(strTime) - Me.viewObject.Duration, Common.timeCodeStringToInteger(strTime), Me.viewObjectId) Then
                                    ' 入力データの不正
                                    okDialog.setParameter("", "指定された時間には既にデータが存在します。")
                                    ' A new end keeps the duration: end 300 with duration 50 is
                                    ' tested as 250 to 300, and is refused next if the start would
                                    ' fall below zero or the end pass main.timeline_len.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                ElseIf (Common.timeCodeStringToInteger(strTime) - Me.viewObject.Duration) < 0 Or Common.timeCodeStringToInteger(strTime) > main.timeline_len Then
                                    ' タイムラインコマンド領域の範囲チェック
                                    ' 入力データの不正
                                    okDialog.setParameter("", "指定された時間は配置可能な時間ではありません。")
                                    okDialog.ShowDialog()
                                    errFlg = True
                                End If
                            ElseIf selectRow = Cells.FADE_IN_TIME Then     ' ビューオブジェクトのFade IN位置なら
                                ' Durationより長くならない
                                If Common.timeCodeStringToInteger(strTime) > Me.viewObject.Duration Then
                                    ' 入力データの不正
                                    okDialog.setParameter("", "フェードインがデータ長を超えます。")
                                    ' Fade-in may equal the current duration but not exceed it.
                                    okDialog.ShowDialog()
                                    errFlg = True
                                End If
                            End If
                        End If

					ElseIf inputMode = Def.PROPERTY_INPUT_MODE.INT_NUM Then
						' Channel values are not checked here; their 0 to 255 range is tested in
						' the apply step below.
						errFlg = False							' なにもしない
					End If
				End If

				' A restored time is shown in "H:m:s:x" form, the same as the other time rows.
				If errFlg Then
					' 数値フォーマットが間違っていれは前回の入力値を設定する
                    DataGridView.Rows(selectRow).Cells(selectColumn).Value = If(inputMode = Def.PROPERTY_INPUT_MODE.INT_NUM, PreviewValue, Common.timeCodeIntegerToString(Common.timeCodeStringToInteger(PreviewValue), "H:m:s:x"))
                    DataGridView.UpdateCellValue(selectColumn, selectRow)
                    ' Returning skips main.refreshView, since nothing in the object changed.
                    Return
                Else

                    If selectRow = Cells.START_TIME Then			' ビューオブジェクトのスタート位置なら
                        strTime = Common.analyzeStringToTimeCode(CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, String))
                        Me.viewObject.StartTime = Common.timeCodeStringToInteger(strTime)
                        ' The end follows the new start and the duration is unchanged, e.g. a
                        ' start moved to 200 with duration 50 gives end 250.
                        Me.viewObject.EndTime = Me.viewObject.StartTime + viewObject.Duration
                        ' The cue may have moved past a neighbour, so the list is sorted again.
                        main.fSort = True
                        ' タイムコード設定
                        DataGridView.Rows(Cells.START_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.StartTime, "H:m:s:x")
                        DataGridView.Rows(Cells.END_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.EndTime, "H:m:s:x")

                    ElseIf selectRow = Cells.DURATION Then					' ビューオブジェクトのデュレーションなら

                        strTime = Common.analyzeStringToTimeCode(CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, String))

                        timeBuf = Common.timeCodeStringToInteger(strTime) - Me.viewObject.Duration

                        ' The start stays put and the end follows: start 100 with a new duration
                        ' of 80 gives end 180. fSort is not raised because the start did not move.
                        viewObject.Duration = Common.timeCodeStringToInteger(strTime)
                        Me.viewObject.EndTime = Me.viewObject.StartTime + viewObject.Duration

                        ' タイムコード設定
                        DataGridView.Rows(Cells.DURATION).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.Duration, "H:m:s:x")
                        DataGridView.Rows(Cells.END_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.EndTime, "H:m:s:x")

                    ElseIf selectRow = Cells.END_TIME Then     ' ビューオブジェクトのエンド位置なら
                        strTime = Common.analyzeStringToTimeCode(CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, String))

                        ' duration計算
                        timeBuf = Common.timeCodeStringToInteger(strTime) - Me.viewObject.EndTime

                        Me.viewObject.EndTime = Common.timeCodeStringToInteger(strTime)
                        ' The start follows the new end with the duration kept, end 300 and
                        ' duration 50 giving start 250, so the cue order may change and fSort is
                        ' raised.
                        Me.viewObject.StartTime = Me.viewObject.EndTime - viewObject.Duration
                        main.fSort = True

                        ' タイムコード設定
                        DataGridView.Rows(Cells.END_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.EndTime, "H:m:s:x")
                        DataGridView.Rows(Cells.START_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.StartTime, "H:m:s:x")

                    ElseIf selectRow = Cells.FADE_IN_TIME Then     ' ビューオブジェクトのFade In位置なら
                        strTime = Common.analyzeStringToTimeCode(CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, String))

                        ' Only the fade-in time changes; start, end and duration are left as they
                        ' are.
                        Me.viewObject.FadeInTime = Common.timeCodeStringToInteger(strTime)

                        ' タイムコード設定
                        DataGridView.Rows(Cells.FADE_IN_TIME).Cells(selectColumn).Value = Common.timeCodeIntegerToString(Me.viewObject.FadeInTime, "H:m:s:x")
                    ElseIf selectRow = Cells.BASE_COLOR_R Then
                        ' Color.FromArgb accepts 0 to 255 per channel; a value out of range leaves
                        ' the colour unchanged and the old value comes back. A run of digits too long
                        ' for an Integer is capped at 256 so that it is refused the same way.
                        timeBuf = Math.Min(CDbl(DataGridView.Rows(selectRow).Cells(selectColumn).Value), 256)
                        ' A value above 255 or below 0 shows the message and puts the old text
                        ' back; the handler does not return, so main.refreshView still runs.
                        If timeBuf < 0 Or timeBuf > 255 Then
                            okDialog.setParameter("", "入力された値が規定値外です。")
                            okDialog.ShowDialog()
                            errFlg = True
                            DataGridView.Rows(selectRow).Cells(selectColumn).Value = PreviewValue
                        Else
                            ' Only red is replaced; green and blue come from the current colour,
                            ' and the three-channel FromArgb sets alpha to 255.
                            Me.viewObject.BaseColor = System.Drawing.Color.FromArgb(CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, Integer), Me.viewObject.BaseColor.G, Me.viewObject.BaseColor.B)
                            ' Refresh repaints the grid so CellPainting redraws the swatch in the
                            ' new colour.
                            DataGridView.Refresh()
                        End If
                    ElseIf selectRow = Cells.BASE_COLOR_G Then
                        timeBuf = Math.Min(CDbl(DataGridView.Rows(selectRow).Cells(selectColumn).Value), 256)
                        If timeBuf < 0 Or timeBuf > 255 Then
                            okDialog.setParameter("", "入力された値が規定値外です。")
                            okDialog.ShowDialog()
                            errFlg = True
                            DataGridView.Rows(selectRow).Cells(selectColumn).Value = PreviewValue
                        Else
                            Me.viewObject.BaseColor = System.Drawing.Color.FromArgb(Me.viewObject.BaseColor.R, CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, Integer), Me.viewObject.BaseColor.B)
                            DataGridView.Refresh()
                        End If
                    ElseIf selectRow = Cells.BASE_COLOR_B Then
                        timeBuf = Math.Min(CDbl(DataGridView.Rows(selectRow).Cells(selectColumn).Value), 256)
                        If timeBuf < 0 Or timeBuf > 255 Then
                            okDialog.setParameter("", "入力された値が規定値外です。")
                            okDialog.ShowDialog()
                            errFlg = True
                            DataGridView.Rows(selectRow).Cells(selectColumn).Value = PreviewValue
                        Else
                            Me.viewObject.BaseColor = System.Drawing.Color.FromArgb(Me.viewObject.BaseColor.R, Me.viewObject.BaseColor.G, CType(DataGridView.Rows(selectRow).Cells(selectColumn).Value, Integer))
                            DataGridView.Refresh()
                        End If
                    End If

                    ' Runs after every accepted edit, and after a refused channel value too.
                    Me.main.refreshView()

                End If
			End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the palette for the colour row in the value column; on OK the chosen colour replaces
    ''' BaseColor and main is redrawn. The locals shadow the fields set by CellEnter and take the
    ''' last entry of SelectedCells.
    ''' </summary>
    Private Sub DataGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView.DoubleClick
        Dim selectColumn As Integer
        Dim selectRow As Integer

        For Each c As DataGridViewCell In DataGridView.SelectedCells
            selectRow = c.RowIndex
            selectColumn = c.ColumnIndex
        Next
        ' With no selected cells both indices stay 0, the type row, so no dialog opens.
        If selectRow >= 0 Then
            If selectColumn >= 0 Then
                If selectColumn = 1 Then
                    If selectRow = Cells.BASE_COLOR Then
                        Me.main.paletteWindow.setColorParam(Me.viewObject.BaseColor)
                        If Me.main.paletteWindow.ShowDialog = DialogResult.OK Then
                            Me.viewObject.BaseColor = Me.main.paletteWindow.getColor
                            Me.main.refreshView()
                        End If
                    End If
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' The grid reuses one text box for editing, so the handler is removed before being added
    ''' again, which keeps it from firing twice per key. Only cells of the column named "Column2"
    ''' get the key filter and raise main.fInputpropertyCtrl.
    ''' </summary>
    Private Sub DataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As _
   System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView.EditingControlShowing
        '編集のために表示されているコントロールを取得
        Dim selectRow As Integer
        Dim selectColumn As Integer
        For Each c As DataGridViewCell In DataGridView.SelectedCells
            selectRow = c.RowIndex
            selectColumn = c.ColumnIndex
        Next

        '取得できた時のみ
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As System.Windows.Forms.DataGridView = sender

            Dim tb As DataGridViewTextBoxEditingControl = _
                DirectCast(e.Control, DataGridViewTextBoxEditingControl)

            '２つ以上イベントハンドラが追加されるのを避けるため、
            '今回追加する前に他のイベントハンドラを削除しておく
            RemoveHandler tb.KeyPress, AddressOf DataGridViewTextBox_KeyPress
            'キー入力ハンドラを追加する
            If dgv.CurrentCell.OwningColumn.Name = "Column2" Then
                '列名が"Column2"の時
                AddHandler tb.KeyPress, AddressOf DataGridViewTextBox_KeyPress
                main.fInputpropertyCtrl = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters keys by the inputMode chosen in CellEnter: time-code rows allow digits, backspace,
    ''' ':' and '.', while channel rows allow only digits and backspace. Setting Handled drops the
    ''' key before it reaches the text box.
    ''' </summary>
    Private Sub DataGridViewTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case inputMode
            Case Def.PROPERTY_INPUT_MODE.TIME_CODE
                ' 入力されたキーは半角数字かどうかを調べる
                If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack And e.KeyChar <> ":"c And e.KeyChar <> "."c Then
                    ' 許可されていないキーの入力をキャンセルする
                    e.Handled = True
                End If
            Case Def.PROPERTY_INPUT_MODE.INT_NUM
                ' 入力されたキーは半角数字かどうかを調べる
                If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack Then
                    ' 許可されていないキーの入力をキャンセルする
                    e.Handled = True
                End If
        End Select
    End Sub

    '**************************************
    ' グリッドビューを更新する
    '**************************************
    Public Sub updateGridView()
        ' Control.Update only paints regions that are already invalidated; it does not invalidate
        ' anything itself.
        DataGridView.Update()
    End Sub

End Class
