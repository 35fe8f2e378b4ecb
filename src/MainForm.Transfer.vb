' Moves color-object, color-offset and loop data between the editor and a WinUSB device, and holds
' the form handlers that use that data. A BackgroundWorker runs a step machine driven by transMode
' and transStep, and a modal CommunicationWindow stays open until the worker completes. The steps
' share the form fields readData, gbytRead_Buff, sendData, farmVersion, readBulkMode and
' fCommunicateRecived with ReadDataViaBulkTransfer and the other transfer helpers. The remaining
' members keep the color offset controls in step with colorOffset, guard the numeric text boxes
' against empty input, convert mouse angles, switch time patterns and paint the circular graph's
' markers and time codes.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one case of the step machine on each loop pass, so a waiting step (an unset
    ''' farmVersion, a nonzero status byte, or fCommunicateRecived still False) simply repeats on
    ''' the next pass. transStep and transMode must be set before the worker starts, and in SEND
    ''' mode communicateSubStep and sendRest must also be set; this code never resets them. The loop
    ''' ends only when a terminal or version-gated step clears fContinueLoop.
    ''' </summary>
    Private Sub backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles backgroundWorker.DoWork

        Dim byteData() As Byte

        Dim loopFirstIndex As Integer
        Dim sendColorAmount As Integer
        Dim farmVersionNum As Integer

        Dim fContinueLoop As Boolean = True

        ' Set once the chunk being prepared holds all remaining objects, so that case 4 moves on
        ' to the final status read instead of returning to case 2.
        Dim fTransferLast As Boolean = False
        Dim pVal As Integer = 0

        ' ★v1.0.3追加
        Dim loopLastIndex As Integer = 0

        farmVersionNum = 0
        Do While fContinueLoop
            Select Case transMode
                Case Def.TRANS_MODE.SEND
                    Select Case transStep
                        Case 0
                            ' Switches the bulk reader to version mode and clears farmVersion
                            ' before the request, so case 1 can wait until farmVersion becomes
                            ' non-empty.
                            readBulkMode = Def.READ_BULK_MODE.GET_VERSION
                            farmVersion = ""
                            fShowVersionWindow = False
                            ReDim gbytRead_Buff(10)
                            myWinUsbDevice.Do_Control_VendorRequest(&H56, &H0)
                            Call ReadDataViaBulkTransfer(&HA)
                            transStep += 1
                        Case 1
                            If farmVersion.Equals("") = False Then
                                Dim versionNumAry() As String = farmVersion.Split(".")
                                ' Joins the first three dot-separated parts without the dots, so
                                ' "1.0.3" becomes 103. The version string needs at least three
                                ' parts.
                                farmVersionNum = Integer.Parse(versionNumAry(0) & versionNumAry(1) & versionNumAry(2))
                                readBulkMode = Def.READ_BULK_MODE.STEP_DATA
                                transStep += 1
                            End If
                        Case 2
                            ' Splits the send into chunks of at most TRANS_ONESTEP_MAX objects. If
                            ' the maximum were 100 and sendRest were 250, the chunks would be 100,
                            ' 100 and 50, and only the third sets fTransferLast.
                            If sendRest <= Def.TRANS_ONESTEP_MAX Then
                                sendColorAmount = sendRest
                                fTransferLast = True
                            Else
                                sendColorAmount = Def.TRANS_ONESTEP_MAX
                            End If
                            ' Passes the chunk's first object position as a one-based value
                            ' (communicateSubStep + 1), together with the chunk size.
                            myWinUsbDevice.Do_Control_VendorRequest(&H4C, communicateSubStep + 1, sendColorAmount, &H0)
                            ReDim readData(5)
                            ' Reads a 6-byte status block, and case 3 checks its byte 1. Every
                            ' status check in this method uses the same six-byte readData layout.
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            transStep += 1
                        Case 3
                            ' Keeps re-reading the status on each pass until byte 1 is zero, and
                            ' only then sends the bulk data.
                            If readData(1) = &H0 Then
                                transStep += 1
                            Else
                                ReDim readData(5)
                                myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            End If
                        Case 4
                            pVal = 0
                            ' Concatenates the toByte output of each object in the chunk into
                            ' sendData, so pVal ends as the total byte count. sendData must be
                            ' large enough for a full chunk.
                            For i As Integer = 0 To sendColorAmount - 1
                                byteData = CType(colorObjectList(communicateSubStep + i).toByte(), Byte())
                                For j As Integer = 0 To byteData.Length - 1
                                    sendData(pVal) = byteData(j)
                                    pVal += 1
                                Next
                            Next
                            myWinUsbDevice.SendViaBulkTransfer(sendData, CType(pVal, UInteger))
                            ' After a non-final chunk, advances the object position and remaining
                            ' count and returns to case 2 to announce the next chunk.
                            If fTransferLast Then
                                transStep += 1
                            Else
                                communicateSubStep += sendColorAmount
                                sendRest -= sendColorAmount
                                transStep = 2
                            End If
                        Case 5
                            ReDim readData(5)
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            transStep += 1
                        Case 6
                            ' Once the final status is clear, sends a &H4C request with all-zero
                            ' arguments and then the color offset.
                            If readData(1) = &H0 Then
                                myWinUsbDevice.Do_Control_VendorRequest(&H4C, &H0, &H0, &H0)
                                Dim offsetR As Integer = colorOffset.R
                                Dim offsetG As Integer = colorOffset.G
                                Dim offsetB As Integer = colorOffset.B
                                ' Packs green into the high byte and red into the low byte of the
                                ' value, with blue in the low byte of the index. With R=10, G=20
                                ' and B=30 this sends value &H140A and index &H1E.
                                myWinUsbDevice.Do_Control_VendorRequest(&H6F, (offsetG << 8) Or offsetR, (&H0 << 8) Or offsetB, &H0)

                                ' Farm 1.03以降ならﾙｰﾌﾟ設定も送る
                                If farmVersionNum >= Def.LOOP_FARM_VER Then
                                    ' Loop data goes only to firmware whose joined version number
                                    ' reaches LOOP_FARM_VER. Older firmware ends the transfer
                                    ' here.
                                    transStep += 1
                                Else
                                    ' Warns only when loops exist and would be dropped; otherwise
                                    ' older firmware ends silently.
                                    If colorLoopList.Count > 0 Then
                                        okDialog.setParameter("", "ファームバージョンが低い為、ループデータは送信されません。")
                                        okDialog.ShowDialog()
                                    End If
                                    fContinueLoop = False
                                End If
                            Else
                                ReDim readData(5)
                                myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            End If
                        Case 7
                            ' Announces a loop block of LOOP_DAT_SIZE bytes, then reads the status
                            ' that case 8 checks.
                            myWinUsbDevice.Do_Control_VendorRequest(&H50, Def.LOOP_DAT_SIZE)
                            ReDim readData(5)
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            Threading.Thread.Sleep(30)
                            transStep += 1
                        Case 8
                            If readData(1) = &H0 Then
                                ' Pre-fills the whole block with &HFF, so unused slots decode as
                                ' Int16 -1. The RECV path treats -1 as an empty loop entry.
                                For i As Integer = 0 To Def.LOOP_DAT_SIZE - 1
                                    sendData(i) = &HFF
                                Next
                                pVal = 0
                                For i As Integer = 0 To colorLoopList.Count - 1
                                    ' Sends only the first and last index of each loop, which
                                    ' assumes each loop list is non-empty and contiguous. RECV
                                    ' rebuilds the range from these two values.
                                    loopFirstIndex = colorLoopList(i)(0)
                                    loopLastIndex = colorLoopList(i)(colorLoopList(i).Count - 1)

                                    ' Each loop takes 4 bytes, the start and end as Int16 in
                                    ' BitConverter byte order; for example, loop {5,6,7} becomes
                                    ' 05 00 07 00 on a little-endian machine.
                                    byteData = BitConverter.GetBytes(CType(loopFirstIndex, Short))
                                    For j As Integer = 0 To byteData.Count - 1
                                        sendData(pVal) = byteData(j)
                                        pVal += 1
                                    Next

                                    byteData = BitConverter.GetBytes(CType(loopLastIndex, Short))
                                    For j As Integer = 0 To byteData.Count - 1
                                        sendData(pVal) = byteData(j)
                                        pVal += 1
                                    Next
                                Next
                                myWinUsbDevice.SendViaBulkTransfer(sendData, Def.LOOP_DAT_SIZE)
                                transStep += 1
                            Else
                                ReDim readData(5)
                                myWinUsbDevice.Do_Control_Read_Transfer(readData, &H2, &H0, &H0, CType(readData.Length, UInt16))
                            End If
                        Case 9
                            ' Pauses briefly before leaving the transfer loop and switching back
                            ' to simulation mode.
                            Threading.Thread.Sleep(50)
                            setColorSimurateMode()
                            fContinueLoop = False
                    End Select

                Case Def.TRANS_MODE.RECV

                    Select Case transStep
                        Case 0 ' バージョン取得要求
                            ' Mirrors SEND case 0, but adds short sleeps around the request and
                            ' the bulk read.
                            readBulkMode = Def.READ_BULK_MODE.GET_VERSION
                            farmVersion = ""
                            fShowVersionWindow = False
                            ReDim gbytRead_Buff(10)
                            Threading.Thread.Sleep(10)
                            myWinUsbDevice.Do_Control_VendorRequest(&H56, &H0)

                            Threading.Thread.Sleep(10)
                            Call ReadDataViaBulkTransfer(&HA)
                            Threading.Thread.Sleep(10)
                            transStep += 1
                        Case 1 ' バージョン取得確認
                            ' Continue Do retries this step on the next pass until the version
                            ' string arrives.
                            If farmVersion.Equals("") Then
                                Continue Do
                            End If
                            Dim versionNumAry() As String = farmVersion.Split(".")
                            farmVersionNum = Integer.Parse(versionNumAry(0) & versionNumAry(1) & versionNumAry(2))
                            readBulkMode = Def.READ_BULK_MODE.STEP_DATA
                            transStep += 1
                        Case 2
                            myWinUsbDevice.Do_Control_VendorRequest(&H52, &H0, &H0, &H0)
                            ' Waits a full second after the &H52 request before the first status
                            ' read in case 3.
                            Threading.Thread.Sleep(1000)
                            transStep += 1
                        Case 3
                            ReDim readData(5)
                            ' Presets byte 1 to &HFF, so a read that leaves the buffer untouched
                            ' still counts as not ready in case 4.
                            readData(1) = &HFF
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H1, &H0, &H0, CType(readData.Length, UInt16))
                            Threading.Thread.Sleep(1000)
                            transStep += 1
                        Case 4
                            If readData(1) = &H0 Then
                                ' Bytes 2-3 hold a 16-bit code and bytes 4-5 the object count. A
                                ' zero code skips the object read and goes straight to the offset
                                ' read in case 7.
                                Dim colorCode As Integer = BitConverter.ToInt16(readData, 2)
                                sendColorAmount = BitConverter.ToInt16(readData, 4)
                                If colorCode <> 0 Then
                                    ' Sizes the bulk buffer as count times TRANS_STEPDATA_SIZE.
                                    ' Case 5 then waits for fCommunicateRecived before the objects
                                    ' are parsed.
                                    ReDim gbytRead_Buff(sendColorAmount * Def.TRANS_STEPDATA_SIZE)
                                    ReadDataViaBulkTransfer(sendColorAmount * Def.TRANS_STEPDATA_SIZE)
                                    transStep += 1
                                Else
                                    fSort = True
                                    transStep = 7
                                End If
                            Else
                                ReDim readData(5)
                                readData(1) = &HFF
                                myWinUsbDevice.Do_Control_Read_Transfer(readData, &H1, &H0, &H0, CType(readData.Length, UInt16))
                                Threading.Thread.Sleep(1000)
                            End If

                        Case 5
                            If fCommunicateRecived Then
                                transStep += 1
                            End If
                        Case 6
                            Dim colorObject As Object
                            pVal = 0
                            ' Each readByte call consumes one object's bytes and returns the next
                            ' offset, so the objects are decoded back to back. They are appended
                            ' to colorObjectList, which this code does not clear.
                            For i As Integer = 0 To sendColorAmount - 1
                                colorObject = New SimpleColorObject()
                                pVal = colorObject.readByte(gbytRead_Buff, pVal)
                                colorObjectList.Add(colorObject)
                            Next
                            transStep += 1
                        Case 7
                            ReDim readData(5)
                            ' Reads the offset status block with request value &H3, and case 8
                            ' takes red, green and blue from its bytes 2, 3 and 4.
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H3, &H0, &H0, CType(readData.Length, UInt16))
                            transStep += 1

                            ' Farm 1.03以降ならﾙｰﾌﾟ設定も取り出す
                        Case 8
                            ' Goes through updateColorOffsetValue because the worker thread cannot
                            ' set the NumericUpDown controls directly.
                            updateColorOffsetValue(readData(2), readData(3), readData(4))
                            If farmVersionNum >= Def.LOOP_FARM_VER Then
                                transStep += 1
                            Else
                                okDialog.setParameter("", "ファームバージョンが古い為、ループデータは受信できません。")
                                okDialog.ShowDialog()
                                fContinueLoop = False
                            End If

                        Case 9
                            ' The loop block follows the same pattern as the objects: request,
                            ' status read with byte 1 preset to &HFF, sized bulk read, wait for
                            ' fCommunicateRecived, then parse.
                            myWinUsbDevice.Do_Control_VendorRequest(&H6C, &H0)
                            transStep += 1
                        Case 10
                            ReDim readData(5)
                            readData(1) = &HFF
                            myWinUsbDevice.Do_Control_Read_Transfer(readData, &H1, &H0, &H0, CType(readData.Length, UInt16))
                            Threading.Thread.Sleep(1000)
                            transStep += 1
                        Case 11
                            ' ReDim takes an upper bound, so this buffer holds exactly
                            ' LOOP_DAT_SIZE bytes.
                            ReDim gbytRead_Buff(Def.LOOP_DAT_SIZE - 1)
                            ReadDataViaBulkTransfer(Def.LOOP_DAT_SIZE)
                            transStep += 1
                        Case 12
                            If fCommunicateRecived Then
                                transStep += 1
                            End If
                        Case 13
                            pVal = 0
                            For i As Integer = 0 To Def.LOOP_MAX - 1
                                ' Reads LOOP_MAX start/end pairs of 4 bytes each, mirroring the
                                ' SEND layout.
                                Dim loopStart As Integer = BitConverter.ToInt16(gbytRead_Buff, pVal)
                                pVal += 2
                                Dim loopEnd As Integer = BitConverter.ToInt16(gbytRead_Buff, pVal)
                                pVal += 2
                                ' Skips slots holding -1 (the &HFF fill). For any other pair, the
                                ' full inclusive range is rebuilt, so start 5 and end 7 give
                                ' {5,6,7}.
                                If loopStart <> -1 And loopEnd <> -1 Then
                                    colorLoopList.Add(New List(Of Integer)())
                                    For j As Integer = loopStart To loopEnd
                                        colorLoopList(colorLoopList.Count - 1).Add(j)
                                    Next
                                End If
                            Next
                            transStep += 1
                        Case 14
                            Threading.Thread.Sleep(50)
                            ' Unlike SEND, also redraws the view so the received objects and loops
                            ' appear.
                            setColorSimurateMode()
                            fContinueLoop = False
                            refreshView()
                    End Select
            End Select
        Loop
    End Sub


    Private Sub backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles backgroundWorker.RunWorkerCompleted

        ' Closing the window here ends the ShowDialog call made in openCommunicationWindow.
        closeCommunicationWindow()
    End Sub

    Public Sub openCommunicationWindow()

        communicationWindow = New CommunicationWindow
        communicationWindow.StartPosition = FormStartPosition.CenterParent

        ' ShowDialog blocks the caller until the worker's completion handler closes this window.
        communicationWindow.ShowDialog(Me)
    End Sub

    Private Sub closeCommunicationWindow()

        communicationWindow.Close()
    End Sub

    Private Sub ToolStripMenuItem_Communication_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Communication.DropDownOpening
        ' Re-evaluated each time the menu opens, so the items follow the current device detection
        ' state.
        ToolStripMenuItem_Communication_SendData.Enabled = myDeviceDetected
        ToolStripMenuItem_Communication_RecvData.Enabled = myDeviceDetected
    End Sub

    Private Sub ToolStripMenuItem_Setting_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Setting.DropDownOpening
        ToolStripMenuItem_Setting_AlwaysSimulate.Enabled = myDeviceDetected
        ' The parameter item is visible only when Shift is held while the menu opens.
        ToolStripMenuItem_Setting_SetParam.Visible = My.Computer.Keyboard.ShiftKeyDown
    End Sub

    Private Sub setSimulateColor(ByVal col As Color)

        simulateCurrentColor = col
        simulateRedLabel.Text = "Red:" & col.R
        simulateGreenLabel.Text = "Green:" & col.G
        simulateBlueLabel.Text = "Blue:" & col.B
    End Sub

    Private Sub simulateResetButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles simulateResetButton.Click

        setSimulateColor(Color.Black)
        ' Sends simulateCurrentColor, which setSimulateColor has just set to black.
        sendColorSimurateData(simulateCurrentColor)
        simulateColorBox.Refresh()
    End Sub

    Private Sub disableColorOffsetControl()

        ColorOffsetRedNumericUpDown.Enabled = False
        ColorOffsetGreenNumericUpDown.Enabled = False
        ColorOffsetBlueNumericUpDown.Enabled = False

        colorOffsetPanel.Enabled = False
    End Sub

    Private Sub ColorOffsetRedNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorOffsetRedNumericUpDown.ValueChanged
        ' Rebuilds the whole color from all three controls, so each change sends the full triple.
        ' When updateColorOffsetValue sets the three controls in turn, each control whose value
        ' changes fires this handler and sends an intermediate color.
        colorOffset = Color.FromArgb(Convert.ToInt32(ColorOffsetRedNumericUpDown.Value), Convert.ToInt32(ColorOffsetGreenNumericUpDown.Value), Convert.ToInt32(ColorOffsetBlueNumericUpDown.Value))

        colorOffsetPanel.Refresh()
        sendColorSimurateData(colorOffset)
    End Sub

    Private Sub ColorOffsetGreenNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorOffsetGreenNumericUpDown.ValueChanged
        colorOffset = Color.FromArgb(Convert.ToInt32(ColorOffsetRedNumericUpDown.Value), Convert.ToInt32(ColorOffsetGreenNumericUpDown.Value), Convert.ToInt32(ColorOffsetBlueNumericUpDown.Value))

        colorOffsetPanel.Refresh()
        sendColorSimurateData(colorOffset)
    End Sub

    Private Sub ColorOffsetBlueNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorOffsetBlueNumericUpDown.ValueChanged
        colorOffset = Color.FromArgb(Convert.ToInt32(ColorOffsetRedNumericUpDown.Value), Convert.ToInt32(ColorOffsetGreenNumericUpDown.Value), Convert.ToInt32(ColorOffsetBlueNumericUpDown.Value))

        colorOffsetPanel.Refresh()
        sendColorSimurateData(colorOffset)
    End Sub

    Private Sub updateColorOffsetValue(ByVal red As Byte, ByVal green As Byte, ByVal blue As Byte)

        If Me.InvokeRequired Then
            ' Re-enters this same method on the UI thread with the same arguments when it is
            ' called from the worker.
            Me.Invoke(New updateColorOffsetDelegate(AddressOf updateColorOffsetValue), red, green, blue)
        Else
            ColorOffsetRedNumericUpDown.Value = red
            ColorOffsetGreenNumericUpDown.Value = green
            ColorOffsetBlueNumericUpDown.Value = blue
        End If
    End Sub


    Private Sub colorOffsetPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles colorOffsetPanel.Paint

        Dim g As Graphics = e.Graphics

        ' Fills the visible clip area with the offset color.
        Dim rect As RectangleF = g.VisibleClipBounds
        Using br As New SolidBrush(colorOffset)
            g.FillRectangle(br, rect)
        End Using
        ' Width - 1 and Height - 1 keep the right and bottom edges of the border inside the panel.
        g.DrawRectangle(Pens.Black, 0, 0, colorOffsetPanel.Width - 1, colorOffsetPanel.Height - 1)
    End Sub

    Private Sub RGB_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim numericControl As NumericUpDown = DirectCast(sender, NumericUpDown)
        ' Remembers the last text so that RGB_keyDown and RGB_Leave can restore it if the box is
        ' emptied.
        numericTextBoxBuffer = numericControl.Text

    End Sub

    Private Sub RGB_keyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim numericControl As NumericUpDown = DirectCast(sender, NumericUpDown)
        If e.KeyCode = Keys.Enter Then
            ' Enter on a non-empty box accepts the new text; Enter on an empty box restores the
            ' saved text and value.
            If numericControl.Text <> "" Then
                numericTextBoxBuffer = numericControl.Text
            Else
                numericControl.Text = numericTextBoxBuffer
                numericControl.Value = Integer.Parse(numericTextBoxBuffer)
            End If
        End If
    End Sub


    Private Sub RGB_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim numericControl As NumericUpDown = DirectCast(sender, NumericUpDown)

        ' Leaving an empty box restores the saved text, and Integer.Parse requires that saved text
        ' to be numeric.
        If numericControl.Text = "" Then
            numericControl.Text = numericTextBoxBuffer
            numericControl.Value = Integer.Parse(numericTextBoxBuffer)
        End If

    End Sub

    Private Sub initProjectParameter()

        ' Clears selection state, range, loops and objects before the title and view are updated,
        ' so the redraw sees an empty project.
        SimpleColorObjectPropertyControl.clearObjectProperty()

        grabObjectIdList.Clear()
        rangeObjectList.Clear()
        colorLoopList.Clear()

        colorObjectList.Clear()
        selectObjectId = Def.NONE

        filePath = "無題"
        updateFormTitle()
        updateViewObjectRectList()

        refreshView()
    End Sub

    'BMPエリアに対する相対的な角度を返す (0度-360度)
    Private Function getGraphAreaPanelMousePointDeglee(ByVal baseX As Integer, ByVal baseY As Integer)

        ' マウスポインターの相対座標（角）
        Dim ptCenter As New Point(graphAreaPanel.Width / 2, graphAreaPanel.Height / 2)

        ' 回転角度値
        Dim radian As Double

        ' マウスポインターの相対座標を計算
        Dim x1 As Integer = baseX - ptCenter.X
        ' Offsets the point from the panel centre; screen Y grows downward, so a point below the
        ' centre gives a positive angle.
        Dim y1 As Integer = baseY - ptCenter.Y
        ' 回転角度を計算
        radian = Math.Atan2(y1, x1)
        ' Atan2 returns -180 to 180 degrees, and non-positive results get 360 added. A point
        ' straight below gives 90, and one straight right gives 360. The result is then shifted by
        ' -CONV_ANGLE.
        Return ConvAngle(radian / Math.PI * 180 + If(radian > 0, 0, 360), -Def.CONV_ANGLE)
    End Function

    Private Function getAngleOfDrawing(ByVal angle As Double) As Single
        ' Applies +CONV_ANGLE, the opposite of the shift used for mouse angles.
        Return ConvAngle(angle, Def.CONV_ANGLE)
    End Function

    Private Function ConvAngle(ByVal angle As Double, ByVal convNum As Double)
        Dim retAngle As Double = angle + convNum
        ' Wraps only once, so the result falls within 0 to 360 only for inputs within one turn of
        ' that range. Exactly 360 is left as 360.
        If (retAngle < 0) Then
            retAngle += 360
        ElseIf (retAngle > 360) Then
            retAngle -= 360
        End If
        Return retAngle
    End Function

    Private Sub TimePatternButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        TimePatternButton_0.CheckedChanged, TimePatternButton_1.CheckedChanged, TimePatternButton_2.CheckedChanged, TimePatternButton_3.CheckedChanged, TimePatternButton_4.CheckedChanged, _
        TimePatternButton_5.CheckedChanged, TimePatternButton_6.CheckedChanged, TimePatternButton_7.CheckedChanged, TimePatternButton_8.CheckedChanged, TimePatternButton_9.CheckedChanged, _
        TimePatternButton_10.CheckedChanged, TimePatternButton_11.CheckedChanged

        Dim ctrlName As String = DirectCast(sender, Windows.Forms.RadioButton).Name

        Dim startTime As Integer
        Dim circleTimeTemp As Integer

        ' Takes the index from the text after the underscore, so TimePatternButton_7 selects
        ' timePatternTable(7).
        Dim idx As Integer = ctrlName.Split("_")(1)
        startTime = getCircleStartTime()
        circleTimeTemp = timePatternTable(idx)

        ' オプションダイアログの表示(オブジェクトID指定の無い場合)
        Dim optionMode As Integer = Def.CHANGE_TIME_PATTERN_OPTION.NOW_TIME
        Dim objectSTime As Integer = 0
        Dim objectETime As Integer = 0
        Dim newSTime As Integer

        ' This event also fires for the button being unchecked. That button's entry normally
        ' equals circleTime, so its event does nothing here.
        If circleTime <> circleTimeTemp Then
            ' The option dialog appears only when an object is selected or a range exists;
            ' otherwise the mode stays NOW_TIME.
            If selectObjectId > Def.NONE Or rangeObjectList.Count > 0 Then
                Dim optionWindow As New TimePatternOptionWindow()

                optionWindow.StartPosition = FormStartPosition.CenterParent
                optionWindow.ShowDialog()
                optionMode = optionWindow.getOptionMode()

                ' A single selected object takes priority. Otherwise the span runs from the start
                ' of the first range object to the end of the last.
                If selectObjectId > Def.NONE Then
                    objectSTime = colorObjectList(selectObjectId).StartTime
                    objectETime = colorObjectList(selectObjectId).EndTime
                Else
                    objectSTime = colorObjectList(rangeObjectList(0)).StartTime
                    objectETime = colorObjectList(rangeObjectList(rangeObjectList.Count - 1)).EndTime
                End If
            End If

            ' 反映処理
            circleTime = timePatternTable(idx)
            ' newObjectLength becomes one 24th of the circle and ms_width one 360th, so one degree
            ' of the circle covers ms_width time units.
            newObjectLength = circleTime / 24

            ms_width = circleTime / 360
            ' Scroll positions count quarter circles. With circleTime 3600 and timeline_end 36000,
            ' the maximum is 32400 / 900 = 36.
            graphScrollBar.Maximum = (timeline_end - circleTime) / (circleTime / 4)

            Select Case optionMode
                Case Def.CHANGE_TIME_PATTERN_OPTION.OBJ_START
                    newSTime = objectSTime / (circleTime / 4)
                    ' Assigning the Double quotient to an Integer rounds it, and this check turns
                    ' the result into a floor. For 1400 / 900 = 1.56, the value rounds to 2, and
                    ' because 2 × 900 > 1400 it becomes 1.
                    If newSTime * (circleTime / 4) > objectSTime Then
                        newSTime -= 1
                    End If
                    graphScrollBar.Value = Math.Min(graphScrollBar.Maximum, newSTime)

                Case Def.CHANGE_TIME_PATTERN_OPTION.OBJ_END
                    newSTime = objectETime / (circleTime / 4)
                    If newSTime * (circleTime / 4) > objectETime Then
                        newSTime -= 1
                    End If
                    graphScrollBar.Value = Math.Min(graphScrollBar.Maximum, newSTime)

                ' NOW_TIME keeps the current circle start. OBJ_START aligns to the object's start and
                ' OBJ_END to its end.
                Case Def.CHANGE_TIME_PATTERN_OPTION.NOW_TIME
                    ' No floor correction is applied here, so the current start rounds to the
                    ' nearest quarter circle.
                    newSTime = startTime / (circleTime / 4)
                    graphScrollBar.Value = Math.Min(graphScrollBar.Maximum, newSTime)
            End Select

            ' Each scroll step, small or large, moves one quarter circle.
            graphScrollBar.SmallChange = 1
            graphScrollBar.LargeChange = 1

            graphScrollBar.Refresh()
            refreshView()
        End If
    End Sub

    Private Sub graphAreaBasePanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles graphAreaBasePanel.Paint

        ' Created per paint and disposed at the end of this handler.
        Dim timeCodeFont As New Font("MS UI Gothic", 14)

        Dim g As Graphics = e.Graphics

        ' 三角形の描画
        Dim ptr() As PointF = {New PointF(0, 0), New PointF(0, 0), New PointF(0, 0)}
        Dim pen As Pen = New Pen(Color.Black, 5)
        Dim pt1 As Point
        Dim pt2 As Point

        ' 上のライン
        pt1 = New Point(graphAreaBasePanel.Width / 2, graphAreaBasePanel.Width / 2)
        ' Draws a vertical line to 20 × windowHeightMag above the graph panel's top edge, then a
        ' diagonal 40 pixels to the left and up to 60 × windowHeightMag.
        pt2 = New Point(graphAreaBasePanel.Width / 2, graphAreaBasePanel.Height / 2 - (graphAreaPanel.Height / 2 + 20 * windowHeightMag))
        g.DrawLine(pen, pt1, pt2)
        pt1 = New Point(graphAreaBasePanel.Width / 2, graphAreaBasePanel.Height / 2 - (graphAreaPanel.Height / 2 + 20 * windowHeightMag))
        pt2 = New Point(graphAreaBasePanel.Width / 2 - 40, graphAreaBasePanel.Height / 2 - (graphAreaPanel.Height / 2 + 60 * windowHeightMag))
        g.DrawLine(pen, pt1, pt2)
        pen.Dispose()

        ' 下の三角形
        ptr(0).X = (graphAreaBasePanel.Width >> 1) - 7
        ' The bottom marker's apex touches the graph panel's lower edge, with a 15-pixel-wide base
        ' 12 pixels below it, so it points up at the circle.
        ptr(0).Y = (graphAreaBasePanel.Height >> 1) + (graphAreaPanel.Height >> 1) + 12
        ptr(1).X = ptr(0).X + 15
        ptr(1).Y = ptr(0).Y
        ptr(2).X = (graphAreaBasePanel.Width >> 1)
        ptr(2).Y = (graphAreaBasePanel.Height >> 1) + (graphAreaPanel.Height >> 1)
        g.FillPolygon(Brushes.Black, ptr)

        ' 右の三角形
        ptr(0).X = (graphAreaBasePanel.Width >> 1) + (graphAreaPanel.Width >> 1)
        ' The right marker's apex sits on the graph panel's right edge and opens 15 pixels
        ' outward, 12 pixels tall; the left marker mirrors it.
        ptr(0).Y = (graphAreaBasePanel.Height >> 1)
        ptr(1).X = ptr(0).X + 15
        ptr(1).Y = ptr(0).Y - 6
        ptr(2).X = ptr(1).X
        ptr(2).Y = ptr(1).Y + 12
        g.FillPolygon(Brushes.Black, ptr)

        ' 左の三角形
        ptr(0).X = (graphAreaBasePanel.Width >> 1) - (graphAreaPanel.Width >> 1)
        ptr(0).Y = (graphAreaBasePanel.Height >> 1)
        ptr(1).X = ptr(0).X - 15
        ptr(1).Y = ptr(0).Y + 6
        ptr(2).X = ptr(1).X
        ptr(2).Y = ptr(1).Y - 12
        g.FillPolygon(Brushes.Black, ptr)


        ' タイムコードの描画
        Dim tc As String = ""
        Dim tsize As Integer
        Dim tcSize As SizeF
        Dim strAry() As String
        Dim y As Integer
        Dim i As Integer

        ' The top shows two times. The circle's end time is right-aligned to finish 25 ×
        ' windowWidthMag left of centre, and the start time begins just left of centre.
        tc = Common.timeCodeIntegerToString(getCircleStartTime() + circleTime, "H:m:s")
        tcSize = g.MeasureString(tc, timeCodeFont)
        tsize = tcSize.Width
        g.DrawString(tc, timeCodeFont, Brushes.Black, (graphAreaBasePanel.Width >> 1) - (25 * windowWidthMag + tsize), (graphAreaBasePanel.Height >> 1) - (graphAreaPanel.Height >> 1) - (50 * windowHeightMag))

        tc = Common.timeCodeIntegerToString(getCircleStartTime(), "H:m:s")
        tcSize = g.MeasureString(tc, timeCodeFont)
        tsize = tcSize.Width
        g.DrawString(tc, timeCodeFont, Brushes.Black, (graphAreaBasePanel.Width >> 1) - (5 * windowWidthMag), (graphAreaBasePanel.Height >> 1) - (graphAreaPanel.Height >> 1) - (50 * windowHeightMag))

        tc = Common.timeCodeIntegerToString(getCircleStartTime() + (circleTime / 4), "H:m:s")
        strAry = tc.Split(":")

        ' The right-side time, a quarter circle in, is split at the colons and stacked vertically.
        ' y is the stack's total height, so the lines are centred on the panel's middle row.
        y = (timeCodeFont.Height + 3) * strAry.Count
        For i = 0 To strAry.Count - 1
            If i = 0 Then
                strAry(i) = " " & strAry(i)
            Else
                strAry(i) = ":" & strAry(i)
            End If
            ' The first part gets a leading space and later parts get their colon back, which
            ' keeps the stacked parts aligned.
            g.DrawString(strAry(i), timeCodeFont, Brushes.Black, (graphAreaBasePanel.Width >> 1) + (graphAreaPanel.Width >> 1) + 15, (graphAreaBasePanel.Height >> 1) - (y >> 1) + (timeCodeFont.Height + 3) * i)
        Next

        ' The bottom time, half a circle in, is centred horizontally below the bottom marker.
        tc = Common.timeCodeIntegerToString(getCircleStartTime() + (circleTime >> 1), "H:m:s")
        tcSize = g.MeasureString(tc, timeCodeFont)
        tsize = tcSize.Width
        g.DrawString(tc, timeCodeFont, Brushes.Black, (graphAreaBasePanel.Width >> 1) - (tsize >> 1), (graphAreaBasePanel.Height >> 1) + (graphAreaPanel.Height >> 1) + 12)


        ' The left-side time, three quarters in, is stacked like the right side but placed 40
        ' pixels outside the graph panel's left edge.
        tc = Common.timeCodeIntegerToString(getCircleStartTime() + (circleTime / 4) * 3, "H:m:s")
        strAry = tc.Split(":")
        y = (timeCodeFont.Height + 3) * strAry.Count

        tcSize = g.MeasureString(strAry(0), timeCodeFont)
        tsize = tcSize.Width
        For i = 0 To strAry.Count - 1
            If i = 0 Then
                strAry(i) = " " & strAry(i)
            Else
                strAry(i) = ":" & strAry(i)
            End If
            g.DrawString(strAry(i), timeCodeFont, Brushes.Black, (graphAreaBasePanel.Width >> 1) - (graphAreaPanel.Width >> 1) - 15 - 25, (graphAreaBasePanel.Height >> 1) - (y >> 1) + (timeCodeFont.Height + 3) * i)
        Next
        ' Disposed only after the last DrawString that uses it.
        timeCodeFont.Dispose()
    End Sub

End Class
