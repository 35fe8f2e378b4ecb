' Lets the user drag a colour from a palette bitmap onto the circular time graph, and handles
' clicks, drags and double-clicks on that graph to select, range-select and edit colour objects. A
' colour drag runs from colorBox_MouseDown (start the grab) through colorBox_MouseMove (track the
' time under the cursor) to colorBox_MouseUp (insert the object). Graph clicks run through
' graphAreaPanel_MouseDown, which fills grabObjectIdList, grabObjectPercentageList and the range
' fields, to graphAreaPanel_MouseUp, which turns a drag into rangeObjectList and resets the grab
' state. indexOfTimeLine, added to getCircleStartTime(), is the shared cursor time that these
' handlers read but do not compute.
Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the per-user settings folder as ApplicationData\CompanyName\ProductName.
    ''' </summary>
    Private Function GetAppPath() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.CompanyName & "\" & Application.ProductName)
    End Function

    Private Sub colorBox_MouseDown(sender As Object, e As MouseEventArgs) Handles colorBox.MouseDown
        ' At most OBJECT_MAX objects may exist, so a grab is refused once the list holds that many.
        If colorObjectList.Count + 1 > Def.OBJECT_MAX Then
            okDialog.setParameter("", "オブジェクト配置数が最大な為、新規で配置する事が出来ません。")
            okDialog.ShowDialog()
            Return
        End If
        ' A grab starts only when the pixel is not fully transparent, which is the all-zero ARGB
        ' value, so clicking the empty parts of the palette does nothing.
        grabColor = palette_bmp.GetPixel(e.X, e.Y)
        If grabColor <> Color.FromArgb(0, 0, 0, 0) Then
            Cursor.Current = Cursors.Hand
            isGrabColor = True
        End If
    End Sub

    Private Sub colorBox_MouseMove(sender As Object, e As MouseEventArgs) Handles colorBox.MouseMove
        ' The move events keep coming to colorBox while the button is held, because WinForms
        ' captures the mouse on button down. The cursor is therefore mapped into graph-panel
        ' coordinates to see whether it is over the graph.
        Dim mousePoint As Point = graphAreaPanel.PointToClient(Cursor.Position)
        If isGrabColor Then
            grabColorPanel.Visible = True
            grabColorPanel.BringToFront()
            ' The floating swatch follows the cursor in form client coordinates, so it can cross
            ' from the palette onto the graph.
            grabColorPanel.Location = PointToClient(Cursor.Position)
            If New Rectangle(0, 0, graphAreaPanel.Width, graphAreaPanel.Height).Contains(mousePoint) Then
                ' The value from getGraphAreaPanelMousePointDeglee is scaled by ms_width. The
                ' integer copy is used for object times and the label; the Double copy is kept for
                ' precise edge hit-testing in graphAreaPanel_MouseDown.
                indexOfTimeLine = Math.Truncate(getGraphAreaPanelMousePointDeglee(mousePoint.X, mousePoint.Y) * ms_width)
                indexOfTimeLineDouble = getGraphAreaPanelMousePointDeglee(mousePoint.X, mousePoint.Y) * ms_width
                activeTimelineLabel.Text = Common.timeCodeIntegerToString(getCircleStartTime() + indexOfTimeLine, "H:m:s:f")
            End If
        End If
    End Sub

    Private Sub colorBox_MouseUp(sender As Object, e As MouseEventArgs) Handles colorBox.MouseUp
        Dim mousePoint As Point = graphAreaPanel.PointToClient(Cursor.Position)
        ' Uses the indexOfTimeLine left by the last MouseMove, so the drop time is where the
        ' cursor was last seen over the graph.
        Dim newObjectStartTime As Integer = getCircleStartTime() + indexOfTimeLine
        If isGrabColor And New Rectangle(0, 0, graphAreaPanel.Width, graphAreaPanel.Height).Contains(mousePoint) Then
            ' The new object is added only if the span from its start to start + newObjectLength
            ' overlaps no existing object; Def.NONE appears to mean no object is excluded from the
            ' check.
            If checkColorObjectTimeIntersects(newObjectStartTime, newObjectStartTime + newObjectLength, Def.NONE) = False Then
                colorObjectList.Add(New SimpleColorObject(newObjectStartTime, newObjectStartTime + newObjectLength))
                ' After the add, the object's index is looked up again by its time span rather
                ' than assumed to be the last index, because fSort marks the list for time
                ' ordering.
                fSort = True
                Dim i_obj As Integer = getColorObjectIndex(newObjectStartTime, newObjectStartTime + newObjectLength)
                Dim o_obj As Object = colorObjectList(i_obj)
                ' When an earlier object exists, the fade-in colour comes from that object's
                ' fade-out colour if the new object's FadeOutTime is nonzero, and otherwise from
                ' that object's base colour.
                If colorObjectList.Count > 1 AndAlso i_obj > 0 Then
                    If o_obj.FadeOutTime <> 0 Then
                        o_obj.FadeInColor = colorObjectList(i_obj - 1).FadeOutColor
                    Else
                        o_obj.FadeInColor = colorObjectList(i_obj - 1).BaseColor
                    End If
                End If
                o_obj.baseColor = grabColor
                paletteWindow.addHistory(grabColor)
                refreshView()
            Else
                okDialog.setParameter("", "すでにオブジェクトが存在するため配置出来ませんでした。")
                okDialog.ShowDialog()
            End If
        End If
        ' This cleanup runs on every release, whether or not the drop landed on the graph, so a
        ' grab can never stay active.
        grabColorPanel.Visible = False
        Cursor.Current = Cursors.Default
        fTimerScrollRun = False
        isGrabColor = False
        updateColorObjectFadeParameter(False)
    End Sub

    Private Sub grabColorPanel_paint(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        ' Fills the whole floating panel with the grabbed colour, so it works as a drag preview.
        Using br As New SolidBrush(grabColor)
            g.FillRectangle(br, 0, 0, grabColorPanel.Width, grabColorPanel.Height)
        End Using
    End Sub

    Private Sub colorBox_Paint(sender As Object, e As PaintEventArgs) Handles colorBox.Paint
        Dim g As Graphics = e.Graphics
        g.DrawImage(palette_bmp, 0, 0)
    End Sub

    Private Sub ToolStripMenuItem_Help_VersionInformation_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Help_VersionInformation.Click
        ' When the device is present, the version is requested over USB with a vendor request
        ' followed by a 10-byte bulk read in GET_VERSION mode. Otherwise the window shows the
        ' application version with the failure text straight away.
        If myDeviceDetected = True Then
            readBulkMode = Def.READ_BULK_MODE.GET_VERSION
            farmVersion = ""
            fShowVersionWindow = True
            ' ReDim with an upper bound of 10 gives an 11-element buffer.
            ReDim gbytRead_Buff(10)
            myWinUsbDevice.Do_Control_VendorRequest(86, 0)
            ReadDataViaBulkTransfer(10)
        Else
            versionWindow.setVersionText(Def.APP_VERSION, SYSTEM_VERSION_GET_FAILD)
            versionWindow.ShowDialog()
        End If
    End Sub

    Private Sub graphScrollBar_Scroll(sender As Object, e As ScrollEventArgs) Handles graphScrollBar.Scroll
        refreshView()
    End Sub

    Public Sub refreshView()
        ' Any thread may call this. Calls from other threads are marshalled onto the UI thread
        ' before the panels are touched.
        If Me.InvokeRequired Then
            Me.Invoke(New refreshViewDelegate(AddressOf refreshView))
            Return
        End If
        ' Fade parameters are recomputed only after loading has completed (loadComp), so no
        ' recalculation runs while the object list is still being filled.
        If loadComp Then
            updateColorObjectFadeParameter(False)
        End If
        colorOffsetPanel.Refresh()
        graphAreaPanel.Refresh()
        graphAreaBasePanel.Refresh()
    End Sub

    Private Sub updateFormTitle()
        ' Shows only the part of the path after the last backslash. If there is no backslash,
        ' LastIndexOf returns -1, so the whole path is shown.
        Me.Text = "ColorControllerLite (" & filePath.Substring(filePath.LastIndexOf("\"c) + 1) & ")"
    End Sub

    Private Sub drawStringTopCenter(g As Graphics, ft As Font, brush As SolidBrush, str As String, x As Integer, y As Integer)
        ' An empty string is skipped, so there is no zero-length range to measure.
        If str = "" Then
            Return
        End If
        Dim ranges As CharacterRange() = New CharacterRange() {New CharacterRange(0, str.Length)}
        Dim format As New StringFormat()
        format.SetMeasurableCharacterRanges(ranges)
        ' Measures the rendered width inside a 1000×1000 layout box, then draws the text starting
        ' half that width left of x, which centres it horizontally while y stays the top edge.
        Dim regions As Region() = g.MeasureCharacterRanges(str, ft, New RectangleF(0, 0, 1000, 1000), format)
        Dim rect As RectangleF = regions(0).GetBounds(g)
        g.DrawString(str, ft, brush, x - rect.Width / 2.0F, y, format)
    End Sub

    Private Sub graphAreaPanel_DoubleClick(sender As Object, e As EventArgs) Handles graphAreaPanel.DoubleClick
        Dim o_obj As Object = Me.getContaintsViewObject(indexOfTimeLine)
        If Not o_obj Is Nothing Then
            ' The palette opens only when the double-clicked object is the one already selected by
            ' the preceding MouseDown.
            If colorObjectList.IndexOf(o_obj) = selectObjectId Then
                ' MouseDown clipped the cursor to the graph panel, so the clip is released first;
                ' otherwise the dialog could not be reached with the mouse.
                Cursor.Clip = Rectangle.Empty
                Cursor.Current = Cursors.Default
                With Me
                    .paletteWindow.setColorParam(o_obj.BaseColor)
                    If .paletteWindow.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        o_obj.BaseColor = .paletteWindow.getColor()
                        .Refresh()
                        refreshView()
                    End If
                End With
            End If
        End If
    End Sub

    Private Sub graphAreaPanel_MouseUp(sender As Object, e As MouseEventArgs) Handles graphAreaPanel.MouseUp
        ' fForcingMouseUp suppresses exactly one release, then clears itself.
        If fForcingMouseUp Then
            fForcingMouseUp = False
            Return
        End If
        ' Restores the normal context menu, which an Alt+right-click in MouseDown may have swapped
        ' for an empty one.
        graphAreaPanel.ContextMenuStrip = graphAreaPanelContextMenuStrip
        Cursor.Clip = Rectangle.Empty
        Cursor.Current = Cursors.Default
        If fDragging Then
            'マウスドラッグ中ならばオブジェクト選択する
            Dim rangeMin As Integer = Math.Min(rangeStart, rangeEnd)
            Dim rangeMax As Integer = Math.Max(rangeStart, rangeEnd)
            grabObjectsLength = 0
            If rangeMin > Def.NONE And rangeMax > Def.NONE Then
                ' Both rectangles are in time units on the x-axis. The object strip (y 3–9) always
                ' lies inside the range strip (y 0–10) vertically, so Contains reduces to full
                ' time containment. For example, with a range of 100–500, an object at 150–400 is
                ' selected but one at 450–600 is not.
                Dim rangeRect As Rectangle = New Rectangle(rangeMin, 0, rangeMax - rangeMin, 10)
                For index = 0 To colorObjectList.Count - 1
                    Dim o_obj As Object = colorObjectList(index)
                    Dim o_objectRect As Rectangle = New Rectangle(o_obj.StartTime, 3, o_obj.EndTime - o_obj.StartTime, 6)
                    If rangeRect.Contains(o_objectRect) Then
                        rangeObjectList.Add(index)
                    End If
                    o_obj = Nothing
                Next
            End If
        End If
        fDragging = False
        rangeStart = Def.NONE
        rangeEnd = Def.NONE
        ' A single grabbed object stays shown in the property control; grabbing several clears it,
        ' because there is no single object to display.
        If grabObjectIdList.Count > 0 Then
            If grabObjectIdList.Count = 1 Then
                SimpleColorObjectPropertyControl.setObjectProperty(colorObjectList(grabObjectIdList(0)), selectObjectId)
            Else
                SimpleColorObjectPropertyControl.clearObjectProperty()
            End If
        End If
        grabObjectIdList.Clear()

        If rangeStart = rangeEnd Then
            rangeStart = Def.NONE
            rangeEnd = Def.NONE
            Me.RangeLabel.Visible = False
        End If
        updateColorObjectFadeParameter(False)
        refreshView()
    End Sub

    Private Sub graphAreaPanel_MouseDown(sender As Object, e As MouseEventArgs) Handles graphAreaPanel.MouseDown
        Dim hitObject As Object = Nothing
        Dim hitSW As Boolean = False
        ' No editing is allowed during simulation.
        If isSimulate Then
            Return
        End If
        If Not My.Computer.Keyboard.AltKeyDown Then
            'Altキー無し
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' A plain right-click returns at once, so the panel's context menu opens normally.
                closeContextMenu = False
                Return
            End If
        End If
        Dim baseIndex As Integer
        Dim viewStartTime As Integer = getCircleStartTime()
        mouseDownPoint = e.Location
        If My.Computer.Keyboard.AltKeyDown Then
            'Altキー同時
            If e.Button = Windows.Forms.MouseButtons.Left Then
                'シミュレートA地点
                If SimulationControlPanel.getAbuttonStatus = True Then
                    simulate_A_point = viewStartTime + indexOfTimeLine
                    simulateTotalCounter = simulate_A_point
                    Me.refreshView()
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                'シミュレートB地点
                If SimulationControlPanel.getBbuttonStatus = True Then
                    ' An empty menu is set so that the Alt+right-click that sets point B opens no
                    ' real menu; MouseUp puts the real menu back.
                    graphAreaPanel.ContextMenuStrip = New ContextMenuStrip
                    simulate_B_point = viewStartTime + indexOfTimeLine
                    Me.refreshView()
                End If
            End If
        Else
            hitObject = Me.getContaintsViewObject(indexOfTimeLine)
            If Not hitObject Is Nothing Then
                selectObjectId = colorObjectList.IndexOf(hitObject)
                preSelectObjectId = Def.NONE
            Else
                selectObjectId = Def.NONE
            End If
            If rangeObjectList.Count > 0 Then
                'レンジ選択中
                Dim mousePoint As New Point(getCircleStartTime() + indexOfTimeLine, 5)
                ' The range span runs from the first listed object's start to the last listed
                ' object's end, which relies on rangeObjectList being in ascending time order.
                Dim startTime As Integer = colorObjectList(rangeObjectList.Item(0)).StartTime
                Dim endTime As Integer = colorObjectList(rangeObjectList.Item(rangeObjectList.Count - 1)).EndTime
                Dim rangeRect As New Rectangle(startTime, 0, endTime - startTime, 10)
                If rangeRect.Contains(mousePoint) Then
                    'レンジ範囲内でレンジエリアをクリックした
                    SimpleColorObjectPropertyControl.clearObjectProperty()
                    grabObjectsLength = 0
                    grabObjectIdList.Clear()
                    ' grabObjectsLength adds each duration plus the gap before it, which equals
                    ' the last end minus the first start.
                    For index = 0 To rangeObjectList.Count - 1
                        grabObjectIdList.Add(rangeObjectList.Item(index))
                        grabObjectsLength += colorObjectList.Item(rangeObjectList.Item(index)).Duration
                        If index > 0 Then
                            grabObjectsLength += (colorObjectList.Item(rangeObjectList.Item(index)).StartTime - colorObjectList.Item(rangeObjectList.Item(index - 1)).EndTime)
                        End If
                    Next
                    ' Splits the grab into percentage shares: the object and gap entries
                    ' alternate, and together they add up to 100. For example, objects at 0–100
                    ' and 200–300 give a length of 300, a touchableTime of 3 and shares of about
                    ' 33.3, 33.3 and 33.3.
                    Dim touchableTime As Double = grabObjectsLength / 100.0
                    grabObjectPercentageList.Clear()
                    Dim beforObjectEndTime As Integer
                    For index = 0 To grabObjectIdList.Count - 1
                        If index > 0 Then
                            grabObjectPercentageList.Add((colorObjectList.Item(grabObjectIdList.Item(index)).StartTime - beforObjectEndTime) / touchableTime)
                        End If
                        grabObjectPercentageList.Add((colorObjectList.Item(grabObjectIdList.Item(index)).Duration) / touchableTime)
                        beforObjectEndTime = colorObjectList.Item(grabObjectIdList.Item(index)).EndTime
                    Next
                    grabTime = getCircleStartTime() + indexOfTimeLine
                    grabTimeDouble = getCircleStartTime() + indexOfTimeLineDouble
                    Dim limitTime As Double
                    grabEndTime = False
                    ' The edge zone is 30% of the grabbed length, capped at circleTime/24. For
                    ' example, a length of 1000 with a circleTime of 2400 gives min(300, 100) =
                    ' 100. A press within that zone of the start edge or the end edge grabs that
                    ' edge; a press anywhere else moves the whole range.
                    limitTime = (grabObjectsLength / 10) * 3

                    If limitTime > circleTime / 24 Then
                        limitTime = circleTime / 24
                    End If
                    If grabTimeDouble >= startTime And grabTimeDouble <= startTime + limitTime Then
                        grabEndTime = True
                        grabEndDir = Def.OBJECT_END_DIR.START
                    ElseIf grabTimeDouble <= endTime And grabTimeDouble >= endTime - limitTime Then
                        grabEndTime = True
                        grabEndDir = Def.OBJECT_END_DIR.END_
                    End If
                    Dim panelLoadcation As Point = graphAreaPanel.PointToScreen(New Point(0, 0))
                    Dim portRect As Rectangle = New Rectangle(panelLoadcation.X, panelLoadcation.Y, graphAreaPanel.Width, graphAreaPanel.Height)
                    ' The cursor is confined to the graph panel on screen for the rest of the
                    ' drag; MouseUp releases the clip.
                    Cursor.Clip = portRect
                    Cursor.Current = Cursors.Hand
                    selectObjectId = Def.NONE
                    hitSW = True
                ElseIf selectObjectId <> Def.NONE And My.Computer.Keyboard.CtrlKeyDown Then
                    'レンジ選択中にオブジェクトをクリック
                    If hitObject.StartTime < colorObjectList.Item(rangeObjectList.Item(0)).StartTime Then
                        baseIndex = rangeObjectList.Item(rangeObjectList.Count - 1)
                    Else
                        baseIndex = rangeObjectList.Item(0)
                    End If
                    'レンジを一旦クリアして
                    clearRangeSelectInfo()
                    For index = Math.Min(selectObjectId, baseIndex) To Math.Max(selectObjectId, baseIndex)
                        rangeObjectList.Add(index)
                    Next
                    ' Setting fDragging and clearing selectObjectId keeps the single-object branch
                    ' below from replacing the new range, and keeps a new drag from starting.
                    fDragging = True
                    selectObjectId = Def.NONE
                End If
            End If
            If selectObjectId > Def.NONE Then
                'オブジェクトをクリック
                clearRangeSelectInfo()
                SimpleColorObjectPropertyControl.setObjectProperty(colorObjectList.Item(selectObjectId), selectObjectId)
                grabObjectIdList.Clear()
                grabObjectIdList.Add(selectObjectId)
                grabObjectPercentageList.Clear()
                ' A single grabbed object takes the whole 100% share.
                grabObjectPercentageList.Add(100.0F)
                grabObjectsLength = colorObjectList.Item(selectObjectId).Duration
                grabTime = getCircleStartTime() + indexOfTimeLine
                grabTimeDouble = getCircleStartTime() + indexOfTimeLineDouble
                With colorObjectList.Item(selectObjectId)
                    Dim limitTime As Double
                    grabEndTime = False
                    ' Uses the same edge-zone rule as the range case, applied to this object's
                    ' duration, with start and end compared as Double against grabTimeDouble.
                    limitTime = (.Duration / 10) * 3
                    If limitTime > circleTime / 24 Then
                        limitTime = circleTime / 24
                    End If

                    If grabTimeDouble >= CDbl(.StartTime) And grabTimeDouble <= CDbl(.StartTime) + limitTime Then
                        grabEndTime = True
                        grabEndDir = Def.OBJECT_END_DIR.START
                    ElseIf grabTimeDouble <= CDbl(.EndTime) And grabTimeDouble >= CDbl(.EndTime) - limitTime Then
                        grabEndTime = True
                        grabEndDir = Def.OBJECT_END_DIR.END_
                    End If
                End With
                Me.refreshView()
                Dim panelLoadcation As Point = graphAreaPanel.PointToScreen(New Point(0, 0))
                Dim portRect As Rectangle = New Rectangle(panelLoadcation.X, panelLoadcation.Y, graphAreaPanel.Width, graphAreaPanel.Height)
                Cursor.Clip = portRect
                Cursor.Current = Cursors.Hand
            Else
                If Not hitSW Then
                    If Not fDragging Then
                        'マウスがオブジェクトラベル内に無かった場合
                        clearRangeSelectInfo()
                        ' A press on empty graph space starts a range drag at the cursor time,
                        ' unless a range was just grabbed or a drag is already running.
                        rangeStart = getCircleStartTime() + indexOfTimeLine
                        fDragging = True
                    End If
                End If
            End If
        End If
        ' The label shows the edge being dragged (the first start or the last end), otherwise the
        ' first grabbed start, and with nothing grabbed the cursor time.
        If grabObjectIdList.Count > 0 Then
            If grabEndTime Then
                If grabEndDir = Def.OBJECT_END_DIR.START Then
                    activeTimelineLabel.Text = Common.timeCodeIntegerToString(colorObjectList.Item(grabObjectIdList.Item(0)).StartTime, "H:m:s:f")
                Else
                    activeTimelineLabel.Text = Common.timeCodeIntegerToString(colorObjectList.Item(grabObjectIdList.Item(grabObjectIdList.Count - 1)).EndTime, "H:m:s:f")
                End If
            Else
                activeTimelineLabel.Text = Common.timeCodeIntegerToString(colorObjectList.Item(grabObjectIdList.Item(0)).StartTime, "H:m:s:f")
            End If
        Else
            activeTimelineLabel.Text = Common.timeCodeIntegerToString(getCircleStartTime() + indexOfTimeLine, "H:m:s:f")
        End If
    End Sub

    Private Sub graphAreaPanel_MouseLeave(sender As Object, e As EventArgs) Handles graphAreaPanel.MouseLeave
        ' Leaving the panel stops timer scrolling, cancels any edge grab and forgets the previous
        ' cursor angle and index, so the next entry starts fresh.
        fTimerScrollRun = False
        grabEndTime = False
        beforMousePointAngle = Def.NONE
        beforIndexOfTimeLine = Def.NONE

        fForcingMouseUp = False
        activeTimelineLabel.Text = "0:0:0.0"
    End Sub

End Class
