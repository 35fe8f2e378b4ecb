' Tracks the pointer over a circular timeline panel and turns each move into timeline edits. The
' pointer's angle, scaled by ms_width, gives an index into the current circle; adding
' getCircleStartTime gives the absolute time used throughout. While dragging or grabbing, crossing
' the 0° seam pages graphScrollBar by 4. Grabbed colour objects are either moved as a block or
' resized from one end, with their durations and gaps rescaled from stored percentages. Otherwise
' the handler shows a range selection, a resize cursor near edges, or a hover pre-selection.
' Values from this move are saved in the befor* fields, which the next move compares against, and
' every completed move ends by updating the grid and refreshing the view.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "グラフエリア処理"
    Private Sub graphAreaPanel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles graphAreaPanel.MouseMove
        Dim li As Integer
        Dim newEdge As Integer
        Dim oldEdge As Integer
        Dim edgeOffset As Integer
        Dim prevEdge As Integer
        Dim fRedraw As Boolean


        Dim clientPoint As Point    'クライアント座標

        Dim fNeedScroll As Boolean = True
        Dim mouseMovePointAngle As Double
        clientPoint = Me.graphAreaPanel.PointToClient(Cursor.Position)
        ' トラッキング用のコンパスを描画するので再描画
        fRedraw = False

        mouseMovePoint = e.Location
        mouseMovePointAngle = getGraphAreaPanelMousePointDeglee(mouseMovePoint.X, mouseMovePoint.Y)
        ' The index is truncated while indexOfTimeLineDouble keeps the fraction. For example,
        ' angle 10.25 with ms_width 2 gives 20 and 20.5. The integer selects objects and labels,
        ' and the double feeds grabTimeDouble and the edge-hover tests.
        indexOfTimeLine = Math.Truncate(mouseMovePointAngle * ms_width)
        indexOfTimeLineDouble = mouseMovePointAngle * ms_width

        ' While a forced mouse-up is pending, only the previous-move state is refreshed. Nothing
        ' is edited, scrolled or redrawn on this move.
        If fForcingMouseUp = True Then
            beforIndexOfTimeLine = Me.indexOfTimeLine
            beforMousePointAngle = mouseMovePointAngle
            beforMousePoint = e.Location
            Exit Sub
        End If
        ' The befor* values come from the previous move. The test against Def.NONE skips the jump
        ' check when there is no previous index to compare with.
        If (fDragging = True Or grabObjectIdList.Count > 0) AndAlso beforIndexOfTimeLine > Def.NONE Then
            ' On the first page there is no earlier page to scroll to. An index that jumps forward
            ' by more than a quarter of circleTime in one move is taken as a wrap across the seam,
            ' so X is pinned to the panel's horizontal centre and the angle and both indexes are
            ' recomputed from it.
            If Me.graphScrollBar.Value = 0 Then
                If indexOfTimeLine > beforIndexOfTimeLine Then
                    If Math.Abs(beforIndexOfTimeLine - indexOfTimeLine) > (circleTime / 4) Then
                        mouseMovePoint.X = (Me.graphAreaPanel.Width / 2)
                        mouseMovePointAngle = getGraphAreaPanelMousePointDeglee(mouseMovePoint.X, mouseMovePoint.Y)
                        indexOfTimeLine = Math.Truncate(mouseMovePointAngle * ms_width)
                        indexOfTimeLineDouble = mouseMovePointAngle * ms_width
                        ' fRedraw makes the end of the handler call graphAreaPanel_ForcingMouseUp
                        ' once the pinned values have been stored.
                        fRedraw = True '再描画
                    End If
                End If
            ElseIf Me.graphScrollBar.Value = Me.graphScrollBar.Maximum Then
                If indexOfTimeLine < beforIndexOfTimeLine Then
                    If Math.Abs(indexOfTimeLine - beforIndexOfTimeLine) > (circleTime / 4) Then
                        mouseMovePoint.X = (Me.graphAreaPanel.Width / 2) - 1
                        mouseMovePointAngle = getGraphAreaPanelMousePointDeglee(mouseMovePoint.X, mouseMovePoint.Y)
                        indexOfTimeLine = Math.Truncate(mouseMovePointAngle * ms_width)
                        indexOfTimeLineDouble = mouseMovePointAngle * ms_width
                        fRedraw = True '再描画
                    End If

                End If

            End If

        End If

        ' The label shows the absolute time under the pointer, the circle's start time plus the
        ' index within the circle.
        Me.activeTimelineLabel.Text = Common.timeCodeIntegerToString(getCircleStartTime() + Me.indexOfTimeLine, "H:m:s:f")
        ' In the default fade mode the panel tooltip shows the FadeInTime of the object under the
        ' pointer. It is cleared when there is no object or the object has no fade. FadeInTime is
        ' read late-bound from an Object.
        If fadeType = 0 Then 'default

            Dim cObject As Object = Me.getContaintsViewObject(Me.indexOfTimeLine)
            Dim fFadet As Boolean = False
            Dim fInfo As String
            If cObject IsNot Nothing Then
                If cObject.FadeInTime > 0 Then 'フェードあり
                    fInfo = "FadeInTime:" & Common.timeCodeIntegerToString(cObject.FadeInTime, "H:m:s:f")
                    Me.graphAreaToolTip.SetToolTip(Me.graphAreaPanel, fInfo)
                    fFadet = True
                End If
            End If
            If fFadet = False Then
                Me.graphAreaToolTip.SetToolTip(Me.graphAreaPanel, "")
            End If
        End If

        ' Paging by angle applies only while grabbing, dragging or holding Alt. Going from the
        ' 0–90° quadrant to 270–359° means the pointer passed the seam backwards, so the scroll
        ' bar steps back 4. The reverse crossing steps forward 4. Both directions clamp to the
        ' bar's range.
        If grabObjectIdList.Count > 0 Or fDragging = True Or My.Computer.Keyboard.AltKeyDown Then
            If beforMousePointAngle >= 0 And beforMousePointAngle <= 90 Then
                If mouseMovePointAngle >= 270 And mouseMovePointAngle <= 359 Then
                    If Me.graphScrollBar.Value > 4 Then
                        Me.graphScrollBar.Value -= 4
                    Else
                        ' If the bar is already at 0 when a backward crossing happens, fSort is
                        ' raised instead of scrolling further.
                        If Me.graphScrollBar.Value = 0 Then
                            Me.fSort = True
                        End If
                        Me.graphScrollBar.Value = 0
                    End If
                    Me.graphScrollBar.Update()
                End If
            ElseIf beforMousePointAngle >= 270 And beforMousePointAngle <= 360 Then
                If mouseMovePointAngle >= 0 And mouseMovePointAngle <= 90 Then
                    If Me.graphScrollBar.Value < Me.graphScrollBar.Maximum - 4 Then
                        Me.graphScrollBar.Value += 4
                    Else

                        Me.graphScrollBar.Value = Me.graphScrollBar.Maximum
                    End If
                    Me.graphScrollBar.Update()
                End If
            End If
        End If

        ' With Alt held, the buttons set simulation points at the absolute pointer time. The left
        ' button sets point A, which also resets simulateTotalCounter, and only when the A button
        ' is active. The right button sets point B only when the B button is active.
        If My.Computer.Keyboard.AltKeyDown Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Me.SimulationControlPanel.getAbuttonStatus Then
                    simulate_A_point = Me.getCircleStartTime + Me.indexOfTimeLine
                    simulateTotalCounter = Me.simulate_A_point
                End If
            ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
                If Me.SimulationControlPanel.getBbuttonStatus Then
                    ' The empty menu is made once, not again on every move.
                    If Me.graphAreaPanel.ContextMenuStrip Is graphAreaPanelContextMenuStrip Then Me.graphAreaPanel.ContextMenuStrip = New ContextMenuStrip()
                    simulate_B_point = Me.getCircleStartTime + Me.indexOfTimeLine
                End If
            End If
        Else
            ' Grabbed objects change only while the pointer is inside the panel's client
            ' rectangle. grabMoveNum is the time moved since grabTime, which is reset after every
            ' move, so it is an incremental delta rather than the total drag.
            If grabObjectIdList.Count > 0 Then
                'ドラッグしているオブジェクトがある時はそのオブジェクトを移動させる
                clientPoint = Me.graphAreaPanel.PointToClient(Cursor.Position)
                Dim rect As New Rectangle(0, 0, Me.graphAreaPanel.Width, Me.graphAreaPanel.Height)
                If rect.Contains(clientPoint) Then
                    grabMoveNum = Me.getCircleStartTime + Me.indexOfTimeLine - grabTime


                    ' grabEndTime False moves the whole grabbed block. True resizes it from the
                    ' end given by grabEndDir.
                    If Me.grabEndTime = False Then
                        For li = 0 To Me.grabObjectIdList.Count - 1

                            Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                            Obj.StartTime += grabMoveNum
                            Obj.EndTime = Obj.StartTime + Obj.Duration
                            Obj = Nothing
                        Next

                        ' The neighbours are the entries just before the first grabbed index and
                        ' just after the last grabbed index in colorObjectList. Nothing is used on
                        ' a side that reaches the list's end.
                        Dim LeftColorObject As Object = Nothing
                        Dim RightColorObject As Object = Nothing
                        If Me.grabObjectIdList(0) - 1 >= 0 Then
                            LeftColorObject = Me.colorObjectList(Me.grabObjectIdList(0) - 1)
                        End If
                        If Me.grabObjectIdList(grabObjectIdList.Count - 1) + 1 <= Me.colorObjectList.Count - 1 Then
                            RightColorObject = Me.colorObjectList(Me.grabObjectIdList(grabObjectIdList.Count - 1) + 1)
                        End If

                        If LeftColorObject IsNot Nothing Then
                            ' On overlap with the left neighbour, the first grabbed object snaps
                            ' to the neighbour's EndTime and the others keep their offsets from
                            ' the first object's old start. Example: the neighbour ends at 100 and
                            ' grabbed starts are 95 and 120; they become 100 and 125. Later starts
                            ' are read before they are changed, so the offsets use the pre-snap
                            ' positions.
                            If Me.colorObjectList(Me.grabObjectIdList(0)).StartTime < LeftColorObject.EndTime Then
                                'ColorObjectが重なったので結合


                                oldEdge = Me.colorObjectList(Me.grabObjectIdList(0)).StartTime
                                newEdge = LeftColorObject.EndTime
                                edgeOffset = 0
                                For li = 0 To Me.grabObjectIdList.Count - 1
                                    Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                    If li > 0 Then
                                        edgeOffset = Obj.StartTime - oldEdge
                                    End If
                                    Obj.StartTime = newEdge + edgeOffset
                                    Obj.EndTime = Obj.StartTime + Obj.Duration
                                    Obj = Nothing
                                Next


                            End If
                        Else
                            ' Without a left neighbour, the block is shifted so that it starts at
                            ' 0, keeping the same relative offsets.
                            If Me.colorObjectList(Me.grabObjectIdList(0)).StartTime < 0 Then '左側をはみ出した時補正
                                oldEdge = Me.colorObjectList(Me.grabObjectIdList(0)).StartTime
                                newEdge = 0
                                edgeOffset = 0
                                For li = 0 To Me.grabObjectIdList.Count - 1
                                    Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                    If li > 0 Then
                                        edgeOffset = Obj.StartTime - oldEdge
                                    End If
                                    Obj.StartTime = newEdge + edgeOffset
                                    Obj.EndTime = Obj.StartTime + Obj.Duration
                                    Obj = Nothing
                                Next
                            End If
                        End If

                        If RightColorObject IsNot Nothing Then
                            ' On overlap with the right neighbour, the walk runs backwards from
                            ' the last grabbed object. Its EndTime snaps to the neighbour's
                            ' StartTime, and each earlier object keeps its distance from the old
                            ' last end. Start times are then derived from Duration.
                            If Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime > RightColorObject.StartTime Then
                                'right
                                oldEdge = Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime
                                newEdge = RightColorObject.StartTime
                                edgeOffset = 0
                                For li = Me.grabObjectIdList.Count - 1 To 0 Step -1
                                    Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                    If li < Me.grabObjectIdList.Count - 1 Then


                                        edgeOffset = oldEdge - Obj.EndTime
                                    End If
                                    Obj.EndTime = newEdge - edgeOffset
                                    Obj.StartTime = Obj.EndTime - Obj.Duration
                                    Obj = Nothing
                                Next
                            End If
                        ElseIf Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime > Me.timeline_len Then
                            oldEdge = Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime
                            newEdge = timeline_len
                            edgeOffset = 0
                            For li = Me.grabObjectIdList.Count - 1 To 0 Step -1
                                Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                If li < Me.grabObjectIdList.Count - 1 Then
                                    edgeOffset = oldEdge - Obj.EndTime
                                End If
                                Obj.EndTime = newEdge - edgeOffset
                                Obj.StartTime = Obj.EndTime - Obj.Duration
                                Obj = Nothing
                            Next

                        End If

                        ' After a move, the label shows the block's start rather than the pointer
                        ' time.
                        Me.activeTimelineLabel.Text = Common.timeCodeIntegerToString(Me.colorObjectList(Me.grabObjectIdList(0)).StartTime, "H:m:s:f")
                    Else

                        ' When resizing from the start side, the last object's EndTime stays
                        ' fixed. The total span shrinks by grabMoveNum, so dragging left lengthens
                        ' it.
                        If Me.grabEndDir = Def.OBJECT_END_DIR.START Then
                            '左側




                            Me.grabObjectsLength -= Me.grabMoveNum


                            ' The resize is accepted only if the new start, the last end minus the
                            ' span, is not negative. The range from that start to the last end
                            ' must also not intersect objects per checkColorObjectTimeIntersects,
                            ' which is given the grabbed ids.
                            If 0 <= Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime - Me.grabObjectsLength And Me.checkColorObjectTimeIntersects(Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime - Me.grabObjectsLength, Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime - Me.grabObjectsLength + grabObjectsLength, Me.grabObjectIdList.ToArray) = False Then
                                ' grabObjectPercentageList holds alternating shares of the span:
                                ' object, gap, object, and so on. An element is read once per
                                ' object and once per gap. Each share is onePercent times its
                                ' percentage, rounded on assignment to Integer. For example, a
                                ' span of 1000 gives onePercent 10, so 40% is 400. A span of 30
                                ' gives 0.3, so a 1% share rounds to 0 and fails.
                                Dim onePercent As Double = grabObjectsLength / 100
                                Dim shareIndex As Integer = grabObjectPercentageList.Count - 1
                                Dim shareLength As Integer
                                Dim fFadeInOK As Boolean = True
                                Dim gapLength As Integer

                                ' This is a dry run: nothing changes unless every checked share is
                                ' at least 1 and longer than its cue's FadeInTime. Walking back from
                                ' the last cue, the gap that follows each earlier cue is stepped over.
                                For li = Me.grabObjectIdList.Count - 1 To 0 Step -1
                                    Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                    If li < Me.grabObjectIdList.Count - 1 Then
                                        shareIndex -= 1
                                    End If
                                    If Me.grabObjectPercentageList(shareIndex) = 0 Then

                                        shareIndex -= 1

                                    Else


                                        shareLength = onePercent * Me.grabObjectPercentageList(shareIndex)
                                        If shareLength < 1 Then
                                            fFadeInOK = False
                                        Else
                                            If shareLength <= Obj.FadeInTime Then
                                                fFadeInOK = False
                                            End If
                                        End If

                                        shareIndex -= 1
                                    End If
                                    Obj = Nothing
                                Next

                                ' This applies the shares from the last object backwards. Each
                                ' earlier object ends one gap before the previous start, gets its
                                ' share as Duration, and its start is derived from that. Example:
                                ' span 1000 with shares 40/20/40 gives a 400 object, a 200 gap,
                                ' then a 400 object ending 200 before the later object's start.
                                If fFadeInOK = True Then

                                    shareIndex = Me.grabObjectPercentageList.Count - 1
                                    For li = Me.grabObjectIdList.Count - 1 To 0 Step -1
                                        Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                        If li < Me.grabObjectIdList.Count - 1 Then
                                            gapLength = onePercent * Me.grabObjectPercentageList(shareIndex)

                                            Obj.EndTime = prevEdge - gapLength
                                            shareIndex -= 1
                                        End If
                                        Obj.Duration = onePercent * Me.grabObjectPercentageList(shareIndex)
                                        Obj.StartTime = Obj.EndTime - Obj.Duration
                                        prevEdge = Obj.StartTime
                                        shareIndex -= 1
                                        Obj = Nothing
                                    Next
                                End If
                            End If
                            ' The label shows the block's new start after a start-side resize.
                            Me.activeTimelineLabel.Text = Common.timeCodeIntegerToString(Me.colorObjectList(Me.grabObjectIdList(0)).StartTime, "H:m:s:f")
                        Else
                            '右側

                            Me.grabObjectsLength += Me.grabMoveNum


                            ' When resizing from the end side, the first object's StartTime stays
                            ' fixed and the span grows by grabMoveNum. The new end must stay below
                            ' timeline_len. The overlap check is skipped while Shift is held,
                            ' because later objects are pushed instead.
                            If Me.colorObjectList(Me.grabObjectIdList(0)).StartTime + Me.grabObjectsLength < Me.timeline_len And (My.Computer.Keyboard.ShiftKeyDown Or Me.checkColorObjectTimeIntersects(Me.colorObjectList(Me.grabObjectIdList(0)).StartTime, Me.colorObjectList(Me.grabObjectIdList(0)).StartTime + Me.grabObjectsLength, Me.grabObjectIdList.ToArray) = False) Then
                                Dim onePercent As Double = grabObjectsLength / 100

                                Dim shareIndex As Integer = 0
                                Dim shareLength As Integer
                                Dim fFadeInOK As Boolean = True
                                Dim gapLength As Integer


                                ' This dry run mirrors the start-side check, walking forward. The
                                ' gap after each earlier object is skipped before the next
                                ' object's share is tested.
                                For li = 0 To Me.grabObjectIdList.Count - 1
                                    Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                    If li > 0 Then
                                        shareIndex += 1
                                    End If

                                    If Me.grabObjectPercentageList(shareIndex) = 0 Then
                                        shareIndex += 1
                                    Else


                                        shareLength = onePercent * Me.grabObjectPercentageList(shareIndex)
                                        If shareLength < 1 Then
                                            fFadeInOK = False
                                        Else
                                            If shareLength <= Obj.FadeInTime Then
                                                fFadeInOK = False
                                            End If
                                        End If

                                        shareIndex += 1
                                    End If
                                    Obj = Nothing

                                Next
                                If fFadeInOK = True Then
                                    ' The walk goes forward from the fixed start, so prevEdge
                                    ' holds the previous cue's end when each gap is added.
                                    shareIndex = 0
                                    For li = 0 To Me.grabObjectIdList.Count - 1
                                        Dim Obj As Object = Me.colorObjectList(Me.grabObjectIdList(li))
                                        If li > 0 Then
                                            gapLength = onePercent * Me.grabObjectPercentageList(shareIndex)
                                            Obj.StartTime = prevEdge + gapLength
                                            shareIndex += 1
                                        End If
                                        Obj.Duration = onePercent * Me.grabObjectPercentageList(shareIndex)
                                        Obj.EndTime = Obj.StartTime + Obj.Duration
                                        prevEdge = Obj.EndTime
                                        Obj = Nothing
                                        shareIndex += 1
                                    Next
                                    ' With Shift and a growing span, every object after the last
                                    ' grabbed index is shifted later by the same delta. Durations
                                    ' are kept, which avoids the overlap the check above skipped.
                                    If Me.grabMoveNum > 0 And My.Computer.Keyboard.ShiftKeyDown Then
                                        For li = Me.grabObjectIdList(Me.grabObjectIdList.Count - 1) + 1 To Me.colorObjectList.Count - 1
                                            Dim Obj As Object = Me.colorObjectList(li)
                                            Obj.StartTime = Obj.StartTime + grabMoveNum
                                            Obj.EndTime = Obj.StartTime + Obj.Duration
                                            Obj = Nothing
                                        Next

                                    End If
                                End If
                            End If
                            ' The label shows the block's new end after an end-side resize.
                            Me.activeTimelineLabel.Text = Common.timeCodeIntegerToString(Me.colorObjectList(Me.grabObjectIdList(Me.grabObjectIdList.Count - 1)).EndTime, "H:m:s:f")
                        End If
                    End If
                End If
                ' grabTime and grabTimeDouble move to the current pointer time, so the next move's
                ' grabMoveNum covers only that move.
                If fNeedScroll Then
                    grabTime = Me.getCircleStartTime + Me.indexOfTimeLine
                    grabTimeDouble = Me.getCircleStartTime + Me.indexOfTimeLineDouble
                End If
            Else
                'ドラッグしているオブジェクトがないとき
                '矩形にアクティブ範囲表示する
                If fDragging = True Then
                    Dim rect As Rectangle
                    Dim sc As Point = Me.graphAreaPanel.PointToScreen(New Point(0, 0))
                    rect = New Rectangle(sc.X, sc.Y, Me.graphAreaPanel.Width, Me.graphAreaPanel.Height)
                    Cursor.Clip = rect
                    rangeEnd = Me.getCircleStartTime + Me.indexOfTimeLine
                    Me.RangeLabel.Visible = True
                    Me.RangeLabel.Text = Common.timeCodeIntegerToString(rangeStart, "H:m:s:f") & " ～ " & Common.timeCodeIntegerToString(rangeEnd, "H:m:s:f")
                    Me.graphAreaPanel.Refresh()
                Else
                    ' While hovering, the cursor turns to a resize split near either edge of the
                    ' selected range, or of the selected object when there is no range.
                    Cursor.Current = Cursors.Default '入ってる範囲内をクリックしているか？
                    If Me.rangeObjectList.Count > 0 Then
                        Dim needWidth As Double = Me.getCircleStartTime + Me.indexOfTimeLineDouble
                        Dim firstObject As Object = Me.colorObjectList(Me.rangeObjectList(0))
                        Dim lastObject As Object = Me.colorObjectList(Me.rangeObjectList(Me.rangeObjectList.Count - 1))
                        ' The edge zone is 30% of the range span, capped at circleTime/24.
                        ' Example: a span of 1000 gives 300, and circleTime 2400 caps it at 100.
                        ' Because And binds tighter than Or, the test means near the start or near
                        ' the end.
                        Dim circleMin As Double = ((lastObject.EndTime - firstObject.StartTime) / 10) * 3

                        If circleMin > (Me.circleTime / 24) Then
                            circleMin = (Me.circleTime / 24)
                        End If
                        If needWidth >= firstObject.StartTime And needWidth <= firstObject.StartTime + circleMin Or (needWidth <= lastObject.EndTime And needWidth >= lastObject.EndTime - circleMin) Then

                            Cursor.Current = Cursors.VSplit
                        End If
                    ElseIf Me.selectObjectId > Def.NONE Then

                        ' Here the pointer time is rounded to Integer, while the range case above
                        ' keeps it as Double.
                        Dim needWidth As Integer = Me.getCircleStartTime + Me.indexOfTimeLineDouble
                        Dim Obj As Object = Me.colorObjectList(Me.selectObjectId)
                        Dim circleMin As Double = (Obj.Duration / 10) * 3

                        If circleMin > (Me.circleTime / 24) Then
                            circleMin = (Me.circleTime / 24)
                        End If
                        If needWidth >= Obj.StartTime And needWidth <= Obj.StartTime + circleMin Or (needWidth <= Obj.EndTime And needWidth >= Obj.EndTime - circleMin) Then
                            Cursor.Current = Cursors.VSplit
                        End If
                        Obj = Nothing

                    End If
                End If
                ' The object under the pointer becomes the pre-selection. It is cleared when it is
                ' already the selected object or when nothing is under the pointer.
                Dim tObject As Object
                tObject = Me.getContaintsViewObject(Me.indexOfTimeLine)
                If tObject IsNot Nothing Then
                    Me.preSelectObjectId = Me.colorObjectList.IndexOf(tObject)

                    If Me.preSelectObjectId = selectObjectId Then
                        preSelectObjectId = Def.NONE
                    End If
                Else
                    preSelectObjectId = Def.NONE
                End If

            End If
        End If

        ' These values are what the next move's jump check and quadrant paging compare against.
        ' They store the pinned angle and index when a pin happened, but the raw event location.
        beforIndexOfTimeLine = Me.indexOfTimeLine
        beforMousePointAngle = mouseMovePointAngle
        beforMousePoint = e.Location
        If fRedraw = True Then
            Me.graphAreaPanel_ForcingMouseUp()
        End If
        ' Every move that gets past the forced-mouse-up check ends by refreshing the property grid
        ' and the view, whatever branch ran.
        Me.SimpleColorObjectPropertyControl.updateGridView()
        Me.refreshView()
    End Sub


#End Region

End Class
