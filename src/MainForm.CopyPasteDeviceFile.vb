' Handles the main form's copy and paste of timed color objects on the graph, its tracking of a
' WinUSB device, and saving and loading of project files. Copy fills copyColorObjectList from a
' range or from a single selection. The paste handlers then add new SimpleColorObject instances
' placed relative to the current timeline position, and set fSort so the list gets reordered
' later. The device is searched for by interface GUID on each timer tick, and is marked lost on a
' removal message or a failed bulk read; bulk reads finish on another thread and hand their
' results back through BeginInvoke. writeProjectData and analyzeProjectData use one byte layout,
' so a change to either must be matched in the other.
Option Explicit On

Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    '==============================
    'USB関連
    '==============================
    ' Default GUID using GUID from winusb.mof in driver installation package.
    Private Const WINUSB_DEMO_GUID_STRING As String = "{144FA205-6F9D-4B19-B528-726D1AACB973}"

    ' Path to the device.

    '高速グラフ表示の為

    'ステータスラベル

    Private Sub quickSort(ByVal start As Integer, ByVal last As Integer)
        ' A range of zero or one element is already sorted; this also ends the recursion when
        ' smalli - 1 drops below start or smalli + 1 passes last.
        If (last <= start) Then
            Return
        End If

        ' Sorts colorObjectList in place by StartTime over the inclusive index range start..last,
        ' using the first element as the pivot and keeping smalli as the last slot holding a
        ' smaller start time.
        Dim pivotTime As Integer = colorObjectList(start).StartTime
        Dim smalli As Integer = start

        ' Every entry earlier than the pivot is swapped forward next to it. For example, start
        ' times 5, 2, 8, 1 become 5, 2, 1, 8, with smalli ending at 2.
        For index As Integer = start + 1 To last
            If (colorObjectList(index).StartTime < pivotTime) Then
                smalli += 1
                Swap(smalli, index)
            End If
        Next

        ' Moving the pivot into slot smalli puts it between the two parts, so 5, 2, 1, 8 becomes
        ' 1, 2, 5, 8, and only the two sides on either side of it are sorted further.
        Swap(start, smalli)
        quickSort(start, smalli - 1)
        quickSort(smalli + 1, last)
    End Sub

    Private Sub Swap(ByVal f As Integer, ByVal e As Integer)
        ' Exchanges two entries of colorObjectList by reference; both indexes must already be
        ' valid.
        Dim temp As Object
        temp = colorObjectList(f)
        colorObjectList(f) = colorObjectList(e)
        colorObjectList(e) = temp
    End Sub

    '未使用
    Private Sub babbleSort()
        'ソート用のループ2重目
        Dim n As Integer, i As Integer
        Dim s As Object

        'バブルソート
        For n = 0 To colorObjectList.Count - 1
            For i = colorObjectList.Count - 1 To n Step -1
                If colorObjectList(i).startTime < colorObjectList(n).startTime Then
                    s = colorObjectList(i)
                    colorObjectList(i) = colorObjectList(n)
                    colorObjectList(n) = s
                End If
            Next i
        Next n
    End Sub
    Private Function getColorObjectIndex(ByVal startTime As Integer, ByVal endTime As Integer) As Integer
        ' Linear search that returns the first object whose start and end times both match
        ' exactly, or Def.NONE when no object matches, including when the list is empty.
        For i As Integer = 0 To colorObjectList.Count - 1
            If colorObjectList(i).startTime = startTime Then
                If colorObjectList(i).endTime = endTime Then
                    Return i
                End If
            End If
        Next
        Return Def.NONE
    End Function

    Private Sub clearRangeSelectInfo()
        ' Resets both range ends to Def.NONE and empties the list of selected indexes, so Copy
        ' falls back to the single selection.
        rangeStart = Def.NONE
        rangeEnd = Def.NONE
        RangeLabel.Visible = False
        If rangeObjectList IsNot Nothing Then
            rangeObjectList.Clear()
        End If
    End Sub

    Private Sub graphAreaPanelContextMenuStrip_RangeCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The range ends may have been set in either drag direction, so they are ordered here
        ' before the scan.
        Dim startTime As Integer = Math.Min(rangeStart, rangeEnd)
        Dim endTime As Integer = Math.Max(rangeStart, rangeEnd)
        Dim j As Integer
        copyColorObjectList.Clear()
        ' Walks each time unit of the range and copies objects whose start time equals it, so
        ' objects come out in time order whatever their order in colorObjectList.
        For i As Integer = startTime To endTime
            For j = 0 To colorObjectList.Count - 1
                Dim colorObj = colorObjectList(j)
                If colorObj.startTime = i Then
                    copyColorObjectList.Add(colorObjectList(j))
                    ' After a match, i jumps to that object's end time, so the rest of the inner
                    ' scan compares against the end time and the outer loop resumes one unit after
                    ' it.
                    i = colorObj.endTime
                End If
            Next
        Next
        ' copyDuration is the span of the range, not of the copied objects; for example, a range
        ' from 40 to 10 gives 30.
        copyDuration = Math.Max(rangeStart, rangeEnd) - Math.Min(rangeStart, rangeEnd)
    End Sub
    Private Sub graphAreaPanelContextMenuStrip_SelectCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Replaces the clipboard with the one selected object; selectObjectId must be a valid
        ' index here.
        copyColorObjectList.Clear()
        copyColorObjectList.Add(colorObjectList(selectObjectId))
    End Sub
    Private Sub graphAreaPanelContextMenuStrip_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles graphAreaPanelContextMenuStrip_Copy.Click
        ' The clipboard holds the entries of colorObjectList themselves, not new objects; the
        ' paste handlers build fresh SimpleColorObject instances from them.
        copyColorObjectList.Clear()
        ' A range selection takes priority over a single selected object, and the entries are
        ' added in the order their indexes appear in rangeObjectList.
        If rangeObjectList.Count > 0 Then                                   '選択されている範囲がある場合
            For i As Integer = 0 To rangeObjectList.Count - 1
                copyColorObjectList.Add(colorObjectList(rangeObjectList(i)))
            Next

            ' copyDuration is only updated for a range copy; a single-object copy leaves the
            ' previous value in place.
            copyDuration = Math.Max(rangeStart, rangeEnd) - Math.Min(rangeStart, rangeEnd)
        ElseIf selectObjectId > Def.NONE Then                                     '一つのオブジェクトを選択していた場合
            copyColorObjectList.Add(colorObjectList(selectObjectId))
        End If

        refreshView()
    End Sub

    Private Sub graphAreaPanelContextMenuStrip_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles graphAreaPanelContextMenuStrip_Paste.Click
        ' A single object is placed at the current position on its own, while zero or several
        ' objects go through the block branch below.
        If (copyColorObjectList.Count = 1) Then                                    '1個のデータの場合は位置を選択可能
            ' OBJECT_MAX is the placement limit used by every paste path.
            If (colorObjectList.Count + 1 > Def.OBJECT_MAX) Then
                okDialog.setParameter("", "オブジェクト配置数が最大な為、貼り付けを実行する事が出来ません。")
                okDialog.ShowDialog()
                Return
            End If

            Dim pasteData = copyColorObjectList(0)
            ' The paste position is the circle start time plus the timeline offset, so pasting
            ' during playback lands at the current play position.
            Dim circleStartTime As Integer = getCircleStartTime()
            Dim startTime As Integer = circleStartTime + indexOfTimeLine
            ' Def.NONE is passed as the index to exclude, so the new span is tested against every
            ' placed object.
            If ((checkColorObjectTimeIntersects(startTime, startTime + pasteData.Duration, Def.NONE)) = False) Then
                ' The pasted object is a new instance, so later edits to it do not touch the
                ' clipboard entry it came from.
                Dim pasteColorObj As SimpleColorObject = New SimpleColorObject(pasteData)
                pasteColorObj.StartTime = startTime
                pasteColorObj.EndTime = startTime + pasteColorObj.Duration
                ' fSort is raised because the object is appended at the end of the list rather
                ' than at its sorted position.
                fSort = True
                colorObjectList.Add(pasteColorObj)
            Else
                okDialog.setParameter("", "貼り付け先にオブジェクトが存在します。")
                okDialog.ShowDialog()
            End If

        Else                                                          '複数の場合は貼り付け後のオブジェクト配置数の上限を確認する
            ' The whole block must fit under the limit before anything is placed, so a paste is
            ' never cut off partway.
            If (colorObjectList.Count + copyColorObjectList.Count > Def.OBJECT_MAX) Then
                okDialog.setParameter("", "オブジェクト配置数が最大な為、貼り付けを実行する事が出来ません。")
                okDialog.ShowDialog()
                Return
            End If

            Dim circleStartTime As Integer = getCircleStartTime()
            Dim startTime As Integer = circleStartTime + indexOfTimeLine                              '再生中の場合は現在の再生位置から配置
            Dim start As Integer = 0
            Dim distance As Integer = 0
            ' fSort is raised before the overlap checks and stays raised if a check below returns
            ' early.
            fSort = True
            For i As Integer = 0 To copyColorObjectList.Count - 1
                ' Offsets come from the gaps between the copied start times, relative to the first
                ' copied object. For example, starts 10, 15 and 30 pasted at 100 land at 100, 105
                ' and 120.
                distance += If(i = 0, 0, copyColorObjectList(i).StartTime - copyColorObjectList(i - 1).StartTime)
                start = startTime + distance
                ' The first loop only checks; nothing is added until every target span is known to
                ' be free, so a refused paste leaves colorObjectList unchanged.
                If (checkColorObjectTimeIntersects(start, start + copyColorObjectList(i).Duration, Def.NONE)) Then
                    okDialog.setParameter("", "貼り付け先にオブジェクトが存在します。")
                    okDialog.ShowDialog()
                    Return
                End If
            Next

            ' The second loop repeats the same offset calculation, so it must stay identical to
            ' the checking loop above.
            distance = 0
            For i As Integer = 0 To copyColorObjectList.Count - 1

                distance += If(i = 0, 0, copyColorObjectList(i).StartTime - copyColorObjectList(i - 1).StartTime)

                start = startTime + distance

                Dim pasteColorObj As SimpleColorObject = New SimpleColorObject(copyColorObjectList(i))
                pasteColorObj.StartTime = start
                pasteColorObj.EndTime = pasteColorObj.StartTime + pasteColorObj.Duration

                colorObjectList.Add(pasteColorObj)

            Next
        End If
        refreshView()

    End Sub

    Private Sub graphAreaPanelContextMenuStrip_ReversePaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles graphAreaPanelContextMenuStrip_ReversePaste.Click

        ' Like the block paste, the whole reversed block must fit under the object limit before
        ' any placement.
        If (colorObjectList.Count + copyColorObjectList.Count > Def.OBJECT_MAX) Then
            okDialog.setParameter("", "オブジェクト配置数が最大な為、貼り付けを実行する事が出来ません。")
            okDialog.ShowDialog()
            Return
        End If

        Dim circleStartTime As Integer = getCircleStartTime()
        Dim startTime As Integer = circleStartTime + indexOfTimeLine                              '再生中の場合は現在の再生位置から配置
        Dim start As Integer = 0
        Dim distance As Integer = 0
        fSort = True
        ' Walks the clipboard from last to first, so the last copied object is placed at the paste
        ' position and the order is mirrored.
        For i As Integer = copyColorObjectList.Count - 1 To 0 Step -1
            ' Gaps are taken between end times. For example, objects ending at 20, 35 and 50
            ' pasted at 100 place the one ending at 50 at 100, the one ending at 35 at 115, and
            ' the one ending at 20 at 130.
            distance += If(i = copyColorObjectList.Count - 1, 0, Math.Abs(copyColorObjectList(i).EndTime - copyColorObjectList(i + 1).EndTime))
            start = startTime + distance
            If (checkColorObjectTimeIntersects(start, start + copyColorObjectList(i).Duration, Def.NONE)) Then
                okDialog.setParameter("", "貼り付け先にオブジェクトが存在します。")
                okDialog.ShowDialog()
                ' Unlike the forward block paste, a refused reverse paste lowers fSort again
                ' because nothing was added.
                fSort = False
                Return
            End If
        Next

        distance = 0
        ' The placing loop must compute the same offsets as the checking loop, or the checked
        ' spans would differ from the placed ones.
        For i As Integer = copyColorObjectList.Count - 1 To 0 Step -1
            distance += If(i = copyColorObjectList.Count - 1, 0, Math.Abs(copyColorObjectList(i).EndTime - copyColorObjectList(i + 1).EndTime))
            start = startTime + distance
            Dim pasteColorObj As SimpleColorObject = New SimpleColorObject(copyColorObjectList(i))
            pasteColorObj.StartTime = start
            pasteColorObj.EndTime = pasteColorObj.StartTime + pasteColorObj.Duration
            colorObjectList.Add(pasteColorObj)

        Next

        refreshView()
    End Sub

    Private Sub tmrUsbCheckTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUsbCheckTime.Tick
        ' While no device is known, each tick searches again. A removal message or a failed bulk
        ' read clears myDeviceDetected, and the next tick then retries.
        If Not myDeviceDetected Then
            ' Look for the device.
            If FindMyDevice() Then
                tmrUsbCheckTime.Enabled = True
                statusLabel.Text = SYSTEM_CONNECTION
                statusLabel.ForeColor = Color.Blue
                ' After a new connection the device is told the current simulate setting, so the
                ' device follows the menu state.
                setColorSimurateMode()
            Else
                statusLabel.Text = SYSTEM_NOT_CONNECTION
                statusLabel.ForeColor = Color.Red
            End If

            ' Let the user know the status of attempts to find the device.
        Else
            If Not FindMyDevice() Then
                myDeviceDetected = False
                statusLabel.Text = SYSTEM_NOT_CONNECTION
                statusLabel.ForeColor = Color.Red
                ' firstStep is reset only on this path.
                firstStep = 0
            End If
        End If
    End Sub

    Public Function USB_Port_Open() As Boolean
        Return FindMyDevice()
    End Function

    Private Function FindMyDevice() As Boolean
        ' deviceFound only means a path was found for the GUID; the device counts as detected only
        ' once a handle is obtained.
        Dim deviceFound As Boolean ' Allows separation of detection from WinUsbDevice.GetHandle().
        Dim success As Boolean

        Dim devicePathName As String = ""

        Try
            ' The search, handle opening and notification registration run only while no device is
            ' detected; otherwise the current flag is returned as it is.
            If (Not (myDeviceDetected)) Then

                ' Convert GUID string to an object.
                Dim winUsbDemoInterfaceGuid As New Guid(WINUSB_DEMO_GUID_STRING)

                ' Get the device's pathname.
                deviceFound = myDeviceManagement.FindDeviceFromGuid(winUsbDemoInterfaceGuid, devicePathName)

                ' Tries to get a handle to the device and, if successful,
                ' saves information about the device.
                If (deviceFound) Then
                    success = myWinUsbDevice.GetDeviceHandle(devicePathName)

                    If (success) Then
                        myDeviceDetected = True
                        myDevicePathName = devicePathName
                    Else
                        myDeviceDetected = False
                        ' A failed handle attempt closes whatever handle was partly opened before
                        ' the next attempt.
                        myWinUsbDevice.CloseDeviceHandle()
                    End If
                End If

                ' Notification registration needs the stored path, so it must come after a
                ' successful GetDeviceHandle.
                If (myDeviceDetected) Then

                    ' Can't get a WinUsbDevice until the device is detected.

                    ' Register to be notified if the device is removed with the device 
                    ' notification handle = the handle in DeviceManagement.
                    success = myDeviceManagement.RegisterForDeviceNotifications(myDevicePathName, frmMy.Handle, winUsbDemoInterfaceGuid,
                                                                                deviceNotificationHandle)

                    If (success) Then
                        ' The device is initialized only when removal notifications were
                        ' registered, so that its removal is noticed through OnDeviceChange.
                        myWinUsbDevice.InitializeDevice()
                    End If

                End If
            End If

            FindMyDevice = myDeviceDetected
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs as the callback of the read started by ReadDataViaBulkTransfer, on a thread other than
    ''' the form's, so it touches no controls directly.
    ''' </summary>
    Private Sub GetReceivedBulkData(ByVal ar As IAsyncResult)
        Dim numBytesRead As UInteger
        Dim success As Boolean

        Try

            ' Get the Async delegate that was passed in ar (the 2. argument in BeginInvoke):
            Dim caller As ReadFromDeviceDelegate = CType(ar.AsyncState, ReadFromDeviceDelegate)
            ' EndInvoke fills gbytRead_Buff, the byte count and the success flag from the finished
            ' read; the locals passed to BeginInvoke do not receive these results.
            caller.EndInvoke(gbytRead_Buff, numBytesRead, success, ar)
            ' deg_updateDelegate is posted to the form's thread before the success check, so it
            ' also runs after a failed read.
            Me.BeginInvoke(deg_updateDelegate)

            ' Fail:
            If Not (ar.IsCompleted And success) Then
                ' A failed or incomplete read marks the device as lost, so the next timer tick
                ' searches for it again.
                myDeviceDetected = False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    '------------------------------------------------
    'バルク転送で受信を開始し、完了時にGetReceivedBulkDataを呼ぶ
    '------------------------------------------------
    Private Sub ReadDataViaBulkTransfer(ByVal bytesToRead As UInt32)
        ' These locals only satisfy the ByRef parameters of BeginInvoke; the actual results are
        ' read in GetReceivedBulkData.
        Dim numBytesRead As UInt32
        Dim success As Boolean
        Dim reader As New ReadFromDeviceDelegate(AddressOf myWinUsbDevice.ReadViaBulkTransfer)
        ' The flag is cleared before the read starts, so code that checks it sees False until
        ' updateDelegateWork records a returned buffer.
        fCommunicateRecived = False
        reader.BeginInvoke(myWinUsbDevice.bulkInPipe, bytesToRead, gbytRead_Buff, numBytesRead, success, New AsyncCallback(AddressOf GetReceivedBulkData), reader)
    End Sub

    '------------------------------------------------
    '各種データ更新処理
    '設定に応じて処理を分ける
    '------------------------------------------------
    Private Sub updateDelegateWork()
        ' Chooses how to treat the latest bulk read according to readBulkMode; modes other than
        ' these two leave everything unchanged.
        If readBulkMode = Def.READ_BULK_MODE.STEP_DATA Then
            ' In STEP_DATA mode the flag only records whether a buffer came back, not what it contains.
            fCommunicateRecived = gbytRead_Buff Is Nothing = False
        ElseIf readBulkMode = Def.READ_BULK_MODE.GET_VERSION Then '変更ファームばーじょんの取得

            ' GET_VERSION needs at least four bytes: three version numbers, then an optional character.
            ' For example, bytes 1, 2, 3, 0 give "1.2.3".
            farmVersion = gbytRead_Buff(0) & "." & gbytRead_Buff(1) & "." & gbytRead_Buff(2)
            ' The fourth byte is only appended when the version window is shown, so farmVersion
            ' holds three parts otherwise.
            If (fShowVersionWindow) Then
                If (gbytRead_Buff(3) <> 0) Then
                    farmVersion = farmVersion & "(" & Chr(gbytRead_Buff(3)) & ")"
                End If
                versionWindow.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                versionWindow.setVersionText(Def.APP_VERSION, farmVersion)
                ' ShowDialog is modal, so this runs on the form's thread, which is why the read
                ' callback posts here through BeginInvoke.
                versionWindow.ShowDialog()
            End If
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        Try

            ' Device-change messages are inspected first and then still passed on to the base
            ' form, so normal message handling continues.
            If m.Msg = DeviceManagement.WM_DEVICECHANGE Then
                OnDeviceChange(m)
            End If

            ' Let the base form process the message normally.
            MyBase.WndProc(m)


        Catch ex As Exception
            Throw
        End Try

    End Sub

    Friend Sub OnDeviceChange(ByVal m As Message)

        Try

            ' Only the remove-complete event matters here; arrival is picked up by the timer's
            ' search.
            If (m.WParam.ToInt32 = DeviceManagement.DBT_DEVICEREMOVECOMPLETE) Then

                ' The removal must match the stored device path, so removing an unrelated device
                ' does not clear the flag.
                If myDeviceManagement.DeviceNameMatch(m, myDevicePathName) Then
                    frmMy.myDeviceDetected = False
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ToolStripMenuItem_Setting_AlwaysSimulate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_Setting_AlwaysSimulate.Click
        ' Toggles the setting, keeps the menu check mark in step with it, and tells a connected
        ' device the new mode.
        alwaysSimulate = Not alwaysSimulate
        ToolStripMenuItem_Setting_AlwaysSimulate.Checked = alwaysSimulate
        setColorSimurateMode()
    End Sub

    Public Sub sendColorSimurateData(ByVal col As Color)
        ' Color packets are sent only while a device is present and always-simulate is on. The
        ' buffer holds a command byte, the red, green and blue values, then six zero bytes.
        If (myDeviceDetected And alwaysSimulate) Then
            sendData(0) = &H4F
            sendData(1) = col.R
            sendData(2) = col.G
            sendData(3) = col.B
            sendData(4) = &H0
            sendData(5) = &H0
            sendData(6) = &H0
            sendData(7) = &H0
            sendData(8) = &H0
            sendData(9) = &H0
            ' Only Def.TRANS_SIMULATE_SIZE bytes of sendData go out, so the bytes written above
            ' must cover that size.
            myWinUsbDevice.SendViaBulkTransfer(sendData, Def.TRANS_SIMULATE_SIZE)
        End If
    End Sub
    Private Sub setColorSimurateMode()
        If (myDeviceDetected) Then
            ' The vendor request carries the character code of "1" when always-simulate is on and
            ' of "E" when it is off; without a device nothing is sent.
            myWinUsbDevice.Do_Control_VendorRequest(CByte(Asc(If(alwaysSimulate, "1", "E"))), 0)
        End If
    End Sub

    Private Sub ToolStripMenuItem_File_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_File_New.Click
        okCancelDialog.setParameter("", "現在編集中のデータはクリアされます。" & vbCrLf & "よろしいですか？")
        ' Only Cancel aborts; any other result of the confirmation clears the project.
        If okCancelDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        initProjectParameter()
    End Sub

    Private Sub writeProjectData()
        ' openBinaryFile leaves binaryWriter as Nothing when the file could not be opened; that
        ' case is reported here without writing.
        If binaryWriter Is Nothing Then
            okDialog.setParameter("エラー", "書き込みファイルが開けませんでした。")
            okDialog.ShowDialog()
            Return
        End If

        Dim buffer As Byte()

        ' The second header is always written, followed by the version string, so saved files
        ' always carry a version and include the loop section that analyzeProjectData expects for
        ' newer versions.
        buffer = System.Text.Encoding.UTF8.GetBytes(Def.PRJ_DATA_HEADER_SECOND.ToCharArray)
        binaryWriter.Write(buffer)
        buffer = System.Text.Encoding.UTF8.GetBytes(Def.PROJECT_VERSION.ToCharArray)
        binaryWriter.Write(buffer)

        ' The object count is written as four bytes from BitConverter, and analyzeProjectData
        ' reads it back with ToInt32.
        buffer = BitConverter.GetBytes(colorObjectList.Count)
        binaryWriter.Write(buffer)

        For i As Integer = 0 To colorObjectList.Count - 1
            ' Each object serializes itself; its readByte must consume exactly the bytes written
            ' here.
            buffer = colorObjectList(i).toByte
            binaryWriter.Write(buffer)
        Next
        'オフセットデータの書き込み
        binaryWriter.Write(colorOffset.R)
        ' The offset takes three single bytes, red, green then blue, in the order
        ' analyzeProjectData reads them.
        binaryWriter.Write(colorOffset.G)
        binaryWriter.Write(colorOffset.B)

        '繰り返しデータの書き込み
        buffer = BitConverter.GetBytes(colorLoopList.Count)
        ' The loop list is written as a count, then for each loop its length and its integers,
        ' each as four bytes.
        binaryWriter.Write(buffer)
        For i As Integer = 0 To colorLoopList.Count - 1
            buffer = BitConverter.GetBytes(colorLoopList.Item(i).Count)
            binaryWriter.Write(buffer)
            For j As Integer = 0 To colorLoopList.Item(i).Count - 1
                buffer = BitConverter.GetBytes(colorLoopList.Item(i)(j))
                binaryWriter.Write(buffer)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Appends to colorObjectList and colorLoopList, so callers must clear them first. A buffer
    ''' shorter than the layout makes BitConverter or the indexing throw, which the callers take
    ''' as a refused file.
    ''' </summary>
    Private Function analyzeProjectData(ByVal buffer As Byte()) As Boolean
        Dim position As Integer = 0
        ' Both headers are read using the length of PRJ_DATA_HEADER, so the two header strings
        ' must be the same length.
        Dim str As String = System.Text.Encoding.UTF8.GetString(buffer, position, Def.PRJ_DATA_HEADER.Length)
        position += Def.PRJ_DATA_HEADER.Length

        If str <> Def.PRJ_DATA_HEADER And str <> Def.PRJ_DATA_HEADER_SECOND Then
            okDialog.setParameter("エラー", "このデータはプロジェクトデータではありません。")
            okDialog.ShowDialog()
            Return False
        End If

        Dim projectVersion As Integer
        ' Files with the first header have no version string and are treated as version 0, which
        ' skips the loop section.
        If (str.Equals(Def.PRJ_DATA_HEADER)) Then
            projectVersion = 0
        Else
            ' The version text is converted to Integer implicitly; text that is not a number
            ' throws, and the caller treats that as a failed load.
            projectVersion = System.Text.Encoding.UTF8.GetString(buffer, position, Def.PROJECT_VERSION.Length)
            position += Def.PROJECT_VERSION.Length
        End If

        Dim dataSize As Integer = System.BitConverter.ToInt32(buffer, position)
        position += 4

        ' Loaded objects are appended in file order, so fSort is raised to have the list sorted
        ' later.
        fSort = True

        Dim loopLength, i As Integer
        For index As Integer = 0 To dataSize - 1
            Dim colorObj As Object = New SimpleColorObject
            ' readByte returns the position just after the object, so each object starts where the
            ' previous one ended.
            position = colorObj.readByte(buffer, position)
            colorObjectList.Add(colorObj)
        Next

        ' The three offset bytes that follow the objects are pushed into the numeric controls.
        ColorOffsetRedNumericUpDown.Value = buffer(position)
        ColorOffsetGreenNumericUpDown.Value = buffer(position + 1)
        ColorOffsetBlueNumericUpDown.Value = buffer(position + 2)

        colorOffsetPanel.Refresh()
        position += 3

        ' The loop section is read only for versions at or above Def.VERSION_LOOP; older files end
        ' after the offset bytes.
        If (projectVersion >= Def.VERSION_LOOP) Then
            dataSize = System.BitConverter.ToInt32(buffer, position)
            position += 4
            For index As Integer = 0 To dataSize - 1
                ' Each loop gets a new list before its values are read, and the values are always
                ' added to the last list.
                colorLoopList.Add(New List(Of Integer))
                loopLength = System.BitConverter.ToInt32(buffer, position)
                position += 4
                For i = 0 To loopLength - 1
                    colorLoopList.Item(colorLoopList.Count - 1).Add(System.BitConverter.ToInt32(buffer, position))
                    position += 4
                Next i
            Next index
        End If

        Return True
    End Function

    Private Sub ToolStripMenuItem_File_NewSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_File_NewSave.Click
        Dim sfd As New SaveFileDialog

        ' An untitled project proposes a default name; otherwise the last segment of the current
        ' path after the final backslash is proposed.
        If filePath.Equals("無題") Then
            sfd.FileName = "新しいファイル.prj"
        Else
            Dim filePathArray As String() = filePath.Split("\")
            sfd.FileName = filePathArray(filePathArray.Count - 1)
        End If

        sfd.InitialDirectory = 0

        sfd.Filter = "プロジェクトファイル(*.prj)|*.prj"

        sfd.Title = "名前を付けて保存"

        If (sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            filePath = sfd.FileName
            updateFormTitle()
            ' FileMode.Create replaces any existing file, and closeBinaryFile must follow the
            ' write so the data is flushed.
            openBinaryFile(filePath, FileMode.Create)
            writeProjectData()
            closeBinaryFile()

            addFileHistoryList(filePath)

            okDialog.setParameter("", "ファイルを保存しました。")
            okDialog.ShowDialog()
        End If

    End Sub

    Private Sub ToolStripMenuItem_File_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_File_Save.Click
        ' "無題" is the untitled placeholder, which has no file behind it to overwrite.
        If (filePath = "無題") Then
            okDialog.setParameter("", "このプロジェクトのファイルが作成されていません" & vbCrLf & "一度名前をつけて保存をして下さい。")
            okDialog.ShowDialog()
            Return
        End If

        ' The whole file is rewritten rather than updated in place.
        openBinaryFile(filePath, FileMode.Create)
        writeProjectData()
        closeBinaryFile()

        okDialog.setParameter("", "ファイルを保存しました。")
        okDialog.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem_File_Load_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_File_Load.Click
        Dim fd As New OpenFileDialog

        ' The project is cleared as soon as the user confirms, before a file is chosen, so
        ' cancelling the file dialog leaves an empty project.
        okCancelDialog.setParameter("", "現在編集中のデータはクリアされます。" & vbCrLf & "よろしいですか？")
        If okCancelDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        initProjectParameter()

        With fd
            .CheckFileExists = True
            .Filter = "プロジェクトファイル|*.prj"
            .Multiselect = False
            .ShowDialog()

            ' An empty FileName means the dialog was cancelled.
            If (.FileName = "") Then
                Return
            Else
                filePath = .FileName
                ' readFile fills byteBuffer, which is then parsed as one whole array.
                readFile(filePath, -1)

                Dim loaded As Boolean = False
                Try
                    loaded = analyzeProjectData(byteBuffer.toArray)
                Catch ex As Exception
                    ' A truncated or damaged file is refused like any other, and what was read
                    ' of it is cleared.
                    initProjectParameter()
                End Try
                If loaded = False Then
                    ' The project stays untitled, so Save cannot overwrite the refused file.
                    filePath = "無題"
                    okDialog.setParameter("", "ファイルの読み込みに失敗しました。")
                    okDialog.ShowDialog()
                    Return
                End If
            End If
        End With
        ' Title, offset controls and file history are updated only after a successful parse.
        updateFormTitle()

        ColorOffsetRedNumericUpDown.Value = colorOffset.R
        ColorOffsetGreenNumericUpDown.Value = colorOffset.G
        ColorOffsetBlueNumericUpDown.Value = colorOffset.B

        addFileHistoryList(filePath)

        refreshView()
        okDialog.setParameter("", "ファイルの読み込みが完了しました。")
        okDialog.ShowDialog()

    End Sub

    Private Sub simulateColorBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles simulateColorBox.Paint
        Dim g As Graphics = e.Graphics
        ' The brush is created on each paint and disposed afterwards, filling the whole box with
        ' the current simulated color.
        Dim br As SolidBrush = New SolidBrush(simulateCurrentColor)
        g.FillRectangle(br, 0, 0, simulateColorBox.Width, simulateColorBox.Height)
        br.Dispose()
    End Sub

    Private Sub ToolStripMenuItem_File_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem_File_Exit.Click
        ' Closing goes through the form's normal close path, so any close handlers still run.
        Me.Close()
    End Sub

End Class
