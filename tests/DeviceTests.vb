''' <summary>
''' Drives the main window's controller features through the Ui helper: connection status, sending
''' and receiving cues with the colour offset and loops, the firmware version, live colour output
''' and parameter settings. Each test opens its own Ui and waits in Connected until the status label
''' reads connected. It then calls menu handlers by name. Modal dialogs are closed by the helper's
''' timer with Result or handed to Answer, and their texts are collected in Texts. Round trips use
''' two Ui instances in turn, so what the second window shows after receiving can only come from the
''' controller.
''' </summary>
Public Class DeviceTests
    ''' <summary>
    ''' Joins every cue's toByte output in list order, so two lists compare equal only when each cue
    ''' serialises the same way; the cues are held as Object, so the call is late-bound.
    ''' </summary>
    Private Shared Function Bytes(cues As List(Of Object)) As Byte()
        Return cues.SelectMany(Function(c) CType(c.toByte(), Byte())).ToArray()
    End Function

    <Fact>
    Public Sub WithoutTheControllerTheStatusStaysUnconnectedAndNoVersionIsRead()
        Environment.SetEnvironmentVariable("WINUSB_STUB_NO_DEVICE", "1")
        Try
            Using ui As New Ui
                ' The condition never holds, so this only pumps the message loop for the full 500
                ' ms, giving the connection attempt time to run before the label is checked.
                WaitFor(Function() False, 500)
                Assert.Equal("未接続", ui.Form.statusLabel.Text)
                ui.Handle("ToolStripMenuItem_Help_VersionInformation_Click")
                Assert.Contains("Firm version：未取得", ui.Texts.Last())
            End Using
        Finally
            ' Cleared in Finally so the variable does not carry into later tests of the same
            ' process even when an assertion fails.
            Environment.SetEnvironmentVariable("WINUSB_STUB_NO_DEVICE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub SendRefusesAnEmptyPatternAndOtherwiseStoresCuesOffsetAndLoopsOnTheController()
        Dim sent As Byte()
        Using ui As New Ui
            Assert.True(ui.Connected())
            ui.Handle("ToolStripMenuItem_Communication_SendData_Click")
            Assert.Contains("送信するデータがありません。", ui.Texts.Last())
            ' Cues at 30°, 60° and 90°, two of them from other palette points, plus one loop over
            ' indices 1 and 2 and a non-zero offset, so the send carries every kind of data.
            ui.DropColour(30)
            ui.DropColour(60, 30, 90)
            ui.DropColour(90, 150, 90)
            ui.Loops.Add(New List(Of Integer) From {1, 2})
            ui.Control(Of NumericUpDown)("ColorOffsetRedNumericUpDown").Value = 10
            ui.Control(Of NumericUpDown)("ColorOffsetBlueNumericUpDown").Value = 30
            ui.Handle("ToolStripMenuItem_Communication_SendData_Click")
            Assert.Contains("データ送信が完了しました。", ui.Texts.Last())
            sent = Bytes(ui.Cues)
        End Using
        ' A fresh window: receiving must restore the same cue bytes, the offset (10, 0, 30) with
        ' green untouched, and the single loop.
        Using ui As New Ui
            Assert.True(ui.Connected())
            ui.Handle("ToolStripMenuItem_Communication_RecvData_Click")
            Assert.Equal(sent, Bytes(ui.Cues))
            Assert.Equal(Color.FromArgb(10, 0, 30), ui.Form.colorOffset)
            Assert.Equal({1, 2}, ui.Loops.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ReceiveReplacesTheEditorsCuesAndDropsASelectionTheNewListDoesNotHold()
        Using ui As New Ui
            Assert.True(ui.Connected())
            ' The sent cue sits at 30°, about 600 time units; New then confirms with the default
            ' OK and empties the editor.
            ui.DropColour(30)
            ui.Handle("ToolStripMenuItem_Communication_SendData_Click")
            ui.Handle("ToolStripMenuItem_File_New_Click")
            ui.DropColour(200)
            ui.DropColour(300)
            ' 305° is about 6100 units, inside the 300° cue (6000–6300), so the second cue, index
            ' 1, becomes selected.
            ui.Click(305)
            ' Receiving asks first; Cancel keeps both local cues.
            ui.Result = DialogResult.Cancel
            ui.Handle("ToolStripMenuItem_Communication_RecvData_Click")
            Assert.Equal(2, ui.Cues.Count)
            ui.Result = DialogResult.OK
            ui.Handle("ToolStripMenuItem_Communication_RecvData_Click")
            Assert.Contains("データ受信が完了しました。", ui.Texts.Last())
            Assert.InRange(CInt(ui.Cues.Single().StartTime), 590, 600)
            ' The received list holds only index 0, so the old selection of 1 must be cleared, and
            ' the Delete key then has nothing to remove.
            Assert.Equal(-1, CInt(GetMember(ui.Form, "selectObjectId")))
            Assert.Equal({0}, ui.Form.viewObjectIndexList)
            ui.Handle("MainForm_KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Single(ui.Cues)
        End Using
    End Sub

    <Fact>
    Public Sub VersionInformationShowsTheFirmwareReadFromTheController()
        Using ui As New Ui
            Assert.True(ui.Connected())
            ui.Handle("ToolStripMenuItem_Help_VersionInformation_Click")
            ' Polled rather than read once, since a dialog's text is collected only when a timer
            ' tick sees it open.
            Assert.True(WaitFor(Function() ui.Texts.Any(Function(t) t.Contains("Firm version：1.0.3"))))
            Assert.Contains("Editor version：2.0.7", ui.Texts.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AlwaysSimulateSwitchesTheControllerAndThenTheLiveColourIsSent()
        ' The log is opened before the window so that the whole session's stderr goes to its file;
        ' disposal runs in reverse order, restoring stderr last.
        Using log As New ControllerLog, ui As New Ui
            Assert.True(ui.Connected())
            ' The drop-down handler runs first, as it does on a real click, before the item's
            ' state is read.
            ui.Handle("ToolStripMenuItem_Setting_DropDownOpening")
            Assert.True(ui.Control(Of ToolStripMenuItem)("ToolStripMenuItem_Setting_AlwaysSimulate").Enabled)
            ' Green 5 is set before simulation is switched on and green 10 after it is switched
            ' off, so neither may reach the log, while 6 and the palette's (7, 8, 9), set in
            ' between, must.
            ui.Control(Of NumericUpDown)("ColorOffsetGreenNumericUpDown").Value = 5
            ui.Handle("ToolStripMenuItem_Setting_AlwaysSimulate_Click")
            Assert.True(ui.Control(Of ToolStripMenuItem)("ToolStripMenuItem_Setting_AlwaysSimulate").Checked)
            ui.Control(Of NumericUpDown)("ColorOffsetGreenNumericUpDown").Value = 6
            ui.Form.paletteWindow.setColorParam(Color.FromArgb(7, 8, 9))
            ui.Handle("ToolStripMenuItem_Setting_AlwaysSimulate_Click")
            ui.Control(Of NumericUpDown)("ColorOffsetGreenNumericUpDown").Value = 10
            Dim text = log.Text()
            Assert.DoesNotContain("G=5 ", text)
            Assert.DoesNotContain("G=10 ", text)
            Assert.Contains("always-simulate on", text)
            Assert.Contains("LED colour R=0 G=6 B=0", text)
            Assert.Contains("LED colour R=7 G=8 B=9", text)
        End Using
    End Sub

    <Fact>
    Public Sub ParametersAreReadIntoTheDialogAndItsSendButtonStoresNewOnes()
        Using ui As New Ui
            Assert.True(ui.Connected())
            Dim shown As Integer() = Nothing
            Dim lists = {"LevelComboBox", "GammaComboBox", "FrequencyComboBox"}
            ' Records the three list indices as the dialog shows them and returns False, so the
            ' timer then closes the dialog with Result.
            Dim read = Function(f As Form)
                           If TypeOf f IsNot ParameterSetDialog Then Return False
                           shown = lists.Select(Function(n) CInt(GetMember(f, n).SelectedIndex)).ToArray()
                           Return False
                       End Function
            ' First opening: sets every list to index 3 and presses send; returning True leaves
            ' the dialog to this handler and clears Answer.
            ui.Answer = Function(f)
                            If TypeOf f IsNot ParameterSetDialog Then Return False
                            For Each n In lists
                                GetMember(f, n).SelectedIndex = 3
                            Next
                            GetMember(f, "sendButton").PerformClick()
                            Return True
                        End Function
            ui.Handle("ToolStripMenuItem_Setting_SetParam_Click")
            ' Swapped between the calls because each menu handler returns only after its modal
            ' dialog has closed.
            ui.Answer = read
            ui.Handle("ToolStripMenuItem_Setting_SetParam_Click")
            ' The second dialog must show the indices the first one stored.
            Assert.Equal({3, 3, 3}, shown)
        End Using
    End Sub
End Class
