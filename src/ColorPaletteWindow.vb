''' <summary>
''' Lets the user pick a colour three ways, with a round hue palette, a vertical brightness bar
''' beside it and red, green and blue number boxes, and keeps the three in step. A palette point
''' becomes a full-brightness colour, which createRGBtable2 and createRGBtable spread into per-row
''' tables running from black at the bottom of the bar to that colour at the top; subBarPoint picks
''' the row, and that row's colour is written into the boxes. Typing a number goes the other way:
''' the tables are rebuilt, searched for a bar row, and the crosshair is placed from hue and
''' saturation. isMouseCtrl is raised around most code-driven writes to the boxes so their
''' ValueChanged handlers do not feed back, and most changes are passed on to
''' MainForm.sendColorSimurateData. History and user-colour strips each hold up to ten swatches.
''' </summary>
Public Class ColorPaletteWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bit flags for keys currently held, OR-ed into keycodes on KeyDown and flipped off on KeyUp;
    ''' each is a distinct power of two so several can be held at once, e.g. R plus Up gives
    ''' &amp;H82.
    ''' </summary>
    Const K_SHIFT As Integer = &H1
    Const K_UP As Integer = &H2
    Const K_DOWN As Integer = &H4
    Const K_LEFT As Integer = &H8
    Const K_RIGHT As Integer = &H10
    Const K_P_UP As Integer = &H20
    Const K_P_DOWN As Integer = &H40
    Const K_R As Integer = &H80
    Const K_G As Integer = &H100
    Const K_B As Integer = &H200

    ''' <summary>
    ''' Filled once in the constructor from the designer sizes of pallette and subBar; the radius
    ''' used by the cursor and colour maths is PALETTE_HALF_WIDTH.
    ''' </summary>
    Public PALETTE_HALF_WIDTH As Integer
    Public PALETTE_HALF_HEIGHT As Integer
    Public SUBBAR_HEIGHT As Integer
    Public SUBBAR_WIDTH As Integer

    Private main As MainForm

    Public paletteImage As Image
    Public paletteBitmap As Bitmap
    Public statusLabel As ToolStripStatusLabel
    ''' <summary>
    ''' Crosshair position in palette pixels; its angle from the palette centre gives the hue and
    ''' its distance from the centre the whiteness.
    ''' </summary>
    Public cursorPoint As Point
    ''' <summary>
    ''' Pixel row of the bar marker counted from the top of subBar, so 0 means full brightness;
    ''' tables are read at SUBBAR_HEIGHT - 1 - subBarPoint, clamped, and it is a Double because
    ''' subUpDown_ValueChanged can set fractional rows.
    ''' </summary>
    Public subBarPoint As Double
    ''' <summary>
    ''' One drag flag shared by palette and bar: set on MouseDown, cleared on MouseUp, and both
    ''' MouseMove handlers act only while it is set.
    ''' </summary>
    Public fDragging As Boolean
    ''' <summary>
    ''' Set only once the mouse has moved during a drag; updatePalleteCursor pulls a point outside
    ''' the circle onto the rim only when it is set, so a plain click outside leaves the crosshair
    ''' where it was.
    ''' </summary>
    Public fMove As Boolean
    ''' <summary>
    ''' Records that Cursor.Hide was called, so Show is called once on release and the hide and show
    ''' calls stay paired.
    ''' </summary>
    Public fCursorHide As Boolean
    ''' <summary>
    ''' Brightness ramps, one entry per bar row: index 0 holds black and index SUBBAR_HEIGHT - 1 the
    ''' full colour; the arrays get SUBBAR_HEIGHT + 1 slots because a VB bound is the upper index,
    ''' and the last slot is never filled, so it stays 0.
    ''' </summary>
    Public tableRed As Integer()
    Public tableGreen As Integer()
    Public tableBlue As Integer()
    ''' <summary>
    ''' Raised while code writes to the number boxes so the ValueChanged handlers return at once
    ''' instead of rebuilding the tables and moving the cursor a second time.
    ''' </summary>
    Public isMouseCtrl As Boolean
    Public debugLine As Point()

    '前回のnumericに入っていたカラー
    Public beforNumericColor As Color = Nothing

    'ヒストリリスト
    Public history As List(Of Color)
    ''' <summary>
    ''' Swatches saved by clicking colorBox; at most ten, no duplicates, oldest dropped first.
    ''' </summary>
    Public userColorList As New List(Of Color)

    ''' <summary>
    ''' Current set of held K_ flags, shared by the form KeyDown and KeyUp handlers so combinations
    ''' spread over several events still work.
    ''' </summary>
    Private keycodes As Integer

    Public Sub New(ByVal _main As MainForm)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' The sizes can only be read after InitializeComponent has created the controls; the start
        ' state is white at the top of the bar.
        main = _main
        SUBBAR_HEIGHT = subBar.Size.Height
        SUBBAR_WIDTH = subBar.Size.Width
        ' Integer division, so an odd size puts the centre on the lower whole pixel.
        PALETTE_HALF_HEIGHT = pallette.Size.Height \ 2
        PALETTE_HALF_WIDTH = pallette.Size.Width \ 2
        tableRed = New Integer(SUBBAR_HEIGHT) {}
        tableGreen = New Integer(SUBBAR_HEIGHT) {}
        tableBlue = New Integer(SUBBAR_HEIGHT) {}
        debugLine = New Point(6) {}
        history = New List(Of Color)()
        cursorPoint.X = PALETTE_HALF_WIDTH
        cursorPoint.Y = PALETTE_HALF_WIDTH
        ' For White the green branch wins the tie, rate is 100 and every channel comes back as
        ' 255, so the tables become equal 0-to-255 ramps before their top row is read below.
        createRGBtable2(Color.White)
        beforNumericColor = Color.White
        ' isMouseCtrl keeps the three channel handlers from reacting while the boxes receive the
        ' top row, which is white.
        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(SUBBAR_HEIGHT - 1), tableGreen(SUBBAR_HEIGHT - 1), tableBlue(SUBBAR_HEIGHT - 1)))
        isMouseCtrl = False
        updatePalette()
        fDragging = False
        fMove = False
        fCursorHide = False
        subBarPoint = 0
        keycodes = 0

        ' Leave, KeyDown and Enter on all four number boxes share handlers that remember the last
        ' entered text and put it back when a box is left empty.
        AddHandler redUpDown.Leave, AddressOf RGB_Leave
        AddHandler greenUpDown.Leave, AddressOf RGB_Leave
        AddHandler blueUpDown.Leave, AddressOf RGB_Leave
        AddHandler subUpDown.Leave, AddressOf RGB_Leave
        AddHandler redUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler greenUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler blueUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler subUpDown.KeyDown, AddressOf RGB_keyDown
        AddHandler redUpDown.Enter, AddressOf RGB_Enter
        AddHandler greenUpDown.Enter, AddressOf RGB_Enter
        AddHandler blueUpDown.Enter, AddressOf RGB_Enter
        AddHandler subUpDown.Enter, AddressOf RGB_Enter
    End Sub
    Private Sub ColorPaletteWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    Private Sub ColorPaletteWindow_FormClosing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.FormClosing

    End Sub
    ''' <summary>
    ''' Must be called before the palette first paints, since palette_Paint hands paletteImage
    ''' straight to DrawImage.
    ''' </summary>
    Public Sub setImage(ByVal _img As Image)
        paletteImage = _img
    End Sub
    ''' <summary>
    ''' Public way to set the colour from outside: all controls are updated with the channel
    ''' handlers muted, then MainForm is told once.
    ''' </summary>
    Public Sub setColorParam(ByVal col As Color)
        setAllDataFromColor(col)
        main.sendColorSimurateData(col)
    End Sub
    ''' <summary>
    ''' With R, G or B held, Up and Down step that channel by one; PageUp and PageDown move the bar
    ''' marker one row; Shift plus arrows move the crosshair one pixel. The first group in the If
    ''' chain wins, so while a channel key is held the arrows never move the crosshair.
    ''' </summary>
    Private Sub ColorPaletteWindow_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim x As Integer
        Dim y As Integer
        Dim sub_y As Integer
        sub_y = CInt(subBarPoint)

        'パレット状態に変化があったか
        Dim fColorChange As Boolean
        ' Only a real change marks the key handled and notifies MainForm, so arrows with no
        ' modifier are left unhandled.
        fColorChange = False


        'キーが押された時の処理
        If e.Shift Then keycodes = keycodes Or K_SHIFT

        ' KeyCode leaves out the modifier bits, so Shift+R still sets the R flag, and only the
        ' R, G and B keys themselves set a flag that KeyUp clears.
        If e.KeyCode = Keys.R Then
            keycodes = keycodes Or K_R
        ElseIf e.KeyCode = Keys.G Then
            keycodes = keycodes Or K_G
        ElseIf e.KeyCode = Keys.B Then
            keycodes = keycodes Or K_B
        End If

        If e.KeyCode = Keys.PageUp Then
            keycodes = keycodes Or K_P_UP
        ElseIf e.KeyCode = Keys.PageDown Then
            keycodes = keycodes Or K_P_DOWN
        End If

        If e.KeyCode = Keys.Up Then
            keycodes = keycodes Or K_UP
        ElseIf e.KeyCode = Keys.Down Then
            keycodes = keycodes Or K_DOWN
        End If

        If e.KeyCode = Keys.Right Then
            keycodes = keycodes Or K_RIGHT
        ElseIf e.KeyCode = Keys.Left Then
            keycodes = keycodes Or K_LEFT
        End If

        ' And binds tighter than Or, so this is (keycodes And K_R) Or (keycodes And K_G) Or
        ' (keycodes And K_B), a nonzero Integer that VB treats as True.
        If keycodes And K_R Or keycodes And K_G Or keycodes And K_B Then 'RGBのなにか1つ
            ' Each channel is tested separately, so holding R and G together with Up raises both;
            ' the 0 and 255 checks keep the boxes in byte range, and each assignment fires that
            ' box's ValueChanged handler, which rebuilds the tables and reports the colour.
            If keycodes And K_R Then 'RGBのR
                If keycodes And K_UP Then
                    If redUpDown.Value < 255 Then
                        redUpDown.Value += 1
                        fColorChange = True
                    End If
                ElseIf keycodes And K_DOWN Then
                    If redUpDown.Value > 0 Then
                        redUpDown.Value -= 1
                        fColorChange = True
                    End If
                End If
            End If

            If keycodes And K_G Then '緑
                If keycodes And K_UP Then
                    If greenUpDown.Value < 255 Then
                        greenUpDown.Value += 1
                        fColorChange = True
                    End If
                ElseIf keycodes And K_DOWN Then
                    If greenUpDown.Value > 0 Then
                        greenUpDown.Value -= 1
                        fColorChange = True
                    End If
                End If
            End If

            If keycodes And K_B Then '青
                If keycodes And K_UP Then
                    If blueUpDown.Value < 255 Then
                        blueUpDown.Value += 1
                        fColorChange = True
                    End If
                ElseIf keycodes And K_DOWN Then
                    If blueUpDown.Value > 0 Then
                        blueUpDown.Value -= 1
                        fColorChange = True
                    End If
                End If
            End If
        ElseIf keycodes And K_P_UP Or keycodes And K_P_DOWN Then 'サブバー
            ' PageUp lowers the row number, moving the marker up towards full brightness; PageDown
            ' moves it towards black.
            If keycodes And K_P_UP Then
                sub_y -= 1
                fColorChange = True
            ElseIf keycodes And K_P_DOWN Then
                sub_y += 1
                fColorChange = True
            End If

            ' A step past either end of the bar is dropped rather than clamped.
            If sub_y >= 0 And sub_y <= SUBBAR_HEIGHT - 1 Then
                updateSubBarCursor(sub_y)
            End If

        ElseIf keycodes And K_UP Or keycodes And K_DOWN Or keycodes And K_RIGHT Or keycodes And K_LEFT Then 'パレットカーソル
            ' Without Shift the arrows change nothing here; with it they move one pixel per event,
            ' and since screen y grows downward Up subtracts.
            x = cursorPoint.X
            y = cursorPoint.Y
            If keycodes And K_SHIFT Then
                If keycodes And K_RIGHT Then
                    x += 1
                    fColorChange = True
                ElseIf keycodes And K_LEFT Then
                    x -= 1
                    fColorChange = True
                End If
                If keycodes And K_UP Then
                    y -= 1
                    fColorChange = True
                ElseIf keycodes And K_DOWN Then
                    y += 1
                    fColorChange = True
                End If

            End If
            ' updatePalleteCursor recomputes the colour from the new point; a step outside the
            ' circle leaves the crosshair in place because fMove is not set, yet the hue is still
            ' taken from the new point's angle.
            If fColorChange Then
                updatePalleteCursor(x, y)
            End If
        End If


        ' The boxes are read back after the change, so MainForm gets the colour as displayed.
        If fColorChange Then
            e.Handled = True
            main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        End If
    End Sub
    ''' <summary>
    ''' Xor flips the released key's bit, clearing the flag its KeyDown set. For Shift, CInt(Not
    ''' e.Shift) is -1, all bits set, once the event no longer reports Shift and 0 while it does, so
    ''' the And chain is nonzero only when Shift is up and its flag is still set.
    ''' </summary>
    Private Sub ColorPaletteWindow_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        'キーを離した時の処理
        '離したキーコードを消せばいいか

        If CInt(Not e.Shift) And keycodes And K_SHIFT Then keycodes = keycodes Xor K_SHIFT

        If e.KeyCode = Keys.R Then
            keycodes = keycodes Xor K_R
        ElseIf e.KeyCode = Keys.G Then
            keycodes = keycodes Xor K_G
        ElseIf e.KeyCode = Keys.B Then
            keycodes = keycodes Xor K_B
        End If

        If e.KeyCode = Keys.PageUp Then
            keycodes = keycodes Xor K_P_UP
        ElseIf e.KeyCode = Keys.PageDown Then
            keycodes = keycodes Xor K_P_DOWN
        End If

        If e.KeyCode = Keys.Up Then
            keycodes = keycodes Xor K_UP
        ElseIf e.KeyCode = Keys.Down Then
            keycodes = keycodes Xor K_DOWN
        End If

        If e.KeyCode = Keys.Right Then
            keycodes = keycodes Xor K_RIGHT
        ElseIf e.KeyCode = Keys.Left Then
            keycodes = keycodes Xor K_LEFT
        End If
    End Sub

    Private Sub palette_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pallette.MouseDown
        ' The bar goes to the top first, so the boxes take the full-brightness colour it shows.
        subBarPoint = 0
        ' fMove is still False from the last release, so a click outside the circle keeps the old
        ' crosshair and only the click's angle changes the hue.
        updatePalleteCursor(e.X, e.Y)
        ' Syncs the percentage box to the top row just chosen, which gives 100.
        updateSubUpDown()

        'rgbテキストに色をセット
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))

        ' Drag state starts here; fMove stays False until the first MouseMove.
        fDragging = True
        fMove = False

        'このコントロールのマウスポインタの移動範囲を制限する
        'コントロール座標からスクリーン座標への変換と、Rectangle へのキャスト変換が必要
        Dim r As Rectangle = New Rectangle(PointToScreen(pallette.Location), pallette.Size)
        ' The pointer stays confined until MouseUp clears Cursor.Clip; mouse coordinates then stay
        ' inside the palette rectangle, though its corners lie outside the circle.
        Cursor.Clip = r
    End Sub

    Private Sub palette_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pallette.MouseMove

        ' The system cursor is hidden during a drag so only the drawn crosshair shows; fCursorHide
        ' keeps Hide from being called on every move.
        If fDragging = True Then
            If fCursorHide = False Then
                Cursor.Hide()
                fCursorHide = True
            End If
            ' Setting fMove before updatePalleteCursor lets a point in the corners be pulled onto
            ' the rim instead of ignored.
            fMove = True

            updatePalleteCursor(e.X, e.Y)

            'rgbテキストに色をセット
            main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        End If
    End Sub

    Private Sub palette_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pallette.MouseUp
        ' The release point is applied before fMove is cleared, so letting go outside the circle
        ' after a drag still snaps to the rim.
        updatePalleteCursor(e.X, e.Y)
        fDragging = False
        fMove = False
        'マウスポインタの移動範囲を元に戻す
        Cursor.Clip = Nothing

        updatePalette()

        If fCursorHide = True Then
            Cursor.Show()
            fCursorHide = False
        End If

    End Sub

    ''' <summary>
    ''' Same drag protocol as the palette: the clicked row becomes the marker, MainForm gets the
    ''' colour, and the pointer is confined to the bar until MouseUp.
    ''' </summary>
    Private Sub subBar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles subBar.MouseDown
        updateSubBarCursor(e)

        'rgbテキストに色をセット
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        fDragging = True
        fMove = False

        'このコントロールのマウスポインタの移動範囲を制限する
        Dim r As Rectangle = New Rectangle(PointToScreen(subBar.Location), subBar.Size)
        Cursor.Clip = r
    End Sub

    Private Sub subBar_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles subBar.MouseMove
        If fDragging = True Then
            If fCursorHide = False Then
                Cursor.Hide()
                fCursorHide = True
            End If
            fMove = True

            updateSubBarCursor(e)

            'rgbテキストに色をセット
            main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        End If
    End Sub
    Private Sub subBar_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles subBar.MouseUp
        ' The release row is applied and reported again before confinement and cursor visibility
        ' are restored; updateSubBarCursor already repaints, so no extra updatePalette call
        ' follows.
        updateSubBarCursor(e)

        'rgbテキストに色をセット
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        fDragging = False
        fMove = False

        'マウスポインタの移動範囲を元に戻す
        Cursor.Clip = Nothing

        If fCursorHide = True Then
            Cursor.Show()
            fCursorHide = False
        End If

    End Sub
    ''' <summary>
    ''' Turns a palette point into a colour. The crosshair follows the point inside the circle of
    ''' radius PALETTE_HALF_WIDTH; hue comes from the point's angle and whiteness from the
    ''' crosshair's distance to the centre, giving a colour with one channel at 255. That colour
    ''' becomes the top of the bar tables, and the row under the current marker is written to the
    ''' boxes.
    ''' </summary>
    Private Sub updatePalleteCursor(ByVal baseX As Integer, ByVal baseY As Integer)

        Dim center As Point = New Point(PALETTE_HALF_WIDTH, PALETTE_HALF_HEIGHT)
        Dim mouse_position As Point
        Dim r As Integer = PALETTE_HALF_WIDTH
        mouse_position = New Point(baseX, baseY)

        Dim difference_x As Integer = mouse_position.X - center.X
        Dim difference_y As Integer = mouse_position.Y - center.Y

        Dim dispote_x As Integer = center.X - mouse_position.X
        Dim dispote_y As Integer = center.Y - mouse_position.Y

        Dim maxlength As Integer = r
        Dim rate As Double

        ' With y growing downward, Atan2 measures clockwise from the right-hand direction;
        ' straight up is -90 degrees.
        Dim angle As Double = Math.Atan2(difference_y, difference_x)

        ' Squared distances avoid Sqrt; the test is against a circle even when the palette is not
        ' square.
        If dispote_x * dispote_x + dispote_y * dispote_y <= r * r Then
            cursorPoint.X = baseX
            cursorPoint.Y = baseY
        Else
            If fMove Then

                ' Outside the circle during a drag the crosshair goes to the rim along the same
                ' angle, scaled by the half width and half height.
                cursorPoint.X = CInt(PALETTE_HALF_WIDTH + Math.Cos(angle) * PALETTE_HALF_WIDTH)
                cursorPoint.Y = CInt(PALETTE_HALF_HEIGHT + Math.Sin(angle) * PALETTE_HALF_HEIGHT)
            End If
        End If

        Dim c As Color = Nothing
        Dim autoOkR As Integer = 0
        Dim autoOkG As Integer = 0
        Dim autoOkB As Integer = 0
        ' kakudo is the angle in degrees within (0, 360]: negative angles and 0 get 360 added, so
        ' top is 270, right 360, bottom 90 and left 180.
        Dim kakudo As Double = (angle / Math.PI) * 180 + (If(angle > 0, 0, 360))
        Dim paramA As Double = 0
        Dim paramB As Double = 0
        Dim distance As Double = 0
        ' Three 120-degree sectors each pin one channel at 255: red centred on the top (270),
        ' green on 30 and blue on 150, so clockwise from the top the rim runs red, yellow (330),
        ' green (30), cyan (90), blue (150), magenta (210). The factor 4.25 is 255 / 60, a full
        ' channel swing per 60 degrees.
        If kakudo > 210 And kakudo <= 330 Then

            autoOkR = 255
            'redグラデ
            paramA = 255 - 4.25 * (330 - kakudo) 'Bをいじる(具体的には40段階)
            ' The clamp keeps green at zero on the magenta half of the red sector; the ramp
            ' reaches 255 at 330, where the sector meets yellow.
            If paramA < 0 Then paramA = 0

            ' The distance is measured from cursorPoint, not from the raw mouse point, and is
            ' recomputed before each channel.
            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            ' Distances above 80.5 are treated as exactly the radius, so the rim value paramA is
            ' used unchanged.
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            ' Linear blend from the rim value at distance = radius up to 255 at the centre. For
            ' radius 80 at kakudo 300 on the rim: paramA = 255 - 4.25 * 30 = 127.5, distance 80
            ' leaves green at CInt(127.5) = 128 and blue at 0, so the colour is (255, 128, 0); at
            ' the centre both reach 255, white.
            autoOkG = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            ' A distance between the radius and 80.5 pushes the blend below the rim value; the
            ' clamp stops it going negative.
            If autoOkG < 0 Then autoOkG = 0 'Gをいじる

            ' Blue falls from 255 at 210 to 0 at 270, so only the magenta side of red carries
            ' blue.
            paramA = 4.25 * (270 - kakudo)
            If paramA < 0 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkB = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkB < 0 Then autoOkB = 0

        ElseIf kakudo > 330 Or kakudo <= 90 Then
            autoOkG = 255

            'redグラデ
            paramA = 4.25 * (30 - kakudo)
            ' The green sector wraps through 0: up to 30 degrees red falls from 127.5 at the
            ' right-hand direction to 0, and above 330 it is 127.5 plus the remaining degrees
            ' times 4.25, reaching 255 at 330 (yellow). At 360 and just above 0 both give 127.5,
            ' so the rim is continuous across the right-hand direction.
            If paramA < 0 Then
                If kakudo > 330 Then
                    paramA = 127.5 + 4.25 * (360 - kakudo)
                Else
                    paramA = 0
                End If
            End If
            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkR = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkR < 0 Then autoOkR = 0

            ' Blue rises to 255 at 90 (cyan). Above 330 the formula gives far more than 360, which
            ' the next line turns into 0, so the yellow side carries no blue.
            paramA = 255 - 4.25 * (90 - kakudo)
            If paramA < 0 Or paramA > 360 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkB = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkB < 0 Then autoOkB = 0
        ElseIf kakudo > 90 And kakudo <= 210 Then
            ' Blue sector: red rises from 0 at 150 to 255 at 210 (magenta), and green falls from
            ' 255 at 90 (cyan) to 0 at 150.
            autoOkB = 255

            'redグラデ
            paramA = 255 - 4.25 * (210 - kakudo)
            If paramA < 0 Or paramA > 360 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkR = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkR < 0 Then autoOkR = 0

            paramA = 4.25 * (150 - kakudo)
            If paramA < 0 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkG = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkG < 0 Then autoOkG = 0
        End If
        ' No channel can pass 255 and one is exactly 255, so createRGBtable2 keeps this colour and
        ' builds ramps that end in it.
        c = Color.FromArgb(255, autoOkR, autoOkG, autoOkB)
        createRGBtable2(c)

        'パレットの色を裏面にセット
        Dim y As Integer
        ' The marker row picks how far down the ramp to read; palette_MouseDown has just set it to
        ' 0, so a click gives the full colour, while Shift-arrow moves keep the current
        ' brightness.
        y = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If y < 0 Then
            y = 0
        ElseIf y > SUBBAR_HEIGHT - 1 Then
            y = SUBBAR_HEIGHT - 1
        End If


        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(y), tableGreen(y), tableBlue(y)))
        isMouseCtrl = False

        updatePalette()


    End Sub

    ''' <summary>
    ''' Same computation as the coordinate overload, with the point taken from the mouse event.
    ''' </summary>
    Private Sub updatePalleteCursor(ByVal e As MouseEventArgs)

        Dim center As Point = New Point(PALETTE_HALF_WIDTH, PALETTE_HALF_HEIGHT)
        Dim mouse_position As Point
        Dim r As Integer = PALETTE_HALF_WIDTH
        mouse_position = New Point(e.X, e.Y)

        Dim difference_x As Integer = mouse_position.X - center.X
        Dim difference_y As Integer = mouse_position.Y - center.Y

        Dim dispote_x As Integer = center.X - mouse_position.X
        Dim dispote_y As Integer = center.Y - mouse_position.Y

        Dim maxlength As Integer = r
        Dim rate As Double

        Dim angle As Double = Math.Atan2(difference_y, difference_x)

        If dispote_x * dispote_x + dispote_y * dispote_y <= r * r Then
            cursorPoint.X = e.X
            cursorPoint.Y = e.Y
        Else
            If fMove Then

                cursorPoint.X = CInt(PALETTE_HALF_WIDTH + Math.Cos(angle) * PALETTE_HALF_WIDTH)
                cursorPoint.Y = CInt(PALETTE_HALF_HEIGHT + Math.Sin(angle) * PALETTE_HALF_HEIGHT)
            End If
        End If

        Dim c As Color = Nothing
        Dim autoOkR As Integer = 0
        Dim autoOkG As Integer = 0
        Dim autoOkB As Integer = 0
        Dim kakudo As Double = (angle / Math.PI) * 180 + (If(angle > 0, 0, 360))
        Dim paramA As Double = 0
        Dim paramB As Double = 0
        Dim distance As Double = 0
        If kakudo > 210 And kakudo <= 330 Then

            autoOkR = 255
            'redグラデ
            paramA = 255 - 4.25 * (330 - kakudo) 'Bをいじる(具体的には40段階)
            If paramA < 0 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkG = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkG < 0 Then autoOkG = 0 'Gをいじる

            paramA = 4.25 * (270 - kakudo)
            If paramA < 0 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkB = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkB < 0 Then autoOkB = 0

        ElseIf kakudo > 330 Or kakudo <= 90 Then
            autoOkG = 255

            'redグラデ
            paramA = 4.25 * (30 - kakudo)
            If paramA < 0 Then
                If kakudo > 330 Then
                    paramA = 127.5 + 4.25 * (360 - kakudo)
                Else
                    paramA = 0
                End If
            End If
            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkR = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkR < 0 Then autoOkR = 0

            paramA = 255 - 4.25 * (90 - kakudo)
            If paramA < 0 Or paramA > 360 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkB = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkB < 0 Then autoOkB = 0
        ElseIf kakudo > 90 And kakudo <= 210 Then
            autoOkB = 255

            'redグラデ
            paramA = 255 - 4.25 * (210 - kakudo)
            If paramA < 0 Or paramA > 360 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkR = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkR < 0 Then autoOkR = 0

            paramA = 4.25 * (150 - kakudo)
            If paramA < 0 Then paramA = 0

            distance = Math.Sqrt((PALETTE_HALF_WIDTH - cursorPoint.X) * (PALETTE_HALF_WIDTH - cursorPoint.X) + (PALETTE_HALF_HEIGHT - cursorPoint.Y) * (PALETTE_HALF_HEIGHT - cursorPoint.Y))
            If distance > 80.5 Then distance = PALETTE_HALF_WIDTH
            rate = (255 - paramA) / PALETTE_HALF_WIDTH
            autoOkG = CInt(paramA + rate * (PALETTE_HALF_WIDTH - distance))
            If autoOkG < 0 Then autoOkG = 0
        End If
        c = Color.FromArgb(255, autoOkR, autoOkG, autoOkB)
        createRGBtable2(c)

        'パレットの色を裏面にセット
        Dim y As Integer
        y = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If y < 0 Then
            y = 0
        ElseIf y > SUBBAR_HEIGHT - 1 Then
            y = SUBBAR_HEIGHT - 1
        End If


        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(y), tableGreen(y), tableBlue(y)))
        isMouseCtrl = False

        updatePalette()


    End Sub
    ''' <summary>
    ''' Moves the bar marker to row y, 0 being the top, writes that row's colour to the boxes with
    ''' their handlers muted, then syncs the percentage box and repaints. y is stored as given and
    ''' only the table index is clamped, so a row outside the bar reads the nearest end.
    ''' </summary>
    Private Sub updateSubBarCursor(ByVal y As Integer)
        subBarPoint = y

        Dim bufY As Integer
        bufY = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If bufY < 0 Then
            bufY = 0
        ElseIf bufY > SUBBAR_HEIGHT - 1 Then
            bufY = SUBBAR_HEIGHT - 1
        End If

        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(bufY), tableGreen(bufY), tableBlue(bufY)))
        isMouseCtrl = False
        'updateRGBtextで既定値を目盛の値にする
        updateSubUpDown()
        updatePalette()
    End Sub

    ''' <summary>
    ''' Mouse version: the row is the event's Y, which Cursor.Clip keeps on the bar during a drag;
    ''' with SUBBAR_HEIGHT 101, Y = 25 reads table index 75.
    ''' </summary>
    Private Sub updateSubBarCursor(ByVal e As MouseEventArgs)
        subBarPoint = e.Y

        Dim bufY As Integer
        bufY = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If bufY < 0 Then
            bufY = 0
        ElseIf bufY > SUBBAR_HEIGHT - 1 Then
            bufY = SUBBAR_HEIGHT - 1
        End If

        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(bufY), tableGreen(bufY), tableBlue(bufY)))
        isMouseCtrl = False
        'updateRGBtextで既定値を目盛の値にする
        updateSubUpDown()
        updatePalette()
    End Sub
    ''' <summary>
    ''' Callers raise isMouseCtrl first so the channel handlers return; colorBox paints from the
    ''' tables at the marker row, not from these boxes.
    ''' </summary>
    Private Sub updateRGBtext(ByVal color As Color)
        redUpDown.Value = color.R
        greenUpDown.Value = color.G
        blueUpDown.Value = color.B

        'カラーボックスの再描画
        colorBox.Refresh()
    End Sub
    ''' <summary>
    ''' Fills each table with a straight ramp from 0 at index 0 to the channel value at index
    ''' SUBBAR_HEIGHT - 1 by adding a fixed step. For SUBBAR_HEIGHT 101 and a channel of 255 the
    ''' step is 2.55, so index 40 holds 102 and the top holds 255; CInt rounds each accumulated
    ''' value.
    ''' </summary>
    Private Sub createRGBtable(ByVal color As Color)
        Dim value As Double = 0
        Dim add As Double
        Dim i As Integer

        add = color.R / (SUBBAR_HEIGHT - 1)
        For i = 0 To SUBBAR_HEIGHT - 1
            tableRed(i) = CInt(value)
            value += add
        Next

        value = 0
        add = color.G / (SUBBAR_HEIGHT - 1)
        For i = 0 To SUBBAR_HEIGHT - 1
            tableGreen(i) = CInt(value)
            value += add
        Next

        value = 0
        add = color.B / (SUBBAR_HEIGHT - 1)
        For i = 0 To SUBBAR_HEIGHT - 1
            tableBlue(i) = CInt(value)
            value += add
        Next

    End Sub
    ''' <summary>
    ''' Scales the colour so its largest channel becomes 255 and the others keep their ratio to it,
    ''' then builds the ramps from that full-brightness colour, so the given colour sits somewhere
    ''' down the ramp. rate is the maximum divided by 2.55, so each other channel becomes c / rate *
    ''' 100 = c * 255 / max; (100, 50, 0) gives green 127.5, rounded to 128, and ramps ending in
    ''' (255, 128, 0).
    ''' </summary>
    Private Sub createRGBtable2(ByVal color As Color)
        '決まってる値を設定
        Dim newR As Double = color.R
        Dim newB As Double = color.B
        Dim newG As Double = color.G

        Dim maxValue As Integer = 0

        Dim maxChannel As Integer = -1
        Dim coefficient As Double = 2.55

        Dim rate As Double = 0
        Dim add As Double = 0

        ' Black has no maximum to scale by, so it gets all-zero tables.
        If color.R = 0 And color.G = 0 And color.B = 0 Then
            createRGBtable(Color.Black)

        Else
            '最大値を求める
            If color.R > color.G Then
                ' On a tie between red and green the strict test picks green; blue replaces the
                ' winner only when strictly larger.
                maxValue = color.R
                maxChannel = 0
            Else
                maxValue = color.G
                maxChannel = 1
            End If

            If color.B > maxValue Then
                maxValue = color.B
                maxChannel = 2
            End If

            'レート求める
            rate = maxValue / coefficient

            '最大値でない場合コレ\レートをして100を掛ける
            If maxChannel = 0 Then 'R
                newR = 255
                If rate = 0 Then
                    newG = 0
                    newB = 0
                Else
                    add = color.G / rate
                    newG = add * 100
                    If newG < 0 Then
                        newG = 0
                    End If


                    add = color.B / rate
                    newB = add * 100
                    If newB < 0 Then
                        newB = 0
                    End If
                End If
            ElseIf maxChannel = 1 Then 'G
                newG = 255
                If rate = 0 Then
                    newR = 0
                    newB = 0
                Else
                    add = color.R / rate
                    newR = add * 100
                    If newR < 0 Then
                        newR = 0
                    End If

                    add = color.B / rate
                    newB = add * 100

                    If newB < 0 Then
                        newB = 0
                    End If
                End If
            ElseIf maxChannel = 2 Then 'B
                newB = 255
                If rate = 0 Then
                    newR = 0
                    newG = 0
                Else
                    add = color.R / rate
                    newR = add * 100
                    If newR < 0 Then
                        newR = 0
                    End If

                    add = color.G / rate
                    newG = add * 100

                    If newG < 0 Then
                        newG = 0
                    End If
                End If
            End If
            ' No scaled channel exceeds 255 because none is above the maximum it is divided by.
            createRGBtable(Color.FromArgb(CInt(newR), CInt(newG), CInt(newB)))
        End If
    End Sub
    ''' <summary>
    ''' The palette image is stretched to the control's size, and an 11-pixel black cross marks
    ''' cursorPoint over it.
    ''' </summary>
    Private Sub palette_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pallette.Paint
        Dim g As Graphics = e.Graphics

        g.DrawImage(paletteImage, 0, 0, pallette.Width, pallette.Height)


        '十字を描画する
        g.DrawLine(Pens.Black, cursorPoint.X, cursorPoint.Y - 5, cursorPoint.X, cursorPoint.Y + 5)
        g.DrawLine(Pens.Black, cursorPoint.X - 5, cursorPoint.Y, cursorPoint.X + 5, cursorPoint.Y)

    End Sub

    ''' <summary>
    ''' A click on the preview box stores the colour currently in the boxes as a user colour.
    ''' </summary>
    Private Sub colorBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles colorBox.MouseDown
        addUserColor(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
    End Sub
    ''' <summary>
    ''' The preview shows the table colour at the marker row; after palette or bar input this
    ''' matches the boxes, while after typed numbers it can differ from the exact typed values.
    ''' </summary>
    Private Sub colorBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles colorBox.Paint
        'サブバーに描画する
        Dim g As Graphics = e.Graphics
        Dim sb As SolidBrush
        Dim y As Integer

        y = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)

        If y < 0 Then
            y = 0
        ElseIf y > SUBBAR_HEIGHT - 1 Then
            y = SUBBAR_HEIGHT - 1
        End If

        sb = New SolidBrush(Color.FromArgb(255, tableRed(y), tableGreen(y), tableBlue(y)))

        g.FillRectangle(sb, 0, 0, colorBox.Width, colorBox.Height)

        '枠の描画(黒)
        g.DrawRectangle(Pens.Black, 0, 0, colorBox.Width - 1, colorBox.Height - 1)

        sb.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one 1-pixel row per table entry in reverse, so screen row i shows index SUBBAR_HEIGHT
    ''' - 1 - i: full colour at the top, black at the bottom. Two 6-pixel triangles point inward at
    ''' subBarPoint, black from the left edge and white from the right.
    ''' </summary>
    Private Sub subBar_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles subBar.Paint
        'サブバーに描画する
        Dim g As Graphics = e.Graphics
        Dim sb As SolidBrush
        Dim i As Integer
        Dim reverseIndex As Integer


        sb = New SolidBrush(Color.Black)
        For i = 0 To SUBBAR_HEIGHT - 1
            reverseIndex = SUBBAR_HEIGHT - 1 - i
            sb.Color = Color.FromArgb(255, tableRed(reverseIndex), tableGreen(reverseIndex), tableBlue(reverseIndex))

            g.FillRectangle(sb, 0, i, SUBBAR_WIDTH, 1)
        Next

        '黒三角形を描画
        Dim p(2) As Point
        p(0) = New Point(6, CInt(subBarPoint))
        p(1) = New Point(0, CInt(subBarPoint - 6))
        p(2) = New Point(0, CInt(subBarPoint + 6))

        sb.Color = Color.Black
        g.FillPolygon(sb, p)

        '白三角形を描画
        p(0) = New Point(SUBBAR_WIDTH - 6, CInt(subBarPoint))
        p(1) = New Point(SUBBAR_WIDTH, CInt(subBarPoint - 6))
        p(2) = New Point(SUBBAR_WIDTH, CInt(subBarPoint + 6))

        sb.Color = Color.White
        g.FillPolygon(sb, p)

        sb.Dispose()

    End Sub

    ''' <summary>
    ''' Typed percentage to bar row: row = (SUBBAR_HEIGHT - 1) - value * (SUBBAR_HEIGHT - 1) / 100,
    ''' the inverse of updateSubUpDown. With SUBBAR_HEIGHT 101, 75 gives row 25 and index 75; a
    ''' fractional row is rounded by CInt only for the index.
    ''' </summary>
    Private Sub subUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles subUpDown.ValueChanged
        Dim reverseIndex As Integer
        If isMouseCtrl Then
            Return
        End If

        subBarPoint = SUBBAR_HEIGHT - 1 - CDbl(subUpDown.Value) * ((SUBBAR_HEIGHT - 1) / 100)
        reverseIndex = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If reverseIndex < 0 Then
            reverseIndex = 0
        ElseIf reverseIndex > SUBBAR_HEIGHT - 1 Then
            reverseIndex = SUBBAR_HEIGHT - 1
        End If
        ' The flag is raised before updateRGBtext so the channel handlers do not treat these
        ' writes as typed input and move the marker again.
        isMouseCtrl = True
        updateRGBtext(Color.FromArgb(tableRed(reverseIndex), tableGreen(reverseIndex), tableBlue(reverseIndex)))
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
        isMouseCtrl = False
        updatePalette()
    End Sub

    ''' <summary>
    ''' Typed red value: the tables are rebuilt from all three boxes, the marker is placed, and the
    ''' crosshair goes to the hue and saturation of the rebuilt top colour. The boxes are not
    ''' rewritten, so they keep exactly what was typed.
    ''' </summary>
    Private Sub redUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redUpDown.ValueChanged
        If isMouseCtrl = True Then Return

        Dim r As Integer
        Dim g As Integer
        Dim b As Integer

        r = CInt(redUpDown.Value)
        g = CInt(greenUpDown.Value)
        b = CInt(blueUpDown.Value)


        numericTextBoxBuffer = redUpDown.Value.ToString

        ' The tables are rebuilt from the entered color first, because setSubBarPoint searches them.
        createRGBtable2(Color.FromArgb(r, g, b))
        If r = 0 And g = 0 And b = 0 Then
            subBarPoint = SUBBAR_HEIGHT - 1
        ElseIf r = 255 And g = 255 And b = 255 Then
            subBarPoint = 0
        Else
            ' The search runs only when the edited channel is strictly the largest; a tie or
            ' another dominant channel leaves the marker where it was.
            If r > g And r > b Then
                setSubBarPoint(Color.FromArgb(r, g, b))
            End If
        End If


        updateSubUpDown()
        ' The crosshair is placed from the top of the rebuilt tables, the full-brightness form of
        ' the typed colour, because every palette point maps to a colour with a channel at 255.
        updatePaletteCursorFromColor(Color.FromArgb(tableRed(SUBBAR_HEIGHT - 1), tableGreen(SUBBAR_HEIGHT - 1), tableBlue(SUBBAR_HEIGHT - 1)))
        beforNumericColor = Color.FromArgb(r, g, b)
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))

    End Sub
    ''' <summary>
    ''' Same as the red handler, with green as the channel that triggers the bar search.
    ''' </summary>
    Private Sub greenUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles greenUpDown.ValueChanged
        If isMouseCtrl = True Then Return

        Dim r As Integer
        Dim g As Integer
        Dim b As Integer

        r = CInt(redUpDown.Value)
        g = CInt(greenUpDown.Value)
        b = CInt(blueUpDown.Value)



        numericTextBoxBuffer = greenUpDown.Value.ToString

        createRGBtable2(Color.FromArgb(r, g, b))
        If r = 0 And g = 0 And b = 0 Then
            subBarPoint = SUBBAR_HEIGHT - 1
        ElseIf r = 255 And g = 255 And b = 255 Then
            subBarPoint = 0
        Else
            If g > r And g > b Then
                setSubBarPoint(Color.FromArgb(r, g, b))
            End If
        End If

        updateSubUpDown()
        updatePaletteCursorFromColor(Color.FromArgb(tableRed(SUBBAR_HEIGHT - 1), tableGreen(SUBBAR_HEIGHT - 1), tableBlue(SUBBAR_HEIGHT - 1)))
        beforNumericColor = Color.FromArgb(r, g, b)
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
    End Sub
    ''' <summary>
    ''' Same as the red handler, with blue as the channel that triggers the bar search.
    ''' </summary>
    Private Sub blueUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles blueUpDown.ValueChanged
        'updateRGBtextでupdate中の場合はスルー
        If isMouseCtrl = True Then Return

        Dim r As Integer
        Dim g As Integer
        Dim b As Integer

        r = CInt(redUpDown.Value)
        g = CInt(greenUpDown.Value)
        b = CInt(blueUpDown.Value)

        numericTextBoxBuffer = blueUpDown.Value.ToString

        createRGBtable2(Color.FromArgb(r, g, b))
        If r = 0 And g = 0 And b = 0 Then
            subBarPoint = SUBBAR_HEIGHT - 1
        ElseIf r = 255 And g = 255 And b = 255 Then
            subBarPoint = 0
        Else
            If b > r And b > g Then
                setSubBarPoint(Color.FromArgb(r, g, b))
            End If
        End If

        updateSubUpDown()
        updatePaletteCursorFromColor(Color.FromArgb(tableRed(SUBBAR_HEIGHT - 1), tableGreen(SUBBAR_HEIGHT - 1), tableBlue(SUBBAR_HEIGHT - 1)))
        beforNumericColor = Color.FromArgb(r, g, b)
        main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
    End Sub
    ''' <summary>
    ''' Refresh paints at once, so palette, bar and history show the new state before the caller
    ''' continues; colorBox and the user panel are refreshed elsewhere.
    ''' </summary>
    Private Sub updatePalette()

        pallette.Refresh()
        subBar.Refresh()
        historyPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Crossing point of the infinite lines through the two point pairs, found by solving p1 + t *
    ''' d1 = q1 + u * d2 with cross products; t is not limited to 0..1, so the point can lie beyond
    ''' either segment. Example: (0,0)-(10,10) and (0,10)-(10,0) give a = 200, t = 0.5 and (5, 5).
    ''' </summary>
    Private Function crossPoint(ByVal oneX1 As Integer, ByVal oneY1 As Integer, ByVal oneX2 As Integer, ByVal oneY2 As Integer,
                                ByVal twoX1 As Integer, ByVal twoY1 As Integer, ByVal twoX2 As Integer, ByVal twoY2 As Integer) As Point


        Dim a As Double 'y軸の傾き
        Dim x2_x1 As Double
        Dim y2_y1 As Double

        Dim cX As Integer = oneX1 'cvpX++座標
        Dim cY As Integer = oneY1 'cvpX++座標
        x2_x1 = oneX2 - oneX1
        y2_y1 = oneY2 - oneY1

        Dim cX2 As Integer = twoX1 'cvpX++座標
        Dim cY2 As Integer = twoY1 'cvpX++座標
        Dim x2_x1_2 As Double = twoX2 - twoX1
        Dim y2_y1_2 As Double = twoY2 - twoY1

        Dim t As Double = 0
        Dim u As Double = 0
        Dim ret As Point = New Point()
        ' a is the cross product of the two direction vectors; zero means the lines are parallel
        ' or the same line.
        a = x2_x1_2 * y2_y1 - x2_x1 * y2_y1_2 'a=0なら平行.
        If a = 0 Then
            ' Nothing for a Point structure is its default, (0, 0), so a parallel result looks
            ' like a crossing at the origin.
            Return Nothing
            '交差している場合
        Else
            Dim dx As Double = cX2 - cX
            Dim dy As Double = cY2 - cY
            t = (x2_x1_2 * dy - y2_y1_2 * dx) / a
            u = (x2_x1 * dy - y2_y1 * dx) / a
            ' Only t is needed to place the point on the first line; each coordinate is rounded by
            ' CInt.
            ret.X = CInt(cX + x2_x1 * t)
            ret.Y = CInt(cY + y2_y1 * t)
            Return ret

        End If
    End Function


    '履歴からカラーをとる
    Private Sub historyPanel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles historyPanel.MouseDown
        ' Swatch i is the 10 x 10 square at x = 2 + 15 * i, y = 2, the layout historyPanel_Paint
        ' draws, so a click at (20, 5) hits swatch 1 and clicks in the 5-pixel gaps hit nothing.
        ' Left click applies the colour, right click deletes it; the loop exits after the first
        ' hit, so RemoveAt inside it cannot upset the index.
        Dim i As Integer
        Dim r As Rectangle = New Rectangle()

        For i = 0 To history.Count - 1
            r = New Rectangle(2 + i * 15, 2, 10, 10)
            If r.Contains(e.Location) Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    setAllDataFromColor(history(i))
                    main.sendColorSimurateData(Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value)))
                Else
                    If e.Button = Windows.Forms.MouseButtons.Right Then
                        history.RemoveAt(i)
                        historyPanel.Refresh()
                    End If
                End If
                Exit For
            End If
        Next
    End Sub


    '履歴の描画
    Private Sub historyPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles historyPanel.Paint
        ' Swatches are filled with their colour and outlined in black, left to right without
        ' wrapping.
        Dim g As Graphics = e.Graphics
        Dim i As Integer

        If history.Count > 0 Then
            For i = 0 To history.Count - 1
                Using sb As New SolidBrush(history(i))
                    g.FillRectangle(sb, 2 + i * 15, 2, 10, 10)
                End Using
                g.DrawRectangle(Pens.Black, 2 + i * 15, 2, 10, 10)
            Next
        End If
    End Sub
    '履歴に追加(重複チェック有り)
    Public Sub addHistory(ByVal col As Color)
        ' Color equality compares the ARGB value and also whether the colour is a named one, so
        ' Color.White and FromArgb(255, 255, 255) count as different entries. At ten entries the
        ' oldest, index 0, is dropped before adding, and the whole form repaints.
        Dim i As Integer
        For i = 0 To history.Count - 1
            'historyに重複があればリターン
            If col = history(i) Then
                Return
            End If
        Next
        '履歴数が10未満ならそのままAdd。そうでないなら最古のカラーをRemoveしてAdd
        If (history.Count < 10) Then
            history.Add(col)
        Else
            history.RemoveAt(0)
            history.Add(col)
        End If
        '再描画する
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Same hit test as the history strip; left click loads the colour into all controls without
    ''' notifying MainForm, right click deletes it.
    ''' </summary>
    Private Sub userColorPanel_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserColorPanel.MouseDown
        Dim i As Integer
        Dim r As Rectangle = New Rectangle()

        For i = 0 To userColorList.Count - 1
            r = New Rectangle(2 + i * 15, 2, 10, 10)
            If r.Contains(e.Location) Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    setAllDataFromColor(userColorList(i))
                Else
                    If e.Button = Windows.Forms.MouseButtons.Right Then
                        userColorList.RemoveAt(i)
                        UserColorPanel.Refresh()
                    End If
                End If
                Exit For
            End If
        Next
    End Sub


    'ユーザーカラーの描画
    Private Sub userColorPanel_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles UserColorPanel.Paint
        ' Drawn on the same 15-pixel pitch the mouse handler tests against.
        Dim g As Graphics = e.Graphics
        Dim i As Integer

        If userColorList.Count > 0 Then
            For i = 0 To userColorList.Count - 1
                Using sb As New SolidBrush(userColorList(i))
                    g.FillRectangle(sb, 2 + i * 15, 2, 10, 10)
                End Using
                g.DrawRectangle(Pens.Black, 2 + i * 15, 2, 10, 10)
            Next
        End If
    End Sub
    'ユーザーカラーに追加(重複チェック有り)
    Public Sub addUserColor(ByVal col As Color)

        ' Same duplicate and ten-entry rules as addHistory, applied to the user list.
        Dim i As Integer
        For i = 0 To userColorList.Count - 1
            '重複があればリターン
            If col = userColorList(i) Then Return
        Next

        '登録数が10未満ならそのままAdd。そうでないなら最古のカラーをRemoveしてAdd
        If (userColorList.Count < 10) Then
            userColorList.Add(col)
        Else
            userColorList.RemoveAt(0)
            userColorList.Add(col)
        End If
        '再描画する
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Finds the bar row whose table entry matches the colour's largest channel, so the tables must
    ''' already be built from this colour by createRGBtable2. Any channel at 255 means the top row
    ''' and black the bottom row; otherwise the dominant channel's table is scanned from black
    ''' upward for the first entry equal to or above the maximum.
    ''' </summary>
    Private Sub setSubBarPoint(ByVal color As Color)
        Dim sa As Integer
        Dim minsa As Integer
        Dim loop1 As Integer
        Dim newR As Double = color.R
        Dim newB As Double = color.B
        Dim newG As Double = color.G

        Dim maxValue As Integer = 0

        minsa = 999

        ' A channel at 255 already equals the top of its scaled ramp, so no search is needed.
        If color.R = 255 Or color.G = 255 Or color.B = 255 Then
            subBarPoint = 0
            updateSubUpDown()
            Return
        ElseIf color.R = 0 And color.G = 0 And color.B = 0 Then
            subBarPoint = SUBBAR_HEIGHT - 1
            updateSubUpDown()
            Return
        Else
            '最大値を求める
            Dim maxTable As Integer()
            ' Ties pick green over red, and blue only when strictly larger, the same rule as
            ' createRGBtable2, so the chosen table is the one ending at 255.
            If color.R > color.G Then
                maxValue = color.R
                maxTable = tableRed
            Else
                maxValue = color.G
                maxTable = tableGreen
            End If

            If color.B > maxValue Then
                maxValue = color.B
                maxTable = tableBlue
            End If

            ' Example with SUBBAR_HEIGHT 101 and (100, 50, 0): the red table steps by 2.55, index
            ' 39 holds 99 and index 40 holds 102, so index 40 is the first above 100 and the row
            ' for index 39 is used, giving subBarPoint 61 and a percentage of 39.
            For loop1 = 0 To maxTable.Length - 1
                If maxTable(loop1) = maxValue Then
                    subBarPoint = SUBBAR_HEIGHT - 1 - loop1
                    updateSubUpDown()
                    Return
                End If

                ' Stepping back one index keeps the bar row's value in that channel at or below
                ' the typed one.
                If maxTable(loop1) > maxValue Then
                    subBarPoint = SUBBAR_HEIGHT - 1 - (loop1 - 1)
                    If subBarPoint < 0 Then
                        subBarPoint = 0
                    End If
                    updateSubUpDown()
                    Return
                End If
                sa = Math.Max(maxTable(loop1), maxValue) - Math.Min(maxTable(loop1), maxValue)
                If sa < minsa Then minsa = sa
            Next

            ' Reached only when no entry reaches the maximum; for callers here that build the
            ' tables from this same colour first, the top entry is 255 and the first scan returns
            ' before this point.
            For loop1 = 0 To maxTable.Length - 1
                If maxTable(loop1) = minsa Then
                    subBarPoint = SUBBAR_HEIGHT - 1 - loop1
                    updateSubUpDown()
                    Return
                End If
            Next
        End If
        updateSubUpDown()
    End Sub

    ''' <summary>
    ''' Inverse of updatePalleteCursor for a full-brightness colour: red at the top, hues clockwise,
    ''' white at the centre, and the distance from the centre is saturation x radius.
    ''' </summary>
    Private Sub updatePaletteCursorFromColor(ByVal col As Color)
        ' Example for an 80 x 80 half size: (255, 128, 0) has saturation 1 and hue about 30.1
        ' degrees, so the crosshair lands near (120, 11); updatePalleteCursor reads that point at
        ' kakudo about 300 and gives back close to (255, 128, 0). Greys have saturation 0 and land
        ' on the centre.
        Dim maxC As Integer = Math.Max(col.R, Math.Max(col.G, col.B))
        Dim minC As Integer = Math.Min(col.R, Math.Min(col.G, col.B))
        Dim saturation As Double = If(maxC = 0, 0, (maxC - minC) / maxC)
        Dim hue As Double = col.GetHue() * Math.PI / 180
        cursorPoint.X = CInt(PALETTE_HALF_WIDTH + Math.Sin(hue) * saturation * PALETTE_HALF_WIDTH)
        cursorPoint.Y = CInt(PALETTE_HALF_HEIGHT - Math.Cos(hue) * saturation * PALETTE_HALF_HEIGHT)
        updatePalette()
        colorBox.Refresh()
    End Sub

    '全てのuiを色から更新する
    Private Sub setAllDataFromColor(ByVal col As Color)
        ' The tables are built first because the crosshair placement and setSubBarPoint both read
        ' them; the boxes are written last with the handlers muted, so they show the exact colour
        ' while the marker shows the nearest bar row. MainForm is not told here; setColorParam and
        ' the history click do that.
        createRGBtable2(col)
        updatePaletteCursorFromColor(Color.FromArgb(tableRed(SUBBAR_HEIGHT - 1), tableGreen(SUBBAR_HEIGHT - 1), tableBlue(SUBBAR_HEIGHT - 1)))
        setSubBarPoint(col)
        isMouseCtrl = True
        redUpDown.Value = col.R
        greenUpDown.Value = col.G
        blueUpDown.Value = col.B
        isMouseCtrl = False
        updatePalette()
        colorBox.Refresh()
    End Sub

    'RGBテキストにエンドキーを押したときに直前の数値に戻す
    Dim numericTextBoxBuffer As String
    ''' <summary>
    ''' Entering any of the four boxes remembers its text for restoring if the box is later emptied;
    ''' the channel handlers also refresh this buffer whenever a channel changes.
    ''' </summary>
    Private Sub RGB_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rgbtxtTmp As NumericUpDown = CType(sender, NumericUpDown)
        numericTextBoxBuffer = rgbtxtTmp.Text
    End Sub

    ''' <summary>
    ''' Enter with text makes it the new restore value; Enter on an empty box puts the remembered
    ''' text back and sets Value from it, which fires that box's ValueChanged handler.
    ''' </summary>
    Private Sub RGB_keyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim rgbtxtTmp As NumericUpDown = CType(sender, NumericUpDown)
        If e.KeyCode = Keys.Enter Then
            If rgbtxtTmp.Text <> "" Then
                numericTextBoxBuffer = rgbtxtTmp.Text
            Else
                rgbtxtTmp.Text = numericTextBoxBuffer
                rgbtxtTmp.Value = Integer.Parse(numericTextBoxBuffer)
            End If
        End If
    End Sub

    'フォーカスがあたってreturnが無い場合の処理
    Private Sub RGB_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving an empty box restores the remembered value the same way, so no box is left
        ' blank.
        Dim rgbtxtTmp As NumericUpDown = CType(sender, NumericUpDown)
        If rgbtxtTmp.Text = "" Then
            rgbtxtTmp.Text = numericTextBoxBuffer
            rgbtxtTmp.Value = Integer.Parse(numericTextBoxBuffer)
        End If
    End Sub


    ''' <summary>
    ''' The boxes' colour goes into the history, skipped if already there, before the dialog result
    ''' is set and the form closes.
    ''' </summary>
    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        addHistory(getColor)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Built from the boxes with alpha 255, so it is exactly what was typed or what the palette and
    ''' bar produced.
    ''' </summary>
    Public Function getColor() As Color
        Return Color.FromArgb(CInt(redUpDown.Value), CInt(greenUpDown.Value), CInt(blueUpDown.Value))
    End Function

    ''' <summary>
    ''' Shows the marker as a percentage of the bar, 100 at the top and 0 at the bottom: value =
    ''' index / ((SUBBAR_HEIGHT - 1) / 100). With SUBBAR_HEIGHT 201, row 50 gives index 150 and 75.
    ''' The flag stops subUpDown_ValueChanged from turning the value straight back into a row.
    ''' </summary>
    Public Sub updateSubUpDown()
        Dim reverseIndex As Integer
        isMouseCtrl = True
        reverseIndex = CInt(SUBBAR_HEIGHT - 1 - subBarPoint)
        If reverseIndex < 0 Then
            reverseIndex = 0
        ElseIf reverseIndex > SUBBAR_HEIGHT - 1 Then
            reverseIndex = SUBBAR_HEIGHT - 1
        End If
        subUpDown.Value = reverseIndex / ((SUBBAR_HEIGHT - 1) / 100)
        subUpDown.Refresh()
        isMouseCtrl = False
    End Sub

End Class
