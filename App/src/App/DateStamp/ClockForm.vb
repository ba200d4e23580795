' Runs a dialog for picking a date and a time of day. The time is set by dragging hands on an
' analog dial with three rings, one each for hour, minute and second, and clicking the centre
' flips AM and PM. The date is set with year, month and day scroll bars that drive a date picker.
' The mouse handlers sort the pointer's distance from the centre into a ring code in 表示, update
' the shared hand fields and repaint, and Paint draws everything from those same fields. Each
' change to the hands or the picker rebuilds _startDate through 扇形係数設定, and a timer closes the
' form once the idle counter MenuTime reaches 25.
Namespace App.DateStamp
Public Class ClockForm

    ''' <summary>
    ''' Radii of the ring boundaries, set in Load as 0.4, 0.6 and 0.8 of half the box width. The
    ''' mouse handlers and Paint both read them.
    ''' </summary>
    Private 表示Ｊ As Integer
    Private 表示Ｈ As Integer
    Private 表示Ｆ As Integer
    ''' <summary>
    ''' Current ring code, where 1 is hour, 2 is minute and 3 is second. In MouseMove, 4 means the
    ''' centre and 0 means outside the dial. MouseDown uses 0 for the centre.
    ''' </summary>
    Private 表示 As Integer

    ''' <summary>
    ''' Ring code of the last hover repaint. Setting it to -1 makes the next hover repaint even if
    ''' the ring has not changed.
    ''' </summary>
    Private _X As Integer = -1

    ''' <summary>
    ''' Hand values. The hour is kept in 0–11 by MouseMove, while the minute and second are kept in
    ''' 0–59.
    ''' </summary>
    Public _hourHand As Integer
    Public _minuteHand As Integer
    Public _secondHand As Integer

    ''' <summary>
    ''' Carry of +1 or -1 produced when a drag completes a full loop. It is applied to the next
    ''' larger unit and then cleared.
    ''' </summary>
    Private MinuteUp As Integer = 0
    ''' <summary>
    ''' Direction flags for the four quarters of the dial (X near 0, Y near 15, Z near 30, W near 45
    ''' minutes). Each is +1 for clockwise, -1 for counter-clockwise and 0 for not yet seen.
    ''' </summary>
    Private ToukakupX As Integer = 0
    Private ToukakupY As Integer = 0
    Private ToukakupZ As Integer = 0
    Private ToukakupW As Integer = 0

    ''' <summary>
    ''' True while a button is held during a move. Paint uses it to choose between the hover
    ''' highlight and the drag bubble.
    ''' </summary>
    Private Mouse_Down As Boolean = False
    Public _isPm As Boolean = False

    Private ClosePosX As Integer

    Public _scaleX As Single = 1
    Public _scaleY As Single = 1

    Private u_flag As Boolean = True
    ''' <summary>
    ''' Idle tick counter, advanced by Ticker and reset by interaction. The form closes at 25.
    ''' </summary>
    Private MenuTime As Integer = 0

    Private NewPosX_OL As Integer = 10
    Private NewPosY_OL As Integer = 10

    Public _startDate As DateTime = Now


    Public Enum ClockPart As Integer
        Slot0 = 0
        Slot1 = 1
        Slot2 = 2
        Slot3 = 3
        Slot4 = 4
    End Enum
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        _scaleX = 1.0F
        _scaleY = 1.0F

        ClockMenu.Font = New Font("メイリオ", 15 * _scaleX * _scaleY)
        Me.Show() 'スライドバーの設定のために、先にフォームを表示しておかないと、移動後のままになる
        System.Windows.Forms.Application.DoEvents()
        ' The scroll handlers work on these copies of the date parts, not on DatePicker directly.
        showN = _startDate.Year
        showY = _startDate.Month
        showT = _startDate.Day
        YearScroll.Value = _startDate.Year
        MonthScroll.Value = _startDate.Month
        DayScroll.Value = _startDate.Day
        FormatDay()


        表示Ｊ = CInt((ClockBox.Width / 2) * 0.4)
        表示Ｈ = CInt((ClockBox.Width / 2) * 0.6)
        表示Ｆ = CInt((ClockBox.Width / 2) * 0.8)

        ' The radii above must exist before the first paint or mouse event. For a width of 200
        ' they are 40, 60 and 80.
        ClockBox.Refresh()

        u_flag = False
    End Sub

    Private go_min As Integer
    ''' <summary>
    ''' A press sorts the point into a ring, resets the loop tracking and records the starting
    ''' minute position for loop detection.
    ''' </summary>
    Private Sub PictureBoxClock_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ClockBox.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then Exit Sub

        Dim Ｚ As Single
        Dim cx As Integer
        Dim cy As Integer
        Dim Ｗ As Integer = ClockBox.Width
        Dim Ｈ As Integer = ClockBox.Height
        cx = CInt(Ｗ / 2)
        cy = CInt(Ｈ / 2)

        Dim ex As Integer = e.X
        Dim ey As Integer = e.Y

        Ｚ = CSng(Math.Sqrt((ex - cx) ^ 2 + (ey - cy) ^ 2))
        If Ｚ > 表示Ｆ Then
            表示 = 3
        ElseIf Ｚ > 表示Ｈ Then
            表示 = 2
        ElseIf Ｚ > 表示Ｊ Then
            表示 = 1
        Else
            表示 = 0
            ' A press inside the innermost radius flips AM and PM and rebuilds _startDate at once.
            _isPm = Not _isPm
            扇形係数設定()
        End If

        ' Loop tracking starts fresh with each press, so a loop only counts within one drag.
        MinuteUp = 0
        ToukakupX = 0
        ToukakupY = 0
        ToukakupZ = 0
        ToukakupW = 0

        ClockBox.Refresh()
        ' The angle is turned into a minute position on the dial. A point straight right of the
        ' centre gives about 0.001°, so 0.001/6 + 15 = 15.
        go_min = (LINE_angleClock(cx, cy, ex, ey) / 6 + 15)
        If go_min > 60 Then go_min = go_min - 60
    End Sub

    Private Sub PictureBoxClock_MouseLeave(sender As Object, e As System.EventArgs) Handles ClockBox.MouseLeave
        表示 = ClockPart.Slot0

        _X = -1
        ClockBox.Refresh()
    End Sub

    Private Sub PictureBoxClock_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ClockBox.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Right Then Exit Sub
        Dim Ｚ As Single
        Dim cx As Integer
        Dim cy As Integer
        Dim Ｗ As Integer = ClockBox.Width
        Dim Ｈ As Integer = ClockBox.Height
        cx = CInt(Ｗ / 2)
        cy = CInt(Ｈ / 2)

        Dim ex As Integer = e.X
        Dim ey As Integer = e.Y

        Ｚ = CSng(Math.Sqrt((ex - cx) ^ 2 + (ey - cy) ^ 2))

        Dim Ａ As Single = LINE_angleClock(cx, cy, ex, ey)
        ' With no button held, the handler only updates the hover ring. With a button held, it
        ' drags the hand of the current ring.
        If e.Button = Windows.Forms.MouseButtons.None Then
            ' Static locals keep their value between calls, so repeated move events at the same
            ' point are ignored.
            Static exOLD As Integer = 0
            Static eyOLD As Integer = 0
            If ex = exOLD And ey = eyOLD Then
                Exit Sub
            End If

            exOLD = ex
            eyOLD = ey
            MenuTime = 0

            ' Same thresholds as MouseDown, except that beyond cx means outside the dial (0) and
            ' the centre is 4. With radii 40/60/80 and cx 100, a distance of 70 gives 2.
            If Ｚ > cx Then
                表示 = 0
            ElseIf Ｚ > 表示Ｆ Then
                表示 = 3
            ElseIf Ｚ > 表示Ｈ Then
                表示 = 2
            ElseIf Ｚ > 表示Ｊ Then
                表示 = 1
            Else
                表示 = 4
            End If
            Mouse_Down = False
            ' The box is repainted only when the hovered ring changes.
            If _X = 表示 Then
                Exit Sub
            Else
                _X = 表示
                ClockBox.Refresh()
            End If
        Else
            Mouse_Down = True
            ' Pointer position as 0–59 on the minute scale. 60 folds to 0.
            Dim min As Integer = CInt(Ａ / 6 + 15)
            If min >= 60 Then min = min - 60
            ' This initializer runs only once, so minOLD carries the previous position across
            ' drags.
            Static minOLD As Integer = min
            ' Only the four windows are checked. Moving through the gaps between them leaves the
            ' flags unchanged.
            If 0 <= min And min <= 10 Then
                If min > minOLD Then ToukakupX = 1
                If min < minOLD Then ToukakupX = -1
                ' Crossing from 55–59 to 0–10 counts as clockwise even though the number falls.
                ' For example, minOLD 58 and min 1 set ToukakupX to 1.
                If 55 <= minOLD And minOLD <= 59 And (0 <= min And min <= 10) Then ToukakupX = 1
            ElseIf 15 <= min And min <= 25 Then
                If min > minOLD Then ToukakupY = 1
                If min < minOLD Then ToukakupY = -1
            ElseIf 30 <= min And min <= 40 Then
                If min > minOLD Then ToukakupZ = 1
                If min < minOLD Then ToukakupZ = -1
            ElseIf 45 <= min And min <= 55 Then
                If min > minOLD Then ToukakupW = 1
                If min < minOLD Then ToukakupW = -1
            End If
            minOLD = min
            ' Distance from the start position, measured across the 0/60 seam when it is large.
            ' For example, go_min 58 and min 2 (or 2 and 58) give 56, then 60 - 56 = 4.
            Dim mindiff As Single = Math.Abs(go_min - min)
            If mindiff >= 30 Then
                mindiff = 60 - mindiff
            End If
            ' A loop counts when the pointer is back within 5 minute-steps of the press point and
            ' at least three quarters agree on the direction. After that the flags clear, so the
            ' next loop needs a fresh pass.
            If mindiff < 5 Then
                If ToukakupX + ToukakupW + ToukakupZ + ToukakupY >= 3 Then
                    If Not go_min < min Then
                        MinuteUp = 1
                        ToukakupX = 0
                        ToukakupY = 0
                        ToukakupZ = 0
                        ToukakupW = 0
                    End If
                ElseIf ToukakupX + ToukakupW + ToukakupZ + ToukakupY <= -3 Then
                    If (go_min < min) Or (go_min - 60 < min) Then
                        MinuteUp = -1
                        ToukakupX = 0
                        ToukakupY = 0
                        ToukakupZ = 0
                        ToukakupW = 0
                    End If
                End If

            End If
            Dim hourSet As Boolean = False
            Dim minuteSet As Boolean = False
            Dim hourOLD As Integer = _hourHand
            ' Only the ring being dragged changes. 表示 was fixed by the hover or the press and does
            ' not change while dragging.
            Select Case 表示
                Case ClockPart.Slot1
                    ' The hour comes from the same angle at 30° per hour. Straight right gives
                    ' 0.001/30 + 3 = 3, and straight up gives 270/30 + 3 = 12, which the wrap
                    ' below folds to 0.
                    _hourHand = CInt(Ａ / 30 + 3)
                    hourSet = True
                Case ClockPart.Slot2
                    _minuteHand = CInt(Ａ / 6 + 15)
                    minuteSet = True
                Case ClockPart.Slot3
                    _secondHand = CInt(Ａ / 6 + 15)
                    If _secondHand >= 60 Then _secondHand = _secondHand - 60
                    ' A full loop in the seconds ring steps the minute hand by one. MinuteUp is
                    ' cleared here, so the minute block below does not also step the hour.
                    If MinuteUp <> 0 Then
                        _minuteHand = _minuteHand + MinuteUp
                        MinuteUp = 0
                        minuteSet = True
                    End If
            End Select
            If minuteSet Then
                If _minuteHand >= 60 Then _minuteHand = _minuteHand - 60
                If _minuteHand < 0 Then _minuteHand = _minuteHand + 60
                ' A full loop in the minute ring carries into the hour in the same way.
                If MinuteUp <> 0 Then
                    _hourHand = _hourHand + MinuteUp
                    MinuteUp = 0
                    hourSet = True
                End If
            End If
            If hourSet Then
                ' Hours stay in 0–11, with _isPm holding the half of the day. Stepping between 11
                ' and 0 in either direction flips AM and PM. hourOLD is the hour before this move.
                If _hourHand < 0 Then _hourHand = _hourHand + 12
                If _hourHand >= 12 Then _hourHand = _hourHand - 12
                If hourOLD <> _hourHand Then
                    If hourOLD = 0 And _hourHand = 11 Then
                        _isPm = Not _isPm
                    ElseIf hourOLD = 11 And _hourHand = 0 Then
                        _isPm = Not _isPm
                    End If
                End If
            End If
            MinuteUp = 0
            ' Seconds stay even while AppState._evenSeconds is set; for example, 37 becomes 36.
            If AppState._evenSeconds Then
                _secondHand = CInt(Int(_secondHand / 2) * 2)
            End If
            ' If no hand value changed, the repaint and the rebuild of _startDate are skipped.
            Static hourRange As Integer = 0
            Static minRange As Integer = 0
            Static secRange As Integer = 0

            If hourRange = _hourHand And minRange = _minuteHand And secRange = _secondHand Then
                Exit Sub
            End If
            hourRange = _hourHand
            minRange = _minuteHand
            secRange = _secondHand
            ' A real change counts as activity, so the idle count restarts.
            MenuTime = 0

            ' The repaint comes first, then _startDate is rebuilt from the new hands.
            ClockBox.Refresh()
            扇形係数設定()
        End If

    End Sub

    Private Sub PictureBoxClock_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ClockBox.MouseUp
        Mouse_Down = False
        ClockBox.Refresh()
    End Sub
    Private Sub PictureBoxClock_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles ClockBox.Paint
        Dim fontS As Font
        Dim fontM As Font
        Dim fontL As Font
        Dim Ｗ As Integer = ClockBox.Width
        Dim Ｈ As Integer = ClockBox.Height
        Dim cx As Integer
        Dim cy As Integer
        Dim jx As Integer
        Dim jy As Integer
        Dim jr As Integer

        cx = CInt(Ｗ / 2)
        cy = CInt(Ｈ / 2)

        Dim DZ As Integer
        Dim Ｚ1 As Integer
        ' The hovered ring is shaded by drawing one circle at the band's middle radius, with a pen
        ' as thick as the band.
        If Mouse_Down = False Then
            Dim backColor As Color = Color.White
            If 表示 = 1 Then
                DZ = CInt((表示Ｊ + 表示Ｈ) / 2)
                Ｚ1 = 表示Ｈ - 表示Ｊ
                backColor = Color.MistyRose
            ElseIf 表示 = 2 Then
                DZ = CInt((表示Ｈ + 表示Ｆ) / 2)
                Ｚ1 = 表示Ｆ - 表示Ｈ
                backColor = Color.LightCyan
            ElseIf 表示 = 3 Then
                DZ = CInt((表示Ｆ + cx) / 2)
                Ｚ1 = cx - 表示Ｆ

                backColor = Color.LightPink
            End If
            ' For ring 2 with radii 60/80, the circle has radius 70 and a pen width of 20, which
            ' covers 60 to 80.
            e.Graphics.DrawEllipse(New Pen(backColor, Ｚ1), cx - DZ, cy - DZ, DZ * 2, DZ * 2)

            If 表示 = 4 Then
                DZ = 表示Ｊ

                backColor = Color.Lavender
                e.Graphics.FillEllipse(New SolidBrush(backColor), cx - DZ, cy - DZ, DZ * 2, DZ * 2)
            End If
        End If
        ' The outer edge and the three ring boundaries are drawn in gray.
        e.Graphics.DrawEllipse(Pens.Gray, 0, 0, Ｗ - 1, Ｈ - 1)
        e.Graphics.DrawEllipse(Pens.Gray, cx - 表示Ｊ, cx - 表示Ｊ, 表示Ｊ * 2, 表示Ｊ * 2)
        e.Graphics.DrawEllipse(Pens.Gray, cx - 表示Ｈ, cx - 表示Ｈ, 表示Ｈ * 2, 表示Ｈ * 2)
        e.Graphics.DrawEllipse(Pens.Gray, cx - 表示Ｆ, cx - 表示Ｆ, 表示Ｆ * 2, 表示Ｆ * 2)

        Dim p0 As Single
        ' p0 is one minute step (6°) in radians. Subtracting 15 steps turns the zero position from
        ' the right to the top.
        p0 = (2 * Math.PI) / 60
        fontS = New Font(Control.DefaultFont.Name, 9 * _scaleX * _scaleY)
        fontM = New Font(Control.DefaultFont.Name, 12 * _scaleX * _scaleY)
        fontL = New Font(Control.DefaultFont.Name, 24 * _scaleX * _scaleY, FontStyle.Bold)
        Dim kk As Integer
        For kk = 1 To 12
            ' A short tick for each hour mark, running inward 5·_scaleX pixels from the edge.
            jx = CInt(cx + Math.Cos(kk * p0 * 5 - p0 * 15) * cy)
            jy = CInt(cy + Math.Sin(kk * p0 * 5 - p0 * 15) * cx)
            Dim jx_s As Integer = CInt(cx + Math.Cos(kk * p0 * 5 - p0 * 15) * (cy - 5 * _scaleX))
            Dim jy_s As Integer = CInt(cy + Math.Sin(kk * p0 * 5 - p0 * 15) * (cx - 5 * _scaleX))
            Dim n_ As Single = 3 * _scaleX
            e.Graphics.DrawLine(New Pen(Color.LightGray, n_), jx, jy, jx_s, jy_s)
            Dim sz As SizeF
            ' 文字列の描画
            sz = e.Graphics.MeasureString(kk, fontS)
            ' Hour numbers 1–12 sit centred at the middle of the minute ring, (表示Ｈ + 表示Ｆ) / 2.
            jx = CInt(cx + Math.Cos(kk * p0 * 5 - p0 * 15) * (表示Ｈ + 表示Ｆ) / 2 - sz.Width / 2)
            jy = CInt(cy + Math.Sin(kk * p0 * 5 - p0 * 15) * (表示Ｈ + 表示Ｆ) / 2 - sz.Height / 2)

            e.Graphics.DrawString(kk, fontS, Brushes.Black, jx, jy)

            ' Minute labels 5–55 go on the outer ring. At the 12 position the value 60 is shown as
            ' 0.
            jr = kk * 5
            If jr = 60 Then jr = 0

            ' 文字列の描画
            sz = e.Graphics.MeasureString(jr, fontS)
            jx = CInt(cx + Math.Cos(kk * p0 * 5 - p0 * 15) * (cx + 表示Ｆ) / 2 - sz.Width / 2)
            jy = CInt(cy + Math.Sin(kk * p0 * 5 - p0 * 15) * (cy + 表示Ｆ) / 2 - sz.Height / 2)

            e.Graphics.DrawString(jr, fontS, Brushes.Black, jx, jy)
        Next kk

        Dim sz1 As SizeF
        ' 文字列の描画
        Dim pm As String = "ＡＭ ＰＭ"

        ' The left half of the AM/PM text is shaded for AM and the right half for PM.
        sz1 = e.Graphics.MeasureString(pm, fontM)
        If _isPm = False Then
            jx = CInt(cx - sz1.Width / 2)
            jy = CInt(cy - sz1.Height)
            e.Graphics.FillRectangle(Brushes.LightBlue, jx - 2, jy, sz1.Width / 2 + 4, sz1.Height)
        Else
            jx = cx
            jy = CInt(cy - sz1.Height)
            e.Graphics.FillRectangle(Brushes.Yellow, jx - 2, jy, sz1.Width / 2 + 4, sz1.Height)
        End If
        jx = CInt(cx - sz1.Width / 2)
        jy = CInt(cy - sz1.Height)
        e.Graphics.DrawString(pm, fontM, Brushes.Black, jx, jy)


        ' The hour hand reaches 表示Ｈ, the minute hand reaches 表示Ｆ, and the second hand reaches the
        ' edge. Each gets arrowheads at its tip.
        jx = CInt(Math.Cos(_hourHand * p0 * 5 - p0 * 15) * 表示Ｈ)
        jy = CInt(Math.Sin(_hourHand * p0 * 5 - p0 * 15) * 表示Ｈ)
        e.Graphics.DrawLine(Pens.Black, cx, cy, cx + jx, cy + jy)
        LINE_kyushakeiClock(cx, cy, jx, jy, _hourHand * p0 * 5 - p0 * 15, Color.Black, 1.0!, e)

        jx = CInt(Math.Cos(_minuteHand * p0 - p0 * 15) * 表示Ｆ)
        jy = CInt(Math.Sin(_minuteHand * p0 - p0 * 15) * 表示Ｆ)
        e.Graphics.DrawLine(Pens.Black, cx, cy, cx + jx, cy + jy)
        LINE_kyushakeiClock(cx, cy, jx, jy, _minuteHand * p0 - p0 * 15, Color.Black, 1.0!, e)

        jx = CInt(Math.Cos(_secondHand * p0 - p0 * 15) * cx)
        jy = CInt(Math.Sin(_secondHand * p0 - p0 * 15) * cy)
        e.Graphics.DrawLine(Pens.Black, cx, cy, cx + jx, cy + jy)
        LINE_kyushakeiClock(cx, cy, jx, jy, _secondHand * p0 - p0 * 15, Color.Black, 1.0!, e)

        ' The hand of the hovered or dragged ring is drawn again, thicker and in the ring's
        ' colour.
        Select Case 表示
            Case 1
                jx = CInt(Math.Cos(_hourHand * p0 * 5 - p0 * 15) * 表示Ｈ)
                jy = CInt(Math.Sin(_hourHand * p0 * 5 - p0 * 15) * 表示Ｈ)
                e.Graphics.DrawLine(New Pen(Color.Purple, 2), cx, cy, cx + jx, cy + jy)
                LINE_kyushakeiClock(cx, cy, jx, jy, _hourHand * p0 * 5 - p0 * 15, Color.Purple, 3.0!, e)
            Case 2
                jx = CInt(Math.Cos(_minuteHand * p0 - p0 * 15) * 表示Ｆ)
                jy = CInt(Math.Sin(_minuteHand * p0 - p0 * 15) * 表示Ｆ)
                e.Graphics.DrawLine(New Pen(Color.Blue, 2), cx, cy, cx + jx, cy + jy)
                LINE_kyushakeiClock(cx, cy, jx, jy, _minuteHand * p0 - p0 * 15, Color.Blue, 3.0!, e)
            Case 3
                jx = CInt(Math.Cos(_secondHand * p0 - p0 * 15) * cx)
                jy = CInt(Math.Sin(_secondHand * p0 - p0 * 15) * cy)
                e.Graphics.DrawLine(New Pen(Color.Red, 2), cx, cy, cx + jx, cy + jy)
                LINE_kyushakeiClock(cx, cy, jx, jy, _secondHand * p0 - p0 * 15, Color.Red, 3.0!, e)
        End Select
        Dim sz0 As SizeF
        Dim pm0 As String = "ＡＭ ＰＭ"


        ' The AM/PM text is drawn again after the hands, outlined in white by four one-pixel
        ' offsets, so the hands cannot cover it.
        sz0 = e.Graphics.MeasureString(pm0, fontM)
        jx = CInt(cx - sz0.Width / 2)
        jy = CInt(cy - sz0.Height)
        e.Graphics.DrawString(pm0, fontM, Brushes.White, jx - 1, jy - 0)
        e.Graphics.DrawString(pm0, fontM, Brushes.White, jx + 1, jy - 0)
        e.Graphics.DrawString(pm0, fontM, Brushes.White, jx - 0, jy - 1)
        e.Graphics.DrawString(pm0, fontM, Brushes.White, jx - 0, jy + 1)
        e.Graphics.DrawString(pm0, fontM, Brushes.Black, jx, jy)


        ' The readout uses a 24-hour value. Hour 3 with _isPm gives 15.
        Dim ho As Integer = _hourHand
        If _isPm = True Then ho = ho + 12

        Dim mi As Integer = _minuteHand
        Dim se As Integer = _secondHand

        ' Each part is padded to two digits. For example, 7 becomes "07", so the result reads like
        ' "15:07:00".
        Dim clockY As String _
            = Strings.Right("00" & CType(ho, String), 2) _
            & ":" & Strings.Right("00" & CType(mi, String), 2) & ":" & Strings.Right("00" & CType(se, String), 2)


        If Mouse_Down = False Then
        Else
            ' During a drag, a bubble shows the dragged value with its unit in the ring's colours.
            Dim h As String = ""
            Dim b As New SolidBrush(Color.Snow)
            Dim c As New SolidBrush(Color.Black)
            Select Case 表示
                Case 1
                    Dim T1 As Integer = _hourHand

                    ' Hour 0 is shown as 12 in the bubble.
                    If T1 = 0 Then T1 = 12
                    h = T1 & "時"
                    ' Adding 30 steps (180°) places the bubble at half of 表示Ｊ, on the side
                    ' opposite the hand.
                    jx = CInt(Math.Cos(_hourHand * p0 * 5 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    jy = CInt(Math.Sin(_hourHand * p0 * 5 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    b = New SolidBrush(Color.MistyRose)
                    c = New SolidBrush(Color.Purple)
                Case 2
                    Dim T1 As Integer = _minuteHand
                    h = T1 & "分"
                    jx = CInt(Math.Cos(_minuteHand * p0 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    jy = CInt(Math.Sin(_minuteHand * p0 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    b = New SolidBrush(Color.LightCyan)
                    c = New SolidBrush(Color.Blue)
                Case 3
                    Dim T1 As Integer = _secondHand
                    h = T1 & "秒"
                    jx = CInt(Math.Cos(_secondHand * p0 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    jy = CInt(Math.Sin(_secondHand * p0 - p0 * 15 + p0 * 30) * 表示Ｊ / 2)
                    b = New SolidBrush(Color.LightPink)
                    c = New SolidBrush(Color.Red)
            End Select
            jx = jx + cx
            jy = jy + cy
            ' The bubble circle is sized from the width of "00秒", so it is the same size for every
            ' unit.
            Dim szMS As SizeF = e.Graphics.MeasureString("00秒", fontM)
            Dim szM0 As Integer = CInt(szMS.Width / 2)
            e.Graphics.FillEllipse(b, jx - szM0, jy - szM0, szMS.Width, szMS.Width)

            szMS = e.Graphics.MeasureString(h, fontM)
            jx = CInt(jx - szMS.Width / 2)
            jy = CInt(jy - szMS.Height / 2)
            e.Graphics.DrawString(h, fontM, c, jx, jy)
        End If
        Dim F As SolidBrush
        ' The digital readout is gray with alpha 108 during a drag and 160 otherwise.
        F = New SolidBrush(Color.FromArgb(128 - 20, 128, 128, 128))
        If Mouse_Down = False Then
            F = New SolidBrush(Color.FromArgb(128 + 32, 128, 128, 128))
        End If
        Dim sz0ms As SizeF
        ' 文字列の描画

        sz0ms = e.Graphics.MeasureString(clockY, fontL)
        jx = CInt(cx - sz0ms.Width / 2)
        jy = CInt(cy + sz0ms.Height / 2)
        e.Graphics.DrawString(clockY, fontL, F, jx, jy)
        fontS.Dispose()
        fontM.Dispose()
        fontL.Dispose()
    End Sub


    ''' <summary>
    ''' Returns the direction from (x0,y0) to (x1,y1) in degrees, from 0 up to 360. 0 points right
    ''' and the angle grows clockwise on screen, because y grows downward.
    ''' </summary>
    Private Function LINE_angleClock(ByVal x0, ByVal y0, ByVal x1, ByVal y1)
        Dim rad As Single
        Dim angle As Single

        ' The atan ratio is (y1−y0)/(x1−x0), which only gives −90..90. The branches below pick the
        ' correct half. When x0 = x1, the division gives ±infinity, so straight below comes out as
        ' 90 and straight above as 270.
        rad = Math.Atan(-(y0 - y1) / -(x0 - x1))
        angle = CSng(rad * 180 / Math.PI)
        angle = angle + 0.001
        If angle < 0 Then angle = angle + 360
        If angle > 360 Then angle = angle - 360
        ' Points to the left get 180 added. A point up-right, such as offset (10,−10), goes from
        ' −44.999 to 315.001 in the fold, picks up 360 here, and is brought back to 315.001 at the
        ' end.
        If (y0 - y1) >= 0 Then
            If (x0 - x1) > 0 Then
                angle = angle + 180
            ElseIf (x0 - x1) < 0 Then
                angle = angle + 360
            End If
        Else
            If (x0 - x1) > 0 Then
                angle = angle + 180
            ElseIf (x0 - x1) < 0 Then
                angle = angle + 0
            End If
        End If
        ' A point at the centre itself returns 0.
        If (y0 = y1) And (x0 = x1) Then
            angle = 0
        End If
        If angle >= 360 Then
            angle = angle - 360
        End If

        Return (angle)
    End Function


    ''' <summary>
    ''' Draws two arrowhead strokes from the hand tip (px+vx, py+vy). They point back along the hand
    ''' at ±20° from the reversed direction.
    ''' </summary>
    Private Sub LINE_kyushakeiClock(ByVal px As Single, ByVal py As Single, ByVal vx As Single, ByVal vy As Single, ByVal angle As Single, ByVal color As Color, ByVal penwidth As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim jx As Single
        Dim jy As Single
        Dim jx2 As Single
        Dim jy2 As Single
        Dim VL As Single
        Dim jaz As Single = angle + 20 * (Math.PI / 180) + Math.PI
        Dim jay As Single = angle - 20 * (Math.PI / 180) + Math.PI
        ' The stroke length scales with the centre coordinate. With cx 100, each stroke is 10
        ' pixels long.
        VL = px / 10

        jx = CSng(Math.Cos(jaz) * VL)
        jy = CSng(Math.Sin(jaz) * VL)
        jx2 = CSng(Math.Cos(jay) * VL)
        jy2 = CSng(Math.Sin(jay) * VL)
        e.Graphics.DrawLine(New Pen(color, penwidth), px + vx, py + vy, px + vx + jx, py + vy + jy)
        e.Graphics.DrawLine(New Pen(color, penwidth), px + vx, py + vy, px + vx + jx2, py + vy + jy2)
    End Sub

    ''' <summary>
    ''' Sets the hands to the current time plus the given number of minutes, then repaints and
    ''' rebuilds _startDate.
    ''' </summary>
    Private Sub Reset11(ByVal mininum As Integer)

        Dim now_f As Date
        now_f = Now
        now_f = DateAdd(DateInterval.Minute, mininum, now_f)
        Dim hr0 As Integer
        hr0 = now_f.Hour
        ' The 24-hour value is split into 0–11 plus the PM flag. For example, 13:05 gives hour 1
        ' with PM.
        If hr0 >= 12 Then
            _isPm = True
            _hourHand = hr0 - 12
        Else
            _isPm = False
            _hourHand = hr0
        End If
        _minuteHand = now_f.Minute
        _secondHand = now_f.Second
        ClockBox.Refresh()
        扇形係数設定()
    End Sub

    Private Sub 現在時刻に設定ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetNowItem.Click
        Reset11(0)
    End Sub

    Private Sub 現在の時刻１分後に設定ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PlusOneItem.Click
        Reset11(1)
    End Sub
    Private Sub 現在の時刻１分後に設定ToolStripMenuItem_Click5(sender As System.Object, e As System.EventArgs) Handles PlusFiveItem.Click
        Reset11(5)
    End Sub
    Private Sub 閉じるToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each tick adds one idle count. Any of the handlers that reset MenuTime postpone the close.
    ''' </summary>
    Private Sub TimerT時刻更新_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ticker.Tick
        MenuTime = MenuTime + 1
        If MenuTime >= 25 Then
            Me.Close()
        End If
    End Sub

    Private Sub PictureBoxClock_Move(sender As Object, e As System.EventArgs) Handles Me.Move

        MenuTime = 0
    End Sub
    Private Sub ContextMenuStrip_Clock_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles ClockMenu.Paint
        MenuTime = 0
    End Sub

    Private Sub DateTimePicker1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DatePicker.MouseDown
        ' Pressing on the picker sets the count to -100, which allows 125 ticks before the form
        ' closes.
        MenuTime = -100
    End Sub

    Private Sub DateTimePicker1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DatePicker.MouseMove
        MenuTime = 0
    End Sub


    ''' <summary>
    ''' Any date change, including those made by the scroll handlers and the today label, rebuilds
    ''' _startDate.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles DatePicker.ValueChanged
        MenuTime = 0
        扇形係数設定()
    End Sub

    ''' <summary>
    ''' Puts the picked date and the hands into _startDate, which the caller reads when the dialog
    ''' closes. An hour hand of 12 (noon from the caller) stays 12.
    ''' </summary>
    Private Sub 扇形係数設定()
        Dim h As Integer = _hourHand
        ' For example, _hourHand 3 with _isPm gives 15.
        If _isPm And h < 12 Then h = h + 12
        _startDate = New DateTime(DatePicker.Value.Year, DatePicker.Value.Month, DatePicker.Value.Day, h, _minuteHand, _secondHand)
    End Sub

    Private showN As Integer
    Private showY As Integer
    Private showT As Integer

    ''' <summary>
    ''' The labels are refreshed at once so they update while a scroll bar is being dragged.
    ''' </summary>
    Private Sub FormatDay()
        YearLabel.Text = showN & "年"
        MonthLabel.Text = showY & "月"
        DayLabel.Text = showT & "日"
        YearLabel.Refresh()
        MonthLabel.Refresh()
        DayLabel.Refresh()
    End Sub

    ''' <summary>
    ''' Year scrolling is capped at 2099, and the day is reduced until the date exists. For example,
    ''' February 29 moved from 2024 to 2023 becomes the 28th.
    ''' </summary>
    Private Sub HScrollBar1_Scroll(sender As Object, e As System.Windows.Forms.ScrollEventArgs) Handles YearScroll.Scroll
        showN = YearScroll.Value
        If showN > 2099 Then showN = 2099
        Dim Day1 As DateTime
        ' The loop relies on the DateTime constructor throwing for days the month does not have.
        While True
            Try
                Day1 = New DateTime(showN, showY, showT)
                Exit While
            Catch ex As Exception
                showT = showT - 1
            End Try
        End While
        MenuTime = 0

        Dim d As DateTime
        d = New DateTime(showN, showY, showT)
        DatePicker.Value = d
        FormatDay()
    End Sub

    Private Sub HScrollBar月_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles MonthScroll.Scroll
        showY = MonthScroll.Value
        While True
            Try
                Dim Day1 As DateTime
                Day1 = New DateTime(showN, showY, showT)
                Exit While
            Catch ex As Exception
                ' For February, a day above 28 drops by one each pass. Day 31 goes to 30, then 29,
                ' and stops at 29 in a leap year. For other months, 31 becomes 30.
                If showY = 2 Then
                    If showT > 28 Then showT = showT - 1
                ElseIf showT = 31 Then
                    showT = 30
                End If
            End Try
        End While
        MenuTime = 0
        Dim d As DateTime
        d = New DateTime(showN, showY, showT)
        DatePicker.Value = d
        FormatDay()
    End Sub

    Private Sub HScrollBar日_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles DayScroll.Scroll
        ' A day past the month's end is stepped down until it exists. For example, 31 in April
        ' becomes 30.
        showT = DayScroll.Value
        While True
            Try
                Dim Day1 As DateTime
                Day1 = New DateTime(showN, showY, showT)
                Exit While
            Catch ex As Exception
                showT = showT - 1
            End Try
        End While
        MenuTime = 0

        Dim d As DateTime
        d = New DateTime(showN, showY, showT)
        DatePicker.Value = d
        FormatDay()
    End Sub

    ''' <summary>
    ''' Sets only the picker date to today. The hands are left unchanged.
    ''' </summary>
    Private Sub Label今日_Click(sender As System.Object, e As System.EventArgs) Handles TodayLabel.Click
        Dim n As DateTime
        n = Now
        Dim d As DateTime
        d = New DateTime(n.Year, Now.Month, Now.Day)
        DatePicker.Value = d
    End Sub

    ''' <summary>
    ''' Sets the hands to the current time, split into a 0–11 hour and the PM flag, and does not
    ''' change the date.
    ''' </summary>
    Private Sub Label日付_now_Click(sender As Object, e As System.EventArgs) Handles NowLabel.Click
        Dim mc2 As Boolean = False


        Dim h0 As Integer = Now.Hour
        Dim m0 As Integer = Now.Minute
        Dim s0 As Integer = Now.Second

        If h0 >= 12 Then
            h0 = h0 - 12
            mc2 = True
        End If
        _hourHand = h0
        _minuteHand = m0
        _secondHand = s0

        _isPm = mc2
        ClockBox.Refresh()
        扇形係数設定()
    End Sub
End Class
End Namespace
