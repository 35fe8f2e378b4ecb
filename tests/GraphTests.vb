''' <summary>
''' Exercises the main window's circular timeline editor by sending mouse, key and menu events
''' through Ui. By default an angle maps to 20 time units per degree, so 45° lands near 900, and a
''' cue dropped from the palette spans 300 units; the asserts allow small ranges because RingPoint
''' rounds to whole pixels. Private state is read by reflection: the selected index, the rubber-band
''' range list and the property grid. In that grid, row 1 holds the start, 2 the length, 3 the end,
''' 4 the fade-in, and 6 and 7 red and green. Each test starts from an empty window and builds its
''' cues with DropColour.
''' </summary>
Public Class GraphTests
    ''' <summary>
    ''' The private selected index, -1 when nothing is selected.
    ''' </summary>
    Private Shared Function Selected(ui As Ui) As Integer
        Return GetMember(ui.Form, "selectObjectId")
    End Function

    Private Shared Function Range(ui As Ui) As List(Of Integer)
        Return GetMember(ui.Form, "rangeObjectList")
    End Function

    ''' <summary>
    ''' The grid is a private member of the property control, which is itself a private member of
    ''' the form.
    ''' </summary>
    Private Shared Function Grid(ui As Ui) As DataGridView
        Return GetMember(ui.Control(Of Control)("SimpleColorObjectPropertyControl"), "DataGridView")
    End Function

    <Fact>
    Public Sub DroppedColourBecomesACueAtThePointerAndAnOccupiedSlotIsRefused()
        Using ui As New Ui
            ui.DropColour(45)
            Assert.Equal(1, ui.Cues.Count)
            Dim cue As SimpleColorObject = ui.Cues(0)
            ' 45° times 20 units per degree gives 900; pixel rounding allows values down to 880.
            Assert.InRange(cue.StartTime, 880, 900)
            Assert.Equal(300, cue.Duration)
            ' The colour comes from the palette bitmap at (90, 30), DropColour's default point.
            Assert.Equal(ui.Control(Of Bitmap)("palette_bmp").GetPixel(90, 30), cue.BaseColor)
            ' 46° is about 920, inside the first cue's 900–1200, so the drop is refused with a
            ' message.
            ui.DropColour(46)
            Assert.Equal(1, ui.Cues.Count)
            Assert.Contains("すでにオブジェクトが存在するため配置出来ませんでした。", ui.Texts.Last())
            ' 399 short cues from 10010 on, clear of 200° (about 4000), bring the total to 400, so
            ' the next drop is refused on the count alone.
            For i = 1 To 399
                ui.Cues.Add(New SimpleColorObject(10000 + i * 10, 10005 + i * 10))
            Next
            ui.DropColour(200)
            Assert.Equal(400, ui.Cues.Count)
            Assert.Contains("オブジェクト配置数が最大な為、新規で配置する事が出来ません。", ui.Texts.Last())
        End Using
    End Sub

    <Fact>
    Public Sub ClickSelectsACueEscapeClearsAndDraggingMovesOrStretchesIt()
        Using ui As New Ui
            ui.DropColour(45)
            Dim cue As SimpleColorObject = ui.Cues(0)
            Dim start = cue.StartTime
            ' 52° is about 1040, inside the cue, so it becomes index 0 and the grid shows its
            ' start in H:m:s:x form.
            ui.Click(52)
            Assert.Equal(0, Selected(ui))
            Assert.Equal(Common.timeCodeIntegerToString(start, "H:m:s:x"), Grid(ui).Rows(1).Cells(1).Value)
            ui.Handle("MainForm_KeyDown", New KeyEventArgs(Keys.Escape))
            Assert.Equal(-1, Selected(ui))
            Assert.Equal(0, Grid(ui).Rows.Count)

            ' Pressing inside the cue and moving 10° drags the whole cue by about 200 units and
            ' keeps its length of 300.
            ui.Pointer(52, MouseButtons.Left, "MouseDown")
            ui.Pointer(62, MouseButtons.Left)
            ui.Pointer(62, MouseButtons.Left, "MouseUp")
            Assert.InRange(cue.StartTime - start, 190, 210)
            Assert.Equal(300, cue.Duration)

            Dim endTime = cue.EndTime
            ' endTime / 20 is the end's angle; pressing 0.3° (6 units) inside it grabs the end
            ' edge, and moving to 5° past it, 5.3° in all, stretches the end by about 106.
            ui.Pointer(endTime / 20 - 0.3, MouseButtons.Left, "MouseDown")
            ui.Pointer(endTime / 20 + 5, MouseButtons.Left)
            ui.Pointer(endTime / 20 + 5, MouseButtons.Left, "MouseUp")
            Assert.InRange(cue.EndTime - endTime, 90, 110)
            Assert.Equal(cue.EndTime - cue.StartTime, cue.Duration)
        End Using
    End Sub

    <Fact>
    Public Sub ARubberBandSelectsTheCuesInsideItAndTheRangeDragsAsABlock()
        Using ui As New Ui
            ' The cues span 600–900 and 1800–2100; the band from 10° to 120° covers 200–2400, so
            ' both enter the range.
            ui.DropColour(30)
            ui.DropColour(90)
            ui.Pointer(10, MouseButtons.Left, "MouseDown")
            ui.Pointer(120, MouseButtons.Left)
            ui.Pointer(120, MouseButtons.Left, "MouseUp")
            Assert.Equal({0, 1}, Range(ui))
            Dim starts = ui.Cues.Select(Function(c) CInt(c.StartTime)).ToArray()
            ' Pressing at 60° (1200), between the cues but inside the band, drags the block, so
            ' both starts move by about 200.
            ui.Pointer(60, MouseButtons.Left, "MouseDown")
            ui.Pointer(70, MouseButtons.Left)
            ui.Pointer(70, MouseButtons.Left, "MouseUp")
            Assert.All(Enumerable.Range(0, 2), Sub(i) Assert.InRange(CInt(ui.Cues(i).StartTime - starts(i)), 190, 210))

            ' Either edge of the block stretches when each cue's own share stays longer than its
            ' fade-in, however short the gap between them.
            ui.Cues(0).StartTime = 600 : ui.Cues(0).EndTime = 900
            ui.Cues(1).StartTime = 1000 : ui.Cues(1).EndTime = 1300 : ui.Cues(1).FadeInTime = 200
            ' With the cues reset to 600–900 and 1000–1300, 32.5° is 650 and 27.5° is 550; the 5°
            ' move takes the block's start from 600 to about 500, while the last cue's end stays
            ' at 1300.
            ui.Pointer(32.5, MouseButtons.Left, "MouseDown")
            ui.Pointer(27.5, MouseButtons.Left)
            ui.Pointer(27.5, MouseButtons.Left, "MouseUp")
            Assert.InRange(CInt(ui.Cues(0).StartTime), 490, 510)
            Assert.Equal(1300, CInt(ui.Cues(1).EndTime))
            ' 62.5° to 67.5° is 1250 to 1350, moving the block's end from 1300 to about 1400.
            ui.Pointer(62.5, MouseButtons.Left, "MouseDown")
            ui.Pointer(67.5, MouseButtons.Left)
            ui.Pointer(67.5, MouseButtons.Left, "MouseUp")
            Assert.InRange(CInt(ui.Cues(1).EndTime), 1390, 1410)

            ' Delete asks first; Cancel keeps both ranged cues, and OK removes both.
            ui.Result = DialogResult.Cancel
            ui.Handle("MainForm_KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Equal(2, ui.Cues.Count)
            ui.Result = DialogResult.OK
            ui.Handle("MainForm_KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Empty(ui.Cues)

            ' A band being drawn while playback shows the next circle leaves that circle unshaded.
            ui.DropColour(350)
            ui.Pointer(10, MouseButtons.Left, "MouseDown")
            ui.Pointer(40, MouseButtons.Left)
            ' Playback starts 100 units into the second circle.
            ui.Form.simulateTotalCounter = ui.Form.circleTime + 100
            Dim play As Button = GetMember(ui.Control(Of SimulationControlPanel)("SimulationControlPanel"), "playButton")
            play.PerformClick()
            Dim panel = ui.Control(Of Control)("graphAreaPanel")
            Dim shot As New Bitmap(panel.Width, panel.Height)
            ' The paint handler is called directly into an off-screen bitmap, so the pixel check
            ' reads exactly what it draws while the band is open and playback runs.
            Using g = Graphics.FromImage(shot)
                Invoke(ui.Form, "graphAreaPanel_Paint", panel, New PaintEventArgs(g, panel.ClientRectangle))
            End Using
            play.PerformClick()
            ui.Pointer(40, MouseButtons.Left, "MouseUp")
            ' A ring point at 200°, away from both the band and the cue, must stay plain dark
            ' grey.
            Dim p = ui.RingPoint(200)
            Assert.Equal(Color.DarkGray.ToArgb(), shot.GetPixel(p.X, p.Y).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CopyPastesAtThePointerAndReversePasteTurnsTheOrderRound()
        Using ui As New Ui
            ' Two cues from different palette points, at 600–900 and 1200–1500; clicking 35° (700)
            ' selects the first for copying.
            ui.DropColour(30, 90, 30)
            ui.DropColour(60, 30, 90)
            ui.Click(35)
            ui.Handle("graphAreaPanelContextMenuStrip_Copy_Click")
            ' The pointer at 120° (2400) sets where the paste lands; a second paste there meets
            ' the pasted cue and is refused.
            ui.Pointer(120)
            ui.Handle("graphAreaPanelContextMenuStrip_Paste_Click")
            Assert.Equal(3, ui.Cues.Count)
            Dim pasted = ui.Cues.Last()
            Assert.InRange(CInt(pasted.StartTime), 2390, 2400)
            Assert.Equal(ui.Cues(0).BaseColor, pasted.BaseColor)
            ui.Handle("graphAreaPanelContextMenuStrip_Paste_Click")
            Assert.Contains("貼り付け先にオブジェクトが存在します。", ui.Texts.Last())

            ' The band from 25° to 80° (500–1600) takes both original cues but not the pasted one
            ' at 2400.
            ui.Pointer(25, MouseButtons.Left, "MouseDown")
            ui.Pointer(80, MouseButtons.Left)
            ui.Pointer(80, MouseButtons.Left, "MouseUp")
            ui.Handle("graphAreaPanelContextMenuStrip_Copy_Click")
            ui.Pointer(200)
            ui.Handle("graphAreaPanelContextMenuStrip_ReversePaste_Click")
            ' Pasted cues are appended after the three existing ones; sorted by time, the first
            ' pasted cue has the second original's colour and the second has the first's.
            Dim later = ui.Cues.Skip(3).OrderBy(Function(c) c.StartTime).ToList()
            Assert.Equal(ui.Cues(1).BaseColor, later(0).BaseColor)
            Assert.Equal(ui.Cues(0).BaseColor, later(1).BaseColor)
        End Using
    End Sub

    <Fact>
    Public Sub ALoopIsSetAndReleasedAndDeletingAnEarlierCueShiftsItByMenuOrKey()
        Using ui As New Ui
            ' Cues at 600, 1200 and 1800; the band from 50° to 110° (1000–2200) holds indices 1
            ' and 2, which become the loop.
            ui.DropColour(30)
            ui.DropColour(60)
            ui.DropColour(90)
            ui.Pointer(50, MouseButtons.Left, "MouseDown")
            ui.Pointer(110, MouseButtons.Left)
            ui.Pointer(110, MouseButtons.Left, "MouseUp")
            ui.Handle("graphAreaPanelContextMenuStrip_ObjectLoop_Click")
            Assert.Equal({1, 2}, ui.Loops.Single())

            ' Deleting index 0 shifts the loop down to {0, 1}.
            ui.Click(35)
            ui.Handle("graphAreaPanelContextMenuStrip_Delete_Click")
            Assert.Equal(2, ui.Cues.Count)
            Assert.Equal({0, 1}, ui.Loops.Single())

            ' 65° (1300) hits the cue now at index 0, a loop member, so releasing it clears the
            ' loop.
            ui.Click(65)
            ui.Handle("graphAreaPanelContextMenuStrip_LoopRelease_Click")
            Assert.Empty(ui.Loops)

            ' 95° (1900) selects the 1800 cue; the Delete key removes it and leaves the 1200 cue.
            ui.Click(95)
            ui.Handle("MainForm_KeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Single(ui.Cues)
            Assert.InRange(CInt(ui.Cues(0).StartTime), 1180, 1200)
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickOpensThePaletteWithTheCueColourAndOkRecoloursIt()
        Using ui As New Ui
            ui.DropColour(45)
            Dim cue As SimpleColorObject = ui.Cues(0)
            Dim shown As Color
            ' Set before the double-click because the palette opens modally; the handler records
            ' the colour the palette opened with, sets green to 200 and presses OK.
            ui.Answer = Function(f)
                            Dim palette = TryCast(f, ColorPaletteWindow)
                            If palette Is Nothing Then Return False
                            shown = palette.getColor()
                            GetMember(palette, "greenUpDown").Value = 200
                            GetMember(palette, "okButton").PerformClick()
                            Return True
                        End Function
            ui.Click(52)
            Dim before = cue.BaseColor
            ui.Handle("graphAreaPanel_DoubleClick")
            ' ToArgb compares channel values alone, whereas Color equality also weighs how each
            ' colour was created.
            Assert.Equal(before.ToArgb(), shown.ToArgb())
            Assert.Equal(Color.FromArgb(before.R, 200, before.B).ToArgb(), cue.BaseColor.ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' Edits the value column (cell 1) of a row as a user would: begin editing, type, then EndEdit,
    ''' which commits the text to the grid's handlers.
    ''' </summary>
    Private Shared Sub Edit(grid As DataGridView, row As Integer, text As String)
        grid.CurrentCell = grid.Rows(row).Cells(1)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.EndEdit()
    End Sub

    <Fact>
    Public Sub ThePropertyGridEditsTimesAndColoursAndRefusesBadValuesWithTheOldValueBack()
        Using ui As New Ui
            ' Dropping at 90° and then 45° puts the 900 cue at index 0 and the 1800 cue at index
            ' 1, so the list is kept in time order; 50° selects the first.
            ui.DropColour(90)
            ui.DropColour(45)
            ui.Click(50)
            Dim cue As SimpleColorObject = ui.Cues(0)
            Dim g = Grid(ui)
            ' Times are H:m:s at 10 units per second: 0:1:0 is 600, and the end follows to 900
            ' because the length stays 300.
            Edit(g, 1, "0:1:0")
            Assert.Equal(600, cue.StartTime)
            Assert.Equal(900, cue.EndTime)
            ' 0:3:10 is 1900, inside the other cue's 1800–2100, so the edit is refused and the end
            ' cell shows 0:1:30 (900) again.
            Edit(g, 3, "0:3:10")
            Assert.Contains("指定された時間には既にデータが存在します。", ui.Texts.Last())
            Assert.Equal("0:1:30", g.Rows(3).Cells(1).Value)
            Assert.Equal(900, cue.EndTime)
            Edit(g, 4, "0:0:5")
            Assert.Equal(50, cue.FadeInTime)

            Dim red = cue.BaseColor.R
            Edit(g, 7, "12")
            Assert.Equal(12, cue.BaseColor.G)
            ' 300 does not fit a colour channel, so it is refused and both the cell and the red
            ' value stay; an empty entry is restored too, as is an empty length.
            Edit(g, 6, "300")
            Assert.Contains("入力された値が規定値外です。", ui.Texts.Last())
            Assert.Equal(red.ToString(), g.Rows(6).Cells(1).Value.ToString())
            Assert.Equal(red, cue.BaseColor.R)
            Edit(g, 6, "")
            Assert.Equal(red.ToString(), g.Rows(6).Cells(1).Value.ToString())
            Edit(g, 2, "")
            Assert.Equal("0:0:30", g.Rows(2).Cells(1).Value)

            ' Start and end edits test the span the cue will have; a move past the other cue keeps
            ' the list in time order and the grid on the cue.
            Edit(g, 1, "0:2:55")
            Assert.Equal(600, cue.StartTime)
            Assert.Equal("0:1:0", g.Rows(1).Cells(1).Value)
            Edit(g, 1, "0:4:0")
            Assert.Same(cue, ui.Cues(1))
            Assert.Equal(1, Selected(ui))
            ' An end edit keeps the length: 0:3:20 (2000) would give 1700–2000 over the other cue
            ' and is refused, while 0:4:40 (2800) moves the cue to 2500–2800.
            Edit(g, 3, "0:3:20")
            Assert.Equal(2700, cue.EndTime)
            Edit(g, 3, "0:4:40")
            Assert.Equal(2500, cue.StartTime)

            ' Neither a new end nor a new length may take the cue past the timeline.
            Edit(g, 3, "24:0:1")
            Assert.Equal(2800, cue.EndTime)
            Assert.Contains("指定された時間は配置可能な時間ではありません。", ui.Texts.Last())
            Edit(g, 2, "24:0:0")
            Assert.Equal(2800, cue.EndTime)
        End Using
    End Sub

    <Fact>
    Public Sub TimePatternsChangeTheSpanAskingWhereToAlignAndTheButtonsMoveThroughTime()
        Using ui As New Ui
            Dim bar = ui.Control(Of VScrollBar)("graphScrollBar")
            ui.DropColour(45)
            ui.Click(50)
            ' Set before the radio button because checking it opens the alignment dialog modally;
            ' option 0 is picked and confirmed.
            ui.Answer = Function(f)
                            If TypeOf f IsNot TimePatternOptionWindow Then Return False
                            GetMember(f, "optionRadioButton_0").Checked = True
                            GetMember(f, "okButton").PerformClick()
                            Return True
                        End Function
            ' Pattern 8 gives a circle of 1800 units and a scroll value of 2; one right step takes
            ' the bar to 6, and two left steps bring it down to 0.
            ui.Control(Of RadioButton)("TimePatternButton_8").Checked = True
            Assert.Equal(1800, ui.Form.circleTime)
            Assert.Equal(2, bar.Value)
            ui.Handle("TimeMoveRightButton_Click")
            Assert.Equal(6, bar.Value)
            ui.Handle("TimeMoveLeftButton_Click")
            ui.Handle("TimeMoveLeftButton_Click")
            Assert.Equal(0, bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub TheGraphTakesAnEllipseOrATrueCircle()
        Using ui As New Ui
            Dim panel = ui.Control(Of Control)("graphAreaPanel")
            Dim circle = panel.Size
            ui.Handle("ToolStripMenuItem_Setting_GraphShape_Ellipse_Click")
            ' Ellipse sizes the panel to 620 by 310 scaled by the window's magnifications;
            ' TrueCircle restores the starting size.
            Assert.Equal(New Size(620 * ui.Form.windowWidthMag, 310 * ui.Form.windowHeightMag), panel.Size)
            ui.Handle("ToolStripMenuItem_Setting_GraphShape_TrueCircle_Click")
            Assert.Equal(circle, panel.Size)
        End Using
    End Sub

    <Fact>
    Public Sub TheColourOffsetFollowsItsFields()
        Using ui As New Ui
            ' Green is left untouched and stays 0.
            ui.Control(Of NumericUpDown)("ColorOffsetRedNumericUpDown").Value = 10
            ui.Control(Of NumericUpDown)("ColorOffsetBlueNumericUpDown").Value = 30
            Assert.Equal(Color.FromArgb(10, 0, 30), ui.Form.colorOffset)
        End Using
    End Sub
End Class
