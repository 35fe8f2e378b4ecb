' Paints a circular timeline of colour cues on graphAreaPanel and provides the interval queries,
' colour interpolation, auto-scroll, context-menu, delete and sort handlers that work on the same
' form state. Times are placed on the circle relative to getCircleStartTime(), with circleTime as
' the span of one turn, and are turned into degrees by dividing by ms_width. The paint handler
' reads several lists that share one position each: viewObjectIndexList, viewObjectTypeList and
' viewObjectPieParamList, plus colorObjectList through the stored indexes. It also reads
' selectObjectId, preSelectObjectId, rangeObjectList and rangeStart/rangeEnd, which the menu and
' delete handlers read or reset. Time intervals are modelled as one-pixel-high Rectangles so that
' Contains and IntersectsWith act as one-dimensional overlap tests on [start, start + length).
Partial Public Class MainForm
    Inherits Form

#Region "Graph Area DoublePanel"

    Private Sub graphAreaPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles graphAreaPanel.Paint
        Dim gr As Graphics = e.Graphics
        Dim drawAngle, sweepAngle As Single
        Dim drawColor As Color
        Dim drawBrush As SolidBrush
        Dim viewOb, selectOb As Integer
        Dim basePen As Pen
        Dim startAngle As Single
        Dim linePen As Pen
        Dim canvas As Rectangle
        Dim fadeRect As Rectangle
        Dim startCircleTime As Integer
        Dim endCircleTime As Integer

        ' The window [startCircleTime, endCircleTime) is the span of time shown on this circle.
        ' The playhead and A/B markers further down are drawn only when they fall inside it.
        startCircleTime = getCircleStartTime()
        endCircleTime = startCircleTime + circleTime

        canvas = New Rectangle(0, 0, graphAreaPanel.Width - 1, graphAreaPanel.Height - 1)
        ' The fade band is centred on the panel and reaches 20 px past the quarter-width radius.
        ' For a 400 px panel that is x = 200 - 120 = 80 and width 240. The inner discs drawn later
        ' cover its centre, so only an outer ring of it stays visible.
        fadeRect = New Rectangle((graphAreaPanel.Width >> 1) - (graphAreaPanel.Width / 4 + 20), _
                                 (graphAreaPanel.Height >> 1) - (graphAreaPanel.Height / 4 + 20), _
                                 (graphAreaPanel.Width >> 1) + 40, _
                                 (graphAreaPanel.Height >> 1) + 40)

        '全体の円を描く
        gr.FillRectangle(Brushes.LightGray, 0, 0, graphAreaPanel.Width, graphAreaPanel.Height)
        ' The background is built in layers: a grey square, a grey disc, then a dark grey disc
        ' inset by 5 px. Cue pies are painted over these layers.
        gr.FillEllipse(Brushes.LightGray, 0, 0, graphAreaPanel.Width - 1, graphAreaPanel.Height - 1)
        gr.FillEllipse(Brushes.DarkGray, 5, 5, graphAreaPanel.Width - 11, graphAreaPanel.Height - 11)

        ' Pies are painted in list order, so a later pie overlaps an earlier one where their
        ' angles meet. drawColor carries the colour of the previous entry into the next pass.
        For i = 0 To viewObjectIndexList.Count - 1
            ' Only a first object of type DUMMY gets the loop fade colour as its predecessor colour.
            ' Every later object takes the colour of the one drawn before it.
            If i = 0 And viewObjectTypeList(i) = Def.VIEW_OBJECT_TYPE.DUMMY Then
                drawColor = drawLoopFadeColor
            End If

            ' colorObject is typed Object, so BaseColor and FadeInTime are resolved by late
            ' binding at run time.
            Dim colorObject As Object = colorObjectList(viewObjectIndexList(i))
            Dim barWidth As Integer = 20

            ' DUMMY objects are drawn 20 px inside the rim. On a 400 px canvas that is a 359 px
            ' pie starting at 20, so the outer band of the rim stays grey.
            Using br As New SolidBrush(colorObject.BaseColor)
                If viewObjectTypeList(i) = Def.VIEW_OBJECT_TYPE.DUMMY Then
                    gr.FillPie(br, New Rectangle(canvas.X + barWidth, canvas.Y + barWidth, canvas.Width - barWidth * 2, canvas.Height - barWidth * 2), _
                                Common.getAngleOfDrawing(viewObjectPieParamList(i).StartAngle), _
                                viewObjectPieParamList(i).AngleSize)
                Else
                    gr.FillPie(br, canvas, _
                               Common.getAngleOfDrawing(viewObjectPieParamList(i).StartAngle), _
                               viewObjectPieParamList(i).AngleSize)
                End If
            End Using

            ' A cue with a fade-in gets a band in the previous cue's colour on the inner ring,
            ' under its own sweep, so the fade is shown as the colour it comes from.
            If colorObject.FadeInTime > 0 Then
                Using br As New SolidBrush(drawColor)
                    gr.FillPie(br, fadeRect, _
                               Common.getAngleOfDrawing(viewObjectPieParamList(i).StartAngle), _
                               viewObjectPieParamList(i).AngleSize)
                End Using
            End If

            drawColor = colorObject.BaseColor

            colorObject = Nothing
        Next

        '選択されているオブジェクトを描く
        If selectObjectId <> Def.NONE Then
            ' IndexOf maps the colorObjectList index to a position in the view lists. It gives -1
            ' when the selected cue is not on the current circle, and then no outline is drawn.
            selectOb = viewObjectIndexList.IndexOf(selectObjectId)
            If selectOb >= 0 Then
                ' The red outline is drawn twice: once just inside the rim, and once on a ring 6
                ' px outside the quarter radius. For a 400 px panel the second one is a 212 px
                ' square starting at 94.
                linePen = New Pen(Brushes.Red, 3)
                gr.DrawPie(linePen, New Rectangle(canvas.X + 5, canvas.Y + 5, _
                                                  canvas.Width - 10, canvas.Height - 10), _
                        getAngleOfDrawing(viewObjectPieParamList(selectOb).StartAngle), _
                        viewObjectPieParamList(selectOb).AngleSize)
                gr.DrawPie(linePen, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4 - 6, _
                                                  (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4 - 6, _
                                                  (graphAreaPanel.Width >> 1) + 12, _
                                                  (graphAreaPanel.Height >> 1) + 12), _
                        getAngleOfDrawing(viewObjectPieParamList(selectOb).StartAngle), _
                        viewObjectPieParamList(selectOb).AngleSize)
                linePen.Dispose()
            End If
        End If

        If preSelectObjectId <> Def.NONE Then
            viewOb = viewObjectIndexList.IndexOf(preSelectObjectId)

            If viewOb > -1 Then
                Dim colorObject As Object = colorObjectList(viewObjectIndexList(viewOb))
                ' The hover outline uses the inverse of the cue colour so it stays visible on the
                ' cue itself. For example, (200,100,0) becomes (55,155,255).
                linePen = New Pen(Color.FromArgb(255 - colorObject.BaseColor.R, 255 - colorObject.BaseColor.G, 255 - colorObject.BaseColor.B), 3)
                gr.DrawPie(linePen, New Rectangle(canvas.X + 5, canvas.Y + 5, _
                                                  canvas.Width - 10, canvas.Height - 10), _
                                        getAngleOfDrawing(viewObjectPieParamList(viewOb).StartAngle), _
                                        viewObjectPieParamList(viewOb).AngleSize)
                gr.DrawPie(linePen, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4 - 6, _
                                                  (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4 - 6, _
                                                  (graphAreaPanel.Width >> 1) + 12, _
                                                  (graphAreaPanel.Height >> 1) + 12), _
                                        getAngleOfDrawing(viewObjectPieParamList(viewOb).StartAngle), _
                                        viewObjectPieParamList(viewOb).AngleSize)
                linePen.Dispose()

                colorObject = Nothing
            End If
        End If

        '選択されている範囲を描く
        If rangeObjectList.Count > 0 Then
            ' The range outline runs from the start angle of the first range entry to the end
            ' angle of the last one. An end that is not on this circle is clamped to 0° or 360°.
            Dim startRange As Integer = viewObjectIndexList.IndexOf(rangeObjectList(0))

            If startRange > -1 Then
                startAngle = viewObjectPieParamList(startRange).StartAngle
            Else
                startAngle = 0
            End If

            Dim endRange As Integer = viewObjectIndexList.IndexOf(rangeObjectList(rangeObjectList.Count - 1))

            If endRange > -1 Then
                sweepAngle = viewObjectPieParamList(endRange).EndAngle - startAngle
            Else
                sweepAngle = 360.0F - startAngle
            End If

            ' When neither end of the range is on this circle, no blue outline is drawn at all.
            If Not (startRange = -1 And endRange = -1) Then
                linePen = New Pen(Brushes.Blue, 3)
                gr.DrawPie(linePen, New Rectangle(canvas.X + 5, canvas.Y + 5, _
                                                   canvas.Width - 10, canvas.Height - 10), _
                                        getAngleOfDrawing(startAngle), sweepAngle)

                gr.DrawPie(linePen, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4 - 6, _
                                                  (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4 - 6, _
                                                  (graphAreaPanel.Width >> 1) + 12, _
                                                  (graphAreaPanel.Height >> 1) + 12), _
                                        getAngleOfDrawing(startAngle), sweepAngle)
                linePen.Dispose()
            End If
        End If

        '範囲選択している箇所をハイライト
        If rangeStart <> Def.NONE And rangeEnd <> Def.NONE Then

            ' rangeStart and rangeEnd are time values that may be in either order, so they are
            ' sorted into startr ≤ endr first.
            Dim startr As Integer = Math.Min(rangeStart, rangeEnd)
            Dim endr As Integer = Math.Max(rangeStart, rangeEnd)

            ' r1 is the selected time span and r2 is this circle's window. Both are one pixel
            ' high, so IntersectsWith acts as an interval overlap test.
            Dim r1 As New Rectangle(startr, 0, endr - startr, 1)
            Dim r2 As New Rectangle(getCircleStartTime(), 0, circleTime, 1)

            If r1.IntersectsWith(r2) Then
                If startr > getCircleStartTime() And startr < getCircleStartTime() + circleTime Then
                    ' With circle start 0 and ms_width 100, startr = 9000 gives 9000 / 100 = 90°.
                    ' A start on or before the circle start gives 0°.
                    startAngle = (startr - getCircleStartTime()) / ms_width
                Else
                    startAngle = 0
                End If
            End If

            If endr > getCircleStartTime() And endr < getCircleStartTime() + circleTime Then
                ' An end beyond this circle extends the sweep to 360°. Example: startAngle 90° and
                ' endr 18000 give 180 - 90 = 90° of sweep.
                sweepAngle = (endr - getCircleStartTime()) / ms_width - startAngle
            Else
                sweepAngle = 360 - startAngle
            End If

            ' A span that lies wholly on another circle is not highlighted on this one.
            If r1.IntersectsWith(r2) Then
                Using br As New SolidBrush(Color.FromArgb(48, Color.Blue))
                    gr.FillPie(br, canvas, getAngleOfDrawing(startAngle), sweepAngle)
                End Using
            End If
        End If

        ' The 8 px light grey rim hides the outer edges of the pies so the circle has a clean
        ' border.
        linePen = New Pen(Color.LightGray, 8)

        gr.DrawEllipse(linePen, canvas)
        linePen.Dispose()

        '計測点の円を描く
        gr.FillEllipse(Brushes.LightGray, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4 - 5, _
                                                        (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4 - 5, _
                                                        (graphAreaPanel.Width >> 1) + 10, _
                                                        (graphAreaPanel.Height >> 1) + 10))


        '目盛りを描く
        startAngle = 0.0F
        ' Twenty-five 15° outlines run from 0° to 375°, so the last one overlaps the first. The
        ' inner disc drawn at the end hides their inner parts, which leaves tick spokes only on
        ' the ring.
        For i = 0 To 24
            gr.DrawPie(Pens.Black, New Rectangle(0, 0, graphAreaPanel.Width - 1, graphAreaPanel.Height - 1), _
                       startAngle, 15)
            startAngle += 15
        Next

        ' These four thick spokes mark 0°, 90°, 180° and 270° in GDI+ angles, since they run to
        ' the top, right, bottom and left edges.
        basePen = New Pen(Color.Black, 5)

        gr.DrawLine(basePen, New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height / 2), _
                    New Point(graphAreaPanel.Width / 2, 0))
        gr.DrawLine(basePen, New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height / 2), _
                    New Point(graphAreaPanel.Width, graphAreaPanel.Height / 2))
        gr.DrawLine(basePen, New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height / 2), _
                    New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height))
        gr.DrawLine(basePen, New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height / 2), _
                    New Point(0, graphAreaPanel.Height / 2))
        basePen.Dispose()
        ' These 1° black wedges mark every other multiple of 30° that the thick spokes do not
        ' already cover.
        gr.FillPie(Brushes.Black, canvas, 30, 1)
        gr.FillPie(Brushes.Black, canvas, 60, 1)
        gr.FillPie(Brushes.Black, canvas, 120, 1)
        gr.FillPie(Brushes.Black, canvas, 150, 1)
        gr.FillPie(Brushes.Black, canvas, 210, 1)
        gr.FillPie(Brushes.Black, canvas, 240, 1)
        gr.FillPie(Brushes.Black, canvas, 300, 1)
        gr.FillPie(Brushes.Black, canvas, 330, 1)

        ' The playhead is drawn only while simulateTotalCounter is inside this circle's window. It
        ' is a 1° wedge, red by default or the inverse colour of the cue it is over.
        If simulateTotalCounter >= startCircleTime And simulateTotalCounter < endCircleTime Then
            drawBrush = Brushes.Red
            Dim obj As Object = getContaintsViewObject(simulateTotalCounter)
            If Not obj Is Nothing Then
                drawBrush = New SolidBrush(Color.FromArgb(255 - obj.BaseColor.R, 255 - obj.BaseColor.G, 255 - obj.BaseColor.B))
            End If

            ' Time is converted to degrees from the circle start. For example, counter 4500 with
            ' start 0 and ms_width 100 gives 45°.
            drawAngle = (simulateTotalCounter - getCircleStartTime()) / ms_width
            gr.FillPie(drawBrush, canvas, getAngleOfDrawing(drawAngle), 1)
            ' Only a brush made for the object under the cursor is released; Brushes.Red is shared.
            If Not obj Is Nothing Then drawBrush.Dispose()
        End If

        ' The A and B points each appear only while their button is active and their time is
        ' inside this circle's window.
        If Me.SimulationControlPanel.getAbuttonStatus = True Then
            If simulate_A_point >= startCircleTime And simulate_A_point < endCircleTime Then
                drawAngle = (simulate_A_point - getCircleStartTime()) / ms_width
                gr.FillPie(Brushes.Blue, canvas, getAngleOfDrawing(drawAngle), 1)
            End If
        End If
        If Me.SimulationControlPanel.getBbuttonStatus = True Then
            If simulate_B_point >= startCircleTime And simulate_B_point < endCircleTime Then
                drawAngle = (simulate_B_point - getCircleStartTime()) / ms_width
                gr.FillPie(Brushes.Green, canvas, getAngleOfDrawing(drawAngle), 1)
            End If

        End If

        '中心の点を描く
        gr.FillEllipse(Brushes.LightGray, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4, _
                                                        (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4, _
                                                        graphAreaPanel.Width >> 1, _
                                                        graphAreaPanel.Height >> 1))
        ' The final centre disc, half the panel size, covers the inner ends of all pies, ticks and
        ' spokes, which leaves the chart as a ring. It is then given a black outline.
        gr.DrawEllipse(Pens.Black, New Rectangle((graphAreaPanel.Width >> 1) - graphAreaPanel.Width / 4, _
                                                        (graphAreaPanel.Height >> 1) - graphAreaPanel.Height / 4, _
                                                        graphAreaPanel.Width >> 1, _
                                                        graphAreaPanel.Height >> 1))

    End Sub

    ''' <summary>
    ''' Scans colorObjectList in order and returns the first cue whose span holds timelineIndex, or
    ''' Nothing when no cue does.
    ''' </summary>
    Public Function indexAtColorObject(ByVal timelineIndex As Integer) As Object
        Dim rect, ref As Rectangle
        For i = 0 To colorObjectList.Count - 1
            rect = New Rectangle(colorObjectList(i).StartTime, 0, _
                                                colorObjectList(i).Duration, 1)
            ref = New Rectangle(timelineIndex, 0, 1, 1)
            ' Contains needs StartTime ≤ t and t + 1 ≤ StartTime + Duration. With start 100 and
            ' duration 50, t = 100 to 149 matches and 150 does not. A zero duration never matches.
            If rect.Contains(ref) Then
                Return colorObjectList(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first other cue that overlaps cue id, scanning from id upward when moveNum ≥ 0
    ''' (zero included) and downward otherwise.
    ''' </summary>
    Public Function getIntersectObject(ByVal id As Integer, ByVal moveNum As Double) As Object
        Dim r As Rectangle = New Rectangle(colorObjectList(id).StartTime, 0, _
                        colorObjectList(id).Duration, 1)
        Dim segR As Rectangle
        Dim start, ed, way As Integer
        If moveNum >= 0 Then
            start = id
            ed = colorObjectList.Count - 1
            way = 1
        Else
            start = id
            ed = 0
            way = -1
        End If

        ' The scan goes in list order, not time order. The nearest overlapping neighbour is found
        ' first only when colorObjectList is sorted by time.
        For i = start To ed Step way
            If i <> id Then
                segR = New Rectangle(colorObjectList(i).StartTime, 0, _
                     colorObjectList(i).Duration, 1)

                ' Spans that only touch, such as [100,150) and [150,200), do not intersect.
                If r.IntersectsWith(segR) Then
                    Return colorObjectList(i)
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Tells whether [startTime, endTime) overlaps any cue other than the one at neglectIndex. The
    ''' cue length is taken as EndTime - StartTime here, not Duration.
    ''' </summary>
    Public Function checkColorObjectTimeIntersects(ByVal startTime As Integer, ByVal endTime As Integer, ByVal neglectIndex As Integer) As Boolean
        Dim r1 As Rectangle = New Rectangle(startTime, 0, endTime - startTime, 1)
        Dim r2 As Rectangle

        ' The scan runs from the last index down and stops at the first overlap. Touching spans
        ' count as no overlap.
        For i = colorObjectList.Count - 1 To 0 Step -1
            If i <> neglectIndex Then
                r2 = New Rectangle(colorObjectList(i).StartTime, 0, _
                                    colorObjectList(i).EndTime - colorObjectList(i).StartTime, 1)

                If r1.IntersectsWith(r2) Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' This overload skips every index listed in neglectIndexs, for example all cues of a group
    ''' being moved together.
    ''' </summary>
    Public Function checkColorObjectTimeIntersects(ByVal startTime As Integer, ByVal endTime As Integer, ByVal neglectIndexs() As Integer) As Boolean
        Dim r1 As Rectangle = New Rectangle(startTime, 0, endTime - startTime, 1)
        Dim r2 As Rectangle
        Dim exist As Boolean
        For i = colorObjectList.Count - 1 To 0 Step -1
            exist = False
            ' Membership is a linear search of the array, so each cue costs up to
            ' neglectIndexs.Count comparisons.
            For j = 0 To neglectIndexs.Count - 1
                If neglectIndexs(j) = i Then
                    exist = True
                    Exit For
                End If
            Next
            If exist = True Then
                Continue For
            End If

            r2 = New Rectangle(colorObjectList(i).StartTime, 0, _
                                colorObjectList(i).EndTime - colorObjectList(i).StartTime, 1)

            If r1.IntersectsWith(r2) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Linearly interpolates each RGB channel from startColor to endColor over len steps. The
    ''' result always has alpha 255.
    ''' </summary>
    Public Function getIndexOfGradationColor(ByVal startColor As Color, ByVal endColor As Color, ByVal len As Integer, ByVal index As Integer) As Color

        ' When index is past len, Nothing is returned, which is the default value of the Color
        ' structure.
        If index > len Then
            Return Nothing
        End If

        Dim distanceR As Integer = CInt(endColor.R) - CInt(startColor.R)
        Dim distanceG As Integer = CInt(endColor.G) - CInt(startColor.G)
        Dim distanceB As Integer = CInt(endColor.B) - CInt(startColor.B)
        Dim devideR, devideG, devideB As Double
        devideR = distanceR / len
        devideG = distanceG / len
        devideB = distanceB / len
        ' Example: red 0 to 255 over len 10 gives a step of 25.5. Index 4 gives 102, and index 1
        ' gives CInt(25.5) = 26 by banker's rounding.
        Return Color.FromArgb(CInt(startColor.R + (devideR * index)), _
                              CInt(startColor.G + (devideG * index)), _
                              CInt(startColor.B + (devideB * index)))
    End Function


    ''' <summary>
    ''' While fTimerScrollRun is set, each tick moves graphScrollBar one SmallChange in
    ''' timerScrollDir and repaints the view.
    ''' </summary>
    Private Sub scrollTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollTimer.Tick
        If fTimerScrollRun = True Then
            If timerScrollDir = Def.DIR.LEFT Then
                ' Scrolling left only happens while Value is greater than SmallChange. With
                ' SmallChange 10, a value of 25 goes to 15, then 5, and stops there.
                If (graphScrollBar.Value > 0) And (graphScrollBar.Value > graphScrollBar.SmallChange) Then
                    graphScrollBar.Value -= graphScrollBar.SmallChange
                End If
            Else
                If graphScrollBar.Value < graphScrollBar.Maximum Then
                    graphScrollBar.Value += graphScrollBar.SmallChange
                End If
            End If

            ' Update repaints the scroll bar immediately, so it keeps pace with refreshView on
            ' every tick.
            graphScrollBar.Update()
            refreshView()
        End If
    End Sub

    ''' <summary>
    ''' Every item starts disabled and is enabled only by the state checks that follow, so stale
    ''' states from the last opening do not carry over.
    ''' </summary>
    Private Sub graphAreaPanelContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles graphAreaPanelContextMenuStrip.Opening
        graphAreaPanelContextMenuStrip_Copy.Enabled = False
        graphAreaPanelContextMenuStrip_Paste.Enabled = False
        graphAreaPanelContextMenuStrip_ReversePaste.Enabled = False
        graphAreaPanelContextMenuStrip_ObjectLoop.Enabled = False
        graphAreaPanelContextMenuStrip_LoopRelease.Enabled = False
        graphAreaPanelContextMenuStrip_Delete.Enabled = False

        If rangeObjectList.Count > 0 Then
            graphAreaPanelContextMenuStrip_ObjectLoop.Enabled = True
            graphAreaPanelContextMenuStrip_Delete.Enabled = True
            graphAreaPanelContextMenuStrip_Copy.Enabled = True
        End If

        If selectObjectId <> Def.NONE Then
            graphAreaPanelContextMenuStrip_ObjectLoop.Enabled = True
            graphAreaPanelContextMenuStrip_Delete.Enabled = True
            graphAreaPanelContextMenuStrip_Copy.Enabled = True

            ' Loop release is offered only when the selected cue index appears in at least one
            ' list in colorLoopList.
            For i = 0 To colorLoopList.Count - 1
                If colorLoopList(i).IndexOf(selectObjectId) > -1 Then
                    graphAreaPanelContextMenuStrip_LoopRelease.Enabled = True
                    Exit For
                End If
            Next
        End If


        ' Both paste items depend only on whether copyColorObjectList holds anything copied.
        If copyColorObjectList.Count > 0 Then
            graphAreaPanelContextMenuStrip_Paste.Enabled = True
            graphAreaPanelContextMenuStrip_ReversePaste.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Deletes the cues in the range selection, after confirmation, or otherwise the single
    ''' selected cue. It then clears the selection and repaints.
    ''' </summary>
    Private Sub graphAreaPanelContextMenuStrip_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles graphAreaPanelContextMenuStrip_Delete.Click
        Dim I As Integer
        ' When fInputpropertyCtrl is set nothing is removed, but the cleanup after this block
        ' still clears the range, the selection and the property control.
        If fInputpropertyCtrl = False Then
            If rangeObjectList.Count > 0 Then
                ' The confirmation shows the span from the first range cue's StartTime to the last
                ' one's EndTime, in H:m:s:f format. Cancel leaves everything unchanged.
                okCancelDialog.setParameter("", "[" & Common.timeCodeIntegerToString(colorObjectList(rangeObjectList(0)).StartTime, "H:m:s:f") & _
                                            "]から[" & Common.timeCodeIntegerToString(colorObjectList(rangeObjectList(rangeObjectList.Count - 1)).EndTime, "H:m:s:f") & _
                                            "]に含まれるオブジェクトを削除します。" & vbCrLf & "よろしいですか？")
                If okCancelDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    Return
                End If

                ' Removal runs from the highest index so earlier removals do not shift indexes
                ' still to be removed. This expects rangeObjectList in ascending order.
                ' removeColorObject drops any loop that holds a deleted index and shifts the rest.
                For I = rangeObjectList.Count - 1 To 0 Step -1
                    removeColorObject(rangeObjectList(I), False)
                Next

            Else
                ' This uses > rather than <>, so only ids greater than Def.NONE are treated as a
                ' real cue index.
                If selectObjectId > Def.NONE Then
                    removeColorObject(selectObjectId, False)
                End If
            End If
        End If

        ' The selection indexes are reset after every removal because they would no longer match
        ' the shortened colorObjectList.
        rangeObjectList.Clear()
        selectObjectId = Def.NONE

        SimpleColorObjectPropertyControl.clearObjectProperty()

        closeContextMenu = False
        refreshView()
    End Sub

    ''' <summary>
    ''' closeContextMenu is set True whenever the menu closes, while the delete handler sets it
    ''' False.
    ''' </summary>
    Private Sub graphAreaPanelContextMenuStrip_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosedEventArgs) Handles graphAreaPanelContextMenuStrip.Closed
        closeContextMenu = True
    End Sub

    ''' <summary>
    ''' Sorts colorObjectList only when fSort has been raised, then clears the flag, so repeated
    ''' calls without changes do nothing.
    ''' </summary>
    Private Sub sortColorObjectList()
        If fSort = False Then
            Return
        End If

        ' The selected cue is held by reference before sorting, so its new position can be found
        ' with IndexOf afterwards.
        Dim selected As Object = If(selectObjectId > Def.NONE, colorObjectList(selectObjectId), Nothing)
        quickSort(0, colorObjectList.Count - 1)
        fSort = False
        ' The selection and the property grid stay on the selected cue at its new index.
        If selected IsNot Nothing Then
            selectObjectId = colorObjectList.IndexOf(selected)
            SimpleColorObjectPropertyControl.viewObjectId = selectObjectId
        End If
    End Sub
#End Region

End Class
