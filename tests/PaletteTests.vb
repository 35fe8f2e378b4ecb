''' <summary>
''' Tests the colour palette window by calling its private event handlers through Invoke with built
''' mouse and key arguments, then reading the result from getColor, cursorPoint and the up-down
''' boxes. The first test follows one colour through the wheel, the sub bar, the number boxes and
''' the keyboard. It also checks that the cross and the bar track those edits. The second test
''' covers the history and user swatches and which dialog result keeps the colour.
''' </summary>
Public Class PaletteTests
    ''' <summary>
    ''' Builds a single left click at (x, y) with zero wheel delta unless another button is given.
    ''' </summary>
    Private Shared Function Mouse(x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    <Fact>
    Public Sub TheWheelBarFieldsAndKeysPickTheColourAndTheCrossFollowsTheFields()
        Using ui As New Ui
            Dim pw = ui.Form.paletteWindow
            pw.Show()
            Dim h = pw.PALETTE_HALF_WIDTH
            ' A click at x = h, y = 3 hits the top edge of the wheel, which the asserts expect to
            ' be almost pure red with equal, small green and blue.
            Invoke(pw, "palette_MouseDown", pw, Mouse(h, 3))
            Invoke(pw, "palette_MouseUp", pw, Mouse(h, 3))
            Assert.InRange(CInt(pw.getColor().R), 250, 255)
            Assert.Equal(pw.getColor().G, pw.getColor().B)
            Assert.InRange(CInt(pw.getColor().G), 0, 20)
            ' Clicking mid-height on the sub bar is expected to bring red down to about half, 120
            ' to 135.
            Invoke(pw, "subBar_MouseDown", pw, Mouse(10, pw.SUBBAR_HEIGHT \ 2))
            Invoke(pw, "subBar_MouseUp", pw, Mouse(10, pw.SUBBAR_HEIGHT \ 2))
            Assert.InRange(CInt(pw.getColor().R), 120, 135)

            GetMember(pw, "redUpDown").Value = 0
            GetMember(pw, "blueUpDown").Value = 255
            ' Blue lies 240 degrees clockwise from red at the top.
            Assert.InRange(pw.cursorPoint.X, CInt(h - 0.866 * h) - 2, CInt(h - 0.866 * h) + 2)
            Assert.InRange(pw.cursorPoint.Y, CInt(1.5 * h) - 2, CInt(1.5 * h) + 2)
            ' Setting the sub box to 50 is expected to take blue from 255 to about half.
            GetMember(pw, "subUpDown").Value = 50
            Assert.InRange(CInt(pw.getColor().B), 120, 135)

            ' A numpad digit shares bits with B but leaves no channel flag behind.
            Invoke(pw, "ColorPaletteWindow_KeyDown", pw, New KeyEventArgs(Keys.NumPad2))
            Invoke(pw, "ColorPaletteWindow_KeyUp", pw, New KeyEventArgs(Keys.NumPad2))
            ' These are snapshots taken before the G plus Up sequence, so the change can be
            ' measured against them.
            Dim green = pw.getColor().G, blue = pw.getColor().B
            ' G is held down until after Up is released, so the Up press acts on green alone and
            ' adds exactly one.
            Invoke(pw, "ColorPaletteWindow_KeyDown", pw, New KeyEventArgs(Keys.G))
            Invoke(pw, "ColorPaletteWindow_KeyDown", pw, New KeyEventArgs(Keys.Up))
            Invoke(pw, "ColorPaletteWindow_KeyUp", pw, New KeyEventArgs(Keys.Up))
            Invoke(pw, "ColorPaletteWindow_KeyUp", pw, New KeyEventArgs(Keys.G))
            Assert.Equal(green + 1, pw.getColor().G)
            Assert.Equal(blue, pw.getColor().B)

            ' A box edit that makes its channel the largest puts the bar by the new colour.
            pw.setColorParam(Color.FromArgb(100, 81, 64))
            ' Green at 200 is now the largest channel, and 200/255 ≈ 78.4 on a 0 to 100 scale
            ' gives the expected 77 to 79.
            GetMember(pw, "greenUpDown").Value = 200
            Assert.InRange(CInt(GetMember(pw, "subUpDown").Value), 77, 79)
        End Using
    End Sub

    <Fact>
    Public Sub SwatchesApplyOnLeftClickAndGoOnRightClickAndOnlyOkKeepsTheColour()
        Using ui As New Ui
            Dim pw = ui.Form.paletteWindow
            Dim seen = Color.FromArgb(255, 10, 20, 30)
            ' Removing first makes addHistory append a fresh entry, so the test treats it as the
            ' last swatch.
            pw.history.Remove(seen)
            pw.addHistory(seen)
            ' Swatches are taken as 15 pixels apart after a 2-pixel margin, and the +5 lands
            ' inside the last one. With 3 entries, x = 37.
            Dim x = 2 + 15 * (pw.history.Count - 1) + 5
            Invoke(pw, "historyPanel_MouseDown", pw, Mouse(x, 7))
            Assert.Equal(seen.ToArgb(), pw.getColor().ToArgb())
            Invoke(pw, "historyPanel_MouseDown", pw, Mouse(x, 7, MouseButtons.Right))
            Assert.DoesNotContain(seen, pw.history)

            ' The list is emptied so Single can prove that one click on the colour box adds
            ' exactly one entry.
            pw.userColorList.Clear()
            Invoke(pw, "colorBox_MouseDown", pw, Mouse(5, 5))
            Assert.Equal(seen.ToArgb(), pw.userColorList.Single().ToArgb())
            ' White is set first, so the left click on the swatch visibly brings the stored colour
            ' back.
            pw.setColorParam(Color.White)
            Invoke(pw, "userColorPanel_MouseDown", pw, Mouse(7, 7))
            Assert.Equal(seen.ToArgb(), pw.getColor().ToArgb())
            Invoke(pw, "userColorPanel_MouseDown", pw, Mouse(7, 7, MouseButtons.Right))
            Assert.Empty(pw.userColorList)

            ' For a button name, press returns a handler that clicks that button on the given form
            ' and returns True. It is handed to ui.Answer before each ShowDialog.
            Dim press = Function(button As String) Function(f As Form)
                                                        GetMember(f, button).PerformClick()
                                                        Return True
                                                    End Function
            ui.Answer = press("cancel_Button")
            Assert.Equal(DialogResult.Cancel, pw.ShowDialog())
            ' Cancel leaves the history as the right click left it, while OK adds the
            ' still-current colour back.
            Assert.DoesNotContain(seen, pw.history)
            ui.Answer = press("okButton")
            Assert.Equal(DialogResult.OK, pw.ShowDialog())
            Assert.Contains(seen, pw.history)
        End Using
    End Sub
End Class
