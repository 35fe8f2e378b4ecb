''' <summary>
''' Opens the main form and checks the finished load flag, the title, and the graph panel size
''' scaled by the window magnification. It also checks the palette bitmap's alpha and waits for the
''' status label to show the expected text.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainFormLoadsWithItsControlsAndFindsTheController()
        Using ui As New Ui
            Dim form = ui.Form
            Assert.True(form.loadComp)
            Assert.Equal("ColorControllerLite (無題)", form.Text)
            Dim panel = ui.Control(Of Control)("graphAreaPanel")
            Assert.Equal(New Size(480 * form.windowWidthMag, 480 * form.windowHeightMag), panel.Size)
            Dim palette = ui.Control(Of Bitmap)("palette_bmp")
            ' An opaque centre with a fully transparent corner means the palette image does not
            ' fill its bitmap's corners.
            Assert.Equal(255, palette.GetPixel(palette.Width \ 2, palette.Height \ 2).A)
            Assert.Equal(0, palette.GetPixel(0, 0).A)
            Assert.True(WaitFor(Function() form.statusLabel.Text = "接続"))
        End Using
    End Sub
End Class
