' Draws an analog clock face with hour, minute and second hands in a picture box, and lets buttons
' set the displayed time to now or a few minutes ahead. UpdateTime writes the time into the shared
' fields Hour12, IsPm, Minute and Second and then calls Refresh, which runs PaintClock. PaintClock
' reads those fields together with the ring radii, ActiveRing, IsDragging and the scale factors,
' and calls DrawArrowHead at each hand tip. The three ring radii split the face into bands: hour
' numbers sit between the middle and outer rings, and minute numbers sit between the outer ring
' and the edge. CalculateAngle turns a pair of points into a clockwise screen angle in degrees.
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The highlight widths in PaintClock are differences of these radii and half the picture
    ''' width, so the radii are expected to grow from inner to middle to outer and stay below half
    ''' the width.
    ''' </summary>
    Private InnerRingRadius As Integer
    Private MiddleRingRadius As Integer
    Private OuterRingRadius As Integer
    ''' <summary>
    ''' In PaintClock, 1 selects the hour band, 2 the minute band and 3 the second band, and 4 fills
    ''' the inner disc. Any other value draws no band highlight and no colored hand.
    ''' </summary>
    Private ActiveRing As Integer
    ''' <summary>
    ''' UpdateTime keeps this in 0 to 11, so noon and midnight are both stored as 0 and told apart
    ''' by IsPm.
    ''' </summary>
    Public Hour12 As Integer
    Public Minute As Integer
    Public Second As Integer
    Private IsDragging As Boolean
    Public IsPm As Boolean
    ''' <summary>
    ''' The font sizes are multiplied by both factors. Tick length and tick pen width use only
    ''' ScaleX.
    ''' </summary>
    Public ScaleX As Single
    Public ScaleY As Single
    Private RepaintCounter As Integer

    Private Sub PaintClock(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DropPictureBox.Paint
        Dim smallFont As Font
        Dim middleFont As Font
        Dim largeFont As Font
        Dim displayHour As Integer
        Dim displayMinute As Integer
        Dim centerX As Integer
        Dim centerY As Integer
        Dim width As Integer
        Dim height As Integer
        ' Every position below is relative to the picture box center. The second hand and the
        ' minute numbers use centerX and centerY separately, so they follow an ellipse if the box
        ' is not square.
        width = DropPictureBox.Width
        height = DropPictureBox.Height
        centerX = CInt(width / 2)
        centerY = CInt(height / 2)

        Dim displaySecond As Integer
        Dim timeText As String
        Dim stepAngle As Single
        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim ringColor As Color
        Dim ringRadius As Integer
        Dim ringWidth As Integer

        ' The band highlight is drawn first so that the gray rings, numbers and hands are painted
        ' over it. It is skipped entirely while dragging.
        If Not IsDragging Then
            ringColor = Color.White
            If ActiveRing = 1 Then
                ringRadius = CInt((InnerRingRadius + MiddleRingRadius) / 2)
                ringWidth = MiddleRingRadius - InnerRingRadius
                ringColor = Color.MistyRose
            ElseIf ActiveRing = 2 Then
                ringRadius = CInt((MiddleRingRadius + OuterRingRadius) / 2)
                ringWidth = OuterRingRadius - MiddleRingRadius
                ringColor = Color.LightCyan
            ElseIf ActiveRing = 3 Then
                ringRadius = CInt((OuterRingRadius + centerX) / 2)
                ringWidth = centerX - OuterRingRadius
                ringColor = Color.LightPink
            End If
            ' When ActiveRing is not 1, 2 or 3, ringRadius and ringWidth stay 0, so this call
            ' draws an empty white ellipse.
            e.Graphics.DrawEllipse(New Pen(ringColor, ringWidth), centerX - ringRadius, centerY - ringRadius, ringRadius * 2, ringRadius * 2)
            If ActiveRing = 4 Then
                ringRadius = InnerRingRadius
                ringColor = Color.Lavender
                e.Graphics.FillEllipse(New SolidBrush(ringColor), centerX - ringRadius, centerY - ringRadius, ringRadius * 2, ringRadius * 2)
            End If
        End If

        ' The size is reduced by one pixel so that the right and bottom edges of the outline stay
        ' inside the control.
        e.Graphics.DrawEllipse(Pens.Gray, 0, 0, width - 1, height - 1)
        e.Graphics.DrawEllipse(Pens.Gray, centerX - InnerRingRadius, centerY - InnerRingRadius, InnerRingRadius * 2, InnerRingRadius * 2)
        e.Graphics.DrawEllipse(Pens.Gray, centerX - MiddleRingRadius, centerY - MiddleRingRadius, MiddleRingRadius * 2, MiddleRingRadius * 2)
        e.Graphics.DrawEllipse(Pens.Gray, centerX - OuterRingRadius, centerY - OuterRingRadius, OuterRingRadius * 2, OuterRingRadius * 2)

        ' Sixty of these steps make a full turn (60 × 0.10471976 ≈ 6.2832), so one step is one
        ' minute or one second of dial travel. Five steps are one hour.
        stepAngle = 0.10471976

        '***********数字フォントの設定と時刻のセット

        smallFont = New Font(DefaultFont.Name, 9 * ScaleX * ScaleY)
        middleFont = New Font(DefaultFont.Name, 12 * ScaleX * ScaleY)
        largeFont = New Font(DefaultFont.Name, 24 * ScaleX * ScaleY, FontStyle.Bold)

        Dim penWidth As Single
        Dim i As Integer
        Dim minuteLabel As Integer
        Dim labelSize As Object
        For i = 1 To 12
            ' The angle i×5 steps minus 15 steps puts 0 at the top, because screen y grows
            ' downward. For example, i = 3 gives 15 − 15 = 0 radians, which points right to three
            ' o'clock. The tick runs from the edge inward by 5×ScaleX.
            x1 = CInt(centerX + Math.Cos(i * stepAngle * 5 - stepAngle * 15) * centerX)
            y1 = CInt(centerY + Math.Sin(i * stepAngle * 5 - stepAngle * 15) * centerY)
            x2 = CInt(centerX + Math.Cos(i * stepAngle * 5 - stepAngle * 15) * (centerX - 5 * ScaleX))
            y2 = CInt(centerY + Math.Sin(i * stepAngle * 5 - stepAngle * 15) * (centerY - 5 * ScaleX))
            penWidth = 3 * ScaleX
            e.Graphics.DrawLine(New Pen(Color.LightGray, penWidth), x1, y1, x2, y2)

            labelSize = e.Graphics.MeasureString(CStr(i), smallFont)
            ' Each number is centered on the midpoint between the middle and outer rings by
            ' subtracting half of its measured size.
            x1 = centerX + Math.Cos(i * stepAngle * 5 - stepAngle * 15) * (MiddleRingRadius + OuterRingRadius) / 2 - labelSize.Width / 2
            y1 = centerY + Math.Sin(i * stepAngle * 5 - stepAngle * 15) * (MiddleRingRadius + OuterRingRadius) / 2 - labelSize.Height / 2
            e.Graphics.DrawString(CStr(i), smallFont, Brushes.Black, x1, y1)

            minuteLabel = i * 5
            ' The twelve o'clock position is labeled 0 minutes, not 60.
            If minuteLabel = 60 Then
                minuteLabel = 0
            End If
            labelSize = e.Graphics.MeasureString(CStr(minuteLabel), smallFont)
            x1 = centerX + Math.Cos(i * stepAngle * 5 - stepAngle * 15) * (centerX + OuterRingRadius) / 2 - labelSize.Width / 2
            y1 = centerY + Math.Sin(i * stepAngle * 5 - stepAngle * 15) * (centerY + OuterRingRadius) / 2 - labelSize.Height / 2
            e.Graphics.DrawString(CStr(minuteLabel), smallFont, Brushes.Black, x1, y1)
        Next i

        Dim ampmSize As Object
        Dim ampmText As String = "ＡＭ ＰＭ"
        ampmSize = e.Graphics.MeasureString(ampmText, middleFont)
        Dim fillBrush As SolidBrush
        Dim textBrush As SolidBrush
        Dim halfWidth As Integer
        Dim markSize As Object
        Dim labelValue As Integer
        Dim labelText As String
        Dim shadeBrush As SolidBrush
        Dim timeSize As Object

        ' Highlights the left half of the measured "AM PM" text for AM and the right half for PM.
        ' Each rectangle is padded 2 pixels on both sides.
        If Not IsPm Then
            x1 = centerX - ampmSize.Width / 2
            y1 = centerY - ampmSize.Height
            e.Graphics.FillRectangle(Brushes.LightBlue, x1 - 2, y1, ampmSize.Width / 2 + 4, ampmSize.Height)
        Else
            x1 = centerX
            y1 = centerY - ampmSize.Height
            e.Graphics.FillRectangle(Brushes.Yellow, x1 - 2, y1, ampmSize.Width / 2 + 4, ampmSize.Height)
        End If
        x1 = centerX - ampmSize.Width / 2
        y1 = centerY - ampmSize.Height
        e.Graphics.DrawString(ampmText, middleFont, Brushes.Black, x1, y1)

        ' The hour hand moves in whole-hour steps only, because its angle ignores Minute. It
        ' reaches the middle ring.
        x1 = CInt(Math.Cos(Hour12 * stepAngle * 5 - stepAngle * 15) * MiddleRingRadius)
        y1 = CInt(Math.Sin(Hour12 * stepAngle * 5 - stepAngle * 15) * MiddleRingRadius)
        e.Graphics.DrawLine(Pens.Black, centerX, centerY, centerX + x1, centerY + y1)
        DrawArrowHead(centerX, centerY, x1, y1, Hour12 * stepAngle * 5 - stepAngle * 15, Color.Black, 1, e)

        ' The minute hand reaches the outer ring. The second hand below reaches the face edge.
        x1 = CInt(Math.Cos(Minute * stepAngle - stepAngle * 15) * OuterRingRadius)
        y1 = CInt(Math.Sin(Minute * stepAngle - stepAngle * 15) * OuterRingRadius)
        e.Graphics.DrawLine(Pens.Black, centerX, centerY, centerX + x1, centerY + y1)
        DrawArrowHead(centerX, centerY, x1, y1, Minute * stepAngle - stepAngle * 15, Color.Black, 1, e)

        x1 = CInt(Math.Cos(Second * stepAngle - stepAngle * 15) * centerX)
        y1 = CInt(Math.Sin(Second * stepAngle - stepAngle * 15) * centerY)
        e.Graphics.DrawLine(Pens.Black, centerX, centerY, centerX + x1, centerY + y1)
        DrawArrowHead(centerX, centerY, x1, y1, Second * stepAngle - stepAngle * 15, Color.Black, 1, e)

        ' The hand of the active band is drawn again over the black one, in a thicker colored pen
        ' with a heavier arrow head.
        Select Case ActiveRing
            Case 1
                x1 = CInt(Math.Cos(Hour12 * stepAngle * 5 - stepAngle * 15) * MiddleRingRadius)
                y1 = CInt(Math.Sin(Hour12 * stepAngle * 5 - stepAngle * 15) * MiddleRingRadius)
                e.Graphics.DrawLine(New Pen(Color.Purple, 2), centerX, centerY, centerX + x1, centerY + y1)
                DrawArrowHead(centerX, centerY, x1, y1, Hour12 * stepAngle * 5 - stepAngle * 15, Color.Purple, 3, e)
            Case 2
                x1 = CInt(Math.Cos(Minute * stepAngle - stepAngle * 15) * OuterRingRadius)
                y1 = CInt(Math.Sin(Minute * stepAngle - stepAngle * 15) * OuterRingRadius)
                e.Graphics.DrawLine(New Pen(Color.Blue, 2), centerX, centerY, centerX + x1, centerY + y1)
                DrawArrowHead(centerX, centerY, x1, y1, Minute * stepAngle - stepAngle * 15, Color.Blue, 3, e)
            Case 3
                x1 = CInt(Math.Cos(Second * stepAngle - stepAngle * 15) * centerX)
                y1 = CInt(Math.Sin(Second * stepAngle - stepAngle * 15) * centerY)
                e.Graphics.DrawLine(New Pen(Color.Red, 2), centerX, centerY, centerX + x1, centerY + y1)
                DrawArrowHead(centerX, centerY, x1, y1, Second * stepAngle - stepAngle * 15, Color.Red, 3, e)
        End Select

        ' The AM/PM text is repainted last with a one-pixel white outline in four directions, so
        ' it stays readable where a hand crosses it.
        x1 = centerX - ampmSize.Width / 2
        y1 = centerY - ampmSize.Height
        e.Graphics.DrawString(ampmText, middleFont, Brushes.White, x1 - 1, y1 - 0)
        e.Graphics.DrawString(ampmText, middleFont, Brushes.White, x1 + 1, y1 - 0)
        e.Graphics.DrawString(ampmText, middleFont, Brushes.White, x1 - 0, y1 - 1)
        e.Graphics.DrawString(ampmText, middleFont, Brushes.White, x1 - 0, y1 + 1)
        e.Graphics.DrawString(ampmText, middleFont, Brushes.Black, x1, y1)

        displayHour = Hour12
        ' Converts back to 24-hour form for the digital readout. For example, Hour12 = 3 with IsPm
        ' gives 15, and midnight stays 0.
        If IsPm Then
            displayHour = displayHour + 12
        End If
        displayMinute = Minute
        displaySecond = Second
        ' Each part is zero-padded by prefixing "00" and keeping the last two characters. For
        ' example, 7 becomes "007" and then "07".
        timeText = Strings.Right("00" & CStr(displayHour), 2) & ":" & Strings.Right("00" & CStr(displayMinute), 2) & ":" & Strings.Right("00" & CStr(displaySecond), 2)

        If Not IsDragging Then
        Else
            labelText = ""
            fillBrush = New SolidBrush(Color.Snow)
            textBrush = New SolidBrush(Color.Black)
            Select Case ActiveRing
                Case 1
                    labelValue = Hour12
                    ' The drag label shows the 12-hour face value, so a stored 0 reads as 12.
                    If labelValue = 0 Then
                        labelValue = 12
                    End If
                    labelText = CStr(labelValue) & "時"
                    ' Adding 30 steps turns the angle by half a circle, so the label sits opposite
                    ' the hand at half the inner radius and does not cover it.
                    x1 = CInt(Math.Cos(Hour12 * stepAngle * 5 - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    y1 = CInt(Math.Sin(Hour12 * stepAngle * 5 - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    fillBrush = New SolidBrush(Color.MistyRose)
                    textBrush = New SolidBrush(Color.Purple)
                Case 2
                    labelValue = Minute
                    labelText = CStr(labelValue) & "分"
                    x1 = CInt(Math.Cos(Minute * stepAngle - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    y1 = CInt(Math.Sin(Minute * stepAngle - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    fillBrush = New SolidBrush(Color.LightCyan)
                    textBrush = New SolidBrush(Color.Blue)
                Case 3
                    labelValue = Second
                    labelText = CStr(labelValue) & "秒"
                    x1 = CInt(Math.Cos(Second * stepAngle - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    y1 = CInt(Math.Sin(Second * stepAngle - stepAngle * 15 + stepAngle * 30) * InnerRingRadius / 2)
                    fillBrush = New SolidBrush(Color.LightPink)
                    textBrush = New SolidBrush(Color.Red)
            End Select
            x1 = x1 + centerX
            y1 = y1 + centerY
            ' The disc is sized from the widest likely label, "00秒", so every unit gets the same
            ' circle. The text is then centered on it using its own measured size.
            markSize = e.Graphics.MeasureString("00秒", middleFont)
            halfWidth = markSize.Width / 2
            e.Graphics.FillEllipse(fillBrush, x1 - halfWidth, y1 - halfWidth, markSize.Width, markSize.Width)
            markSize = e.Graphics.MeasureString(labelText, middleFont)
            x1 = x1 - markSize.Width / 2
            y1 = y1 - markSize.Height / 2
            e.Graphics.DrawString(labelText, middleFont, textBrush, x1, y1)
        End If

        ' The digital time is drawn in translucent gray, lighter while dragging (alpha 108) than
        ' at rest (alpha 160). It is placed below the center.
        shadeBrush = New SolidBrush(Color.FromArgb(108, 128, 128, 128))
        If Not IsDragging Then
            shadeBrush = New SolidBrush(Color.FromArgb(160, 128, 128, 128))
        End If
        timeSize = e.Graphics.MeasureString(timeText, largeFont)
        x1 = centerX - timeSize.Width / 2
        y1 = centerY + timeSize.Height / 2
        e.Graphics.DrawString(timeText, largeFont, shadeBrush, x1, y1)
        ' The fonts are created fresh on every paint because the scale can change, so they are
        ' released here to avoid piling up handles.
        smallFont.Dispose()
        middleFont.Dispose()
        largeFont.Dispose()
    End Sub

    ''' <summary>
    ''' The parameters are Object, so the arithmetic is late-bound. The result is the direction from
    ''' point 1 to point 2 in degrees, measured clockwise on screen from the right, in the range 0
    ''' up to 360.
    ''' </summary>
    Private Function CalculateAngle(ByVal x1 As Object, ByVal y1 As Object, ByVal x2 As Object, ByVal y2 As Object) As Object
        Dim angle As Single     '円周率を扇の角度に変換
        Dim radian As Single     '円周率からの算出値

        ' Both negations cancel, so this is the arctangent of dy/dx, which only gives −90 to 90
        ' degrees. The sign tests below pick the correct half-circle.
        radian = Math.Atan(-(y1 - y2) / -(x1 - x2))
        angle = radian * 180 / Math.PI
        angle = angle + 0.001     ' 念のため

        '***** ここからが角度修正　しっかり考えて数字を取っては見たが、まだ怪しいかも

        If angle < 0 Then angle = angle + 360
        If angle > 360 Then angle = angle - 360
        ' Example: (x1, y1) = (10, 0) and (x2, y2) = (0, 0). The arctangent is 0, then 0.001 is
        ' added, and this branch adds 180, giving about 180, which points left.
        If (y1 - y2) >= 0 Then
            If (x1 - x2) > 0 Then
                angle = angle + 180
            ElseIf (x1 - x2) < 0 Then
                angle = angle + 360
            End If
        Else
            If (x1 - x2) > 0 Then
                angle = angle + 180
            ElseIf (x1 - x2) < 0 Then
                angle = angle + 0
            End If
        End If
        ' Identical points have no direction, so 0 is returned.
        If y1 = y2 And x1 = x2 Then angle = 0
        If angle >= 360 Then angle = angle - 360
        Return angle
    End Function

    Private Sub DrawArrowHead(ByVal centerX As Single, ByVal centerY As Single, ByVal offsetX As Single, ByVal offsetY As Single, ByVal angle As Single, ByVal lineColor As Color, ByVal lineWidth As Single, ByVal e As System.Windows.Forms.PaintEventArgs)
        '*********************************************************************************************************
        '*　プロシージャ名：針の先の矢印を描画するサブルーチン
        '*　引数：　　　　centerX　　単精度　'中心のX座標
        '*　　　　　　　　centerY　　単精度　'中心のY座標
        '*　　　　　　　　offsetX　　単精度　'針のX座標
        '*　　　　　　　　offsetY　　単精度　'針のY座標
        '*　　　　　　　　angle　　　単精度　'針の角度
        '*　　　　　　　　lineColor　色
        '*　戻り値：なし
        '*　処理の概要：
        '*　　　作業内容：ラインを二本描く
        '*********************************************************************************************************
        Dim arrowLength As Single
        ' Each barb is turned 20 degrees (0.349 rad) off the hand direction and then half a turn,
        ' so both barbs point back toward the center from the tip.
        Dim leftAngle As Single = angle + 0.3490658503988659 + Math.PI
        Dim rightAngle As Single = angle - 0.3490658503988659 + Math.PI
        ' The barb length is a tenth of the center coordinate. For example, centerX = 100 gives
        ' 10-pixel barbs, whatever the hand length.
        arrowLength = centerX / 10
        Dim leftX As Single = Math.Cos(leftAngle) * arrowLength
        Dim rightX As Single
        Dim leftY As Single = Math.Sin(leftAngle) * arrowLength
        rightX = Math.Cos(rightAngle) * arrowLength
        Dim rightY As Single = Math.Sin(rightAngle) * arrowLength
        ' The lines start at the tip, which is the center plus the hand offset.
        e.Graphics.DrawLine(New Pen(lineColor, lineWidth), centerX + offsetX, centerY + offsetY, centerX + offsetX + leftX, centerY + offsetY + leftY)
        e.Graphics.DrawLine(New Pen(lineColor, lineWidth), centerX + offsetX, centerY + offsetY, centerX + offsetX + rightX, centerY + offsetY + rightY)
    End Sub

    Private Sub UpdateTime(ByVal minutes As Integer)
        Dim currentTime As DateTime = Now
        '*** 時間セット

        currentTime = DateAdd(DateInterval.Minute, minutes, currentTime)

        Dim hourValue As Object

        hourValue = currentTime.Hour
        ' Hours 12 to 23 map to 0 to 11 with IsPm set. For example, 12 gives Hour12 = 0 with PM.
        If hourValue >= 12 Then
            IsPm = True
            Hour12 = hourValue - 12
        Else
            IsPm = False
            Hour12 = hourValue
        End If
        Minute = currentTime.Minute
        Second = currentTime.Second
        ' Refresh repaints immediately, so PaintClock draws the new field values at once.
        DropPictureBox.Refresh()
    End Sub

    Private Sub OnNowClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NowButton.Click
        UpdateTime(0)
    End Sub

    Private Sub OnPlusOneMinuteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlusOneMinuteButton.Click
        UpdateTime(1)
    End Sub

    Private Sub OnPlusFiveMinutesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlusFiveMinutesButton.Click
        UpdateTime(5)
    End Sub

    Private Sub OnExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' RepaintCounter is cleared each time the background picture box paints.
    ''' </summary>
    Private Sub ResetFrameCount(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BackgroundPictureBox.Paint
        RepaintCounter = 0
    End Sub

    Private Sub OnInsertClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertButton.Click
        ' The insert runs only when ContainsCurrentEntry returns False, so pressing the button
        ' again for the same entry adds nothing.
        If Not ContainsCurrentEntry() Then
            InsertCurrentEntry()
        End If
    End Sub

    Private Sub OnDeleteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        DeleteCurrentEntry()
    End Sub
End Class
