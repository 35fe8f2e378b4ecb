''' <summary>
''' Drives the main form's playback through the SimulationControlPanel buttons and checks the form's
''' tick counter and current colour, polling with WaitFor while time passes. The first test covers
''' play and stop, fast play, the automatic stop at the last cue's end, and reset to black. The
''' second covers the A and B points with looping.
''' </summary>
Public Class SimulationTests
    <Fact>
    Public Sub PlayAndFastPlayRunTheColourAlongTheCuesAndStopAndResetBlacksOut()
        Using ui As New Ui
            ' One dropped colour gives playback a cue, whose BaseColor is what the form should
            ' show while inside it.
            ui.DropColour(1)
            Dim colour = ui.Cues(0).BaseColor
            Dim panel = ui.Control(Of SimulationControlPanel)("SimulationControlPanel")
            Dim play As Button = GetMember(panel, "playButton"), fast As Button = GetMember(panel, "fastPlayButton")
            play.PerformClick()
            ' Passing 30 ticks shows the timer is running, and the counter is still inside the cue
            ' at that point.
            Assert.True(WaitFor(Function() ui.Form.simulateTotalCounter > 30))
            Assert.Equal(colour.ToArgb(), ui.Form.simulateCurrentColor.ToArgb())
            Assert.NotEqual("0:0:0.0", GetMember(panel, "timeCodeTextBox").Text)
            play.PerformClick()
            Dim stoppedAt = ui.Form.simulateTotalCounter
            ' Waits 300 ms with a condition that is never true, so an unchanged counter afterwards
            ' proves the second click stopped playback.
            WaitFor(Function() False, 300)
            Assert.Equal(stoppedAt, ui.Form.simulateTotalCounter)

            fast.PerformClick()
            Assert.True(WaitFor(Function() ui.Form.simulateTotalCounter > stoppedAt + 10))
            fast.PerformClick()
            ' Fast play advances the counter in steps of two, so the distance from the stop point
            ' stays even.
            Assert.Equal(0, (ui.Form.simulateTotalCounter - stoppedAt) Mod 2)
            Assert.Equal(0, panel.fastPlayButtonState)
            ' Without a B mark fast play stops by itself at the last cue's end, though it steps over it.
            Dim last As Integer = ui.Cues(0).EndTime
            ' Starting 11 before the end, steps of two reach last − 1 and then last + 1, stepping
            ' over last itself. That is why the range reaches past it.
            ui.Form.simulateTotalCounter = last - 11
            fast.PerformClick()
            Assert.True(WaitFor(Function() panel.fastPlayButtonState = 0))
            Assert.InRange(ui.Form.simulateTotalCounter, last, last + 3)
            ' A tick queued before that stop finds playback stopped already.
            Invoke(ui.Form, "simulateTick")
            Assert.Equal(0, panel.fastPlayButtonState)

            ui.Handle("simulateResetButton_Click")
            Assert.Equal(Color.Black.ToArgb(), ui.Form.simulateCurrentColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub TheAPointIsTheStartAndWithBAndLoopPlaybackComesBackToA()
        Using ui As New Ui
            ui.DropColour(1)
            Dim panel = ui.Control(Of SimulationControlPanel)("SimulationControlPanel")
            ui.Form.simulate_A_point = 100
            ui.Form.simulate_B_point = 115
            GetMember(panel, "aButton").Checked = True
            Assert.Equal(100, ui.Form.simulateTotalCounter)
            ui.Form.simulateTotalCounter = 0
            ' With the A button checked, going to the start lands on A = 100 instead of 0.
            ui.Handle("SimulationControlPanel_toStartButtonClick")
            Assert.Equal(100, ui.Form.simulateTotalCounter)
            GetMember(panel, "bButton").Checked = True
            GetMember(panel, "LoopCheckBox").Checked = True
            Dim play As Button = GetMember(panel, "playButton")
            play.PerformClick()
            Dim highest = 0, wrapped = False
            ' Keeps the highest counter seen and sets wrapped once the counter drops below it,
            ' which shows a jump back to A. The wait gives up after 6000 ms.
            WaitFor(Function()
                        Dim c = ui.Form.simulateTotalCounter
                        wrapped = wrapped OrElse c < highest
                        highest = Math.Max(highest, c)
                        Return wrapped
                    End Function, 6000)
            play.PerformClick()
            Assert.True(wrapped)
            ' The highest value should be near B = 115, with room for polling gaps.
            Assert.InRange(highest, 110, 116)
        End Using
    End Sub
End Class
