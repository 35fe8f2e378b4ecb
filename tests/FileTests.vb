Imports System.IO

Public Class FileTests
    ''' <summary>
    ''' Puts a fresh 32-digit GUID before the name in the temp folder, so tests and repeated runs
    ''' get distinct paths.
    ''' </summary>
    Private Shared Function TempProject(name As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & name)
    End Function

    <Fact>
    Public Sub NewClearsTheProjectOnlyAfterItsConfirm()
        Using ui As New Ui
            ui.DropColour(45)
            ' The confirm dialog is closed with Cancel, which must leave the cue; the second New
            ' confirms with OK.
            ui.Result = DialogResult.Cancel
            ui.Handle("ToolStripMenuItem_File_New_Click")
            Assert.Single(ui.Cues)
            ui.Result = DialogResult.OK
            ui.Handle("ToolStripMenuItem_File_New_Click")
            Assert.Empty(ui.Cues)
            Assert.Equal("ColorControllerLite (無題)", ui.Form.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveIsRefusedWhileUntitledAndSaveAsThenSaveWriteTheProject()
        Dim path = TempProject("a.prj")
        Using ui As New Ui
            ui.DropColour(45)
            ' Save with no file name only shows a message and writes nothing.
            ui.Handle("ToolStripMenuItem_File_Save_Click")
            Assert.Contains("一度名前をつけて保存をして下さい。", ui.Texts.Last())
            Assert.False(File.Exists(path))
            ' The file dialog is answered with the path before the handler opens it, because the
            ' handler returns only once the modal dialog is gone.
            ui.AnswerFileDialog(path)
            ui.Handle("ToolStripMenuItem_File_NewSave_Click")
            Assert.Equal(path, ui.Form.filePath)
            ' With one cue and no loops the file is 33 bytes; the second cue, dropped at 135°,
            ' makes it 49, so each cue takes 16 bytes and the rest stays fixed. The 3 matches the
            ' three offset bytes that end the older layout below.
            Assert.Equal(6 + 4 + 16 + 3 + 4, File.ReadAllBytes(path).Length)
            Assert.Equal(path, ui.Form.fileHistory(0))
            Assert.Equal(path, ui.Control(Of ToolStripMenuItem)("ToolStripMenuItem_File_History").DropDownItems(0).Text)
            ui.DropColour(135)
            ui.Handle("ToolStripMenuItem_File_Save_Click")
            Assert.Equal(6 + 4 + 32 + 3 + 4, File.ReadAllBytes(path).Length)
            Assert.Contains("ファイルを保存しました。", ui.Texts.Last())
        End Using
    End Sub

    <Fact>
    Public Sub LoadReadsCuesOffsetAndLoopsBackAndTheOlderLayoutAndRefusesOtherFiles()
        Dim path = TempProject("b.prj")
        Using ui As New Ui
            ' Two cues, a green offset of 7 and the loop {0, 1} are saved from one window and read
            ' back in a second, so nothing comes from the first window's memory.
            ui.DropColour(45)
            ui.DropColour(135)
            ui.Control(Of NumericUpDown)("ColorOffsetGreenNumericUpDown").Value = 7
            ui.Loops.Add(New List(Of Integer) From {0, 1})
            ui.AnswerFileDialog(path)
            ui.Handle("ToolStripMenuItem_File_NewSave_Click")
        End Using
        Using ui As New Ui
            ui.AnswerFileDialog(path)
            ui.Handle("ToolStripMenuItem_File_Load_Click")
            Assert.Equal(2, ui.Cues.Count)
            Assert.Equal(7, ui.Form.colorOffset.G)
            Assert.Equal({0, 1}, ui.Loops.Single())

            ' The older layout: "PRJ", a cue count, the cues and the offset, with no loops.
            Dim old = TempProject("old.prj")
            Dim cue As New SimpleColorObject(100, 400) With {.BaseColor = Color.FromArgb(1, 2, 3)}
            ' BitConverter writes the count as four bytes in the machine's byte order, followed by
            ' the cue's own bytes and the offset bytes 4, 5, 6.
            File.WriteAllBytes(old, Text.Encoding.ASCII.GetBytes("PRJ").Concat(BitConverter.GetBytes(1)).Concat(cue.toByte()).Concat({CByte(4), CByte(5), CByte(6)}).ToArray())
            ui.AnswerFileDialog(old)
            ui.Handle("ToolStripMenuItem_File_Load_Click")
            Assert.Equal(100, CInt(ui.Cues.Single().StartTime))
            Assert.Equal(Color.FromArgb(1, 2, 3), ui.Cues.Single().BaseColor)
            Assert.Equal(Color.FromArgb(4, 5, 6), ui.Form.colorOffset)
            ' A file without loops must leave the list empty rather than keep the loop of the
            ' project loaded before it.
            Assert.Empty(ui.Loops)

            Dim other = TempProject("c.prj")
            File.WriteAllText(other, "not a project at all")
            ui.AnswerFileDialog(other)
            ui.Handle("ToolStripMenuItem_File_Load_Click")
            ' The refused file also empties the editor, and the form does not take its path: Save
            ' still asks for a name and the file keeps its text.
            Assert.Empty(ui.Cues)
            Assert.Contains(ui.Texts, Function(t) t.Contains("このデータはプロジェクトデータではありません。"))
            ui.Handle("ToolStripMenuItem_File_Save_Click")
            Assert.Contains("一度名前をつけて保存をして下さい。", ui.Texts.Last())
            Assert.Equal("not a project at all", File.ReadAllText(other))

            ' A project cut short is refused too, and nothing of it stays.
            Dim cut = TempProject("cut.prj")
            ' The first 30 bytes of the two-cue file end 4 bytes into the second cue (6 + 4 + 16 =
            ' 26), so the load fails partway and the editor must end up empty.
            File.WriteAllBytes(cut, File.ReadAllBytes(path).Take(30).ToArray())
            ui.AnswerFileDialog(cut)
            ui.Handle("ToolStripMenuItem_File_Load_Click")
            Assert.Contains("ファイルの読み込みに失敗しました。", ui.Texts.Last())
            Assert.Empty(ui.Cues)
            ' toArray returns only what was added, one byte here, not the 8 given to the
            ' constructor.
            Dim buffer As New ByteBuffer(8)
            buffer.add(1)
            Assert.Equal({CByte(1)}, buffer.toArray())
        End Using
    End Sub

    <Fact>
    Public Sub ARecentFileOpensAndOneThatIsGoneIsDropped()
        Dim path = TempProject("d.prj"), gone = TempProject("e.prj")
        Using ui As New Ui
            ui.DropColour(45)
            ' Saving gone first and path second puts path at the top of the history, so item 0
            ' opens path and item 1 points at gone.
            For Each p In {gone, path}
                ui.AnswerFileDialog(p)
                ui.Handle("ToolStripMenuItem_File_NewSave_Click")
            Next
            File.Delete(gone)
            ' New is confirmed by the default OK result.
            ui.Handle("ToolStripMenuItem_File_New_Click")
            Dim recent = ui.Control(Of ToolStripMenuItem)("ToolStripMenuItem_File_History")
            recent.DropDownItems(0).PerformClick()
            Assert.Single(ui.Cues)
            Assert.Equal(path, ui.Form.filePath)
            ' Once the recent file holds plain text, reopening it fails: the title goes back to
            ' untitled and Save refuses rather than overwrite it.
            File.WriteAllText(path, "no longer a project")
            recent.DropDownItems(0).PerformClick()
            Assert.Equal("ColorControllerLite (無題)", ui.Form.Text)
            ui.Handle("ToolStripMenuItem_File_Save_Click")
            Assert.Equal("no longer a project", File.ReadAllText(path))
            ' Item 1 is the deleted file; clicking it removes the entry from both the history list
            ' and the menu.
            recent.DropDownItems(1).PerformClick()
            Assert.DoesNotContain(gone, ui.Form.fileHistory)
            Assert.DoesNotContain(gone, recent.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ExitAsksAndKeepsThePaletteHistoryAndUserColoursForTheNextStart()
        Dim seen = Color.FromArgb(255, 1, 2, 3), mine = Color.FromArgb(255, 4, 5, 6)
        Using ui As New Ui
            ui.Form.paletteWindow.addHistory(seen)
            ui.Form.paletteWindow.addUserColor(mine)
            ' Exit asks first: Cancel leaves the window shown, OK closes it.
            ui.Result = DialogResult.Cancel
            ui.Handle("ToolStripMenuItem_File_Exit_Click")
            Assert.True(ui.Form.Visible)
            ui.Result = DialogResult.OK
            ui.Handle("ToolStripMenuItem_File_Exit_Click")
            Assert.False(ui.Form.Visible)
        End Using
        ' A second window must read back the history colour and the user colour kept on exit.
        Using ui As New Ui
            Assert.Contains(seen, ui.Form.paletteWindow.history)
            Assert.Contains(mine, ui.Form.paletteWindow.userColorList)
        End Using
    End Sub
End Class
