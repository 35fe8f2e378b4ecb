' Plays back the timeline of color objects as a live color preview. A threading timer calls
' simulateTick, which moves onto the UI thread, advances the shared counter and picks either the
' object under it or a shifted copy from a loop that repeats through a gap. It renders that
' object's fades into a strip bitmap with one pixel column per time unit and samples the current
' color from it. setSimulateStartStatus positions the counter and creates the timer, stopSimulate
' and stopSimulateTimer dispose it and restore the controls, and updateColorObjectFadeParameter
' precomputes each object's fade-in color from the object before it. The two menu handlers set the
' transfer state and run the background worker to send or receive the object list.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub simulateTick()
        If Me.InvokeRequired Then
            ' Threading.Timer calls back on a pool thread, so the tick reruns itself on the UI
            ' thread, and every control access happens in the Else branch.
            Me.Invoke(New simulateTickDelegate(AddressOf simulateTick))
        Else
            Dim fadeInRect As Rectangle
            Dim fadeInGradBrush As System.Drawing.Drawing2D.LinearGradientBrush
            simulateTotalCounter += simulateMagnification
            ' Scrolls the graph by four steps once the counter passes the right edge of the view,
            ' each step being circleTime / 4; e.g. circleTime 4000 and Value 2 give an edge of 6 ×
            ' 1000 = 6000, so at 6100 Value becomes 6, unless that would reach Maximum.
            If ((graphScrollBar.Value + 4) * (circleTime / 4) < simulateTotalCounter) AndAlso graphScrollBar.Value + 4 < graphScrollBar.Maximum Then
                graphScrollBar.Value += 4
            End If
            Dim curSimulateObj As Object
            curSimulateObj = indexAtColorObject(simulateTotalCounter)

            Dim nowIdx As Integer
            Dim g As Graphics

            nowIdx = colorObjectList.IndexOf(curSimulateObj)

            ' Holds syncObj for the rest of the tick while the loop fields, current color and
            ' counter are read and changed.
            SyncLock syncObj
                If curSimulateObj Is Nothing Then
                    fSimulateCurrentObject = False
                    fSimulatePatternStart = False
                    ' LOOP_NONE marks that no nearby object was found. It stops this search from
                    ' running on every tick until a real object is hit again and the index is
                    ' reset to -1.
                    If simulateLoopIndex = Def.NONE And Not simulateLoopIndex = Def.LOOP_NONE Then

                        Dim nearIdx As Integer
                        ' In a gap between objects, finds a nearby object and then the loop
                        ' containing it, so the gap can be filled by replaying that loop.
                        nearIdx = getFasterNearObjectIndex(simulateTotalCounter)

                        If nearIdx = Def.NONE Then
                            simulateLoopIndex = Def.LOOP_NONE
                        Else
                            simulateLoopBaseLastObject = colorObjectList(nearIdx)
                            simulateTotalLength = 0
                            For j As Integer = 0 To colorLoopList.Count - 1
                                If colorLoopList(j).IndexOf(nearIdx) > -1 Then
                                    simulateLoopIndex = j
                                    ' Loop length runs from the first member's StartTime to the
                                    ' last member's EndTime; e.g. members spanning 1000 to 3000
                                    ' give 2000.
                                    simulateTotalLength = colorObjectList(colorLoopList(simulateLoopIndex)(colorLoopList(simulateLoopIndex).Count - 1)).EndTime - _
                                                       colorObjectList(colorLoopList(simulateLoopIndex)(0)).StartTime
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    simulateDummyObjFirstRun = False
                    If simulateLoopIndex > Def.NONE And Not simulateLoopIndex = Def.LOOP_NONE Then
                        ' Replay only starts after the loop's own last object has ended; before
                        ' that the counter is in a gap inside or before the loop and nothing is
                        ' shown.
                        If simulateTotalCounter >= colorObjectList(colorLoopList(simulateLoopIndex)(colorLoopList(simulateLoopIndex).Count - 1)).EndTime Then
                            Dim thisRoundTime As Integer
                            Dim thisRoundCount As Integer
                            Dim relStartTime As Integer
                            Dim startTimeBase As Integer
                            Dim objChecker As Object
                            ' Position within the repeated loop, measured from the base object's
                            ' EndTime; e.g. EndTime 3000, length 2000, counter 7500 gives 4500 Mod
                            ' 2000 = 500 and round 2.
                            thisRoundTime = (simulateTotalCounter - simulateLoopBaseLastObject.EndTime) Mod simulateTotalLength
                            thisRoundCount = (simulateTotalCounter - simulateLoopBaseLastObject.EndTime) \ simulateTotalLength

                            relStartTime = 0
                            startTimeBase = colorObjectList(colorLoopList(simulateLoopIndex)(0)).StartTime

                            For lCnt As Integer = 0 To colorLoopList(simulateLoopIndex).Count - 1
                                objChecker = colorObjectList(colorLoopList(simulateLoopIndex)(lCnt))
                                relStartTime = objChecker.StartTime - startTimeBase
                                ' A member covers the time if it starts at or before it and ends
                                ' strictly after it, so touching members never both match.
                                If (relStartTime <= thisRoundTime) And (relStartTime + objChecker.Duration > thisRoundTime) Then
                                    curSimulateObj = New SimpleColorObject(colorObjectList(colorLoopList(simulateLoopIndex)(lCnt)))
                                    ' The copy is shifted onto the real timeline; with the numbers
                                    ' above and relStartTime 0 it starts at 3000 + 0 + 2000 × 2 =
                                    ' 7000.
                                    curSimulateObj.StartTime = simulateLoopBaseLastObject.EndTime + (relStartTime + (simulateTotalLength * thisRoundCount))
                                    curSimulateObj.EndTime = curSimulateObj.StartTime + curSimulateObj.Duration
                                    ' Marks a fresh copy so its strip bitmap is redrawn below even
                                    ' when its list index matches the last one.
                                    simulateDummyObjFirstRun = True
                                End If
                                objChecker = Nothing
                            Next
                        End If
                    End If
                Else
                    ' A real object under the counter clears the loop state, so the next gap
                    ' searches for a loop again.
                    simulateLoopIndex = Def.NONE
                End If

                If Not curSimulateObj Is Nothing Then
                    nowIdx = colorObjectList.IndexOf(curSimulateObj)
                    Dim c_x As Integer
                    c_x = simulateTotalCounter - curSimulateObj.StartTime

                    ' The strip is rebuilt only when the object changes or a loop copy was made;
                    ' otherwise the cached bitmap is sampled again.
                    If simulateDummyObjFirstRun Or Not nowIdx = simulateCurrentColorIndex Then
                        simulateDummyObjFirstRun = False
                        If simulateCurrentColorBitmap IsNot Nothing Then simulateCurrentColorBitmap.Dispose()
                        simulateCurrentColorBitmap = New Bitmap(curSimulateObj.Duration, 10)
                        g = Graphics.FromImage(simulateCurrentColorBitmap)
                        If curSimulateObj.FadeInTime > 0 Then
                            fadeInRect = New Rectangle(0, 0, curSimulateObj.FadeInTime, 10)
                            ' Fade-in runs from the color shown on the previous tick to BaseColor,
                            ' so the transition starts from what was actually displayed.
                            fadeInGradBrush = New Drawing2D.LinearGradientBrush(fadeInRect, simulateLastColor, CType(curSimulateObj.BaseColor, Color), Drawing2D.LinearGradientMode.Horizontal)
                            fadeInGradBrush.GammaCorrection = True
                            g.FillRectangle(fadeInGradBrush, fadeInRect)
                            fadeInGradBrush.Dispose()

                            ' The rest of the strip is filled with BaseColor; the fade-out below
                            ' is painted over its tail.
                            If curSimulateObj.Duration - curSimulateObj.FadeInTime > 0 Then
                                fadeInRect = New Rectangle(curSimulateObj.FadeInTime, 0, curSimulateObj.Duration - curSimulateObj.FadeInTime, 10)
                                fadeInGradBrush = New Drawing2D.LinearGradientBrush(fadeInRect, CType(curSimulateObj.BaseColor, Color), CType(curSimulateObj.BaseColor, Color), Drawing2D.LinearGradientMode.Horizontal)
                                fadeInGradBrush.GammaCorrection = True
                                g.FillRectangle(fadeInGradBrush, fadeInRect)
                                fadeInGradBrush.Dispose()
                            End If

                            If curSimulateObj.FadeOutTime > 0 Then
                                ' Fade-out occupies the last FadeOutTime columns, going from
                                ' BaseColor to FadeOutColor.
                                fadeInRect = New Rectangle(curSimulateObj.Duration - curSimulateObj.FadeOutTime, 0, curSimulateObj.FadeOutTime, 10)
                                fadeInGradBrush = New Drawing2D.LinearGradientBrush(fadeInRect, CType(curSimulateObj.BaseColor, Color), CType(curSimulateObj.FadeOutColor, Color), Drawing2D.LinearGradientMode.Horizontal)
                                fadeInGradBrush.GammaCorrection = True
                                g.FillRectangle(fadeInGradBrush, fadeInRect)
                                fadeInGradBrush.Dispose()
                            End If
                        Else
                            ' Without a fade-in the whole strip starts as BaseColor, and an
                            ' optional fade-out is painted over the end.
                            fadeInRect = New Rectangle(0, 0, curSimulateObj.Duration, 10)
                            fadeInGradBrush = New Drawing2D.LinearGradientBrush(fadeInRect, CType(curSimulateObj.BaseColor, Color), CType(curSimulateObj.BaseColor, Color), Drawing2D.LinearGradientMode.Horizontal)
                            fadeInGradBrush.GammaCorrection = True
                            g.FillRectangle(fadeInGradBrush, fadeInRect)
                            fadeInGradBrush.Dispose()
                            If curSimulateObj.FadeOutTime > 0 Then
                                fadeInRect = New Rectangle(curSimulateObj.Duration - curSimulateObj.FadeOutTime, 0, curSimulateObj.FadeOutTime, 10)
                                fadeInGradBrush = New Drawing2D.LinearGradientBrush(fadeInRect, CType(curSimulateObj.BaseColor, Color), CType(curSimulateObj.FadeOutColor, Color), Drawing2D.LinearGradientMode.Horizontal)
                                fadeInGradBrush.GammaCorrection = True
                                g.FillRectangle(fadeInGradBrush, fadeInRect)
                                fadeInGradBrush.Dispose()
                            End If
                        End If
                        g.Dispose()
                        simulateCurrentColorIndex = nowIdx
                    End If

                    ' c_x is the elapsed time inside the object and also the pixel column; the row
                    ' at y 5 is sampled, and a counter before StartTime keeps the previous color.
                    If c_x >= 0 Then
                        setSimulateColor(simulateCurrentColorBitmap.GetPixel(c_x, 5))
                    End If
                End If

                ' The color reached this tick becomes the start of the next object's fade-in
                ' gradient.
                simulateLastColor = simulateCurrentColor

                If alwaysSimulate Then
                    sendColorSimurateData(simulateCurrentColor)
                End If
                SimulationControlPanel.updateTimeCode(simulateTotalCounter)
                simulateColorBox.Refresh()
                refreshView()
                ' With a B mark, playback stops or loops once the counter reaches B. Without one,
                ' it does so once the counter reaches the last object's EndTime, which fast play
                ' can step over.
                If SimulationControlPanel.getBbuttonStatus() Then
                    If simulateTotalCounter >= simulate_B_point Then
                        If SimulationControlPanel.LoopCheckBox.Checked = True Then
                            ' Looping jumps back to the A point and reinitializes with the current
                            ' run state, which keeps the timer running while isSimulate is True.
                            simulateTotalCounter = simulate_A_point
                            setSimulateStartStatus(isSimulate)
                            SimulationControlPanel.updateTimeCode(simulateTotalCounter)
                        Else
                            stopSimulate()
                        End If
                    End If
                Else
                    If colorObjectList.Count > 0 Then
                        ' Without a B mark, the end is the EndTime of the last object in the list.
                        If simulateTotalCounter >= colorObjectList(colorObjectList.Count - 1).EndTime Then
                            If SimulationControlPanel.LoopCheckBox.Checked = True Then
                                simulateTotalCounter = simulate_A_point
                                setSimulateStartStatus(isSimulate)
                                SimulationControlPanel.updateTimeCode(simulateTotalCounter)
                            Else
                                stopSimulate()
                            End If
                        End If
                    End If
                End If
            End SyncLock
        End If
    End Sub

    Private Sub stopSimulate()
        ' The timer is released first, so later ticks have nothing to fire them.
        stopSimulateTimer()

        ' Only a button left in the stopped state has its image flipped and the other play button
        ' re-enabled.
        If SimulationControlPanel.playButtonState = Def.PLAYBUTTON_STATE.STOP_ Then
            SimulationControlPanel.changePlayButtonImage()
            SimulationControlPanel.changeFastPlayButtonEnabled(True)
        End If

        If SimulationControlPanel.fastPlayButtonState = Def.PLAYBUTTON_STATE.STOP_ Then
            SimulationControlPanel.changeFastPlayButtonImage()
            SimulationControlPanel.changePlayButtonEnabled(True)
        End If
    End Sub

    Private Sub stopSimulateTimer(Optional ByVal flag As Boolean = False)
        ' The timer is disposed and released here. setSimulateStartStatus creates a new one only
        ' when this field is Nothing.
        ' A tick already queued when playback stopped can stop it again, with the timer gone.
        If simulationTimer IsNot Nothing Then simulationTimer.Dispose()
        simulationTimer = Nothing
        isSimulate = False
        switchSimulateControl(True)
        ' Recomputes fade-in colors from a black start now that playback is over.
        updateColorObjectFadeParameter(False)
        If flag Then
            SimulationControlPanel.changePlayButtonImage(Def.PLAYBUTTON_STATE.PLAY)
        End If
        ' Later runs start their first fade from black.
        firstFadeColor = Color.Black
        refreshView()
    End Sub

    Private Sub setSimulateStartStatus(Optional ByVal fStart As Boolean = True)
        ' Called with False, the counter rewinds to the A point when one is set, otherwise to 0.
        If Not fStart Then
            If SimulationControlPanel.getAbuttonStatus Then
                simulateTotalCounter = simulate_A_point
            Else
                simulateTotalCounter = 0
            End If
        End If
        ' When the counter is outside the visible window, the view jumps to it; e.g. circleTime
        ' 4000 and counter 5500 give Value 5500 \ 1000 = 5.
        If simulateTotalCounter < getCircleStartTime() Or simulateTotalCounter > (graphScrollBar.Value + 4) * (circleTime / 4) Then
            graphScrollBar.Value = simulateTotalCounter \ (circleTime / 4)
        End If

        simulateDrawAdjust = 0
        ' Clearing the cached index forces the first tick to rebuild the strip bitmap.
        simulateCurrentColorIndex = Def.NONE
        If fStart Then
            firstFadeColor = Color.Black
            If simulationTimer Is Nothing Then
                Dim callback As New Threading.TimerCallback(AddressOf simulateTick)
                ' First tick after 1 ms, then every 100 ms; each tick adds simulateMagnification
                ' to the counter.
                simulationTimer = New Threading.Timer(callback, Nothing, 1, 100)
            End If
            isSimulate = True
            switchSimulateControl(False)

            setSimulateColor(Color.Black)
            ' Seeds the current color with the base color of the last object in list order that
            ' ended before the counter, so the first fade-in starts from it rather than black.
            For i As Integer = colorObjectList.Count - 1 To 0 Step -1
                If colorObjectList(i).EndTime < simulateTotalCounter Then
                    simulateCurrentColor = colorObjectList(i).BaseColor
                    Exit For
                End If
            Next
        End If
        updateColorObjectFadeParameter(Not fStart)
        graphScrollBar.Update()
    End Sub

    Private Sub SimulationControlPanel_toStartButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimulationControlPanel.toStartButtonClick
        simulateTotalCounter = simulate_A_point
        setSimulateStartStatus(isSimulate)
        SimulationControlPanel.updateTimeCode(simulateTotalCounter)
        refreshView()
    End Sub

    Private Sub updateColorObjectFadeParameter(Optional ByVal fLoop As Boolean = False)
        Dim tmpColor As Color
        Dim tmpGapTime As Integer
        Dim tmpLoopIdx As Integer
        Dim tmpObj As Object
        ' The first object fades in from firstFadeColor; each later one fades in from the
        ' BaseColor of the one before it.
        tmpColor = firstFadeColor
        tmpLoopIdx = Def.NONE
        Dim i As Integer

        ' Sorting first matters because the loop below treats index i - 1 as the object just
        ' before i.
        sortColorObjectList()
        updateViewObjectRectList()
        If colorObjectList.Count <= 0 Then
            Exit Sub
        End If

        For i = 0 To colorObjectList.Count - 1
            tmpObj = colorObjectList(i)
            ' When the previous object ended a loop, the loop repeats through the gap, so the fade
            ' starts from the color reached at the gap's end; e.g. loop 1000–3000, gap 500 gives
            ' 1000 + 500 Mod 2000 = 1500 and the object near 1500.
            If tmpLoopIdx <> Def.NONE Then
                tmpGapTime = tmpObj.StartTime - colorObjectList(i - 1).EndTime
                Dim tmpLoopLength As Integer
                tmpLoopLength = colorObjectList(colorLoopList(tmpLoopIdx)(colorLoopList(tmpLoopIdx).Count - 1)).EndTime - colorObjectList(colorLoopList(tmpLoopIdx)(0)).StartTime

                Dim tmpSrcStart As Integer
                tmpSrcStart = colorObjectList(colorLoopList(tmpLoopIdx)(0)).StartTime + (tmpGapTime Mod tmpLoopLength)

                Dim tmpNearIdx As Object
                tmpNearIdx = getFasterNearObjectIndex(tmpSrcStart)
                If tmpNearIdx <> Def.NONE Then
                    tmpColor = colorObjectList(tmpNearIdx).BaseColor
                End If
            End If
            tmpObj.FadeInColor = tmpColor
            tmpColor = tmpObj.BaseColor
            tmpLoopIdx = Def.NONE
            Dim j As Integer
            ' Remembers whether object i is the last member of any loop, for use on the next
            ' object.
            For j = 0 To colorLoopList.Count - 1
                If colorLoopList(j)(colorLoopList(j).Count - 1) = i Then
                    tmpLoopIdx = j
                    Exit For
                End If
            Next
            tmpObj = Nothing
        Next
    End Sub

    Private Sub ToolStripMenuItem_Communication_SendData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Communication_SendData.Click
        ' With an empty list nothing is sent and the user is told there is no data.
        If colorObjectList.Count = 0 Then
            okDialog.setParameter("", "送信するデータがありません。")
            okDialog.ShowDialog()
            Exit Sub
        End If
        transMode = Def.TRANS_MODE.SEND
        transStep = transStepStates.TRANS_STEP_BEFORE_START
        communicateSubStep = 0
        ' sendRest counts down the objects still to be sent by the transfer steps.
        sendRest = colorObjectList.Count
        readBulkMode = Def.READ_BULK_MODE.STEP_DATA

        ' The worker runs the transfer while the communication window is open; the completion
        ' message follows once that window returns.
        backgroundWorker.RunWorkerAsync()
        openCommunicationWindow()
        okDialog.setParameter("", "データ送信が完了しました。")
        okDialog.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem_Communication_RecvData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Communication_RecvData.Click
        ' Receiving replaces the current data, so the user must confirm before anything is
        ' cleared.
        okCancelDialog.setParameter("", "この操作を実行すると現在編集中のデータはクリアされます。" & vbCrLf & "宜しいですか？")
        If okCancelDialog.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If
        ' Ranges, loops and objects are all cleared together because loops and ranges refer to
        ' objects by index.
        rangeObjectList.Clear()
        colorLoopList.Clear()
        colorObjectList.Clear()
        ' A cue selected before the receive is not in the new list.
        selectObjectId = Def.NONE
        SimpleColorObjectPropertyControl.clearObjectProperty()

        ' The view rectangles are rebuilt from the now empty list before the receive starts.
        updateViewObjectRectList()
        transMode = Def.TRANS_MODE.RECV
        transStep = transStepStates.TRANS_STEP_BEFORE_START
        readBulkMode = Def.READ_BULK_MODE.STEP_DATA

        backgroundWorker.RunWorkerAsync()
        openCommunicationWindow()
        okDialog.setParameter("", "データ受信が完了しました。")
        okDialog.ShowDialog()
    End Sub
End Class
