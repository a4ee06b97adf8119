' Renders strings of digits as seven-segment LED style images with GDI+. Every constructor calls
' FillByteArray, which builds the table of segments each digit 0 to 9 lights. CreateLEDDisplay
' then walks the string and asks CreateLEDDigit for one small bitmap per character, copying each
' one side by side into a single bitmap that is one character high. Digits take characterSizex
' pixels and ':' and '.' take 4 px cells. The colours, sizes and table are set only during
' construction and only read afterwards. Errors show a message box and return a placeholder bitmap
' instead of being thrown.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Class LEDImage

    ''' <summary>
    ''' Used when a constructor is not given sizes. A 31 x 31 cell leaves the middle segment centred
    ''' on row 15, because 31 \ 2 = 15.
    ''' </summary>
    Private Const defaultCharacterSizex As Integer = 31
    Private Const defaultCharacterSizey As Integer = 31
    ''' <summary>
    ''' Ten arrays of seven 0/1 flags, indexed first by digit and then by segment. The segments are
    ''' 0 top, 1 upper left, 2 upper right, 3 middle, 4 lower left, 5 lower right and 6 bottom.
    ''' </summary>
    Private locationOfLEDs As Byte()()
    Private characterSizex As Integer = defaultCharacterSizex
    Private characterSizey As Integer = defaultCharacterSizey
    ''' <summary>
    ''' Each lit segment is three parallel one-pixel lines: the inner colour draws the middle line
    ''' and the outer colour draws the two lines on either side. The colon and dot are filled with
    ''' the outer colour only.
    ''' </summary>
    Private outerColor As Color
    Private innerColor As Color
    ''' <summary>
    ''' Draws all three lines of an unlit segment, so the unlit outline of 8 stays visible behind
    ''' each digit.
    ''' </summary>
    Private notactiveColor As Color

    ''' <summary>
    ''' Neither of the two shorter constructors assigns notactiveColor, so unlit segments are drawn
    ''' with the default Color value.
    ''' </summary>
    Public Sub New()
        innerColor = Color.Green
        outerColor = Color.SeaGreen
        FillByteArray()
    End Sub

    Public Sub New(ByVal LEDinnerColor As Color, ByVal LEDouterColor As Color)
        innerColor = LEDinnerColor
        outerColor = LEDouterColor
        FillByteArray()
    End Sub

    ''' <summary>
    ''' The sizes set the digit cell and also the bitmap height. Segment coordinates are computed
    ''' from them, so cells much smaller than about 10 px make the segment lines overlap or invert.
    ''' </summary>
    Public Sub New(ByVal LEDinnerColor As Color, ByVal LEDouterColor As Color, ByVal LEDnotactiveColor As Color, ByVal chSizex As Int32, ByVal chsizey As Int32)
        Try
            characterSizex = chSizex
            characterSizey = chsizey
            innerColor = LEDinnerColor
            outerColor = LEDouterColor
            notactiveColor = LEDnotactiveColor
            FillByteArray()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the whole display by placing one cell per character at a running x offset. The caller
    ''' owns the returned image. Any exception, for example from a character that is not a digit,
    ''' ':' or '.', is shown in a message box and produces the 1 x 1 placeholder.
    ''' </summary>
    Public Function CreateLEDDisplay(ByVal number As String) As Image
        Try
            Dim startPos As Int32 = 0
            Dim slength As Int32 = number.Length
            ' Every character is a full digit wide, except ':' and '.', which advance only 4 px.
            ' For "12:34" at size 31 the bitmap is 128 px wide.
            Dim bm As Image = New Bitmap((slength * characterSizex) - (number.Split(":"c, "."c).Length - 1) * (characterSizex - 4), characterSizey)
            Dim gr As Graphics = Graphics.FromImage(bm)
            Dim i As Int32
            For i = 0 To slength - 1
                ' The separators are passed to CreateLEDDigit as the marker values -1 and -2 with
                ' a 4 px width, which matches the 4 px per separator that the bitmap width formula
                ' allows for.
                If number.Substring(i, 1) = ":" Then
                    Dim colon As Image = CreateLEDDigit(-1, 4, characterSizey)
                    gr.DrawImage(colon, startPos, 0)
                    colon.Dispose()
                    startPos += 4
                ElseIf number.Substring(i, 1) = "." Then
                    Dim dot As Image = CreateLEDDigit(-2, 4, characterSizey)
                    gr.DrawImage(dot, startPos, 0)
                    dot.Dispose()
                    startPos += 4
                Else
                    ' Convert.ToInt32 on a single character yields 0 to 9 for a digit and throws
                    ' for a letter or space. A throw abandons the partly drawn bitmap and falls
                    ' through to the placeholder.
                    Dim bmp As Image = CreateLEDDigit(Convert.ToInt32(number.Substring(i, 1)), characterSizex, characterSizey)
                    gr.DrawImage(bmp, startPos, 0)
                    ' Each cell is drawn into the display first and only then disposed, so the
                    ' display does not depend on it after this line.
                    bmp.Dispose()
                    startPos += characterSizex
                End If
            Next
            gr.Save()
            gr.Dispose()
            Return bm
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Reached only after a caught exception. An empty string, for instance, computes a zero
        ' width, which the Bitmap constructor rejects.
        Return New Bitmap(1, 1)
    End Function

    ''' <summary>
    ''' Each row lists the segments in the order given on locationOfLEDs. For example, digit 1
    ''' lights only segments 2 and 5, the two right-hand verticals, and digit 8 lights all seven.
    ''' </summary>
    Private Sub FillByteArray()
        locationOfLEDs = New Byte(9)() {}
        'number zero
        locationOfLEDs(0) = New Byte(6) {}
        locationOfLEDs(0)(0) = 1
        locationOfLEDs(0)(1) = 1
        locationOfLEDs(0)(2) = 1
        locationOfLEDs(0)(3) = 0
        locationOfLEDs(0)(4) = 1
        locationOfLEDs(0)(5) = 1
        locationOfLEDs(0)(6) = 1
        'number one
        locationOfLEDs(1) = New Byte(6) {}
        locationOfLEDs(1)(0) = 0
        locationOfLEDs(1)(1) = 0
        locationOfLEDs(1)(2) = 1
        locationOfLEDs(1)(3) = 0
        locationOfLEDs(1)(4) = 0
        locationOfLEDs(1)(5) = 1
        locationOfLEDs(1)(6) = 0
        'number two
        locationOfLEDs(2) = New Byte(6) {}
        locationOfLEDs(2)(0) = 1
        locationOfLEDs(2)(1) = 0
        locationOfLEDs(2)(2) = 1
        locationOfLEDs(2)(3) = 1
        locationOfLEDs(2)(4) = 1
        locationOfLEDs(2)(5) = 0
        locationOfLEDs(2)(6) = 1
        'number three
        locationOfLEDs(3) = New Byte(6) {}
        locationOfLEDs(3)(0) = 1
        locationOfLEDs(3)(1) = 0
        locationOfLEDs(3)(2) = 1
        locationOfLEDs(3)(3) = 1
        locationOfLEDs(3)(4) = 0
        locationOfLEDs(3)(5) = 1
        locationOfLEDs(3)(6) = 1
        'number four
        locationOfLEDs(4) = New Byte(6) {}
        locationOfLEDs(4)(0) = 0
        locationOfLEDs(4)(1) = 1
        locationOfLEDs(4)(2) = 1
        locationOfLEDs(4)(3) = 1
        locationOfLEDs(4)(4) = 0
        locationOfLEDs(4)(5) = 1
        locationOfLEDs(4)(6) = 0
        'number five
        locationOfLEDs(5) = New Byte(6) {}
        locationOfLEDs(5)(0) = 1
        locationOfLEDs(5)(1) = 1
        locationOfLEDs(5)(2) = 0
        locationOfLEDs(5)(3) = 1
        locationOfLEDs(5)(4) = 0
        locationOfLEDs(5)(5) = 1
        locationOfLEDs(5)(6) = 1
        'number six
        locationOfLEDs(6) = New Byte(6) {}
        locationOfLEDs(6)(0) = 1
        locationOfLEDs(6)(1) = 1
        locationOfLEDs(6)(2) = 0
        locationOfLEDs(6)(3) = 1
        locationOfLEDs(6)(4) = 1
        locationOfLEDs(6)(5) = 1
        locationOfLEDs(6)(6) = 1
        'number seven
        locationOfLEDs(7) = New Byte(6) {}
        locationOfLEDs(7)(0) = 1
        locationOfLEDs(7)(1) = 0
        locationOfLEDs(7)(2) = 1
        locationOfLEDs(7)(3) = 0
        locationOfLEDs(7)(4) = 0
        locationOfLEDs(7)(5) = 1
        locationOfLEDs(7)(6) = 0
        'number eight
        locationOfLEDs(8) = New Byte(6) {}
        locationOfLEDs(8)(0) = 1
        locationOfLEDs(8)(1) = 1
        locationOfLEDs(8)(2) = 1
        locationOfLEDs(8)(3) = 1
        locationOfLEDs(8)(4) = 1
        locationOfLEDs(8)(5) = 1
        locationOfLEDs(8)(6) = 1
        'number nine
        locationOfLEDs(9) = New Byte(6) {}
        locationOfLEDs(9)(0) = 1
        locationOfLEDs(9)(1) = 1
        locationOfLEDs(9)(2) = 1
        locationOfLEDs(9)(3) = 1
        locationOfLEDs(9)(4) = 0
        locationOfLEDs(9)(5) = 1
        locationOfLEDs(9)(6) = 1
    End Sub

    ''' <summary>
    ''' Returns a chx x chy cell for a digit, or for the markers -1 (colon) and -2 (dot). For
    ''' digits, the segment coordinates come from characterSizex and characterSizey rather than from
    ''' chx and chy, which is only consistent because CreateLEDDisplay passes characterSizex for
    ''' digits.
    ''' </summary>
    Private Function CreateLEDDigit(ByVal val As Integer, ByVal chx As Int32, ByVal chy As Int32) As Image
        Try
            Dim bm As Image = New Bitmap(chx, chy)
            Dim gr As Graphics = Graphics.FromImage(bm)
            Dim innerlinePen As Pen = New Pen(innerColor, 1.0F)
            Dim outerlinePen As Pen = New Pen(outerColor, 1.0F)
            Dim notactivePen As Pen = New Pen(notactiveColor, 1.0F)

            ' The markers are handled before the table lookup because locationOfLEDs has no rows
            ' at negative indices.
            If val = -1 Then
                Dim brush As SolidBrush = New SolidBrush(outerColor)
                ' The two 4 px dots sit a quarter height above and below the middle, shifted up and
                ' left 2 to centre them. With chy 31 their tops are at y 20 and y 6.
                gr.FillEllipse(brush, chx \ 2 - 2, -2 + chy \ 2 + chy \ 2 \ 2, 4, 4)
                gr.FillEllipse(brush, chx \ 2 - 2, -2 + chy \ 2 - chy \ 2 \ 2, 4, 4)
                brush.Dispose()
                gr.Save()
                Return bm
            ElseIf val = -2 Then
                Dim brush As SolidBrush = New SolidBrush(outerColor)
                ' The dot's top is 4 px above the bottom edge, so its 4 px circle touches the
                ' bottom of the cell and is centred in it.
                gr.FillEllipse(brush, chx \ 2 - 2, chy - 4, 4, 4)
                brush.Dispose()
                gr.Save()
                Return bm
            End If

            ' Top segment: three horizontal lines, each one pixel shorter at both ends than the
            ' line above it, so the bar tapers toward the inside. At size 31 the lines run from x
            ' 3 to 29 on row 1, 4 to 28 on row 2 and 5 to 27 on row 3.
            If locationOfLEDs(val)(0) = 1 Then
                gr.DrawLine(outerlinePen, 3, 1, characterSizex - 2, 1)
                gr.DrawLine(innerlinePen, 4, 2, characterSizex - 3, 2)
                gr.DrawLine(outerlinePen, 5, 3, characterSizex - 4, 3)
            Else
                gr.DrawLine(notactivePen, 3, 1, characterSizex - 2, 1)
                gr.DrawLine(notactivePen, 4, 2, characterSizex - 3, 2)
                gr.DrawLine(notactivePen, 5, 3, characterSizex - 4, 3)
            End If

            ' Upper-left vertical, with columns 2, 3 and 4 shortening inward. At size 31 they span
            ' rows 2 to 15, 3 to 14 and 4 to 13.
            If locationOfLEDs(val)(1) = 1 Then
                gr.DrawLine(outerlinePen, 2, 2, 2, characterSizey \ 2)
                gr.DrawLine(innerlinePen, 3, 3, 3, characterSizey \ 2 - 1)
                gr.DrawLine(outerlinePen, 4, 4, 4, characterSizey \ 2 - 2)
            Else
                gr.DrawLine(notactivePen, 2, 2, 2, characterSizey \ 2)
                gr.DrawLine(notactivePen, 3, 3, 3, characterSizey \ 2 - 1)
                gr.DrawLine(notactivePen, 4, 4, 4, characterSizey \ 2 - 2)
            End If

            ' Upper-right vertical mirrors segment 1, with the outermost line in the last pixel
            ' column. At size 31 column 30 spans rows 2 to 15 and column 28 spans rows 4 to 13.
            If locationOfLEDs(val)(2) = 1 Then
                gr.DrawLine(outerlinePen, characterSizex - 3, 4, characterSizex - 3, characterSizey \ 2 - 2)
                gr.DrawLine(innerlinePen, characterSizex - 2, 3, characterSizex - 2, characterSizey \ 2 - 1)
                gr.DrawLine(outerlinePen, characterSizex - 1, 2, characterSizex - 1, characterSizey \ 2)
            Else
                gr.DrawLine(notactivePen, characterSizex - 3, 4, characterSizex - 3, characterSizey \ 2 - 2)
                gr.DrawLine(notactivePen, characterSizex - 2, 3, characterSizex - 2, characterSizey \ 2 - 1)
                gr.DrawLine(notactivePen, characterSizex - 1, 2, characterSizex - 1, characterSizey \ 2)
            End If

            ' Middle bar on the three rows around characterSizey \ 2, widening downward. At size
            ' 31, row 14 runs from x 5 to 27, row 15 from 4 to 28 and row 16 from 3 to 29.
            If locationOfLEDs(val)(3) = 1 Then
                gr.DrawLine(outerlinePen, 5, (characterSizey \ 2) - 1, characterSizex - 4, (characterSizey \ 2) - 1)
                gr.DrawLine(innerlinePen, 4, (characterSizey \ 2), characterSizex - 3, (characterSizey \ 2))
                gr.DrawLine(outerlinePen, 3, (characterSizey \ 2) + 1, characterSizex - 2, (characterSizey \ 2) + 1)
            Else
                gr.DrawLine(notactivePen, 5, (characterSizey \ 2) - 1, characterSizex - 4, (characterSizey \ 2) - 1)
                gr.DrawLine(notactivePen, 4, (characterSizey \ 2), characterSizex - 3, (characterSizey \ 2))
                gr.DrawLine(notactivePen, 3, (characterSizey \ 2) + 1, characterSizex - 2, (characterSizey \ 2) + 1)
            End If

            ' Lower-left vertical, starting just below the middle row. At size 31, column 2 spans
            ' rows 16 to 29 and column 4 spans rows 18 to 27.
            If locationOfLEDs(val)(4) = 1 Then
                gr.DrawLine(outerlinePen, 2, (characterSizey \ 2) + 1, 2, characterSizey - 2)
                gr.DrawLine(innerlinePen, 3, (characterSizey \ 2) + 2, 3, characterSizey - 3)
                gr.DrawLine(outerlinePen, 4, (characterSizey \ 2) + 3, 4, characterSizey - 4)
            Else
                gr.DrawLine(notactivePen, 2, (characterSizey \ 2) + 1, 2, characterSizey - 2)
                gr.DrawLine(notactivePen, 3, (characterSizey \ 2) + 2, 3, characterSizey - 3)
                gr.DrawLine(notactivePen, 4, (characterSizey \ 2) + 3, 4, characterSizey - 4)
            End If

            ' Lower-right vertical mirrors segment 4 on columns characterSizex - 1 down to
            ' characterSizex - 3.
            If locationOfLEDs(val)(5) = 1 Then
                gr.DrawLine(outerlinePen, characterSizex - 1, (characterSizey \ 2) + 1, characterSizex - 1, characterSizey - 2)
                gr.DrawLine(innerlinePen, characterSizex - 2, (characterSizey \ 2) + 2, characterSizex - 2, characterSizey - 3)
                gr.DrawLine(outerlinePen, characterSizex - 3, (characterSizey \ 2) + 3, characterSizex - 3, characterSizey - 4)
            Else
                gr.DrawLine(notactivePen, characterSizex - 1, (characterSizey \ 2) + 1, characterSizex - 1, characterSizey - 2)
                gr.DrawLine(notactivePen, characterSizex - 2, (characterSizey \ 2) + 2, characterSizex - 2, characterSizey - 3)
                gr.DrawLine(notactivePen, characterSizex - 3, (characterSizey \ 2) + 3, characterSizex - 3, characterSizey - 4)
            End If

            ' Bottom bar is the top bar flipped: its longest line sits on the last row. At size
            ' 31, row 30 runs from x 3 to 29 and row 28 runs from 5 to 27.
            If locationOfLEDs(val)(6) = 1 Then
                gr.DrawLine(outerlinePen, 5, characterSizey - 3, characterSizex - 4, characterSizey - 3)
                gr.DrawLine(innerlinePen, 4, characterSizey - 2, characterSizex - 3, characterSizey - 2)
                gr.DrawLine(outerlinePen, 3, characterSizey - 1, characterSizex - 2, characterSizey - 1)
            Else
                gr.DrawLine(notactivePen, 5, characterSizey - 3, characterSizex - 4, characterSizey - 3)
                gr.DrawLine(notactivePen, 4, characterSizey - 2, characterSizex - 3, characterSizey - 2)
                gr.DrawLine(notactivePen, 3, characterSizey - 1, characterSizex - 2, characterSizey - 1)
            End If

            gr.Save()
            Return bm
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Reached only after an exception inside this method has been reported in a message box.
        Return New Bitmap(0, 0)
    End Function
End Class
