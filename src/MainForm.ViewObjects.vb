' Builds the entries for the circular time view: which colour objects fall in the window that
' starts at getCircleStartTime() and runs for circleTime, and where each sits as a rectangle and a
' pie span. It also adds generated repetitions of loop groups from colorLoopList. Results go into
' six lists that are cleared and refilled on every call. getContaintsViewObject reads
' viewObjectIndexList, so it reflects the most recent rebuild. The simulation panel handlers set
' the playback speed and start point, start or stop the simulation timer, and then call
' refreshView.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'ダイアログボックス

    Public Sub updateViewObjectRectList()
        Dim inView_flag As Boolean
        Dim loop_flag As Boolean
        Dim topPosition As Integer
        Dim loop_i As Integer
        Dim start_i As Integer
        Dim position_i As Integer
        Dim DrawingLoopCount As Integer
        Dim start_position As Integer
        Dim limit_position As Integer
        Dim pie As PieParam
        Dim endPosition As Integer
        Dim drawStartTime_sec As Integer
        Dim drawEndTime_sec As Integer
        Dim timeGap As Integer
        Dim duration As Integer
        Dim repeatStartTime As Integer
        Dim repeatEndTime As Integer
        Dim preColor As Color

        '円の開始時間採用
        drawStartTime_sec = getCircleStartTime()
        ' The window runs from getCircleStartTime() for circleTime. Every position below is
        ' measured from drawStartTime_sec, and pie values are those offsets divided by ms_width.
        drawEndTime_sec = drawStartTime_sec + circleTime

        pie = New PieParam(0, 0)

        ' All six view lists are cleared together, so a rebuild never keeps entries from an
        ' earlier window.
        viewObjectIndexList.Clear()
        viewObjectPieParamList.Clear()
        viewObjectRectList.Clear()
        viewObjectStartList.Clear()
        viewObjectEndList.Clear()
        viewObjectTypeList.Clear()

        For loop_i = 0 To colorObjectList.Count - 1

            Dim colorObject = colorObjectList(loop_i)
            inView_flag = False
            ' The ElseIf order settles boundary cases: the first matching branch wins. Example
            ' with a window of 1000–1360 and ms_width 1: an object at 900–1100 fails the first
            ' test and matches the second, giving pie (0, 100). An object at 1300–1500 matches the
            ' third, giving (300, 360).
            If colorObject.StartTime >= drawStartTime_sec And colorObject.EndTime <= drawEndTime_sec Then
                inView_flag = True
                pie = New PieParam((colorObject.StartTime - drawStartTime_sec) / ms_width, _
                              (colorObject.EndTime - drawStartTime_sec) / ms_width)
            ElseIf colorObject.StartTime <= drawStartTime_sec And colorObject.EndTime >= drawStartTime_sec And colorObject.EndTime <= drawEndTime_sec Then
                inView_flag = True
                pie = New PieParam(0, (colorObject.EndTime - drawStartTime_sec) / ms_width)

            ElseIf colorObject.StartTime >= drawStartTime_sec And colorObject.StartTime <= drawEndTime_sec And colorObject.EndTime >= drawEndTime_sec Then
                inView_flag = True
                pie = New PieParam((colorObject.StartTime - drawStartTime_sec) / ms_width, _
                              360)
            ElseIf colorObject.StartTime <= drawStartTime_sec And colorObject.EndTime >= drawEndTime_sec Then
                inView_flag = True
                pie = New PieParam(0, 360)
            End If

            ' BASE entries are added only to the index, pie and type lists. The rectangle, start
            ' and end lists get entries only for DUMMY repetitions, so those lists do not share
            ' positions with the other three.
            If inView_flag = True Then
                viewObjectIndexList.Add(loop_i)
                viewObjectPieParamList.Add(pie)
                ' BASE marks a plain object and DUMMY a loop repetition.
                viewObjectTypeList.Add(Def.VIEW_OBJECT_TYPE.BASE)
            End If

            For start_i = 0 To colorLoopList.Count - 1
                ' Each colorLoopList entry is a list of object indices. The group is expanded only
                ' when the current object is its last index, so its repetitions follow the group's
                ' final object.
                If colorLoopList(start_i)(colorLoopList(start_i).Count - 1) = loop_i Then
                    Dim startTime As Integer 'event発火時間
                    Dim modDuration As Integer '1ループあたりの時間
                    Dim drawingEventStartTime As Integer 'event位置決定indexの開始時間
                    Dim preEndTime As Integer '1つ前のeventのendtime
                    Dim nowEndTime As Integer 'その時のdurationの和

                    '最初に選択されているeventか?
                    startTime = drawStartTime_sec - colorObjectList(colorLoopList(start_i)(0)).EndTime
                    ' startTime is how far the window start lies past the end of the group's first
                    ' object. It is zero when the window starts earlier.
                    If startTime < 0 Then
                        startTime = 0
                    End If

                    '１ループあたりの時間
                    modDuration = colorObjectList(colorLoopList(start_i)(colorLoopList(start_i).Count - 1)).EndTime - _
                                    colorObjectList(colorLoopList(start_i)(0)).StartTime
                    'draw位置をloopの開始の位置に定める
                    drawingEventStartTime = drawStartTime_sec - (startTime Mod modDuration)


                    '描画位置開始時間
                    If startTime = 0 Then
                        ' Repetitions start right after the current object ends when startTime is
                        ' 0. Otherwise they start at drawingEventStartTime, which steps back from
                        ' the window start by startTime Mod modDuration so a cycle boundary lines
                        ' up. A group whose last end equals its first start makes modDuration 0,
                        ' and Mod then raises DivideByZeroException.
                        start_position = colorObjectList(loop_i).EndTime
                    Else
                        start_position = drawingEventStartTime
                    End If
                    '描画位置終了時間
                    If (loop_i < colorObjectList.Count - 1) Then
                        ' Repetitions may fill only the gap up to the next object's start. After
                        ' the last object, the bound is the fixed end-of-day time code.
                        limit_position = colorObjectList(loop_i + 1).StartTime
                    Else
                        limit_position = Common.timeCodeStringToInteger("23:59:59:9")

                    End If

                    ' No room between the start position and the bound, so this group adds nothing
                    ' for this object.
                    If (start_position >= limit_position) Then
                        Continue For
                    End If

                    'array一番前を定める for indexのずれ その定めたいindex位置
                    'position_i index 3  最後のindex addition_index 3 1loop 3
                    position_i = loop_i - (colorLoopList(start_i).Count - 1)
                    ' position_i treats the group's indices as consecutive and ending at loop_i.
                    ' For example, a three-object group ending at index 5 gives position_i 3. A
                    ' negative result skips the group.
                    If position_i < 0 Then
                        Continue For
                    End If


                    DrawingLoopCount = 0 'Loop Index(配列)用
                    preEndTime = 0 'まず、0(もしくは開始時間)
                    nowEndTime = 0 'まずは無し

                    loop_flag = True
                    ' Each pass emits one repetition of one group member. DrawingLoopCount cycles
                    ' through the members, and nowEndTime accumulates the time used since
                    ' start_position.
                    While (loop_flag)

                        'True:表示対象
                        inView_flag = True


                        '前objectとの時間感覚間隔   
                        If preEndTime <> 0 Then
                            ' Within a cycle, the gap between two members is copied from their
                            ' original spacing. The first member of every cycle has gap 0 because
                            ' preEndTime is reset to 0.
                            timeGap = colorObjectList(position_i + DrawingLoopCount).StartTime - colorObjectList(position_i + DrawingLoopCount - 1).EndTime
                        Else
                            timeGap = 0
                        End If

                        '表示時間もobjectより取得
                        duration = colorObjectList(position_i + DrawingLoopCount).Duration
                        '前とか求めないと編集されたときに位置がおかしくなる

                        If start_position + nowEndTime + (duration + timeGap) >= limit_position Then
                            ' The repetition that reaches the bound is shortened to end exactly at
                            ' it and becomes the last one. Example: start 1000, nowEndTime 500,
                            ' gap 0, duration 300 and limit 1700 give a duration of 200.
                            duration = limit_position - (start_position + nowEndTime + timeGap)
                            If duration < 0 Then
                                duration = 0
                            End If
                            loop_flag = False
                        End If

                        ' repeatStartTime holds the start of this repetition and repeatEndTime its
                        ' end, both shifted by timeline_start.
                        repeatStartTime = start_position + nowEndTime + timeGap - timeline_start
                        ' Trace with start_position 1000, timeline_start 0, and members of 200 and
                        ' 300 spaced 50 apart. The first repetition covers 1000–1200. The second
                        ' covers 1250–1550. nowEndTime then becomes 550, so the next cycle starts
                        ' at 1550.
                        repeatEndTime = repeatStartTime + duration


                        ' A repetition starting before the window is clipped to offset 0. If it
                        ' also ends before the window, it is dropped. If it ends past the window,
                        ' it is clipped to the full circle.
                        If repeatStartTime < drawStartTime_sec Then
                            topPosition = 0

                            If repeatEndTime < drawStartTime_sec Then
                                inView_flag = False
                            ElseIf repeatEndTime <= drawEndTime_sec Then
                                endPosition = repeatEndTime - drawStartTime_sec
                            Else
                                endPosition = 360 * ms_width
                            End If
                        Else
                            topPosition = repeatStartTime - drawStartTime_sec

                            If repeatStartTime >= drawEndTime_sec And repeatEndTime >= drawEndTime_sec Then
                                inView_flag = False
                                ' Exit For leaves the colorLoopList loop, not just the While, so
                                ' no other group is checked for this object.
                                Exit For
                            ElseIf repeatEndTime < drawEndTime_sec Then
                                endPosition = repeatEndTime - drawStartTime_sec
                            Else
                                endPosition = 360 * ms_width
                            End If
                        End If

                        '円の中に入るか?
                        If inView_flag = True Then

                            If viewObjectRectList.Count = 0 Then
                                ' drawLoopFadeColor is taken only when the first rectangle of a
                                ' rebuild is added. It is the base colour of the member processed
                                ' just before.
                                drawLoopFadeColor = preColor
                            End If
                            ' x and width are time offsets from the window start, and the height
                            ' is the full graph panel height.
                            viewObjectRectList.Add(New Rectangle(topPosition, 0, endPosition - topPosition, graphAreaPanel.Height))
                            viewObjectIndexList.Add(position_i + DrawingLoopCount)
                            viewObjectStartList.Add(repeatStartTime)
                            viewObjectEndList.Add(repeatEndTime)

                            viewObjectPieParamList.Add(New PieParam(topPosition / ms_width, endPosition / ms_width))
                            viewObjectTypeList.Add(Def.VIEW_OBJECT_TYPE.DUMMY)
                        End If

                        preColor = colorObjectList(position_i + DrawingLoopCount).BaseColor
                        preEndTime = colorObjectList(position_i + DrawingLoopCount).EndTime
                        nowEndTime = nowEndTime + (duration + timeGap)

                        ' nowEndTime is an offset from start_position, but it is compared directly
                        ' with the absolute bound.
                        If nowEndTime >= limit_position Then
                            Exit While
                        End If

                        DrawingLoopCount += 1
                        ' After the last member, the cycle restarts at the group's first object
                        ' with no leading gap.
                        If (DrawingLoopCount > colorLoopList(start_i).Count - 1) Then
                            DrawingLoopCount = 0
                            preEndTime = 0
                        End If
                    End While
                End If
                ' An object that spans the whole window stops the check of further groups after
                ' the current one.
                If colorObject.StartTime < drawStartTime_sec And colorObject.EndTime > drawEndTime_sec Then
                    Exit For
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Turns an offset from the window start into an absolute time and returns the first listed
    ''' object whose original [StartTime, EndTime) holds it. Generated repetitions match only
    ''' through the object they copy. It returns Nothing when no listed object matches.
    ''' </summary>
    Public Function getContaintsViewObject(index As Integer)
        Dim loop_i As Integer
        Dim drawStartTime_sec As Integer
        Dim drawEndTime_sec As Integer
        Dim comparisonIndex As Integer


        '円の開始時間採用
        drawStartTime_sec = getCircleStartTime()
        drawEndTime_sec = drawStartTime_sec + circleTime

        '指定されたのはintであるので基準にするindexはその全体からとる
        comparisonIndex = getCircleStartTime() + index

        For loop_i = 0 To viewObjectIndexList.Count - 1
            Dim colorObject = colorObjectList(viewObjectIndexList(loop_i))
            If comparisonIndex >= colorObject.StartTime And comparisonIndex < colorObject.EndTime Then
                Return colorObjectList(viewObjectIndexList(loop_i))
            End If
        Next

        Return Nothing
    End Function

    Private Sub updateGraphHtrackBar()
    End Sub

    Private Sub graphHTrackBar_Scroll(sender As Object, e As EventArgs)
        ' The draw adjustment is reset before the track bar update runs.
        simulateDrawAdjust = 0
        updateGraphHtrackBar()

    End Sub


    Private Sub SimulationControlPanel_aButtonClick(sender As Object, e As EventArgs) Handles SimulationControlPanel.aButtonClick

        If Me.SimulationControlPanel.getAbuttonStatus Then

            ' With the A button on, simulation starts from simulate_A_point. With it off,
            ' simulation starts from 0.
            simulateTotalCounter = simulate_A_point

        Else

            simulateTotalCounter = 0

        End If

        refreshView()

    End Sub


    Private Sub SimulationControlPanel_bButtonClick(sender As Object, e As EventArgs) Handles SimulationControlPanel.bButtonClick

        refreshView()

    End Sub

    Private Sub SimulationControlPanel_playButtonClick(sender As Object, e As EventArgs) Handles SimulationControlPanel.playButtonClick

        ' With no objects, a dialog says there is nothing to simulate, and the button image is
        ' switched back so it does not show a state that did not start.
        If colorObjectList.Count = 0 Then
            okDialog.setParameter("", "シミュレート再生するオブジェクトが存在しません。")
            okDialog.ShowDialog()
            Me.SimulationControlPanel.changePlayButtonImage()
            Exit Sub
        End If

        simulateMagnification = 1

        ' The button state decides between starting, which first clears the selection, and
        ' stopping the simulation timer. Normal play uses magnification 1.
        If Me.SimulationControlPanel.playButtonState = Def.PLAYBUTTON_STATE.PLAY Then
            selectObjectId = Def.NONE
            setSimulateStartStatus(True)
        Else
            stopSimulateTimer(False)
        End If

        refreshView()
    End Sub

    Private Sub SimulationControlPanel_fastPlayButtonClick(sender As Object, e As EventArgs) Handles SimulationControlPanel.fastPlayButtonClick
        If colorObjectList.Count = 0 Then
            okDialog.setParameter("", "シミュレート再生するオブジェクトが存在しません。")
            okDialog.ShowDialog()
            Me.SimulationControlPanel.changeFastPlayButtonImage()
            Exit Sub
        End If

        ' Fast play uses the same flow as normal play but with magnification 2.
        simulateMagnification = 2

        If Me.SimulationControlPanel.fastPlayButtonState = Def.PLAYBUTTON_STATE.PLAY Then
            selectObjectId = Def.NONE
            setSimulateStartStatus(True)
        Else
            stopSimulateTimer(False)
        End If
        refreshView()
    End Sub


End Class
