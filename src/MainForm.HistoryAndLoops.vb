' Form logic for the timeline graph view, the recent-file history and loop groups over color
' objects. The two graph-shape handlers and the time-move buttons change layout or scroll position
' and then call refreshView. Mouse-up ends a drag by collecting the objects inside the dragged
' time range into rangeObjectList, which the loop commands then turn into a loop group. The
' history is an in-memory list mirrored to a binary file after each change and to the File menu,
' whose item order must match the list. The device settings are read and written with USB control
' transfers.
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output arguments are ByRef, so a caller invoking this through Invoke gets the buffer, byte
    ''' count and success flag back in the same variables.
    ''' </summary>
    Private Delegate Sub ReadFromDeviceDelegate(ByVal pipeID As Byte, ByVal bufferLength As UInt32, ByRef buffer As Byte(), ByRef lengthTransferred As UInt32, ByRef success As Boolean)
    Public Delegate Sub refreshViewDelegate()
    Public Delegate Sub simulateTickDelegate()
    Public Delegate Sub updateColorOffsetDelegate(ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)
    Public Delegate Sub updateDelegate()

    Public Enum transStepStates
        TRANS_STEP_BEFORE_START = 0
    End Enum

    ''' <summary>
    ''' Returns the timecode split into segments with a unit suffix on each. When cutFlag is set and
    ''' time is positive but under an hour, leading zero fields are omitted by picking a shorter
    ''' format.
    ''' </summary>
    Private Function getUnitsTimeCodeString(ByVal time As Int32, ByVal cutFlag As Boolean) As String()
        Dim cnt As Int32 = 0, TimecodeFormat = "H:m:s:f"

        If time > 0 And cutFlag = True AndAlso time < Def.ONE_HOUR Then
            ' At or above ONE_HOUR \ 60 (one minute) minutes are kept; below that only seconds and
            ' frames remain.
            If time >= Def.ONE_HOUR \ 60 Then
                TimecodeFormat = "m:s:f"
            Else
                TimecodeFormat = "s:f"
            End If
        End If

        Dim timeStr = Common.timeCodeIntegerToString(time, TimecodeFormat)
        ' Dots are turned into colons so every field, including the fractional part, becomes its
        ' own array element.
        timeStr = timeStr.Replace("."c, ":"c)

        Dim arr = timeStr.Split(":"c)

        ' Suffixes are applied from the last segment backward, so the final segment always gets
        ' TimecodeUnits(0), the one before it TimecodeUnits(1), and so on.
        For index = arr.Count - 1 To 0 Step -1
            arr(index) = arr(index).PadLeft(2, "0"c) & TimecodeUnits(cnt)
            cnt += 1
        Next

        ' If any segment reads "00f", the last element is dropped; because suffixes run backward,
        ' that is always the segment that took TimecodeUnits(0).
        If Array.IndexOf(arr, "00f") <> -1 Then
            Array.Resize(arr, arr.Count - 1)
        End If

        getUnitsTimeCodeString = arr
    End Function

    Private Function getCircleStartTime() As Int32
        ' Each scroll step is a quarter of circleTime. For example, Value 8 with circleTime 1000
        ' gives 8 * 250 = 2000. The division yields a Double, and assigning it to the Int32 result
        ' rounds it.
        getCircleStartTime = graphScrollBar.Value * (circleTime / 4)
    End Function

    Private Sub ToolStripMenuItem_Setting_GraphShape_Ellipse_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Setting_GraphShape_Ellipse.Click
        ' Does nothing if the ellipse shape is already checked; otherwise it switches the two menu
        ' checks so they stay exclusive.
        If ToolStripMenuItem_Setting_GraphShape_Ellipse.Checked <> True Then
            ToolStripMenuItem_Setting_GraphShape_Ellipse.Checked = True
            ToolStripMenuItem_Setting_GraphShape_TrueCircle.Checked = False

            graphAreaPanel.Size = New Size(620 * windowWidthMag, 310 * windowHeightMag)
            ' Centers the resized panel inside graphAreaBasePanel. Sizes and button positions are
            ' scaled by the window magnification factors so the layout follows the window size.
            graphAreaPanel.Location = New Point(graphAreaBasePanel.Size.Width / 2 - graphAreaPanel.Size.Width / 2, graphAreaBasePanel.Size.Height / 2 - graphAreaPanel.Size.Height / 2)
            TimeMoveLeftButton.Location = New Point(275 * windowWidthMag, 128 * windowHeightMag)
            TimeMoveRightButton.Location = New Point(308 * windowWidthMag, 128 * windowHeightMag)

            refreshView()
        End If
    End Sub

    Private Sub ToolStripMenuItem_Setting_GraphShape_TrueCircle_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Setting_GraphShape_TrueCircle.Click
        ' Mirrors the ellipse handler with a square 480x480 panel, and moves the time buttons
        ' higher to fit the taller panel.
        If ToolStripMenuItem_Setting_GraphShape_TrueCircle.Checked <> True Then
            ToolStripMenuItem_Setting_GraphShape_TrueCircle.Checked = True
            ToolStripMenuItem_Setting_GraphShape_Ellipse.Checked = False

            graphAreaPanel.Size = New Size(480 * windowWidthMag, 480 * windowHeightMag)
            graphAreaPanel.Location = New Point(graphAreaBasePanel.Size.Width / 2 - graphAreaPanel.Size.Width / 2, graphAreaBasePanel.Size.Height / 2 - graphAreaPanel.Size.Height / 2)
            TimeMoveLeftButton.Location = New Point(275 * windowWidthMag, 43 * windowHeightMag)
            TimeMoveRightButton.Location = New Point(308 * windowWidthMag, 43 * windowHeightMag)

            refreshView()
        End If
    End Sub

    Private Sub TimeMoveRightButton_Click(sender As Object, e As EventArgs) Handles TimeMoveRightButton.Click
        '右移動
        If graphScrollBar.Value < graphScrollBar.Maximum - 4 Then
            graphScrollBar.Value += 4
        Else
            graphScrollBar.Value = graphScrollBar.Maximum
        End If

        refreshView()
    End Sub

    Private Sub TimeMoveLeftButton_Click(sender As Object, e As EventArgs) Handles TimeMoveLeftButton.Click
        '左移動
        If graphScrollBar.Value > 4 Then
            graphScrollBar.Value -= 4
        Else
            graphScrollBar.Value = 0
        End If

        refreshView()
    End Sub

    '座標軸パネルMouseUp
    Private Sub graphAreaPanel_ForcingMouseUp()
        Dim fMatchCommandFlag As Boolean = False, fMatchCommandFlagLast As Boolean = False

        '右クリックメニュー復帰
        graphAreaPanel.ContextMenuStrip = graphAreaPanelContextMenuStrip

        ' Releases any cursor clipping set during the drag and restores the normal cursor.
        Cursor.Clip = Rectangle.Empty
        Cursor.Current = Cursors.Default

        If fDragging Then
            ' The drag may have run right to left, so the bounds are ordered first.
            Dim startTime As Int32 = Math.Min(rangeStart, rangeEnd)
            Dim endTime As Int32 = Math.Max(rangeStart, rangeEnd)

            grabObjectsLength = 0

            If startTime > Def.NONE And endTime > Def.NONE Then
                ' Both rectangles use fixed vertical bands (0..10 and 3..9), so Contains tests
                ' only time containment. With a range of 100..500, an object spanning 150..400 is
                ' added, but one spanning 50..400 is not.
                Dim r As New Rectangle(startTime, 0, endTime - startTime, 10)

                For i = 0 To colorObjectList.Count - 1
                    With colorObjectList(i)
                        Dim rInc As New Rectangle(.StartTime, 3, .EndTime - .StartTime, 6)
                        If r.Contains(rInc) Then
                            rangeObjectList.Add(i)
                        End If
                    End With
                Next
            End If

        End If

        fDragging = False
        rangeStart = Def.NONE
        rangeEnd = Def.NONE

        ' A single grabbed object is shown in the property control; when several are grabbed, the
        ' control is cleared.
        If grabObjectIdList.Count > 0 Then
            If grabObjectIdList.Count = 1 Then
                SimpleColorObjectPropertyControl.setObjectProperty(colorObjectList(grabObjectIdList(0)), selectObjectId)
            Else
                SimpleColorObjectPropertyControl.clearObjectProperty()
            End If
        End If

        grabObjectIdList.Clear()

        ' Both bounds were reset to Def.NONE just above, so this branch hides RangeLabel.
        If rangeStart = rangeEnd Then
            rangeStart = Def.NONE
            rangeEnd = Def.NONE
            RangeLabel.Visible = False
        End If

        updateColorObjectFadeParameter(False)
        refreshView()

        fForcingMouseUp = True
    End Sub

    ''' <summary>
    ''' Writes a length-prefixed UTF-8 string: a 4-byte Int32 byte count followed by the bytes.
    ''' readString reads the same layout.
    ''' </summary>
    Public Sub writeString(ByVal br As BinaryWriter, ByVal str As String)
        Dim dat As Byte() = System.Text.Encoding.UTF8.GetBytes(str)

        br.Write(dat.Length)
        br.Write(dat)
    End Sub

    ''' <summary>
    ''' Reads the Int32 byte count at cnt, then decodes that many UTF-8 bytes. cnt is advanced past
    ''' both parts, so repeated calls walk through consecutive strings.
    ''' </summary>
    Public Function readString(ByVal dat As Byte(), ByRef cnt As Int32)
        Dim len As Int32 = BitConverter.ToInt32(dat, cnt)

        cnt += 4

        Dim str As String = System.Text.Encoding.UTF8.GetString(dat, cnt, len)

        cnt += len

        Return str
    End Function

    Private Sub addFileHistoryList(ByVal path As String)
        Dim dat As List(Of Byte) = New List(Of Byte)
        Dim index As Int32

        ' Keeps at most five entries: a new path arriving when the list is full evicts the oldest
        ' entry at the end. A path already present evicts nothing because it is only moved.
        If fileHistory.Count >= 5 And fileHistory.IndexOf(path) < 0 Then
            fileHistory.RemoveAt(fileHistory.Count - 1)
        End If

        index = fileHistory.IndexOf(path)

        ' Puts the path at the front. For example, [A,B,C,D,E] plus F gives [F,A,B,C,D], and
        ' [A,B,C,D,E] plus C gives [C,A,B,D,E].
        If index >= 0 Then
            fileHistory.RemoveAt(index)
            fileHistory.Insert(0, path)
        Else
            fileHistory.Insert(0, path)
        End If

        updateFileHistoryDropDownList()

        ' FileMode.Create overwrites the history file. It holds one count byte followed by each
        ' path in list order, written with writeString.
        openBinaryFile(GetAppPath() & "\" & fileHistoryFile, FileMode.Create)

        binaryWriter.Write(CByte(fileHistory.Count))

        For i = 0 To fileHistory.Count - 1
            writeString(binaryWriter, fileHistory(i))
        Next


        closeBinaryFile()
    End Sub

    ''' <summary>
    ''' Removes the entry and rewrites the history file in the same format as addFileHistoryList.
    ''' The menu is not rebuilt here; callers call updateFileHistoryDropDownList themselves.
    ''' </summary>
    Private Sub removeFileHistoryList(ByVal index As Int32)
        fileHistory.RemoveAt(index)

        openBinaryFile(GetAppPath() & "\" & fileHistoryFile, FileMode.Create)

        binaryWriter.Write(CByte(fileHistory.Count))

        For i = 0 To fileHistory.Count - 1
            writeString(binaryWriter, fileHistory(i))
        Next

        closeBinaryFile()
    End Sub

    Private Sub updateFileHistoryDropDownList()
        Dim item_ As ToolStripItem

        ' Menu items are rebuilt in fileHistory order. HistoryItem_Click relies on this, since it
        ' uses an item's position in the menu as its fileHistory index.
        ToolStripMenuItem_File_History.DropDownItems.Clear()

        For i = 0 To fileHistory.Count - 1
            item_ = ToolStripMenuItem_File_History.DropDownItems.Add(fileHistory(i))
            AddHandler item_.Click, New EventHandler(AddressOf HistoryItem_Click)
        Next
    End Sub

    Private Sub HistoryItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim item_ As ToolStripItem = CType(sender, ToolStripItem)

        ' A missing file is reported and removed from both the history file and the menu, without
        ' touching the current project.
        If File.Exists(fileHistory(ToolStripMenuItem_File_History.DropDownItems.IndexOf(item_))) = False Then
            okDialog.setParameter("", "選択したファイルが見つかりませんでした。" & ControlChars.NewLine & "履歴から削除します。")
            okDialog.ShowDialog()
            removeFileHistoryList(ToolStripMenuItem_File_History.DropDownItems.IndexOf(item_))
            updateFileHistoryDropDownList()
            Exit Sub
        End If

        ' Loading replaces the current project, so the user must confirm first.
        okCancelDialog.setParameter("", "現在のデータはクリアされます。" & ControlChars.NewLine & "よろしいですか？")
        If okCancelDialog.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        initProjectParameter()

        filePath = fileHistory(ToolStripMenuItem_File_History.DropDownItems.IndexOf(item_))
        readFile(filePath, -1)

        Dim loaded As Boolean = False
        Try
            ' An exception during parsing resets the project parameters and leaves loaded False,
            ' so both failures and exceptions take the same error path.
            loaded = analyzeProjectData(byteBuffer.toArray)
        Catch ex As Exception
            initProjectParameter()
        End Try
        If loaded = False Then
            filePath = "無題"
            okDialog.setParameter("エラー", "ファイルの読み込みに失敗しました。")
            okDialog.ShowDialog()
            Exit Sub
        End If

        updateFormTitle()

        ' A successful load moves the path to the top of the history.
        addFileHistoryList(filePath)

        refreshView()

        okDialog.setParameter("", "ファイルの読み込みが完了しました。")
        okDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Enables or disables the scroll bar, time-pattern buttons, simulation buttons, time-move
    ''' buttons, ToolStripMenuItem and colorBox together with one flag.
    ''' </summary>
    Public Sub switchSimulateControl(flag As Boolean)
        graphScrollBar.Enabled = flag

        TimePatternButton_0.Enabled = flag
        TimePatternButton_1.Enabled = flag
        TimePatternButton_2.Enabled = flag
        TimePatternButton_3.Enabled = flag
        TimePatternButton_4.Enabled = flag
        TimePatternButton_5.Enabled = flag
        TimePatternButton_6.Enabled = flag
        TimePatternButton_7.Enabled = flag
        TimePatternButton_8.Enabled = flag
        TimePatternButton_9.Enabled = flag
        TimePatternButton_10.Enabled = flag
        TimePatternButton_11.Enabled = flag

        simulateResetButton.Enabled = flag

        graphScrollBar.Enabled = flag
        ToolStripMenuItem.Enabled = flag

        SimulationControlPanel.aButton.Enabled = flag
        SimulationControlPanel.bButton.Enabled = flag

        TimeMoveLeftButton.Enabled = flag
        TimeMoveRightButton.Enabled = flag

        colorBox.Enabled = flag
    End Sub

    Private Sub ToolStripMenuItem_Setting_SetParam_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Setting_SetParam.Click
        Dim pset As ParameterSetDialog = New ParameterSetDialog(frmMy)

        Dim level, gamma, frequency As Int32
        level = 0
        gamma = 0
        frequency = 0

        ' Allocates a 7-element buffer (indices 0..6) for vendor control request &H4. Index 0 is
        ' not used below.
        ReDim readData(6)

        Dim rd(1) As Byte

        myWinUsbDevice.Do_Control_Read_Transfer(readData, &H4, 0, 0, readData.Length)

        ' The device sends each value high byte first, so the two bytes are swapped into rd before
        ' the little-endian BitConverter reads them.
        rd(0) = readData(2)
        rd(1) = readData(1)

        level = BitConverter.ToInt16(rd, 0)

        rd(0) = readData(4)
        rd(1) = readData(3)

        ' The stored gamma is offset by 10 and frequency by 1. For example, bytes 3 and 4 equal to
        ' 0 and 12 give a gamma of 12 - 10 = 2.
        gamma = BitConverter.ToInt16(rd, 0) - 10

        rd(0) = readData(6)
        rd(1) = readData(5)

        frequency = BitConverter.ToInt16(rd, 0) - 1

        ' Negative results, such as a raw gamma below 10, are clamped to 0 before being shown in
        ' the dialog.
        If level < 0 Then
            level = 0
        End If

        If gamma < 0 Then
            gamma = 0
        End If

        If frequency < 0 Then
            frequency = 0
        End If

        pset.setParameters(level, gamma, frequency)

        pset.ShowDialog()
    End Sub

    Public Sub sendSettingParameter(level As Int32, gamma As Int32, frequency As Int32)
        ' Packs gamma into the high byte and frequency into the low byte. For example, gamma 2 and
        ' frequency 3 give &H0203. level travels as a separate request argument with vendor
        ' request &H70.
        Dim buf As Int32 = gamma << 8

        buf = buf Or frequency
        myWinUsbDevice.Do_Control_VendorRequest(&H70, level, buf, 0)
    End Sub

    ''' <summary>
    ''' Returns the index of the object with the latest StartTime strictly before time, or Def.NONE
    ''' if there is none. The early Exit For assumes colorObjectList is sorted by StartTime. For
    ''' example, starts of 0, 100 and 300 with time 250 give index 1.
    ''' </summary>
    Private Function getFasterNearObjectIndex(time As Int32) As Int32
        ' Starting nearLen at timeline_len means an object starting timeline_len or more before
        ' time is never chosen.
        Dim nearLen As Int32 = timeline_len, index As Int32 = Def.NONE, i As Int32

        For i = 0 To colorObjectList.Count - 1
            If colorObjectList(i).StartTime < time Then
                If time - colorObjectList(i).StartTime < nearLen Then
                    nearLen = time - colorObjectList(i).StartTime
                    index = i
                End If
            Else
                Exit For
            End If
        Next

        getFasterNearObjectIndex = index
    End Function

    Public Sub removeColorObject(index As Int32, fUpdate As Boolean)
        Dim li As Int32, memberIdx As Int32, li2 As Int32, memberIdx2 As Int32, i As Int32
        Dim removedObject As Object 'SimpleColorObject
        removedObject = colorObjectList(index)

        colorObjectList.Remove(removedObject)

        ' Any loop group that contains the removed index is deleted entirely. The scan runs
        ' backward so RemoveAt does not shift groups that have not been visited yet.
        For li = colorLoopList.Count - 1 To 0 Step -1
            For memberIdx = 0 To colorLoopList(li).Count - 1
                If colorLoopList(li).IndexOf(index) > -1 Then
                    colorLoopList.RemoveAt(li)
                    Exit For
                End If
            Next
        Next

        ' Object indices above the removed one shift down by one, so the surviving groups still
        ' name the same objects. For example, after removing index 2, a group {3,5} becomes {2,4}.
        For li2 = colorLoopList.Count - 1 To 0 Step -1
            For memberIdx2 = 0 To colorLoopList(li2).Count - 1
                If colorLoopList(li2)(memberIdx2) > index Then
                    colorLoopList(li2)(memberIdx2) -= 1
                End If
            Next
        Next

        ' When the last object is removed, every loop group is cleared as well.
        If colorObjectList.Count = 0 Then
            For i = colorLoopList.Count - 1 To 0 Step -1
                colorLoopList.RemoveAt(i)
            Next
        End If

        ' fSort is set so that the refresh re-sorts the list; getFasterNearObjectIndex depends on
        ' that ordering.
        If fUpdate Then
            fSort = True
            refreshView()
        End If
    End Sub

    Private Sub graphAreaPanelContextMenuStrip_ObjectLoop_Click(sender As Object, e As EventArgs) Handles graphAreaPanelContextMenuStrip_ObjectLoop.Click
        ' No more than LOOP_MAX loop groups can be created.
        If colorLoopList.Count >= Def.LOOP_MAX Then
            okDialog.setParameter("", "設定可能な最大数[" & Def.LOOP_MAX & "]を超えています。")
            okDialog.ShowDialog()
            Exit Sub
        End If

        ' A non-empty drag selection takes priority; otherwise only the single selected object is
        ' looped.
        If rangeObjectList.Count = 0 Then
            selectObjectLoop()
        Else
            rangeObjectLoop()
        End If
    End Sub

    Private Sub graphAreaPanelContextMenuStrip_LoopRelease_Click(sender As Object, e As EventArgs) Handles graphAreaPanelContextMenuStrip_LoopRelease.Click
        Dim i As Int32, index As Int32 = Def.NONE

        okCancelDialog.setParameter("", "選択されているオブジェクトが登録されているループグループを削除します。" & ControlChars.NewLine & "宜しいですか？")
        If okCancelDialog.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Only the first group containing selectObjectId is removed. Both loop builders refuse
        ' objects that are already looped, so an object belongs to at most one group.
        For i = 0 To colorLoopList.Count - 1
            If colorLoopList(i).IndexOf(selectObjectId) > -1 Then
                index = i
                Exit For
            End If
        Next

        If index = Def.NONE Then
            Exit Sub
        End If

        colorLoopList.RemoveAt(index)

        refreshView()
    End Sub

    ''' <summary>
    ''' Creates a one-member group from selectObjectId, unless that object is already a member of
    ''' any existing group.
    ''' </summary>
    Private Sub selectObjectLoop()
        Dim fNotLooped As Boolean = True, newLoop As List(Of Int32) = New List(Of Int32)
        Dim loopIdx As Int32, memberIdx As Int32, cl As Int32

        newLoop.Add(selectObjectId)

        For loopIdx = 0 To colorLoopList.Count - 1
            For memberIdx = 0 To colorLoopList(loopIdx).Count - 1
                If newLoop.IndexOf(colorLoopList(loopIdx)(memberIdx)) > -1 Then
                    fNotLooped = False
                    Exit For
                End If
            Next

            If fNotLooped = False Then
                Exit For
            End If
        Next

        If fNotLooped = True Then
            colorLoopList.Add(New List(Of Int32))

            For cl = 0 To newLoop.Count - 1
                colorLoopList(colorLoopList.Count - 1).Add(newLoop(cl))
            Next
        Else
            okDialog.setParameter("", "すでにループ登録されているオブジェクトが含まれています。")
            okDialog.ShowDialog()
        End If

        refreshView()
    End Sub

    ''' <summary>
    ''' Adds all range-selected objects as one new group, in rangeObjectList order. The group is
    ''' rejected as a whole if any of them is already looped.
    ''' </summary>
    Private Sub rangeObjectLoop()
        Dim startTime As Int32 = Math.Min(rangeStart, rangeEnd), endTime As Int32 = Math.Max(rangeStart, rangeEnd)
        Dim fNotLooped As Boolean = True
        Dim loopIdx As Int32, memberIdx As Int32

        For loopIdx = 0 To colorLoopList.Count - 1
            For memberIdx = 0 To colorLoopList(loopIdx).Count - 1
                If rangeObjectList.IndexOf(colorLoopList(loopIdx)(memberIdx)) > -1 Then
                    fNotLooped = False
                    Exit For
                End If
            Next

            If fNotLooped = False Then
                Exit For
            End If
        Next

        If fNotLooped = True Then
            colorLoopList.Add(New List(Of Int32))

            For loopIdx = 0 To rangeObjectList.Count - 1
                colorLoopList(colorLoopList.Count - 1).Add(rangeObjectList(loopIdx))
            Next
        Else
            okDialog.setParameter("", "すでにループ登録されているオブジェクトが含まれています。")
            okDialog.ShowDialog()
        End If

        refreshView()
    End Sub

    Public Function getLoopPlayLastColor(loopIndex, timeIndex) As Color
        Dim loopStartTime As Int32, loopEndTime As Int32
        ' A loop spans from its first member's StartTime to its last member's EndTime. The members
        ' were added in list order, so these are its earliest and latest objects.
        loopStartTime = colorObjectList(colorLoopList(loopIndex)(0)).StartTime
        loopEndTime = colorObjectList(colorLoopList(loopIndex)(colorLoopList(loopIndex).Count - 1)).EndTime
        Dim loopTimelineLength As Int32 = loopEndTime - loopStartTime
        ' Converts the absolute time into an offset within one loop pass. For example, a loop from
        ' 100 to 400 with timeIndex 750 gives (750 - 100) Mod 300 = 50.
        Dim playIndex = (timeIndex - colorObjectList(colorLoopList(loopIndex)(0)).StartTime) Mod loopTimelineLength
        Dim lastTime As Int32, lastColor As Color

        lastTime = loopStartTime
        ' Members are scanned from last to first, comparing the offset against each member's
        ' StartTime, EndTime and FadeInTime.
        For z As Int32 = colorLoopList(loopIndex).Count - 1 To 0 Step -1
            If colorObjectList(colorLoopList(loopIndex)(z)).StartTime > playIndex Then
                If playIndex < colorObjectList(colorLoopList(loopIndex)(z)).EndTime And colorObjectList(colorLoopList(loopIndex)(z)).FadeInTime > 0 Then

                End If
            End If
        Next
    End Function
End Class
