' Shows an analog clock in a square picture box whose three rings set the hour, minute and second
' by dragging, with an AM/PM marker and a digital readout. MouseDown picks a ring by the distance
' from the centre. MouseMove turns the pointer angle from g_KAKU into that ring's value and
' carries a full turn into the next larger unit. Paint redraws everything from the shared Hour,
' Minute, Second, IsAfternoon, pos_mouse and Moving fields. Load or ResizeEnd must set the ring
' radii before hit tests and drawing use them, and a timer closes the form once SpinCount10
' reaches ten.
Option Explicit On

Imports System.Windows.Forms
Imports System.Math


Public Class ClockForm
    '時・分・秒の領域の境界の半径
    Dim huti_3 As Integer
    Dim huti_2 As Integer
    Dim huti As Integer
    'マウスの位置
    '0：枠外
    '1：内側（時）
    '2：中間（分）
    '3：外側（秒）
    '4：中心
    Dim pos_mouse As Integer
    ''' <summary>
    ''' While hovering, this holds the zone last drawn, so Paint is requested only when the zone
    ''' changes; -1 matches no zone and forces the next redraw.
    ''' </summary>
    Dim MinX5 As Integer = -1
    ''' <summary>
    ''' The handlers in this class keep Hour at 0 to 11, with IsAfternoon giving the half of the
    ''' day, and Minute and Second at 0 to 59.
    ''' </summary>
    Public Hour As Integer
    Public Minute As Integer
    Public Second As Integer
    ''' <summary>
    ''' SpinHr is the carry (+1 or -1) that a full turn produces; each SpinQ field keeps the last
    ''' direction seen in one quarter of the dial during the current drag.
    ''' </summary>
    Dim SpinHr As Integer = 0
    Dim SpinQ1 As Integer = 0
    Dim SpinQ2 As Integer = 0
    Dim SpinQ3 As Integer = 0
    Dim SpinQ4 As Integer = 0
    ''' <summary>
    ''' Dial position of the press point in minute units, with 12 o'clock as 0.
    ''' </summary>
    Dim MinX5Sv As Integer
    ''' <summary>
    ''' Set by MouseMove while a button other than the right one is held; Paint hides the hover ring
    ''' and shows the value bubble while it is true.
    ''' </summary>
    Dim Moving As Boolean = False
    ''' <summary>
    ''' False means AM; toggled by a centre press, by the hour crossing between 11 and 0, and set by
    ''' SetTime.
    ''' </summary>
    Public IsAfternoon As Boolean = False
    Dim OldWidth As Integer
    ''' <summary>
    ''' Box width divided by 176, so 1 at the minimum size; font sizes are multiplied by ScaleX *
    ''' ScaleY.
    ''' </summary>
    Public ScaleX As Single = 1
    Public ScaleY As Single = 1
    Dim first10sec As Boolean = True
    ''' <summary>
    ''' Timer ticks since the last activity; mouse, resize and menu events reset it, and the tick
    ''' handler closes the form at 10.
    ''' </summary>
    Dim SpinCount10 As Integer = 0
    ''' <summary>
    ''' ResizeEnd restores the form to this size, and returns at once while SizeX is 30 or less.
    ''' </summary>
    Dim SizeX As Integer = 10
    Dim SizeY As Integer = 10

    Private Sub ClockForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim winX As Integer = Me.Width
        '外枠サイズを設定(幅)
        Dim nonClientWidth As Integer = Me.Width - Me.ClientSize.Width
        '外枠サイズを設定(高さ)
        Dim nonClientHeight As Integer = Me.Height - Me.ClientSize.Height
        Dim winY As Integer

        winX = MinimumSize.Width
        winX = 176
        ' Client height is winY - nonClientHeight = winX - nonClientWidth, so the minimum client
        ' area is square.
        winY = winX + nonClientHeight - nonClientWidth

        MinimumSize = New Size(winX, winY)

        ' The context-menu font grows with the same scale factors used for the dial fonts.
        ClockContextMenu.Font = New Drawing.Font("メイリオ", 15 * ScaleX * ScaleY)

        Dim picX As Integer
        Dim nonClientWidth2 As Integer
        Dim nonClientheight2 As Integer
        Dim pwd As Integer

        ' ScaleX / ScaleX cancels, so picX is the current client width, and the window is sized to
        ' a picX by picX client area.
        picX = Me.ClientSize.Width * ScaleX / ScaleX
        nonClientWidth2 = Me.Width - Me.ClientSize.Width
        nonClientheight2 = Me.Height - Me.ClientSize.Height

        Me.Width = picX + nonClientWidth2
        Me.Height = picX + nonClientheight2
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        ' The same size is applied again after Show and DoEvents, once the window exists and
        ' queued messages have run.
        Me.Width = picX + nonClientWidth2
        Me.Height = picX + nonClientheight2
        pwd = Me.ClientSize.Width
        ClockPictureBox.Width = pwd
        ClockPictureBox.Height = pwd
        ' Example: a 352-pixel box gives ScaleX 2 and radii of 70, 106 and 141 (70.4, 105.6 and
        ' 140.8 rounded).
        ScaleX = ClockPictureBox.Width / 176
        huti_3 = ClockPictureBox.Width / 2 * 0.4
        huti_2 = ClockPictureBox.Width / 2 * 0.6
        huti = ClockPictureBox.Width / 2 * 0.8

        ClockPictureBox.Refresh()
        OldWidth = pwd
        first10sec = False
    End Sub

    Private Sub ClockPictureBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseDown
        '右クリックは含めない
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim pw As Integer
        Dim zy As Integer
        Dim xd As Integer
        Dim yd As Integer
        Dim wk As Single
        Dim wk1 As Integer
        Dim wk2 As Integer
        pw = ClockPictureBox.Width
        zy = ClockPictureBox.Height
        xd = pw / 2
        yd = zy / 2
        wk1 = e.X
        wk2 = e.Y
        ' The pointer's distance from the centre selects the ring that this drag will edit.
        wk = Sqrt((wk1 - xd) ^ 2 + (wk2 - yd) ^ 2)
        ' MouseDown has no outside-the-dial case, so any press beyond huti, including in the box
        ' corners, selects the second ring (3).
        If wk > huti Then
            pos_mouse = 3
        ElseIf wk > huti_2 Then
            pos_mouse = 2
        ElseIf wk > huti_3 Then
            pos_mouse = 1
        Else
            ' A centre press only toggles AM/PM; pos_mouse 0 makes the following drag change
            ' nothing.
            pos_mouse = 0
            IsAfternoon = Not IsAfternoon
        End If
        ' Clears the carry and the quarter flags, so every drag counts turns from zero.
        SpinHr = 0
        SpinQ1 = 0
        SpinQ2 = 0
        SpinQ3 = 0
        SpinQ4 = 0
        ClockPictureBox.Refresh()
        ' Angle/6 gives minute units from 3 o'clock and +15 moves 0 to 12 o'clock; a press
        ' straight down gives 90.001/6 + 15, which rounds to 30.
        MinX5Sv = (g_KAKU(xd, yd, wk1, wk2)) / 6 + 15
        If MinX5Sv > 60 Then MinX5Sv = MinX5Sv - 60
    End Sub

    Private Sub ClockPictureBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClockPictureBox.MouseLeave
        ' -1 differs from every zone, so the next hover always repaints.
        pos_mouse = 0
        MinX5 = -1
        ClockPictureBox.Refresh()
    End Sub

    Private Sub ClockPictureBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseMove
        '右クリックは含めない
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim wk As Single
        Dim wk_f As Single
        Dim pw As Integer
        Dim zy As Integer
        Dim xd As Integer
        Dim yd As Integer
        Dim wk1 As Integer
        Dim wk2 As Integer
        pw = ClockPictureBox.Width
        zy = ClockPictureBox.Height
        xd = pw / 2
        yd = zy / 2
        wk1 = e.X
        wk2 = e.Y
        ' wk_f is the distance from the centre; wk is the clockwise angle in degrees from 3
        ' o'clock.
        wk_f = Sqrt((wk1 - xd) ^ 2 + (wk2 - yd) ^ 2)
        wk = g_KAKU(xd, yd, wk1, wk2)


        If e.Button = System.Windows.Forms.MouseButtons.None Then
            ' Static locals keep the last hover coordinates between calls.
            Static ms_x As Integer = 0
            Static ms_y As Integer = 0
            '変わっていなければ何もしない
            If wk1 = ms_x And wk2 = ms_y Then Exit Sub
            ms_x = wk1
            ms_y = wk2
            ' Any real hover movement counts as activity and restarts the auto-close count.
            SpinCount10 = 0
            ' Hover adds an outside zone (beyond the dial radius xd gives 0) and reports the
            ' centre as 4.
            If wk_f > xd Then
                pos_mouse = 0
            ElseIf wk_f > huti Then
                pos_mouse = 3
            ElseIf wk_f > huti_2 Then
                pos_mouse = 2
            ElseIf wk_f > huti_3 Then
                pos_mouse = 1
            Else
                pos_mouse = 4
            End If

            Moving = False
            '前回と同じならdrawしない
            If MinX5 = pos_mouse Then Exit Sub
            MinX5 = pos_mouse
            ClockPictureBox.Refresh()
            Exit Sub
        Else
            ' While dragging, pos_mouse stays as MouseDown set it, so the pressed ring keeps being
            ' edited even if the pointer crosses into another band.
            Moving = True
        End If
        Dim MinX5Now As Integer
        ' Same conversion as in MouseDown; the pointer at 9 o'clock (180 degrees) gives 45.
        MinX5Now = wk / 6 + 15
        If MinX5Now >= 60 Then MinX5Now = MinX5Now - 60


        ' The initializer runs only on the first drag move; later drags compare against the
        ' position where the previous drag ended.
        Static MinX5Now_old As Integer = MinX5Now
        ' The four quarter windows leave gaps (11 to 14, 26 to 29 and so on) where no direction is
        ' recorded.
        If 0 <= MinX5Now And MinX5Now <= 10 Then
            If MinX5Now > MinX5Now_old Then SpinQ1 = 1
            If MinX5Now < MinX5Now_old Then SpinQ1 = -1
            ' A step from 55-59 into 0-10 passes 12 clockwise even though the value drops, so it
            ' overrides the -1 set just above.
            If 55 <= MinX5Now_old And MinX5Now_old <= 59 And (0 <= MinX5Now And MinX5Now <= 10) Then SpinQ1 = 1
        ElseIf 15 <= MinX5Now And MinX5Now <= 25 Then
            If MinX5Now > MinX5Now_old Then SpinQ2 = 1
            If MinX5Now < MinX5Now_old Then SpinQ2 = -1
        ElseIf 30 <= MinX5Now And MinX5Now <= 40 Then
            If MinX5Now > MinX5Now_old Then SpinQ3 = 1
            If MinX5Now < MinX5Now_old Then SpinQ3 = -1
        ElseIf 45 <= MinX5Now And MinX5Now <= 55 Then
            If MinX5Now > MinX5Now_old Then SpinQ4 = 1
            If MinX5Now < MinX5Now_old Then SpinQ4 = -1
        End If
        MinX5Now_old = MinX5Now
        Dim gap As Single
        ' Distance from the press point on the dial. Pressed at 58 and now at 2, or at 2 and now
        ' at 58: 56 becomes 60 - 56 = 4.
        gap = Math.Abs(MinX5Sv - MinX5Now)
        If gap >= 30 Then
            gap = 60 - gap
        End If
        ' A carry fires only when the pointer is back within 4 units of the press point. Example:
        ' press at 12 (MinX5Sv 0), drag clockwise so Q2, Q3 and Q4 become 1, step 59 to 0 so Q1
        ' becomes 1; the sum is 4, gap 0 and 0 >= 0, so SpinHr = 1 and the flags clear for the
        ' next turn.
        If gap < 5 Then
            If SpinQ1 + SpinQ4 + SpinQ3 + SpinQ2 >= 3 Then
                If MinX5Sv >= MinX5Now Then
                    SpinHr = 1
                    SpinQ1 = 0 : SpinQ2 = 0 : SpinQ3 = 0 : SpinQ4 = 0
                End If
            ElseIf SpinQ1 + SpinQ4 + SpinQ3 + SpinQ2 <= -3 Then
                If MinX5Sv < MinX5Now Or MinX5Sv - 60 < MinX5Now Then
                    SpinHr = -1
                    SpinQ1 = 0 : SpinQ2 = 0 : SpinQ3 = 0 : SpinQ4 = 0
                End If
            End If
        End If

        ' The hour before this move, for the AM/PM switch in HourCheck.
        Dim LastHour As Integer = Hour
        ' Case 1 has no GoTo and falls into HourCheck, Case 2 reaches HourCheck through
        ' MinuteCheck when SpinHr is set, and Case 3 carries into Minute.
        Select Case pos_mouse
            Case 1
                ' Angle/30 gives hour units from 3 o'clock and +3 moves 0 to 12 o'clock; straight
                ' up (270 degrees) gives 12, which HourCheck wraps to 0.
                Hour = wk / 30 + 3
            Case 2
                Minute = wk / 6 + 15
                GoTo MinuteCheck
            Case 3
                Second = wk / 6 + 15
                If Second >= 60 Then Second = Second - 60
                ' SpinHr is cleared before the jump, so MinuteCheck does not also add it to Hour;
                ' a minute wrap from the second ring leaves Hour unchanged.
                If SpinHr <> 0 Then
                    Minute = Minute + SpinHr
                    SpinHr = 0
                    GoTo MinuteCheck
                End If
                GoTo Finish
            Case Else
                GoTo Finish
        End Select
HourCheck:
        If Hour < 0 Then Hour = Hour + 12
        If Hour >= 12 Then Hour = Hour - 12
        '0時と11時をまたいだら午前午後を切り替える
        If LastHour <> Hour Then
            If LastHour = 0 And Hour = 11 Then
                IsAfternoon = Not IsAfternoon
            ElseIf LastHour = 11 And Hour = 0 Then
                IsAfternoon = Not IsAfternoon
            End If
        End If
        GoTo Finish
MinuteCheck:
        ' Wraps a minute of 60 from rounding at 12 o'clock, or of -1 from a backward carry.
        If Minute >= 60 Then Minute = Minute - 60
        If Minute < 0 Then Minute = Minute + 60
        If SpinHr <> 0 Then
            Hour = Hour + SpinHr
            SpinHr = 0
            GoTo HourCheck
        End If
Finish:
        SpinHr = 0
        '前回と同じならdrawしない
        Static Hour_Old As Integer = 0
        Static Minute_Old As Integer = 0
        Static Second_Old As Integer = 0
        ' Unchanged values skip the repaint and leave the idle count running.
        If Hour_Old = Hour And Minute_Old = Minute And Second_Old = Second Then Exit Sub
        Hour_Old = Hour
        Minute_Old = Minute
        Second_Old = Second
        SpinCount10 = 0
        ClockPictureBox.Refresh()
    End Sub
    Private Sub ClockPictureBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ClockPictureBox.MouseUp
        ' Ending the drag repaints without the value bubble and brings the hover ring back.
        Moving = False
        ClockPictureBox.Refresh()
    End Sub
    Private Sub ClockPictureBox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ClockPictureBox.Paint
        Dim pw As Integer
        Dim zy As Integer
        Dim xd As Integer
        Dim yd As Integer
        '1目盛りの角度
        Dim d1 As Single
        Dim font_1 As System.Drawing.Font
        Dim font_3 As System.Drawing.Font
        Dim font_Big As System.Drawing.Font
        Dim x2 As Integer, y2 As Integer
        Dim x3 As Integer, y3 As Integer
        Dim pw1 As Single
        Dim ringR As Integer
        Dim ringW As Integer
        Dim ringColor As System.Drawing.Color

        pw = ClockPictureBox.Width
        zy = ClockPictureBox.Height
        xd = pw / 2
        yd = zy / 2

        'マウスのある領域に色を付ける
        If Moving = False Then
            ringColor = Color.White
            If pos_mouse = 1 Then
                ringR = (huti_3 + huti_2) / 2
                ringW = huti_2 - huti_3
                ringColor = Color.MistyRose
            ElseIf pos_mouse = 2 Then
                ringR = (huti_2 + huti) / 2
                ringW = huti - huti_2
                ringColor = Color.LightCyan
            ElseIf pos_mouse = 3 Then
                ringR = (huti + xd) / 2
                ringW = xd - huti
                ringColor = Color.LightPink
            End If
            e.Graphics.DrawEllipse(New System.Drawing.Pen(ringColor, ringW), xd - ringR, yd - ringR, ringR * 2, ringR * 2)
            ' The centre zone is filled instead of ringed, since it is a disc.
            If pos_mouse = 4 Then
                ringR = huti_3
                ringColor = Color.Lavender
                e.Graphics.FillEllipse(New System.Drawing.SolidBrush(ringColor), xd - ringR, yd - ringR, ringR * 2, ringR * 2)
            End If
        End If
        e.Graphics.DrawEllipse(Pens.Gray, 0, 0, pw - 1, zy - 1)
        ' Uses xd for both coordinates, which relies on the box being kept square so that xd
        ' equals yd.
        e.Graphics.DrawEllipse(Pens.Gray, xd - huti_3, xd - huti_3, huti_3 * 2, huti_3 * 2)
        e.Graphics.DrawEllipse(Pens.Gray, xd - huti_2, xd - huti_2, huti_2 * 2, huti_2 * 2)
        e.Graphics.DrawEllipse(Pens.Gray, xd - huti, xd - huti, huti * 2, huti * 2)

        d1 = 6 * (2 * PI) / 360   '1目盛りの角度＝6°

        font_1 = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 9 * ScaleX * ScaleY)
        font_3 = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 12 * ScaleX * ScaleY)
        font_Big = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.Name, 24 * ScaleX * ScaleY, System.Drawing.FontStyle.Bold)

        ' Angle i3 * 5 * d1 - 15 * d1 puts 0 at 12 o'clock, because -90 degrees points up when
        ' screen y grows downward.
        For i3 As Integer = 1 To 12 Step 1
            ' Each tick runs from the rim inward by 5 * ScaleX.
            x2 = xd + Cos(i3 * d1 * 5 - d1 * 15) * yd
            y2 = yd + Sin(i3 * d1 * 5 - d1 * 15) * xd
            x3 = xd + Cos(i3 * d1 * 5 - d1 * 15) * (yd - 5 * ScaleX)
            y3 = yd + Sin(i3 * d1 * 5 - d1 * 15) * (xd - 5 * ScaleX)
            pw1 = 3 * ScaleX
            e.Graphics.DrawLine(New System.Drawing.Pen(System.Drawing.Color.LightGray, pw1), x2, y2, x3, y3)


            '数字

            Dim StringSize As New SizeF
            Dim jj As Integer

            StringSize = e.Graphics.MeasureString(i3, font_1)
            ' Hour numerals sit midway in the minute band, centred by subtracting half their
            ' measured size.
            x2 = xd + Cos(i3 * d1 * 5 - d1 * 15) * (huti_2 + huti) / 2 - StringSize.Width / 2
            y2 = yd + Sin(i3 * d1 * 5 - d1 * 15) * (huti_2 + huti) / 2 - StringSize.Height / 2
            e.Graphics.DrawString(i3, font_1, Brushes.Black, x2, y2)

            ' Minute labels are i3 * 5, with 60 shown as 0.
            jj = i3 * 5
            If jj = 60 Then jj = 0
            StringSize = e.Graphics.MeasureString(jj, font_1)
            x2 = xd + Cos(i3 * d1 * 5 - d1 * 15) * (xd + huti) / 2 - StringSize.Width / 2
            y2 = yd + Sin(i3 * d1 * 5 - d1 * 15) * (yd + huti) / 2 - StringSize.Height / 2
            e.Graphics.DrawString(jj, font_1, Brushes.Black, x2, y2)
        Next

        Dim StringSize1 As New SizeF
        Dim ampm1 As String
        ampm1 = "ＡＭ ＰＭ"
        StringSize1 = e.Graphics.MeasureString(ampm1, font_3)

        ' A coloured box behind the left half of the label marks AM and one behind the right half
        ' marks PM.
        If IsAfternoon = False Then
            x2 = xd - StringSize1.Width / 2
            y2 = yd - StringSize1.Height
            e.Graphics.FillRectangle(Brushes.LightBlue, x2 - 2, y2, StringSize1.Width / 2 + 4, StringSize1.Height)

        Else
            x2 = xd
            y2 = yd - StringSize1.Height
            e.Graphics.FillRectangle(Brushes.Yellow, x2 - 2, y2, StringSize1.Width / 2 + 4, StringSize1.Height)
        End If
        x2 = xd - StringSize1.Width / 2
        y2 = yd - StringSize1.Height

        e.Graphics.DrawString(ampm1, font_3, Brushes.Black, x2, y2)

        '針を書く
        x2 = Cos(Hour * d1 * 5 - d1 * 15) * huti_2
        y2 = Sin(Hour * d1 * 5 - d1 * 15) * huti_2
        e.Graphics.DrawLine(Pens.Black, xd, yd, xd + x2, yd + y2)
        DrawArrow(xd, yd, x2, y2, Hour * d1 * 5 - d1 * 15, System.Drawing.Color.Black, 1, e)

        x2 = Cos(Minute * d1 - d1 * 15) * huti
        y2 = Sin(Minute * d1 - d1 * 15) * huti
        e.Graphics.DrawLine(Pens.Black, xd, yd, xd + x2, yd + y2)
        DrawArrow(xd, yd, x2, y2, Minute * d1 - d1 * 15, System.Drawing.Color.Black, 1, e)

        x2 = Cos(Second * d1 - d1 * 15) * xd
        y2 = Sin(Second * d1 - d1 * 15) * yd
        e.Graphics.DrawLine(Pens.Black, xd, yd, xd + x2, yd + y2)
        DrawArrow(xd, yd, x2, y2, Second * d1 - d1 * 15, System.Drawing.Color.Black, 1, e)
        '選択中の針
        Select Case pos_mouse
            Case 1
                x2 = Cos(Hour * d1 * 5 - d1 * 15) * huti_2
                y2 = Sin(Hour * d1 * 5 - d1 * 15) * huti_2
                e.Graphics.DrawLine(New System.Drawing.Pen(System.Drawing.Color.Purple, 2), xd, yd, xd + x2, yd + y2)
                DrawArrow(xd, yd, x2, y2, Hour * d1 * 5 - d1 * 15, System.Drawing.Color.Purple, 3, e)
            Case 2
                x2 = Cos(Minute * d1 - d1 * 15) * huti
                y2 = Sin(Minute * d1 - d1 * 15) * huti
                e.Graphics.DrawLine(New System.Drawing.Pen(System.Drawing.Color.Blue, 2), xd, yd, xd + x2, yd + y2)
                DrawArrow(xd, yd, x2, y2, Minute * d1 - d1 * 15, System.Drawing.Color.Blue, 3, e)
            Case 3
                x2 = Cos(Second * d1 - d1 * 15) * xd
                y2 = Sin(Second * d1 - d1 * 15) * yd
                e.Graphics.DrawLine(New System.Drawing.Pen(System.Drawing.Color.Red, 2), xd, yd, xd + x2, yd + y2)
                DrawArrow(xd, yd, x2, y2, Second * d1 - d1 * 15, System.Drawing.Color.Red, 3, e)
        End Select


        Dim StringSize4 As New SizeF
        Dim ampm As String
        ampm = "ＡＭ ＰＭ"

        '文字を書く
        '文字サイズを取得する
        StringSize4 = e.Graphics.MeasureString(ampm, font_3)
        ' The label is drawn again after the hands so it stays on top; the four one-pixel white
        ' offsets form a halo.
        x2 = xd - StringSize4.Width / 2
        y2 = yd - StringSize4.Height

        '四周を白く塗る
        e.Graphics.DrawString(ampm, font_3, Brushes.White, x2 - 1, y2 - 0)
        e.Graphics.DrawString(ampm, font_3, Brushes.White, x2 + 1, y2 - 0)
        e.Graphics.DrawString(ampm, font_3, Brushes.White, x2 - 0, y2 - 1)
        e.Graphics.DrawString(ampm, font_3, Brushes.White, x2 - 0, y2 + 1)
        e.Graphics.DrawString(ampm, font_3, Brushes.Black, x2, y2)

        ' Converts to 24-hour form: 3 PM becomes 15.
        Dim pw2 As Integer
        pw2 = Hour
        If IsAfternoon Then
            pw2 = pw2 + 12
        End If

        Dim pw3 As Integer
        Dim pw4 As Integer
        Dim time As String

        pw3 = Minute
        pw4 = Second


        ' Right("00" & n, 2) pads to two digits: 7 gives "007", then "07".
        time = Microsoft.VisualBasic.Right("00" & pw2, 2) & ":" & Microsoft.VisualBasic.Right("00" & pw3, 2) & ":" & Microsoft.VisualBasic.Right("00" & pw4, 2)

        If Moving Then
            Dim snowf As String = ""
            Dim bursh1 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Snow)
            Dim bursh2 As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)
            Dim numShow As Integer
            ' Adding 30 * d1 (180 degrees) puts the bubble opposite the hand, at half of huti_3
            ' from the centre.
            Select Case pos_mouse
                Case 1
                    numShow = Hour
                    ' Hour 0 is shown as 12.
                    If numShow = 0 Then numShow = 12
                    snowf = numShow & "時"
                    x2 = Cos(Hour * d1 * 5 - d1 * 15 + d1 * 30) * huti_3 / 2
                    y2 = Sin(Hour * d1 * 5 - d1 * 15 + d1 * 30) * huti_3 / 2
                    bursh1 = New System.Drawing.SolidBrush(Color.MistyRose)
                    bursh2 = New System.Drawing.SolidBrush(Color.Purple)

                Case 2
                    numShow = Minute
                    snowf = numShow & "分"
                    x2 = Cos(Minute * d1 - d1 * 15 + d1 * 30) * huti_3 / 2
                    y2 = Sin(Minute * d1 - d1 * 15 + d1 * 30) * huti_3 / 2
                    bursh1 = New System.Drawing.SolidBrush(Color.LightCyan)
                    bursh2 = New System.Drawing.SolidBrush(Color.Blue)
                Case 3
                    numShow = Second
                    snowf = numShow & "秒"
                    x2 = Cos(Second * d1 - d1 * 15 + d1 * 30) * huti_3 / 2
                    y2 = Sin(Second * d1 - d1 * 15 + d1 * 30) * huti_3 / 2
                    bursh1 = New System.Drawing.SolidBrush(Color.LightPink)
                    bursh2 = New System.Drawing.SolidBrush(Color.Red)

            End Select
            x2 = x2 + xd
            y2 = y2 + yd
            Dim StringSize2 As New SizeF
            Dim x4 As Integer
            ' The circle is sized from "00秒" so every bubble has the same size whatever its text.
            StringSize2 = e.Graphics.MeasureString("00秒", font_3)
            x4 = StringSize2.Width / 2
            e.Graphics.FillEllipse(bursh1, x2 - x4, y2 - x4, StringSize2.Width, StringSize2.Width)
            StringSize2 = e.Graphics.MeasureString(snowf, font_3)
            x2 = x2 - StringSize2.Width / 2
            y2 = y2 - StringSize2.Height / 2
            e.Graphics.DrawString(snowf, font_3, bursh2, x2, y2)
        End If

        Dim PenColor As System.Drawing.SolidBrush
        ' Alpha 108 while dragging and 160 otherwise makes the readout fainter during a drag.
        PenColor = New System.Drawing.SolidBrush(Color.FromArgb(108, 128, 128, 128))

        If Moving = False Then
            PenColor = New System.Drawing.SolidBrush(Color.FromArgb(160, 128, 128, 128))
        End If


        '文字サイズを取得する
        Dim StringSize3 As New SizeF
        StringSize3 = e.Graphics.MeasureString(time, font_Big)
        x2 = xd - StringSize3.Width / 2
        ' The readout is placed below the centre.
        y2 = yd + StringSize3.Height / 2

        e.Graphics.DrawString(time, font_Big, PenColor, x2, y2)
        ' The fonts are built on each paint at the current scale and released here.
        font_1.Dispose()
        font_3.Dispose()
        font_Big.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the angle of (x, y) around (xj, yj) in degrees, at least 0 and below 360, measured
    ''' clockwise from 3 o'clock because screen y grows downward.
    ''' </summary>
    Private Function g_KAKU(ByVal xj As Object, ByVal yj As Object, ByVal x As Object, ByVal y As Object) As Object
        '角度
        Dim mymasin As Single
        Dim kaku As Single

        ' Atan only spans -90 to 90 and loses the quadrant; the branches below add 180 for points
        ' left of the centre, so an up-left point goes from 45 to 225.
        mymasin = Atan(-(yj - y) / -(xj - x))
        kaku = (mymasin * 180 / 3.141592653589793238462643)
        ' The offset moves results that land exactly on a half step past it, so the Integer
        ' conversion, which rounds halves to even, rounds them up: 9 degrees gives 16.50017 and 17
        ' rather than 16.
        kaku = kaku + 0.001 'なぜかこれを入れると正解になる
        ' Folds Atan's negative results into 0 to 360 before the quadrant step.
        If kaku < 0 Then kaku = kaku + 360
        If kaku > 360 Then kaku = kaku - 360

        If (yj - y) >= 0 Then
            If (xj - x) > 0 Then
                kaku = kaku + 180
            ElseIf (xj - x) < 0 Then
                kaku = kaku + 360
            End If
        Else
            If (xj - x) > 0 Then
                kaku = kaku + 180
            ElseIf (xj - x) < 0 Then
                kaku = kaku + 0
            End If
        End If

        ' The centre itself has no direction and is given 0.
        If yj = y And xj = x Then kaku = 0
        If kaku >= 360 Then kaku = kaku - 360
        Return kaku
    End Function

    Private Sub ClockForm_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd

        ' Returns without change while SizeX is 30 or less.
        If SizeX <= 30 Then Exit Sub
        Me.Size = New Size(SizeX, SizeY)
        Dim pw As Integer

        '枠を変えた時の処理
        pw = ClientSize.Width
        ' Repeats Load's square sizing, scale and radii for the new client width.
        ClockPictureBox.Width = pw
        ClockPictureBox.Height = pw

        ScaleX = ClockPictureBox.Width / 176
        huti_3 = ClockPictureBox.Width / 2 * 0.4
        huti_2 = ClockPictureBox.Width / 2 * 0.6
        huti = ClockPictureBox.Width / 2 * 0.8

        ClockPictureBox.Refresh()
        SpinCount10 = 0
        ' Label1 shows the client size followed by the box size.
        Label1.Text = String.Format("{0},{1}  {2},{3}", ClientSize.Width, ClientSize.Height, ClockPictureBox.Width, ClockPictureBox.Height)
    End Sub

    Private Sub DrawArrow(ByVal pointB_X As Single, ByVal pointB_Y As Single, ByVal HandPosX1 As Single,
                          ByVal HandPosY1 As Single, ByVal theta As Single, ByVal c As System.Drawing.Color, ByVal w As Single, ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Both arrowhead strokes start at the tip and point back along theta + PI, turned 20
        ' degrees to either side.
        Dim theta1 As Single
        Dim theta2 As Single
        theta1 = theta + (2 * PI) / 360 * 20 + PI
        theta2 = theta - (2 * PI) / 360 * 20 + PI
        Dim r As Single
        ' Stroke length is a tenth of the centre's x, so about 8.8 pixels for a 176-pixel box.
        r = pointB_X / 10

        Dim x3 As Single
        Dim y3 As Single
        Dim x2 As Single
        Dim y2 As Single
        x2 = Cos(theta1) * r
        y3 = Sin(theta1) * r

        x3 = Cos(theta2) * r
        y2 = Sin(theta2) * r

        e.Graphics.DrawLine(New System.Drawing.Pen(c, w), pointB_X + HandPosX1, pointB_Y + HandPosY1, pointB_X + HandPosX1 + x2, pointB_Y + HandPosY1 + y3)
        e.Graphics.DrawLine(New System.Drawing.Pen(c, w), pointB_X + HandPosX1, pointB_Y + HandPosY1, pointB_X + HandPosX1 + x3, pointB_Y + HandPosY1 + y2)
    End Sub

    Private Sub SetTime(ByVal add As Integer)
        Dim myNowDate As Date = Now()

        ' DateAdd rolls past midnight, so 23:59:30 plus one minute gives 00:00:30, which becomes
        ' Hour 0, AM.
        myNowDate = DateAdd(DateInterval.Minute, add, myNowDate)
        Dim wk As Object
        wk = myNowDate.Hour
        ' 13:05 gives Hour 1 with PM; 0 and 12 both map to Hour 0.
        If wk >= 12 Then
            IsAfternoon = True
            Hour = wk - 12
        Else
            IsAfternoon = False
            Hour = wk
        End If

        Minute = myNowDate.Minute
        Second = myNowDate.Second

        ClockPictureBox.Refresh()
    End Sub

    Private Sub SetNowMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetNowMenuItem.Click
        SetTime(0)
    End Sub

    Private Sub SetOneMinuteLaterMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetOneMinuteLaterMenuItem.Click
        SetTime(1)
    End Sub

    Private Sub SetFiveMinutesLaterMenuItem_Click(sender As Object, e As EventArgs) Handles SetFiveMinutesLaterMenuItem.Click
        SetTime(5)
    End Sub

    Private Sub CloseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ClockTimer_Tick(sender As System.Object, e As System.EventArgs) Handles ClockTimer.Tick
        ' Closes the form once ten ticks pass without an event resetting the count.
        SpinCount10 += 1
        If SpinCount10 >= 10 Then
            Me.Close()
        End If
    End Sub

    Private Sub ClockContextMenu_Paint(sender As Object, e As PaintEventArgs) Handles ClockContextMenu.Paint
        ' Resetting the count while the menu paints keeps the form open while the menu is in use.
        SpinCount10 = 0
    End Sub

    Public Enum ClockZone As Integer
        Center = 0
        Inner = 1
        Middle = 2
        Outer = 3
        Edge = 4
    End Enum
End Class
