''' <summary>
''' Generates six kinds of randomized geometry exercises on similar figures and ratios: each one
''' draws a figure with labels on a shared 600×600 bitmap, lays out Japanese question text through a
''' small inline markup, and stores answer strings for later display. Each problem routine clears
''' the shared figure surface, picks random shapes and values, recenters the points, and draws
''' sides, right-angle marks and labels. It then writes its answers into fixed slots of a shared
''' array and records its problem number, so the answer button knows which slots to render. The text
''' routines parse markup for italic variables, roots, fractions, superscripts and upright unit
''' runs, and wrap lines by a width budget. The print button runs all six routines in a fixed order
''' and copies each finished figure onto a 1300×1935 page, so each figure must be copied before the
''' next routine clears the surface. The geometry helpers work mostly with Integer coordinates, so
''' their results are rounded.
''' </summary>
Public Class Form61
    ''' <summary>
    ''' The gyou2 and gyou23 text layouts use this count to tell narrow from wide glyphs: a
    ''' one-character string whose byte count equals its length is drawn 14 px wide, otherwise 28
    ''' px. For example "A" gives 1 and "あ" gives 2. For a mixed run, LenB minus Length is the
    ''' number of two-byte characters.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer '半角１、全角２の文字列の長さを返す関数
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. For example sRight("ABCDE", 2) is "DE" and sRight("AB", 5) is "AB". iLength must not
    ''' be negative, because Substring would then get a start past the end and throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. For example
    ''' sLeft("ABCDE", 3) is "ABC". A negative iLength passes the test and makes Substring throw,
    ''' and a Nothing string fails on .Length.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' The print page for the print button: two columns of 600×600 figures at x offsets 25 and 675,
    ''' in rows at y 0, 645 and 1290. The bottom row ends at 1890, inside the 1935 px height. gc is
    ''' the Graphics that draws on it.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The working figure surface. Every problem routine fills it white before drawing, PictureBox1
    ''' displays it, and the print button copies it out after each routine. The geometry helpers and
    ''' the question text from gyou2 all draw on it through g.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(440, 540)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' The answer panel, shown in PictureBox3. It is drawn through g3 by gyou23, by ruto1 and by
    ''' the answer button, and each problem routine blanks it so the answers of an earlier problem
    ''' do not stay visible.
    ''' </summary>
    Dim img3 As New Bitmap(290, 282)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Scratch strip for ruto1. The expression is composed here at fixed offsets and then stamped
    ''' onto the answer panel at the requested position.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' fnt (20 pt serif) is the body font whose glyph widths gyou2 assumes to be 14 px narrow and
    ''' 28 px wide. fntcc is the italic Latin font for lowercase variables, fntt is the small font
    ''' for superscripts, fntc is for point letters, and fnt1 is for length and angle labels.
    ''' </summary>
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen start out solid. Each problem routine gives hpen a 5-on/5-off dash, and
    ''' Senatai and Senatailong give npen a 4-on/4-off dash just before they draw with it, so both
    ''' are dashed whenever they are used here.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen2bh As New Pen(Color.Black, 2)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' A single generator shared by every routine. The print button calls six routines in a row,
    ''' and each one draws its shapes and values from this one sequence.
    ''' </summary>
    Dim rnd As New Random

    Public monkota(30) As Integer
    ''' <summary>
    ''' Answer strings are indexed by slot: 1 for problem 1, 2 for problem 2, 3 and 4 for problem 3,
    ''' 5 for problem 4, 6 for problem 5, and 7 and 8 for problem 6. Because the slots do not
    ''' overlap, all six answers stay stored after the print button runs every problem.
    ''' </summary>
    Public monkotas(30) As String
    ''' <summary>
    ''' The number of the most recently generated problem. The answer button and the extra-form
    ''' button branch on it, so it has to be set before either is pressed.
    ''' </summary>
    Public monnum As Integer


    ''' <summary>
    ''' Draws st on the figure surface starting at (xx, yy), one markup token at a time. mx is the
    ''' pen offset in pixels and xl counts width in narrow-character units. su is the line width in
    ''' wide characters: a new line starts once xl reaches 2·su or mx passes 27·su.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mmx As Integer = 40
        Dim mx As Integer
        Dim xl As Integer
        Dim gas As Integer
        Dim gb As String
        Dim gk As Integer
        Dim ga As Integer
        Dim sx As Integer
        Dim ox As Integer
        Dim px As Integer
        Dim kx As Integer
        Dim me1 As String
        Dim me2 As String

        ' Shifts the baseline down 12 px, so a stacked fraction, whose numerator is drawn at yy −
        ' 12, still starts at the caller's y.
        yy = 12 + yy
        mx = 0
        xl = 0

        ' The loop bound is evaluated once, so it makes exactly the original length's number of
        ' passes, each ending in a one-character Remove. Delimited runs consume several characters
        ' in one pass, so their branches append blanks that the remaining passes use up. Without
        ' those blanks, a later Remove(0, 1) would run past the end of the string.
        For i = 1 To st.Length
            ' Ordinal comparison, so only ASCII a–z are drawn as italic variables, raised 6 px.
            ' "m" and "w" advance 22 px and every other letter advances 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx += 22
                Else
                    mx += 15
                End If
                xl += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                xl += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("&")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                g.DrawString(gb, fnt, Brushes.Black, xx + mx + 3 + 19, yy)
                mx += gb.Length * 16 + 24
                xl += gb.Length + 1
                g.DrawLine(pen1b, xx + mx - gb.Length * 16, yy + 1, xx + mx, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("@")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g.DrawString(gb, fnt, Brushes.Black, xx + mx + 3, yy)
                mx += gb.Length * 16
                xl += gb.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("¢")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g.DrawString(gb, fnt, Brushes.Black, xx + mx + 3, yy)
                mx += gb.Length * 16
                xl += gb.Length
                g.DrawArc(pen1b, xx + mx - gb.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("£")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g.DrawString(gb, fnti, Brushes.Black, xx + mx + 3, yy)
                ' A run with only one-byte characters advances 32 px per character. Otherwise LenB
                ' − Length gives the count of two-byte characters, which advance 32 px each, and
                ' the rest advance 14 px. For "□" the byte count is 2 and the length is 1, so one
                ' wide character: mx grows by 32 and xl by 1 + 0/2 = 1. The xl term is a real
                ' division rounded into the Integer.
                If gb.Length = LenB(gb) Then
                    mx += gb.Length * 32
                    xl += gb.Length
                Else
                    mx += (LenB(gb) - gb.Length) * 32 + (gb.Length - (LenB(gb) - gb.Length)) * 14
                    xl += (LenB(gb) - gb.Length) + (gb.Length - (LenB(gb) - gb.Length)) / 2
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx += 17
                xl += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                xl += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                gas = st.IndexOf("/")
                me1 = Strings.Left(st, gas)
                ' The fixed blanks appended by the fraction branch total 13 characters. They cover
                ' the extra characters one pass consumes as long as numerator and denominator
                ' together have at most 11 characters.
                st = st.Remove(0, gas + 1) & "   　  "
                gas = st.IndexOf("#")
                me2 = Strings.Left(st, gas)
                st = st.Remove(0, gas) & "    　 "
                ' A numerator of "0" prints just 0, and a denominator of "1" prints the numerator
                ' inline at 15 px per character. Only the remaining cases are stacked.
                If me1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx += 15
                    xl += 1
                ElseIf me2 = "1" Then
                    g.DrawString(me1, fnt, Brushes.Black, xx + mx, yy)
                    mx += me1.Length * 15
                    xl += me1.Length
                Else
                    ' For a numerator shorter than its denominator, the numerator is shifted right
                    ' 7 px per missing character to center it. For "#1/12#": sx = 7, the bar
                    ' length is 2·13 + 5 = 31, the bar is drawn from xx+mx+5 to xx+mx+38 at the
                    ' baseline +13, and mx grows by 43.
                    If me1.Length < me2.Length Then
                        sx = (me2.Length - me1.Length) * 7
                        g.DrawString(me1, fnt, Brushes.Black, xx + mx + 5 + sx, yy - 12)
                        g.DrawString(me2, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)
                        kx = me2.Length * 13 + 5
                        g.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + kx + 7, 25 + yy - 12)
                        mx += kx + 7 + 5
                        xl += me2.Length + 1
                    Else
                        ' For a numerator at least as long as its denominator, the numerator is
                        ' drawn character by character at 14 px steps, so a root sign inside it
                        ' can be handled. For "#12/5#": sx = 7, the denominator starts 7 px in, kx
                        ' = 31, and mx grows by 31 + 12 + gk.
                        sx = (me1.Length - me2.Length) * 7
                        gas = xx + mx + 5
                        gk = 0
                        ga = 0
                        ox = 0
                        kx = 0
                        px = 0
                        ' A root sign sets ga, the start of its overbar, and gk = 6, which
                        ' lengthens the fraction bar, and kx = 2, which nudges the denominator.
                        ' After a root, each "+" or "-" records px just left of itself. For "√3+1"
                        ' from G: ga is G+20, px is G+36 and the overbar covers only "3".
                        For ii = 0 To me1.Length - 1
                            If me1.Substring(ii, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, gas, yy - 12)
                                ga = gas + 15 + 5
                                gas += 15 + 2
                                gk = 6
                                kx = 2
                            ElseIf me1.Substring(ii, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, gas, yy - 12 - 2)
                                g.DrawString("-", fnt, Brushes.Black, gas, yy - 12 + 8)
                                gas += 14
                            Else
                                g.DrawString(me1.Substring(ii, 1), fnt, Brushes.Black, gas, yy - 12)
                                gas += 14
                            End If
                            If gk = 6 Then
                                If me1.Substring(ii, 1) = "+" Or me1.Substring(ii, 1) = "-" Then
                                    px = gas + 5 - 14
                                End If
                            End If
                        Next
                        ' When a "+" or "-" followed the root, the overbar stops at px; otherwise
                        ' it runs to ox, 5 px past the last character.
                        If gk = 6 Then
                            ox = gas + 5
                            If ox > px And px > 0 Then
                                g.DrawLine(pen1b, ga, yy - 12 + 1, px, yy - 12 + 1)
                            Else
                                g.DrawLine(pen1b, ga, yy - 12 + 1, ox, yy - 12 + 1)
                            End If
                        End If
                        g.DrawString(me2, fnt, Brushes.Black, xx + mx + 5 + sx + kx, 23 + yy - 12)
                        kx = me1.Length * 13 + 5
                        g.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + kx + 7 + gk, 25 + yy - 12)
                        mx += kx + 7 + 5 + gk
                        xl += me1.Length + 1
                    End If
                End If


            Else
                ' Any other character is drawn in the body font. A one-byte character advances 14
                ' px and one narrow unit; a two-byte character advances 28 px and two units,
                ' except "°", which is two bytes but advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    mx += 14
                    xl += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx += 12
                    Else
                        mx += 28
                    End If
                    xl += 2
                End If

            End If

            ' With su = 20 a line ends after 40 narrow units or beyond 540 px. The current
            ' character is still at position 1 here, so position 2 is the next one.
            If xl >= su * 2 Or mx > 27 * su Then
                ' A full-width or half-width period or comma that would open the next line is
                ' drawn at the end of this line instead. The appended blank and the Remove here,
                ' plus the Remove at the end of the pass, take out two characters and add one,
                ' which keeps the pass count balanced.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                sx = mx
                xl = 0
                yy += mmx
                mx = 0
            End If
            ' Consumes the current character (or a run's closing marker) and keeps the pass count
            ' in step with the string length.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Mirrors gyou2 on the answer panel through g3, with the same markup and wrap rules, except
    ''' that "£" has no branch and falls through to plain per-character drawing.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mmx As Integer = 40
        Dim mx As Integer
        Dim xl As Integer
        Dim gas As Integer
        Dim gb As String
        Dim gk As Integer
        Dim ga As Integer
        Dim sx As Integer
        Dim ox As Integer
        Dim px As Integer
        Dim kx As Integer
        Dim me1 As String
        Dim me2 As String

        yy = 12 + yy
        mx = 0
        xl = 0

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx += 22
                Else
                    mx += 15
                End If
                xl += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                xl += 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("&")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g3.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                g3.DrawString(gb, fnt, Brushes.Black, xx + mx + 3 + 19, yy)
                mx += gb.Length * 16 + 24
                xl += gb.Length + 1
                g3.DrawLine(pen1b, xx + mx - gb.Length * 16, yy + 1, xx + mx, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("@")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g3.DrawString(gb, fnt, Brushes.Black, xx + mx + 3, yy)
                mx += gb.Length * 16
                xl += gb.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                gas = st.IndexOf("¢")
                gb = Strings.Left(st, gas)
                me1 = ""
                For ii = 1 To gb.Length + 2
                    me1 &= " "
                Next
                st = st.Remove(0, gas) & me1
                g3.DrawString(gb, fnt, Brushes.Black, xx + mx + 3, yy)
                mx += gb.Length * 16
                xl += gb.Length
                g3.DrawArc(pen1b, xx + mx - gb.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx += 17
                xl += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx += 12
                xl += 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                gas = st.IndexOf("/")
                me1 = Strings.Left(st, gas)
                st = st.Remove(0, gas + 1) & "   　  "
                gas = st.IndexOf("#")
                me2 = Strings.Left(st, gas)
                st = st.Remove(0, gas) & "    　 "
                If me1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx += 15
                    xl += 1
                ElseIf me2 = "1" Then
                    g3.DrawString(me1, fnt, Brushes.Black, xx + mx, yy)
                    mx += me1.Length * 15
                    xl += me1.Length
                Else
                    If me1.Length < me2.Length Then
                        sx = (me2.Length - me1.Length) * 7
                        g3.DrawString(me1, fnt, Brushes.Black, xx + mx + 5 + sx, yy - 12)
                        g3.DrawString(me2, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)
                        kx = me2.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + kx + 7, 25 + yy - 12)
                        mx += kx + 7 + 5
                        xl += me2.Length + 1
                    Else
                        sx = (me1.Length - me2.Length) * 7
                        gas = xx + mx + 5
                        gk = 0
                        ga = 0
                        ox = 0
                        kx = 0
                        px = 0
                        For ii = 0 To me1.Length - 1
                            If me1.Substring(ii, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, gas, yy - 12)
                                ga = gas + 15 + 5
                                gas += 15 + 2
                                gk = 6
                                kx = 2
                            ElseIf me1.Substring(ii, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, gas, yy - 12 - 2)
                                g3.DrawString("-", fnt, Brushes.Black, gas, yy - 12 + 8)
                                gas += 14
                            Else
                                g3.DrawString(me1.Substring(ii, 1), fnt, Brushes.Black, gas, yy - 12)
                                gas += 14
                            End If
                            If gk = 6 Then
                                If me1.Substring(ii, 1) = "+" Or me1.Substring(ii, 1) = "-" Then
                                    px = gas + 5 - 14
                                End If
                            End If
                        Next
                        If gk = 6 Then
                            ox = gas + 5
                            If ox > px And px > 0 Then
                                g3.DrawLine(pen1b, ga, yy - 12 + 1, px, yy - 12 + 1)
                            Else
                                g3.DrawLine(pen1b, ga, yy - 12 + 1, ox, yy - 12 + 1)
                            End If
                        End If
                        g3.DrawString(me2, fnt, Brushes.Black, xx + mx + 5 + sx + kx, 23 + yy - 12)
                        kx = me1.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + kx + 7 + gk, 25 + yy - 12)
                        mx += kx + 7 + 5 + gk
                        xl += me1.Length + 1
                    End If
                End If


            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    mx += 14
                    xl += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx += 12
                    Else
                        mx += 28
                    End If
                    xl += 2
                End If

            End If

            ' The answer button passes su = 15, so answer lines wrap after 30 narrow units or
            ' beyond 405 px.
            If xl >= su * 2 Or mx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st &= " "
                    st = st.Remove(0, 1)
                End If
                sx = mx
                xl = 0
                yy += mmx
                mx = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Returns in fx(1), fx(2) the foot of the perpendicular from C to line AB, using B and the
    ''' slope of AB. A(0,0), B(100,100), C(100,0): bunbo 20000, bunsi −1000000 + 1000000 + 1000000 =
    ''' 1000000, x = 50, y = (−100)(50 − 100)/(−100) + 100 = 50. AB must not be vertical, because
    ''' the y step divides by ax − bx.
    ''' </summary>
    Public Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        '点Ｃからの垂線の足の座標
        '点Ａより点Ｂの方が右上に位置している
        Dim bunbo, bunsi As Integer
        Dim fx(2) As Integer
        bunbo = (ay - by) ^ 2 + (ax - bx) ^ 2
        bunsi = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        fx(1) = bunsi / bunbo
        fx(2) = (ay - by) * (fx(1) - bx) / (ax - bx) + by
        ' kaku 0 only computes the foot; 1 also draws the perpendicular from C; 2 and 3 add a 20
        ' px right-angle mark at the foot, on opposite sides of the perpendicular.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, fx(1), fx(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, fx(1), fx(2))
                Dim dk As Single
                Dim dr, dx1, dy1, dx2, dy2, dx3, dy3 As Integer
                ' dk is the direction from the foot toward C. The mark's corners are 20 px toward
                ' C, 20 px along the line at dk + 90°, and the square's far corner at 20·1.41 px
                ' on the 45° diagonal; two strokes join these.
                dk = Math.Atan2(cy - fx(2), cx - fx(1)) / Math.PI * 180
                dr = 20
                dx1 = fx(1) + dr * Math.Cos(dk / 180 * Math.PI)
                dy1 = fx(2) + dr * Math.Sin(dk / 180 * Math.PI)
                dx2 = dr * Math.Cos((90 + dk) / 180 * Math.PI)
                dy2 = dr * Math.Sin((90 + dk) / 180 * Math.PI)
                dx2 = fx(1) + dx2
                dy2 = fx(2) + dy2
                dx3 = dr * 1.41 * Math.Cos((dk + 45) / 180 * Math.PI)
                dy3 = dr * 1.41 * Math.Sin((dk + 45) / 180 * Math.PI)
                dx3 = fx(1) + dx3
                dy3 = fx(2) + dy3
                g.DrawLine(pen1b, dx1, dy1, dx3, dy3)
                g.DrawLine(pen1b, dx2, dy2, dx3, dy3)
            Case 3
                g.DrawLine(pen2b, cx, cy, fx(1), fx(2))
                Dim dk As Single
                Dim dr, dx1, dy1, dx2, dy2, dx3, dy3 As Integer
                dk = Math.Atan2(cy - fx(2), cx - fx(1)) / Math.PI * 180
                dr = 20
                dx1 = fx(1) + dr * Math.Cos(dk / 180 * Math.PI)
                dy1 = fx(2) + dr * Math.Sin(dk / 180 * Math.PI)
                ' Mirror of case 2: the side corner is at dk − 90° and the diagonal at dk − 45°,
                ' so the mark lies on the other side of the perpendicular.
                dx2 = dr * Math.Cos((-90 + dk) / 180 * Math.PI)
                dy2 = dr * Math.Sin((-90 + dk) / 180 * Math.PI)
                dx2 = fx(1) + dx2
                dy2 = fx(2) + dy2
                dx3 = dr * 1.41 * Math.Cos((dk - 45) / 180 * Math.PI)
                dy3 = dr * 1.41 * Math.Sin((dk - 45) / 180 * Math.PI)
                dx3 = fx(1) + dx3
                dy3 = fx(2) + dy3
                g.DrawLine(pen1b, dx1, dy1, dx3, dy3)
                g.DrawLine(pen1b, dx2, dy2, dx3, dy3)
        End Select

        ' Index 0 of the returned array stays 0; callers read indexes 1 and 2.
        Return fx

    End Function

    ''' <summary>
    ''' Draws a solid bow curve from A to B with a length label beside it. Three points near each
    ''' end are turned off the chord by 1.3, 1.2 and 1.0 times kaku at 1/7, 2/7 and 3/7 of the
    ''' length, so the curve bulges most near its ends. bai ≤ 0 labels sh as given; otherwise the
    ''' label is the rounded length divided by bai. sen adds "cm".
    ''' </summary>
    Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
        '点Ａより点Ｂの方が右上に位置している場合　syurui=1
        '点Ｂより点Ａの方が右上に位置している場合 　syurui=2
        Dim bb As Single
        Dim kaku, kaku2 As Single
        Dim sty, stm As String
        Dim aax, bbx, ccx, ddx, eex, ffx, ggx, hhx, hx As Integer
        Dim aay, bby, ccy, ddy, eey, ffy, ggy, hhy, hy As Integer
        Dim mo2 As Integer
        ' Rounded pixel length of AB. For kyori = 280 the three offsets are 40, 80 and 120.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' Direction from A to B in degrees. With y growing downward, larger angles turn clockwise
        ' on screen.
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' kaku and kaku2 are the angles whose tangents are 80/kyori and 110/kyori; for kyori = 280
        ' they are about 15.9° and 21.4°. Because kaku2 is larger, the label point sits outside the
        ' curve.
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)

        ' syurui 1 adds the angle offsets near A and subtracts them near B, which bows the curve
        ' clockwise of the direction from A to B; for A left of B on a horizontal line, that puts
        ' the curve and label below. syurui 2 puts them on the other side.
        If syurui = 1 Then
            aax = ax + kyori5 * Math.Cos((bb + kaku * 1.3) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb + kaku * 1.3) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb + kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb + kaku * 1.2) / 180 * Math.PI)
            ccx = ax + kyori3 * Math.Cos((bb + kaku * 1) / 180 * Math.PI)
            ccy = ay + kyori3 * Math.Sin((bb + kaku * 1) / 180 * Math.PI)
            ddx = bx + kyori3 * Math.Cos((180 + bb - kaku * 1) / 180 * Math.PI)
            ddy = by + kyori3 * Math.Sin((180 + bb - kaku * 1) / 180 * Math.PI)
            eex = bx + kyori4 * Math.Cos((180 + bb - kaku * 1.2) / 180 * Math.PI)
            eey = by + kyori4 * Math.Sin((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ffx = bx + kyori5 * Math.Cos((180 + bb - kaku * 1.3) / 180 * Math.PI)
            ffy = by + kyori5 * Math.Sin((180 + bb - kaku * 1.3) / 180 * Math.PI)
            ggx = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            ggy = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)
            hhx = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            hhy = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)
        Else
            aax = ax + kyori5 * Math.Cos((bb - kaku * 1.3) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb - kaku * 1.3) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb - kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb - kaku * 1.2) / 180 * Math.PI)
            ccx = ax + kyori3 * Math.Cos((bb - kaku * 1) / 180 * Math.PI)
            ccy = ay + kyori3 * Math.Sin((bb - kaku * 1) / 180 * Math.PI)
            ddx = bx + kyori3 * Math.Cos((180 + bb + kaku * 1) / 180 * Math.PI)
            ddy = by + kyori3 * Math.Sin((180 + bb + kaku * 1) / 180 * Math.PI)
            eex = bx + kyori4 * Math.Cos((180 + bb + kaku * 1.2) / 180 * Math.PI)
            eey = by + kyori4 * Math.Sin((180 + bb + kaku * 1.2) / 180 * Math.PI)
            ffx = bx + kyori5 * Math.Cos((180 + bb + kaku * 1.3) / 180 * Math.PI)
            ffy = by + kyori5 * Math.Sin((180 + bb + kaku * 1.3) / 180 * Math.PI)
            ggx = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            ggy = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)
            hhx = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            hhy = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)
        End If
        ' The label point is the midpoint of the two points turned by kaku2 at 3/7 of the length
        ' from each end.
        hx = (ggx + hhx) / 2
        hy = (ggy + hhy) / 2

        sty = ""
        If bai <= 0 Then
            stm = sh
            If sen = True Then sty = "cm"
            stm &= sty
            ' Half the label width, estimated at 15 px per character: "12cm" gives 4/2·15 = 30, so
            ' the text starts 30 px left of the label point.
            mo2 = stm.Length / 2 * 15
            ' Ordinal comparison: "{" follows "z", so only labels that start with a lowercase
            ' letter use italic serif raised 8 px higher. Digits sort below "a" and get the
            ' upright font.
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        Else
            ' Math.Round rounds halves to even, so a length of 250 px with bai 20 gives 12.5,
            ' which becomes "12".
            stm = Math.Round(kyori / bai).ToString
            If sen = True Then sty = "cm"
            stm &= sty
            mo2 = stm.Length / 2 * 15
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        End If

        ' The curve passes through both endpoints and the six offset points. The low tension of
        ' 0.2 keeps each segment close to a straight join, so the curve stays close to the offset
        ' points.
        Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ccx, ccy),
                             New Point(ddx, ddy), New Point(eex, eey), New Point(ffx, ffy), New Point(bx, by)}
        g.DrawCurve(pen1b, pt, 0.2)
    End Sub
    ''' <summary>
    ''' This is the dashed version of senho3, with modes. modori 0 labels sh and returns kyori/bai;
    ''' 1 labels the rounded kyori/bai and returns it. Mode 2 labels sh, reading "#p/q#" fractions
    ''' and √, and returns kyori in pixels; 3 labels the rounded kyori/bai and returns kyori. With
    ''' write False, modes 1 to 3 draw nothing, which the mon routines use to measure lengths. The
    ''' return value is rounded to Integer.
    ''' </summary>
    Public Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        '点Ａより点Ｂの方が右上に位置している場合　syurui=1
        '点Ｂより点Ａの方が右上に位置している場合 　syurui=2
        Dim bb, kaku, kaku2 As Single
        Dim h, m, n As String
        Dim aax, bbx, ddx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ddy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim hei, tate As Integer
        Dim lx, ly, hw As Integer
        Dim px, rtx, rte As Integer
        Dim gas As Integer
        Dim me1, me2 As String
        Dim fx0, fy0, fmx, fxl, fsx, fkx, fgx, fgb, fga, fox, fq As Integer
        ' As in senho3, kyori is the rounded pixel length and the offsets sit at 1/7, 2/7 and 3/7
        ' of it. Here the outermost point turns by 1.5·kaku instead of 1.3·kaku, so the dashed bow
        ' opens more sharply at its ends.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        ' Sets the dash of the shared npen on every call, before the curve at the end uses it.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)

        If syurui = 1 Then
            aax = ax + kyori5 * Math.Cos((bb + kaku * 1.5) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb + kaku * 1.5) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb + kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb + kaku * 1.2) / 180 * Math.PI)
            ddx = ax + kyori3 * Math.Cos((bb + kaku * 1) / 180 * Math.PI)
            ddy = ay + kyori3 * Math.Sin((bb + kaku * 1) / 180 * Math.PI)
            eex = bx + kyori3 * Math.Cos((180 + bb - kaku * 1) / 180 * Math.PI)
            eey = by + kyori3 * Math.Sin((180 + bb - kaku * 1) / 180 * Math.PI)
            ffx = bx + kyori4 * Math.Cos((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ffy = by + kyori4 * Math.Sin((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ggx = bx + kyori5 * Math.Cos((180 + bb - kaku * 1.5) / 180 * Math.PI)
            ggy = by + kyori5 * Math.Sin((180 + bb - kaku * 1.5) / 180 * Math.PI)
            eex2 = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)
        Else
            aax = ax + kyori5 * Math.Cos((bb - kaku * 1.5) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb - kaku * 1.5) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb - kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb - kaku * 1.2) / 180 * Math.PI)
            ddx = ax + kyori3 * Math.Cos((bb - kaku * 1) / 180 * Math.PI)
            ddy = ay + kyori3 * Math.Sin((bb - kaku * 1) / 180 * Math.PI)
            eex = bx + kyori3 * Math.Cos((180 + bb + kaku * 1) / 180 * Math.PI)
            eey = by + kyori3 * Math.Sin((180 + bb + kaku * 1) / 180 * Math.PI)
            ffx = bx + kyori4 * Math.Cos((180 + bb + kaku * 1.2) / 180 * Math.PI)
            ffy = by + kyori4 * Math.Sin((180 + bb + kaku * 1.2) / 180 * Math.PI)
            ggx = bx + kyori5 * Math.Cos((180 + bb + kaku * 1.5) / 180 * Math.PI)
            ggy = by + kyori5 * Math.Sin((180 + bb + kaku * 1.5) / 180 * Math.PI)
            eex2 = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)
        End If
        ' (hei, tate) is the chord midpoint. (lx, ly) starts at the midpoint of the two points
        ' turned by kaku2 at 3/7 of the length from each end.
        lx = (eex2 + ffx2) / 2
        ly = (eey2 + ffy2) / 2
        ' If that point lies within about 31.6 px (√1000) of the chord midpoint, its horizontal
        ' offset is stretched by 1.8 to push the label out. An offset of 20 px becomes 36 px; the
        ' vertical offset is unchanged.
        If (lx - hei) ^ 2 + (ly - tate) ^ 2 < 1000 Then
            lx = (lx - hei) * 1.8 + hei
        End If
        ' Moves the label 10 px sideways, opposite for the two sides. Lowercase labels later move
        ' 20 px the other way, for a net 10 px in that direction.
        If syurui = 1 Then
            lx -= 10
        Else
            lx += 10
        End If
        h = ""
        Select Case modori
            Case 0
                m = sh
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    ' m equals sh here, so this is the lowercase test of senho3, with the italic
                    ' label moved 20 px sideways.
                    If sh >= "a" And m < "{" Then
                        If syurui = 1 Then
                            lx += 20
                        Else
                            lx -= 20
                        End If
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        ' Otherwise the label is laid out character by character at 14 px. A root
                        ' sign takes 19 px and marks rtx, where an overbar starts that runs to 7
                        ' px past the last character. For "2√3" from P: the overbar spans P+33 to
                        ' P+54.
                        m = sh
                        px = lx - hw
                        rtx = 0
                        rte = 0
                        For nn = 1 To m.Length
                            If Strings.Left(m, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, px, ly - 12)
                                px += 14 + 5
                                rtx = px
                            Else
                                g.DrawString(Strings.Left(m, 1), fnt1, Brushes.Black, px, ly - 12)
                                px += 14
                            End If
                            m = m.Substring(1)
                        Next
                        rte = px + 7
                        If rtx <> 0 Then
                            g.DrawLine(pen2b, rtx, ly - 12 + 2, rte, ly - 12 + 1)
                        End If
                        g.DrawString(h, fnt1, Brushes.Black, px + 5, ly - 12)
                    End If
                End If
                ' Modes 0 and 1 divide by bai and round the quotient half-to-even into the Integer
                ' result, so bai must be nonzero; a zero bai gives a non-finite quotient that
                ' cannot convert. Mode 2 never reads bai.
                Senatai = (kyori) / bai
            Case 1
                m = Math.Round(kyori / bai).ToString
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    ' For numeric labels, mode 1 moves the label point 20 px toward the curve
                    ' side, undoing the earlier 10 px shift and going 10 px further.
                    If syurui = 1 Then
                        lx += 20
                    Else
                        lx -= 20
                    End If
                    If m >= "a" And m < "{" Then
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        g.DrawString(m, fnt1, Brushes.Black, lx - hw, ly - 12)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15, ly - 12)
                    End If
                End If
                Senatai = (kyori) / bai
            Case 2
                m = sh
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    ' A label starting with "#" is read as "#p/q#" with the same parse as gyou2
                    ' and drawn in the label font with a 2 px bar. fx0 is the left edge and fy0
                    ' sits 9 px above the label point. fmx, fxl and the other f counters are
                    ' locals that start at 0 on each call.
                    If Strings.Left(m, 1) = "#" Then
                        m = sh
                        fx0 = lx - hw
                        fy0 = ly - 20 + 11
                        m = m.Remove(0, 1) & " "
                        gas = m.IndexOf("/")
                        me1 = Strings.Left(m, gas)
                        m = m.Remove(0, gas + 1) & "   　  "
                        gas = m.IndexOf("#")
                        me2 = Strings.Left(m, gas)
                        m = m.Remove(0, gas) & "    　 "
                        If me1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, fx0 + fmx, fy0)
                            fmx += 15
                            fxl += 1
                        ElseIf me2 = "1" Then
                            g.DrawString(me1, fnt1, Brushes.Black, fx0 + fmx, fy0)
                            fmx += me1.Length * 15
                            fxl += me1.Length
                        Else
                            If me1.Length < me2.Length Then
                                fsx = (me2.Length - me1.Length) * 7
                                g.DrawString(me1, fnt1, Brushes.Black, fx0 + fmx + 5 + fsx, fy0 - 13)
                                g.DrawString(me2, fnt1, Brushes.Black, fx0 + fmx + 5, 23 + fy0 - 12)
                                fkx = me2.Length * 13 + 5
                                g.DrawLine(pen2b, fx0 + fmx + 5, 25 + fy0 - 12, fx0 + fmx + fkx + 7, 25 + fy0 - 12)
                                fmx += fkx + 7 + 5
                                fxl += me2.Length + 1
                            Else
                                ' A root sign inside the numerator sets fga as the overbar start
                                ' and widens the bar by 6 px. Unlike gyou2, the overbar here
                                ' always runs to 5 px past the numerator's last character and does
                                ' not stop at a "+" or "-".
                                fsx = (me1.Length - me2.Length) * 7
                                fgx = fx0 + fmx + 5
                                fgb = 0
                                fga = 0
                                fox = 0
                                fq = 0
                                For ii = 0 To me1.Length - 1
                                    If me1.Substring(ii, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, fgx, fy0 - 12)
                                        fga = fgx + 15 + 5
                                        fgx += 15 + 2
                                        fgb = 6
                                        fq = 2
                                    Else
                                        g.DrawString(me1.Substring(ii, 1), fnt1, Brushes.Black, fgx, fy0 - 13)
                                        fgx += 14
                                    End If
                                Next
                                If fgb = 6 Then
                                    fox = fgx + 5
                                    g.DrawLine(pen2b, fga, fy0 - 10, fox, fy0 - 10)
                                End If
                                g.DrawString(me2, fnt1, Brushes.Black, fx0 + fmx + 5 + fsx + fq, 23 + fy0 - 12)
                                fkx = me1.Length * 13 + 5
                                g.DrawLine(pen2b, fx0 + fmx + 5, 25 + fy0 - 12, fx0 + fmx + fkx + 7 + fgb, 25 + fy0 - 12)
                            End If
                        End If
                        ' With sen set, "cm" is drawn 5 px past the right end of the fraction bar,
                        ' level with the label point rather than the numerator.
                        If sen = True Then
                            g.DrawString(h, fnt1, Brushes.Black, fx0 + fmx + fkx + 7 + fgb + 5, ly - 12)
                        End If
                    Else
                        ' Lowercase labels in mode 2 move only 10 px, because this offset is 20 −
                        ' 10 instead of the 20 used in mode 0.
                        If sh >= "a" And m < "{" Then
                            If syurui = 1 Then
                                lx += 20 - 10
                            Else
                                lx -= 20 - 10
                            End If
                            g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                            g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                        Else
                            m = sh
                            px = lx - hw
                            rtx = 0
                            rte = 0
                            For nn = 1 To m.Length
                                If Strings.Left(m, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, px, ly - 12)
                                    px += 14 + 5
                                    rtx = px
                                Else
                                    g.DrawString(Strings.Left(m, 1), fnt1, Brushes.Black, px, ly - 12)
                                    px += 14
                                End If
                                m = m.Substring(1)
                            Next
                            rte = px + 7
                            If rtx <> 0 Then
                                g.DrawLine(pen2b, rtx, ly - 12 + 2, rte, ly - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(h, fnt1, Brushes.Black, px + 5, ly - 12)
                            End If
                        End If
                    End If
                End If
                ' Mode 2 returns the length in pixels without dividing, so callers that pass any
                ' bai get the same value.
                Senatai = (kyori)
            Case 3
                m = Math.Round(kyori / bai).ToString
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    ' Mode 3 draws the numeric label without the extra 20 px shift that mode 1
                    ' applies.
                    If m >= "a" And m < "{" Then
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        g.DrawString(m, fnt1, Brushes.Black, lx - hw, ly - 12)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15, ly - 12)
                    End If
                End If
                Senatai = (kyori)
        End Select
        ' With write False, neither the label nor the curve is drawn, so a measuring call leaves
        ' the figure surface unchanged.
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' Same as Senatai, but with a wider bow (angles from 150/kyori and 170/kyori instead of
    ''' 80/kyori and 110/kyori) and a 20 px side shift instead of 10.
    ''' </summary>
    Public Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        '点Ａより点Ｂの方が右上に位置している場合　syurui=1
        '点Ｂより点Ａの方が右上に位置している場合 　syurui=2
        Dim bb, kaku, kaku2 As Single
        Dim h, m, n As String
        Dim aax, bbx, ddx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ddy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim hei, tate As Integer
        Dim lx, ly, hw As Integer
        Dim px, rtx, rte As Integer
        Dim gas As Integer
        Dim me1, me2 As String
        Dim fx0, fy0, fmx, fxl, fsx, fkx, fgx, fgb, fga, fox, fq As Integer
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' For kyori = 280, kaku ≈ 28.2° and kaku2 ≈ 31.3°.
        kaku = Math.Abs(Math.Atan2(150, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(170, kyori) * 180 / Math.PI)

        If syurui = 1 Then
            aax = ax + kyori5 * Math.Cos((bb + kaku * 1.5) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb + kaku * 1.5) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb + kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb + kaku * 1.2) / 180 * Math.PI)
            ddx = ax + kyori3 * Math.Cos((bb + kaku * 1) / 180 * Math.PI)
            ddy = ay + kyori3 * Math.Sin((bb + kaku * 1) / 180 * Math.PI)
            eex = bx + kyori3 * Math.Cos((180 + bb - kaku * 1) / 180 * Math.PI)
            eey = by + kyori3 * Math.Sin((180 + bb - kaku * 1) / 180 * Math.PI)
            ffx = bx + kyori4 * Math.Cos((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ffy = by + kyori4 * Math.Sin((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ggx = bx + kyori5 * Math.Cos((180 + bb - kaku * 1.5) / 180 * Math.PI)
            ggy = by + kyori5 * Math.Sin((180 + bb - kaku * 1.5) / 180 * Math.PI)
            eex2 = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)
        Else
            aax = ax + kyori5 * Math.Cos((bb - kaku * 1.5) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb - kaku * 1.5) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb - kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb - kaku * 1.2) / 180 * Math.PI)
            ddx = ax + kyori3 * Math.Cos((bb - kaku * 1) / 180 * Math.PI)
            ddy = ay + kyori3 * Math.Sin((bb - kaku * 1) / 180 * Math.PI)
            eex = bx + kyori3 * Math.Cos((180 + bb + kaku * 1) / 180 * Math.PI)
            eey = by + kyori3 * Math.Sin((180 + bb + kaku * 1) / 180 * Math.PI)
            ffx = bx + kyori4 * Math.Cos((180 + bb + kaku * 1.2) / 180 * Math.PI)
            ffy = by + kyori4 * Math.Sin((180 + bb + kaku * 1.2) / 180 * Math.PI)
            ggx = bx + kyori5 * Math.Cos((180 + bb + kaku * 1.5) / 180 * Math.PI)
            ggy = by + kyori5 * Math.Sin((180 + bb + kaku * 1.5) / 180 * Math.PI)
            eex2 = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)
        End If
        lx = (eex2 + ffx2) / 2
        ly = (eey2 + ffy2) / 2
        ' The same outward push as Senatai applies, but it is rarely needed here, because the
        ' wider angles put the label point further from the chord.
        If (lx - hei) ^ 2 + (ly - tate) ^ 2 < 1000 Then
            lx = (lx - hei) * 1.8 + hei
        End If
        ' The side shift is 20 px here instead of 10, so the net move of a lowercase label after
        ' its 20 px correction is zero.
        If syurui = 1 Then
            lx -= 20
        Else
            lx += 20
        End If
        h = ""
        Select Case modori
            Case 0
                m = sh
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    If sh >= "a" And m < "{" Then
                        If syurui = 1 Then
                            lx += 20
                        Else
                            lx -= 20
                        End If
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        m = sh
                        px = lx - hw
                        rtx = 0
                        rte = 0
                        For nn = 1 To m.Length
                            If Strings.Left(m, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, px, ly - 12)
                                px += 14 + 5
                                rtx = px
                            Else
                                g.DrawString(Strings.Left(m, 1), fnt1, Brushes.Black, px, ly - 12)
                                px += 14
                            End If
                            m = m.Substring(1)
                        Next
                        rte = px + 7
                        If rtx <> 0 Then
                            g.DrawLine(pen2b, rtx, ly - 12 + 2, rte, ly - 12 + 1)
                        End If
                        g.DrawString(h, fnt1, Brushes.Black, px + 5, ly - 12)
                    End If
                End If
                Senatailong = (kyori) / bai
            Case 1
                m = Math.Round(kyori / bai).ToString
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    If syurui = 1 Then
                        lx += 20
                    Else
                        lx -= 20
                    End If
                    If m >= "a" And m < "{" Then
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        g.DrawString(m, fnt1, Brushes.Black, lx - hw, ly - 12)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15, ly - 12)
                    End If
                End If
                Senatailong = (kyori) / bai
            Case 2
                m = sh
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    If Strings.Left(m, 1) = "#" Then
                        m = sh
                        fx0 = lx - hw
                        fy0 = ly - 20 + 11
                        m = m.Remove(0, 1) & " "
                        gas = m.IndexOf("/")
                        me1 = Strings.Left(m, gas)
                        m = m.Remove(0, gas + 1) & "   　  "
                        gas = m.IndexOf("#")
                        me2 = Strings.Left(m, gas)
                        m = m.Remove(0, gas) & "    　 "
                        If me1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, fx0 + fmx, fy0)
                            fmx += 15
                            fxl += 1
                        ElseIf me2 = "1" Then
                            g.DrawString(me1, fnt1, Brushes.Black, fx0 + fmx, fy0)
                            fmx += me1.Length * 15
                            fxl += me1.Length
                        Else
                            If me1.Length < me2.Length Then
                                fsx = (me2.Length - me1.Length) * 7
                                g.DrawString(me1, fnt1, Brushes.Black, fx0 + fmx + 5 + fsx, fy0 - 13)
                                g.DrawString(me2, fnt1, Brushes.Black, fx0 + fmx + 5, 23 + fy0 - 12)
                                fkx = me2.Length * 13 + 5
                                g.DrawLine(pen2b, fx0 + fmx + 5, 25 + fy0 - 12, fx0 + fmx + fkx + 7, 25 + fy0 - 12)
                                fmx += fkx + 7 + 5
                                fxl += me2.Length + 1
                            Else
                                fsx = (me1.Length - me2.Length) * 7
                                fgx = fx0 + fmx + 5
                                fgb = 0
                                fga = 0
                                fox = 0
                                fq = 0
                                For ii = 0 To me1.Length - 1
                                    If me1.Substring(ii, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, fgx, fy0 - 12)
                                        fga = fgx + 15 + 5
                                        fgx += 15 + 2
                                        fgb = 6
                                        fq = 2
                                    Else
                                        g.DrawString(me1.Substring(ii, 1), fnt1, Brushes.Black, fgx, fy0 - 13)
                                        fgx += 14
                                    End If
                                Next
                                If fgb = 6 Then
                                    fox = fgx + 5
                                    g.DrawLine(pen2b, fga, fy0 - 10, fox, fy0 - 10)
                                End If
                                g.DrawString(me2, fnt1, Brushes.Black, fx0 + fmx + 5 + fsx + fq, 23 + fy0 - 12)
                                fkx = me1.Length * 13 + 5
                                g.DrawLine(pen2b, fx0 + fmx + 5, 25 + fy0 - 12, fx0 + fmx + fkx + 7 + fgb, 25 + fy0 - 12)
                            End If
                        End If
                        If sen = True Then
                            g.DrawString(h, fnt1, Brushes.Black, fx0 + fmx + fkx + 7 + fgb + 5, ly - 12)
                        End If
                    Else
                        ' Unlike Senatai, mode 2 here moves lowercase labels by the full 20 px.
                        If sh >= "a" And m < "{" Then
                            If syurui = 1 Then
                                lx += 20
                            Else
                                lx -= 20
                            End If
                            g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                            g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                        Else
                            m = sh
                            px = lx - hw
                            rtx = 0
                            rte = 0
                            For nn = 1 To m.Length
                                If Strings.Left(m, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, px, ly - 12)
                                    px += 14 + 5
                                    rtx = px
                                Else
                                    g.DrawString(Strings.Left(m, 1), fnt1, Brushes.Black, px, ly - 12)
                                    px += 14
                                End If
                                m = m.Substring(1)
                            Next
                            rte = px + 7
                            If rtx <> 0 Then
                                g.DrawLine(pen2b, rtx, ly - 12 + 2, rte, ly - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(h, fnt1, Brushes.Black, px + 5, ly - 12)
                            End If
                        End If
                    End If
                End If
                Senatailong = (kyori)
            Case 3
                m = Math.Round(kyori / bai).ToString
                If sen = True Then h = "cm"
                n = m & h
                hw = n.Length / 2 * 15
                If write = True Then
                    If m >= "a" And m < "{" Then
                        g.DrawString(m, fntcc, Brushes.Black, lx - hw, ly - 18)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15 + 2, ly - 12)
                    Else
                        g.DrawString(m, fnt1, Brushes.Black, lx - hw, ly - 12)
                        g.DrawString(h, fnt1, Brushes.Black, lx - hw + m.Length * 15, ly - 12)
                    End If
                End If
                Senatailong = (kyori)
        End Select
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' Returns in indexes 1 and 2 the label point that Senatailong starts from: the midpoint of the
    ''' two points turned by the 170/kyori angle at 3/7 of the length from each end. The outward
    ''' push and side shift are not applied, so callers get the bare point.
    ''' </summary>
    Public Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        '点Ａより点Ｂの方が右上に位置している場合　syurui=1
        '点Ｂより点Ａの方が右上に位置している場合 　syurui=2
        Dim bb, kaku, kaku2 As Single
        Dim aax, aay, bbx, bby As Integer
        Dim ccx, ccy As Integer
        Dim hei, tate As Integer
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        Dim myone(2) As Integer

        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        kaku = Math.Abs(Math.Atan2(150, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(170, kyori) * 180 / Math.PI)

        If syurui = 1 Then
            aax = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            aay = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)
            bbx = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            bby = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)
        Else
            aax = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            aay = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)
            bbx = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            bby = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)
        End If
        ccx = (aax + bbx) / 2
        ccy = (aay + bby) / 2
        myone(1) = ccx
        myone(2) = ccy

        Return myone

    End Function
    ''' <summary>
    ''' Same as Senlonghyouji with the angles of Senatai. For A(100,500), B(500,500), syurui 1:
    ''' kyori 400, kaku2 ≈ 15.4°, kyori3 171, the two turned points are (265,545) and (335,545), and
    ''' the result is (300,545), 45 px below the chord midpoint.
    ''' </summary>
    Public Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        '点Ａより点Ｂの方が右上に位置している場合　syurui=1
        '点Ｂより点Ａの方が右上に位置している場合 　syurui=2
        Dim bb, kaku, kaku2 As Single
        Dim aax, aay, bbx, bby As Integer
        Dim ccx, ccy As Integer
        Dim hei, tate As Integer
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        Dim myone(2) As Integer

        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)

        If syurui = 1 Then
            aax = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            aay = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)
            bbx = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            bby = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)
        Else
            aax = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            aay = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)
            bbx = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            bby = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)
        End If
        ccx = (aax + bbx) / 2
        ccy = (aay + bby) / 2
        myone(1) = ccx
        myone(2) = ccy

        Return myone

    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees and returns the rounded point in indexes 1 and
    ''' 2. With y growing downward, a positive angle turns clockwise on screen: center (0,0), point
    ''' (10,0) and an 90 give (0,10), directly below.
    ''' </summary>
    Public Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim ax, ay, tx, ty As Integer
        Dim yoshi(2) As Integer
        Dim rd As Single = an / 180 * Math.PI
        tx = xx - cx
        ty = yy - cy
        ax = cx + tx * Math.Cos(rd) - ty * Math.Sin(rd)
        ay = cy + tx * Math.Sin(rd) + ty * Math.Cos(rd)
        yoshi(1) = ax
        yoshi(2) = ay

        Return yoshi
    End Function
    ''' <summary>
    ''' Returns in indexes 1 and 2 the intersection of the line through points 1 and 2 with the line
    ''' through points 3 and 4. Each coordinate is solved separately by a ratio of Integer
    ''' determinant terms. Parallel lines make the denominator 0, and the non-finite quotient then
    ''' cannot convert to Integer, so callers must pass lines that cross.
    ''' </summary>
    Public Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim gg(2) As Integer
        Dim bunbo, bunsi As Integer
        Dim bx, by As Integer
        Dim flag As Boolean = False
        If flag = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            bx = bunsi / bunbo
            If x1 <> x2 Then
                by = (y2 - y1) * (bx - x1) / (x2 - x1) + y1
            Else
                by = (y4 - y3) * (bx - x3) / (x4 - x3) + y3
            End If
        Else
            ' Worked case: (0,0)–(10,10) against (0,10)–(10,0) gives bunbo 200 and bunsi 1000, so
            ' x = 5; then bunbo −200 and bunsi −1000, so y = 5. Intermediate products grow with
            ' the cube of the coordinates, which stays within Integer for figures a few hundred px
            ' wide.
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            bx = bunsi / bunbo
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            by = bunsi / bunbo
        End If
        gg(1) = bx
        gg(2) = by

        Return gg

    End Function
    ''' <summary>
    ''' Draws two short parallel strokes across the midpoint of a segment, a common mark for equal
    ''' lengths.
    ''' </summary>
    Public Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim xx(4), yy(4) As Integer
        Dim ax, ay As Integer
        Dim bx(4), by(4) As Integer
        Dim yoshi(2) As Integer
        Dim sk As Single
        Dim i As Integer
        ax = (x1 + x2) / 2
        ay = (y1 + y2) / 2
        ' sk is the segment's direction; rotating by sk + 90° turns the horizontal strokes across
        ' the segment.
        sk = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ' Before rotation, the two strokes are 16 px long (±8) and 6 px apart (±3) around the
        ' midpoint. After the quarter turn they lie perpendicular to the segment, spaced 6 px
        ' along it.
        xx(1) = -8 + ax
        xx(2) = 8 + ax
        xx(3) = -8 + ax
        xx(4) = 8 + ax
        yy(1) = -3 + ay
        yy(2) = -3 + ay
        yy(3) = 3 + ay
        yy(4) = 3 + ay
        i = 1
        Do
            yoshi = Tenkaiten(ax, ay, xx(i), yy(i), sk + 90)
            bx(i) = yoshi(1)
            by(i) = yoshi(2)
            i += 1
        Loop Until i > 4
        g.DrawLine(pen2b, bx(1), by(1), bx(2), by(2))
        g.DrawLine(pen2b, bx(3), by(3), bx(4), by(4))

    End Sub
    ''' <summary>
    ''' Draws the two-stroke equal mark on an arc of radius rr about (cx, cy), at the mean of the
    ''' angles an1 and an2. The strokes start as 16 px horizontal segments centered rr px to the
    ''' right of the center, so after rotation they run along the radius and cross the arc.
    ''' </summary>
    Public Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim xx(4), yy(4) As Integer
        Dim bx(4), by(4) As Integer
        Dim yoshi(2) As Integer
        Dim i As Integer
        xx(1) = cx + rr - 8
        xx(2) = cx + rr + 8
        xx(3) = cx + rr - 8
        xx(4) = cx + rr + 8
        yy(1) = cy - 3
        yy(2) = cy - 3
        yy(3) = cy + 3
        yy(4) = cy + 3
        i = 1
        Do
            yoshi = Tenkaiten(cx, cy, xx(i), yy(i), (an1 + an2) / 2)
            bx(i) = yoshi(1)
            by(i) = yoshi(2)
            i += 1
        Loop Until i > 4
        g.DrawLine(pen2b, bx(1), by(1), bx(2), by(2))
        g.DrawLine(pen2b, bx(3), by(3), bx(4), by(4))

    End Sub
    ''' <summary>
    ''' Single-stroke version of KoEkigo: one 16 px radial stroke crossing the arc at the mean
    ''' angle.
    ''' </summary>
    Public Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim xx(2), yy(2) As Integer
        Dim bx(2), by(2) As Integer
        Dim yoshi(2) As Integer
        Dim i As Integer
        xx(1) = cx + rr - 8
        xx(2) = cx + rr + 8
        yy(1) = cy
        yy(2) = cy
        i = 1
        Do
            yoshi = Tenkaiten(cx, cy, xx(i), yy(i), (an1 + an2) / 2)
            bx(i) = yoshi(1)
            by(i) = yoshi(2)
            i += 1
        Loop Until i > 2
        g.DrawLine(pen2b, bx(1), by(1), bx(2), by(2))
    End Sub

    ''' <summary>
    ''' Measures the angle at vertex (x2, y2) between the rays to points 1 and 3 and can draw its
    ''' sides, an arc and a label. It returns in indexes 1 to 4 the two ray directions, their signed
    ''' difference and the rounded absolute angle in degrees.
    ''' </summary>
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        '点Bが頂点の角度
        Dim yr(4) As Single
        Dim bk1, bk2, bk3, bk4, bd As Single
        bk1 = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        bk2 = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' If the ray directions differ by more than 180°, bk1 is moved by 360° so that the arc
        ' takes the short way. bk1 170 and bk2 −170 become −190 and −170, a 20° sweep from −190.
        ' bk1 −170 and bk2 170 become 190 and 170.
        If Math.Abs(bk2 - bk1) > 180 Then
            If bk1 + 360 < 360 Then
                bk1 = 360 + bk1
            Else
                bk1 = -360 + bk1
            End If
        End If
        ' bk3 is the smaller direction, where the arc starts, and bd is the positive sweep handed
        ' to DrawArc, which measures angles clockwise from the x axis as atan2 does on screen.
        If bk1 > bk2 Then
            bk4 = bk1
            bk3 = bk2
            bd = bk1 - bk2
        Else
            bk4 = bk2
            bk3 = bk1
            bd = bk2 - bk1
        End If
        Dim msg As String
        Dim pen1 As Pen = pen1b
        Dim pen2 As Pen = pen1b
        ' Nothing beyond the optional sides is drawn unless kei is True. sen 1 to 4 draw one arc
        ' with a 1 to 4 px pen; 5 to 7 add a second arc 3 px further out. sen 0 draws no arc.
        If kei = True Then
            Select Case sen
                Case 1
                    pen1 = pen1b
                Case 2
                    pen1 = pen2b
                Case 3
                    pen1 = pen3b
                Case 4
                    pen1 = pen4b
                Case 5
                    pen1 = pen1b
                    pen2 = pen1b
                Case 6
                    pen1 = pen2b
                    pen2 = pen2b
                Case 7
                    pen1 = pen1b
                    pen2 = pen3b
            End Select
            msg = st
            Dim dsk1, dsk2, tx1, ty1, ty2, ty3 As Integer
            ' hyouji below 0 draws nothing; 0 draws arcs only; 1 labels the measured degrees; 2
            ' labels st in italic; 3 labels st with a degree sign; 4 labels st in the large serif
            ' font, placed lower.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, bk3, bd)
                    End Select
                Case 1
                    msg = Math.Round(Math.Abs(bk2 - bk1)).ToString
                    ' An angle that rounds to 90 gets a square corner mark instead of a label:
                    ' points at radius siti on each ray, joined to a corner at siti·1.42 on the
                    ' 45° diagonal.
                    If msg = "90" Then
                        dsk1 = x2 + siti * Math.Cos(bk3 / 180 * Math.PI)
                        ty1 = y2 + siti * Math.Sin(bk3 / 180 * Math.PI)
                        tx1 = x2 + siti * 1.42 * Math.Cos((bk3 + 45) / 180 * Math.PI)
                        ty2 = y2 + siti * 1.42 * Math.Sin((bk3 + 45) / 180 * Math.PI)
                        dsk2 = x2 + siti * Math.Cos(bk4 / 180 * Math.PI)
                        ty3 = y2 + siti * Math.Sin(bk4 / 180 * Math.PI)
                        g.DrawLine(pen2b, dsk1, ty1, tx1, ty2)
                        g.DrawLine(pen2b, dsk2, ty3, tx1, ty2)
                    Else
                        ' Labels sit hiti px from the vertex along the bisector (bk3 + bk4)/2,
                        ' centered with the 7.5 px per character estimate and raised 15 px.
                        dsk2 = x2 + hiti * Math.Cos((bk3 + bk4) / 2 / 180 * Math.PI)
                        ty1 = y2 + hiti * Math.Sin((bk3 + bk4) / 2 / 180 * Math.PI)
                        g.DrawString(msg + "°", fnt1, Brushes.Black, dsk2 - msg.Length / 2 * 15, ty1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                            Case 5 To 7
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                                g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, bk3, bd)
                        End Select
                    End If
                Case 2
                    dsk2 = x2 + hiti * Math.Cos((bk3 + bk4) / 2 / 180 * Math.PI)
                    ty1 = y2 + hiti * Math.Sin((bk3 + bk4) / 2 / 180 * Math.PI)
                    g.DrawString(msg, fntcc, Brushes.Black, dsk2 - msg.Length / 2 * 15 - 5, ty1 - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, bk3, bd)
                    End Select
                Case 3
                    msg = st
                    If msg = "90" Then
                        dsk1 = x2 + siti * Math.Cos(bk3 / 180 * Math.PI)
                        ty1 = y2 + siti * Math.Sin(bk3 / 180 * Math.PI)
                        tx1 = x2 + siti * 1.42 * Math.Cos((bk3 + 45) / 180 * Math.PI)
                        ty2 = y2 + siti * 1.42 * Math.Sin((bk3 + 45) / 180 * Math.PI)
                        dsk2 = x2 + siti * Math.Cos(bk4 / 180 * Math.PI)
                        ty3 = y2 + siti * Math.Sin(bk4 / 180 * Math.PI)
                        g.DrawLine(pen2b, dsk1, ty1, tx1, ty2)
                        g.DrawLine(pen2b, dsk2, ty3, tx1, ty2)
                    Else
                        dsk2 = x2 + hiti * Math.Cos((bk3 + bk4) / 2 / 180 * Math.PI)
                        ty1 = y2 + hiti * Math.Sin((bk3 + bk4) / 2 / 180 * Math.PI)
                        g.DrawString(msg + "°", fnt1, Brushes.Black, dsk2 - msg.Length / 2 * 15, ty1 - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                            Case 5 To 7
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                                g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, bk3, bd)
                        End Select
                    End If
                Case 4
                    msg = st
                    dsk2 = x2 + hiti * Math.Cos((bk3 + bk4) / 2 / 180 * Math.PI)
                    ty1 = y2 + hiti * Math.Sin((bk3 + bk4) / 2 / 180 * Math.PI)
                    g.DrawString(msg, fntc, Brushes.Black, dsk2 - msg.Length / 2 * 15 - 10, ty1)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, bk3, bd)
                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, bk3, bd)
                    End Select
            End Select
        End If
        ' yr(1) holds the adjusted bk1, so yr(3) is the signed sweep after the short-way
        ' adjustment.
        yr(1) = bk1
        yr(2) = bk2
        yr(3) = bk2 - bk1
        yr(4) = Math.Round(Math.Abs(bk2 - bk1))
        Return yr

    End Function

    ''' <summary>
    ''' Returns the point dd px from (x2, y2) on the side away from (x1, y1), which extends the line
    ''' from point 1 through point 2. Since cos(180 − bk) = −cos bk and sin(180 − bk) = sin bk, the
    ''' point is x2 − dd·cos bk, y2 − dd·sin bk. A(0,0), B(100,0) and dd 30 give (130,0).
    ''' </summary>
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        '点Aを通り直線BCに垂直な線と直線BCとの距離dd
        '点Bが頂点
        Dim mykou(2) As Integer
        Dim bk As Single
        Dim yx, yy As Integer
        bk = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI 'BからAの直線とx軸がつくる角度
        yx = x2 + dd * Math.Cos((180 - bk) / 180 * Math.PI)
        yy = y2 - dd * Math.Sin((180 - bk) / 180 * Math.PI)
        mykou(1) = yx
        mykou(2) = yy

        Return mykou

    End Function
    ''' <summary>
    ''' Composes an expression of the form (bb ± soto√naka)/sita on the scratch strip, stamps it
    ''' onto the answer panel at (xx, yy), and returns its drawn width in px. fugo selects the sign:
    ''' 0 none, 1 plus, 2 minus, 3 plus-or-minus.
    ''' </summary>
    Public Function ruto1(xx As Integer, yy As Integer, bb As Integer, fugo As Integer, soto As Integer, naka As Integer, sita As Integer) As Integer
        'soto=根号の外 naka=と根号の中の数 sita=中の数の係数
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)

        Dim myu As String
        Dim me1 As String = soto.ToString
        Dim mae As String
        Dim soc As Integer = 0
        Dim gcd As Integer
        Dim kx1 As Integer

        ' A root of 1 is an integer, so soto is added to or subtracted from bb, the result is
        ' reduced with sita, and soto becomes 0 so that no root is drawn.
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb += soto
                Case 2
                    bb -= soto
            End Select
            gcd = 1
            ' gcd is the largest common divisor up to 100. When bb is 0 every i divides it, so gcd
            ' is the largest divisor of sita up to 100.
            For i = 1 To 100
                If bb Mod i = 0 And sita Mod i = 0 Then
                    gcd = i
                End If
            Next
            ' Worked case: bb 4, fugo 1, soto 2, naka 1, sita 6 gives bb 6; the largest common
            ' divisor up to 100 is 6, so bb becomes 1, sita 1, and "1" is drawn.
            bb /= gcd
            sita /= gcd
            If bb = 0 Then
                myu = ""
            Else
                myu = bb.ToString
            End If
            soto = 0

        End If
        If bb = 0 Then
            myu = ""
        Else
            myu = bb.ToString
        End If
        mae = naka.ToString
        Dim gg As String = sita.ToString
        ' With sita = 1 the expression is one line at y 13, such as "2+3√5" for bb 2, fugo 1, soto
        ' 3, naka 5. A soto of 1 is omitted, so "2+√5" is drawn.
        If sita = 1 Then
            g4.DrawString(myu, fnt, Brushes.Black, 0, 13)
            soc = myu.Length * 14
            If soto = 0 Then
                Select Case fugo
                    Case 0
                    Case 1
                        soc = myu.Length * 14
                    Case 2
                        soc = myu.Length * 14
                    Case 3
                End Select
            Else
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, soc, 13)
                        soc += 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, soc, 13)
                        soc += 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, soc, 10)
                        g4.DrawString("-", fnt, Brushes.Black, soc, 19)
                        soc += 14
                End Select
                If soto = 1 Then
                    me1 = ""
                Else
                    me1 = soto.ToString
                    g4.DrawString(me1, fnt, Brushes.Black, soc, 13)
                    soc += me1.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, soc, 13)
                soc += 17
                g4.DrawString(mae, fnt, Brushes.Black, soc, 13)
                ' The root's overbar runs over naka from 5 px after the sign to 5 px past the
                ' digits, at y 14, just above the digits.
                g4.DrawLine(pen1b, soc + 5, 14, soc + mae.Length * 14 + 5, 14)
                soc += mae.Length * 14 + 5
            End If

        Else
            ' With a denominator and no root, the shorter of numerator and denominator is shifted
            ' 7 px per missing character to center it. The bar at y 26 spans the longer one: "3"
            ' over "14" gives the numerator at x 7 and a bar from 3 to 31.
            If soto = 0 Then
                If myu.Length <= gg.Length Then
                    g4.DrawString(gg, fnt, Brushes.Black, 0, 25)
                    kx1 = (gg.Length - myu.Length) * 7
                    g4.DrawString(myu, fnt, Brushes.Black, kx1, 0)
                    g4.DrawLine(pen1b, 3, 26, gg.Length * 14 + 3, 26)
                    soc = gg.Length * 14 + 1
                Else
                    kx1 = (myu.Length - gg.Length) * 7
                    g4.DrawString(myu, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(gg, fnt, Brushes.Black, kx1, 25)
                    g4.DrawLine(pen1b, 3, 26, myu.Length * 14 + 3, 26)
                    soc = myu.Length * 14 + 1
                End If
            Else
                ' With both a denominator and a root, the whole numerator is on the top row, the
                ' bar at y 26 spans it plus 2 px, and the denominator is centered under the bar.
                g4.DrawString(myu, fnt, Brushes.Black, 0, 0)
                soc = myu.Length * 14
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, soc, 0)
                        soc += 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, soc, 0)
                        soc += 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, soc, -3)
                        g4.DrawString("-", fnt, Brushes.Black, soc, 6)
                        soc += 14
                End Select
                If soto = 1 Then
                    me1 = ""
                Else
                    me1 = soto.ToString
                    g4.DrawString(me1, fnt, Brushes.Black, soc, 0)
                    soc += me1.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, soc, 0)
                soc += 17
                g4.DrawString(mae, fnt, Brushes.Black, soc, 0)
                g4.DrawLine(pen1b, soc + 5, 1, soc + mae.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 3, 26, soc + mae.Length * 14 + 5 + 2, 26)
                ' Worked case: a numerator ending at soc + mae·14 + 7 = 80 with a one-digit
                ' denominator gives kx1 = (80 − 3 − 14)/2 = 31.5, which is stored as 32.
                kx1 = (soc + mae.Length * 14 + 5 + 2 - 3 - gg.Length * 14) / 2
                g4.DrawString(gg, fnt, Brushes.Black, kx1, 25)

                soc += mae.Length * 14 + 7
            End If

        End If
        ' When naka was 1 with no sign and bb was 0, everything above drew empty strings, so
        ' soto's original text, kept in me1, is drawn alone.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(me1, fnt, Brushes.Black, 0, 13)
            soc = me1.Length * 14
        End If
        ' The whole 400×50 strip is copied, including its white background, so it covers whatever
        ' lay under that area of the answer panel.
        g3.DrawImage(img4, xx, yy, 400, 50) '指定の大きさで表示
        Return soc

    End Function
    ''' <summary>
    ''' Draws a 20 px corner mark at vertex (fx2, fy2) between the rays to points 1 and 3. The ray
    ''' angles are kept as whole degrees.
    ''' </summary>
    Public Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim hosu As Integer = 20
        Dim an1, an2, xx1, yy1, xx2, yy2, xx3, yy3 As Integer
        an1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        an2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        xx1 = fx2 + hosu * Math.Cos(an1 / 180 * Math.PI)
        yy1 = fy2 + hosu * Math.Sin(an1 / 180 * Math.PI)
        xx2 = fx2 + hosu * Math.Cos(an2 / 180 * Math.PI)
        yy2 = fy2 + hosu * Math.Sin(an2 / 180 * Math.PI)
        ' The fourth corner is the sum of the two ray points minus the vertex, so the mark is a
        ' parallelogram that becomes a square when the rays are perpendicular.
        xx3 = xx1 + xx2 - fx2
        yy3 = yy1 + yy2 - fy2
        g.DrawLine(pen1b, xx1, yy1, xx3, yy3)
        g.DrawLine(pen1b, xx2, yy2, xx3, yy3)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy, zz) about the z axis through (xx0, yy0, zz0) by an whole degrees and
    ''' returns x, y, z in indexes 1 to 3. z is unchanged.
    ''' </summary>
    Public Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim turnz(3) As Integer
        x = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        y = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        z = zz
        turnz(1) = x
        turnz(2) = y
        turnz(3) = z
        Return turnz
    End Function
    ''' <summary>
    ''' Rotation about the x axis through the pivot: y and z turn while x is kept. Point (0,10,0)
    ''' about the origin at 90° gives (0,0,10).
    ''' </summary>
    Public Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim turnx(3) As Integer
        y = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        x = xx
        turnx(1) = x
        turnx(2) = y
        turnx(3) = z
        Return turnx
    End Function
    ''' <summary>
    ''' Rotation about the y axis through the pivot; the signs are set so that a positive angle
    ''' carries +z toward +x.
    ''' </summary>
    Public Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim turny(3) As Integer
        x = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        y = yy
        turny(1) = x
        turny(2) = y
        turny(3) = z
        Return turny
    End Function

    ''' <summary>
    ''' Applies the z turn by a3 first, then the x turn by a1, then the y turn by a2. Rotations do
    ''' not commute, so changing this order changes the projected figure. Each step rounds to
    ''' Integer, so small errors accumulate.
    ''' </summary>
    Public Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer,
                      xx As Integer, yy As Integer, zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()

        Dim xn1(3) As Integer
        Dim xn2(3) As Integer
        Dim xn3(3) As Integer
        xn1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        xn2 = xturn(xx0, yy0, zz0, xn1(1), xn1(2), xn1(3), a1)
        xn3 = yturn(xx0, yy0, zz0, xn2(1), xn2(2), xn2(3), a2)
        Return xn3
    End Function


    ''' <summary>
    ''' Returns the foot of the perpendicular from point 3 to the line through points 1 and 2.
    ''' P1(0,0), P2(10,10), P3(10,0): bx = 1000/200 = 5 and by = (10·5 + 0)/10 = 5. The second step
    ''' divides by x2 − x1, so the line must not be vertical.
    ''' </summary>
    Public Function Tkten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer) As Integer()
        Dim bunsi, bunbo, bx, by As Integer
        Dim mydot(2) As Integer

        bunsi = (y3 - y1) * (x2 - x1) * (y2 - y1) + x3 * (x2 - x1) * (x2 - x1) + x1 * (y2 - y1) * (y2 - y1)
        bunbo = (y2 - y1) * (y2 - y1) + (x2 - x1) * (x2 - x1)
        bx = bunsi / bunbo
        bunsi = (y2 - y1) * (bx - x1) + y1 * (x2 - x1)
        bunbo = x2 - x1
        by = bunsi / bunbo

        mydot(1) = bx
        mydot(2) = by

        Return mydot
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub

    ''' <summary>
    ''' Problem 1: a triangle with a midpoint, fifths along one side and thirds along the base. A
    ''' dashed bow labels one segment with a number and another with x, and the answer is written to
    ''' slot 1.
    ''' </summary>
    Public Sub mon1()
        Dim myx(20) As Integer
        Dim myy(20) As Integer
        Dim ba, mx, my, mx1, my1, bx, by, bx1, by1 As Integer
        Dim mx2, my2 As Integer
        Dim myon(2) As Integer
        Dim mou As Integer
        monnum = 1
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        mou = 10
        Do
            myx(1) = rnd.Next(150, 300)
            myy(1) = 500
            myx(2) = 500
            myy(2) = myy(1)
            myx(3) = rnd.Next(myx(1) + 50, 450)
            myy(3) = rnd.Next(130, 250)
            ' D is the midpoint of BA, and points 5 to 8 (E to H) divide AC into fifths starting
            ' from A.
            myx(4) = (myx(1) + myx(3)) / 2
            myy(4) = (myy(1) + myy(3)) / 2
            myx(5) = myx(3) + (myx(2) - myx(3)) / 5
            myy(5) = myy(3) + (myy(2) - myy(3)) / 5
            myx(6) = myx(3) + (myx(2) - myx(3)) * 2 / 5
            myy(6) = myy(3) + (myy(2) - myy(3)) * 2 / 5
            myx(7) = myx(3) + (myx(2) - myx(3)) * 3 / 5
            myy(7) = myy(3) + (myy(2) - myy(3)) * 3 / 5
            myx(8) = myx(3) + (myx(2) - myx(3)) * 4 / 5
            myy(8) = myy(3) + (myy(2) - myy(3)) * 4 / 5

            myon = Kouten(myx(4), myy(4), myx(5), myy(5), myx(1), myy(1), myx(2), myy(2))
            myx(9) = myon(1)
            myy(9) = myon(2)
            myx(10) = myx(1) + (myx(2) - myx(1)) / 3
            myy(10) = myy(1)
            myx(11) = myx(1) + (myx(2) - myx(1)) * 2 / 3
            myy(11) = myy(1)
            ' Finds the bounding box of all eleven points, then shifts every point so that the box
            ' center lands at (300, 330) on the 600×600 surface.
            mx = myx(1)
            mx1 = myx(1)
            my = myy(1)
            my1 = myy(1)
            For i = 2 To 11
                If myx(i) > mx Then
                    mx = myx(i)
                End If
                If myx(i) < mx1 Then
                    mx1 = myx(i)
                End If
                If myy(i) > my Then
                    my = myy(i)
                End If
                If myy(i) < my1 Then
                    my1 = myy(i)
                End If
            Next
            mx2 = (mx + mx1) / 2
            my2 = (my + my1) / 2
            For i = 1 To 11
                myx(i) = myx(i) - (mx2 - 300)
                myy(i) = myy(i) - (my2 - 330)
            Next
        Loop Until myx(2) - myx(9) < 550
        g.DrawString("A", fntc, Brushes.Black, myx(3) - 20, myy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, myx(1) - 20, myy(1))
        g.DrawString("C", fntc, Brushes.Black, myx(2), myy(2) - 20)

        g.DrawString("D", fntc, Brushes.Black, myx(4) - 35, myy(4) - 30)
        g.DrawString("E", fntc, Brushes.Black, myx(5) + 5, myy(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, myx(6) + 5, myy(6) - 20)
        g.DrawString("G", fntc, Brushes.Black, myx(7) + 5, myy(7) - 20)
        g.DrawString("H", fntc, Brushes.Black, myx(8) + 5, myy(8) - 20)
        g.DrawString("I", fntc, Brushes.Black, myx(9) - 35, myy(9) - 20)
        g.DrawString("J", fntc, Brushes.Black, myx(10) - 20, myy(10))
        g.DrawString("K", fntc, Brushes.Black, myx(11) - 20, myy(11))

        ' The drawn segments are IC (the base extended to I), AC, BA, EI, BF, JG and KH.
        g.DrawLine(pen2b, myx(9), myy(9), myx(2), myy(2))
        g.DrawLine(pen2b, myx(3), myy(3), myx(2), myy(2))
        g.DrawLine(pen2b, myx(1), myy(1), myx(3), myy(3))
        g.DrawLine(pen2b, myx(5), myy(5), myx(9), myy(9))
        g.DrawLine(pen2b, myx(1), myy(1), myx(6), myy(6))
        g.DrawLine(pen2b, myx(10), myy(10), myx(7), myy(7))
        g.DrawLine(pen2b, myx(11), myy(11), myx(8), myy(8))
        ' ba is a scale from 1 to 6, and the length pairs below are its multiples: DE 3·ba, JG
        ' 4·ba, and so on.
        Select Case rnd.Next(0, 6)
            Case 0
                ba = 1
            Case 1
                ba = 2
            Case 2
                ba = 3
            Case 3
                ba = 4
            Case 4
                ba = 5
            Case 5
                ba = 6
        End Select

        bx = 3 * ba
        by = 6 * ba
        bx1 = 4 * ba
        by1 = 2 * ba
        mx = 5 * ba
        my = 8 * ba

        ' The selector is the constant 5, so the Case 5 branch runs: DE gets the label 3·ba, JG
        ' gets x, and the stored answer is 4·ba. The bai argument of 10 is not read in mode 2.
        Select Case 5
            Case 0
                Call Senatai(myx(4), myy(4), myx(5), myy(5), mou, 1, "x", False, 2, True)
                Call Senatai(myx(11), myy(11), myx(8), myy(8), mou, 2, by1.ToString, True, 2, True)
                monkotas(1) = bx.ToString
            Case 1
                Call Senatai(myx(9), myy(9), myx(4), myy(4), mou, 2, "x", False, 2, True)
                Call Senatai(myx(10), myy(10), myx(7), myy(7), mou, 2, bx1.ToString, True, 2, True)
                monkotas(1) = mx.ToString
            Case 2
                Call Senatai(myx(9), myy(9), myx(5), myy(5), mou, 2, "x", False, 2, True)
                Call Senatai(myx(4), myy(4), myx(5), myy(5), mou, 1, bx.ToString, True, 2, True)
                monkotas(1) = my.ToString
            Case 3
                Call Senatai(myx(9), myy(9), myx(4), myy(4), mou, 2, mx.ToString, True, 2, True)
                Call Senatai(myx(11), myy(11), myx(8), myy(8), mou, 2, "x", False, 2, True)
                monkotas(1) = by1.ToString
            Case 4
                Call Senatai(myx(10), myy(10), myx(7), myy(7), mou, 1, bx1.ToString, True, 2, True)
                Call Senatai(myx(9), myy(9), myx(4), myy(4), mou, 2, "x", False, 2, True)
                monkotas(1) = mx.ToString
            Case 5
                Call Senatai(myx(4), myy(4), myx(5), myy(5), mou, 1, bx.ToString, True, 2, True)
                Call Senatai(myx(10), myy(10), myx(7), myy(7), mou, 1, "x", False, 2, True)
                monkotas(1) = bx1.ToString
        End Select
        ' The unit is wrapped in "@" so that the answer text draws "cm" upright. ba 2 gives
        ' "x=8@cm@".
        monkotas(1) = "x=" & monkotas(1) & "@cm@"
        PictureBox1.Image = img
        Dim fu As String
        fu = "　△ABCで,AD=DB,AE=EF=FG=GH=HC,BJ=JK=KCのとき，xの値を求めなさい。"
        ' The problem number is drawn at x 0 and the question at x 25, both with a
        ' 20-wide-character line width.
        gyou2(0, 0, "１．", 20)
        gyou2(25, 0, fu, 20)

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub

    ''' <summary>
    ''' Problem 2: parallelogram ABCD with E on AB, F on BC and G on DC at random ratios, and H
    ''' where EC meets FG. The answer EH:HC goes into slot 2.
    ''' </summary>
    Public Sub mon2()
        Dim myx(20), myy(20) As Integer
        Dim mx, my, mx1, my1 As Integer
        Dim myon(2) As Integer
        monnum = 2
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim mx2, my2 As Integer
        Dim bbjo, bbb, azz As String
        Dim xx, xx1, xx2, yy, zz, zz1 As Integer
        Dim raireti As Integer
        Dim ysyoko, ysyobo As Integer
        ' B is fixed at (100,500), C lies 350 to 399 px to its right, A is random above, and D is
        ' A shifted by C − B. After centering, the loop repeats until D.x < 550 and B.x > 50, so
        ' the parallelogram stays on the surface.
        Do
            myx(1) = 100
            myy(1) = 500
            myx(2) = myx(1) + rnd.Next(350, 400)
            myy(2) = myy(1)
            myx(3) = rnd.Next(myx(1) + 30, myx(1) + 50)
            myy(3) = rnd.Next(200, 300)
            myx(4) = myx(3) + myx(2) - myx(1)
            myy(4) = myy(3)
            mx = myx(1)
            mx1 = myx(1)
            my = myy(1)
            my1 = myy(1)
            For i = 2 To 4
                If myx(i) > mx Then
                    mx = myx(i)
                End If
                If myx(i) < mx1 Then
                    mx1 = myx(i)
                End If
                If myy(i) > my Then
                    my = myy(i)
                End If
                If myy(i) < my1 Then
                    my1 = myy(i)
                End If
            Next
            mx2 = (mx + mx1) / 2
            my2 = (my + my1) / 2
            For i = 1 To 4
                myx(i) = myx(i) - (mx2 - 300)
                myy(i) = myy(i) - (my2 - 330)
            Next
        Loop Until myx(4) < 550 And myx(1) > 50

        g.DrawString("A", fntc, Brushes.Black, myx(3) - 35, myy(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, myx(1) - 35, myy(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, myx(2), myy(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, myx(4), myy(4) - 20)

        g.DrawLine(pen2b, myx(1), myy(1), myx(2), myy(2))

        g.DrawLine(pen2b, myx(3), myy(3), myx(4), myy(4))
        g.DrawLine(pen2b, myx(1), myy(1), myx(3), myy(3))
        g.DrawLine(pen2b, myx(2), myy(2), myx(4), myy(4))
        bbjo = ""
        bbb = ""
        azz = ""

        ' Each of the three ratios is one of seven pairs from 1:1 up to 4:3 and 3:4, and the
        ' matching text goes into the question.
        Select Case rnd.Next(0, 7)
            Case 0
                xx = 1
                xx1 = 1
                bbjo = "AE:EB=1:1"
            Case 1
                xx = 1
                xx1 = 2
                bbjo = "AE:EB=1:2"
            Case 2
                xx = 2
                xx1 = 1
                bbjo = "AE:EB=2:1"
            Case 3
                xx = 2
                xx1 = 3
                bbjo = "AE:EB=2:3"
            Case 4
                xx = 3
                xx1 = 2
                bbjo = "AE:EB=3:2"
            Case 5
                xx = 4
                xx1 = 3
                bbjo = "AE:EB=4:3"
            Case 6
                xx = 3
                xx1 = 4
                bbjo = "AE:EB=3:4"
        End Select
        Select Case rnd.Next(0, 7)
            Case 0
                xx2 = 1
                yy = 1
                bbb = "BF:FC=1:1"
            Case 1
                xx2 = 1
                yy = 2
                bbb = "BF:FC=1:2"
            Case 2
                xx2 = 2
                yy = 1
                bbb = "BF:FC=2:1"
            Case 3
                xx2 = 2
                yy = 3
                bbb = "BF:FC=2:3"
            Case 4
                xx2 = 3
                yy = 2
                bbb = "BF:FC=3:2"
            Case 5
                xx2 = 4
                yy = 3
                bbb = "BF:FC=4:3"
            Case 6
                xx2 = 3
                yy = 4
                bbb = "BF:FC=3:4"
        End Select
        Select Case rnd.Next(0, 7)
            Case 0
                zz = 1
                zz1 = 1
                azz = "DG:GC=1:1"
            Case 1
                zz = 1
                zz1 = 2
                azz = "DG:GC=1:2"
            Case 2
                zz = 2
                zz1 = 1
                azz = "DG:GC=2:1"
            Case 3
                zz = 2
                zz1 = 3
                azz = "DG:GC=2:3"
            Case 4
                zz = 3
                zz1 = 2
                azz = "DG:GC=3:2"
            Case 5
                zz = 4
                zz1 = 3
                azz = "DG:GC=4:3"
            Case 6
                zz = 3
                zz1 = 4
                azz = "DG:GC=3:4"
        End Select
        ' E is moved from A toward B by xx/(xx+xx1) of AB, so AE:EB = xx:xx1. F lies from B along
        ' BC by xx2/(xx2+yy). G is moved from D toward C by zz/(zz+zz1).
        myx(5) = myx(3) - (myx(3) - myx(1)) * xx / (xx + xx1)
        myy(5) = myy(3) + (myy(1) - myy(3)) * xx / (xx + xx1)
        myx(6) = myx(1) + (myx(2) - myx(1)) * xx2 / (xx2 + yy)
        myy(6) = myy(1)
        myx(7) = myx(4) - (myx(4) - myx(2)) * zz / (zz + zz1)
        myy(7) = myy(4) + (myy(2) - myy(4)) * zz / (zz + zz1)
        ' H is the intersection of line EC with line FG.
        myon = Kouten(myx(5), myy(5), myx(2), myy(2), myx(6), myy(6), myx(7), myy(7))
        myx(8) = myon(1)
        myy(8) = myon(2)
        g.DrawString("E", fntc, Brushes.Black, myx(5) - 35, myy(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, myx(6) - 20, myy(6))
        g.DrawString("G", fntc, Brushes.Black, myx(7), myy(7) - 20)
        g.DrawString("H", fntc, Brushes.Black, myx(8) - 25, myy(8) - 40)
        g.DrawLine(pen2b, myx(5), myy(5), myx(2), myy(2))
        g.DrawLine(pen2b, myx(6), myy(6), myx(7), myy(7))

        ' The ratio comes from this closed form rather than from pixel lengths. All three ratios
        ' at 1:1 give 2·1·1 + 1·1·2 = 4 against 1·1·2 = 2, which reduces to EH:HC = 2:1.
        raireti = (xx + xx1) * zz1 * xx2 + xx1 * yy * (zz + zz1)
        ysyoko = zz1 * yy * (xx + xx1)
        ysyobo = 1
        ' Reduces by the largest common divisor up to 500. Both terms are positive products of
        ' small numbers, so the divisor search always finds at least 1.
        For i = 1 To 500
            If raireti Mod i = 0 And ysyoko Mod i = 0 Then
                ysyobo = i
            End If
        Next
        raireti /= ysyobo
        ysyoko /= ysyobo

        monkotas(2) = "EH:HC=" & raireti.ToString & ":" & ysyoko.ToString
        PictureBox1.Image = img
        Dim fu As String
        ' "□" is wrapped in "£", so gyou2 draws it through its italic-run branch.
        fu = "　£□£ABCDにおいて，" & bbjo & "，" & bbb & "，" & azz & "のとき，EH:HCの比を求めなさい。"
        gyou2(0, 0, "２．", 20)
        gyou2(25, 0, fu, 20)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub

    ''' <summary>
    ''' Problem 3: right triangle ABC with the right angle at C and sides in the ratio 3:4:5, and a
    ''' chain of perpendiculars. The answer is an area ratio between two of the resulting triangles.
    ''' </summary>
    Public Sub mon3()
        Dim myx(20), myy(20) As Integer
        Dim mx, my, mx1, my1, bx As Integer
        Dim myon(2) As Integer
        monnum = 3
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim ba, mx2, my2 As Integer
        ba = 1
        ' B(100,500), C(500,500) and A(500,200) give BC 400, CA 300 and AB 500, a 3:4:5 triangle.
        ' This matches the labels 5·baio on AB, 4·baio on BC and 3·baio on CA.
        myx(1) = 100
        myy(1) = 500
        myx(2) = 500
        myy(2) = 500
        myx(3) = 500
        myy(3) = 200
        mx = myx(1)
        mx1 = myx(1)
        my = myy(1)
        my1 = myy(1)
        For i = 2 To 3
            If myx(i) > mx Then
                mx = myx(i)
            End If
            If myx(i) < mx1 Then
                mx1 = myx(i)
            End If
            If myy(i) > my Then
                my = myy(i)
            End If
            If myy(i) < my1 Then
                my1 = myy(i)
            End If
        Next
        mx2 = (mx + mx1) / 2
        my2 = (my + my1) / 2
        For i = 1 To 7
            myx(i) = myx(i) - (mx2 - 300)
            myy(i) = myy(i) - (my2 - 330)
        Next
        Dim baio, ax, ay As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                baio = 1
            Case 1
                baio = 2
            Case 2
                baio = 3
            Case 3
                baio = 4
            Case 4
                baio = 5
            Case 5
                baio = 6
        End Select
        ax = baio * 5
        ay = baio * 4
        bx = baio * 3
        ' Mode 2 draws the given text, so these labels show the scaled whole numbers, not pixel
        ' lengths, and bai (ba = 1) is not read.
        Call Senatai(myx(1), myy(1), myx(3), myy(3), ba, 2, ax.ToString, True, 2, True)
        Call Senatai(myx(1), myy(1), myx(2), myy(2), ba, 1, ay.ToString, True, 2, True)
        Call Senatai(myx(2), myy(2), myx(3), myy(3), ba, 1, bx.ToString, True, 2, True)
        g.DrawString("A", fntc, Brushes.Black, myx(3) - 20, myy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, myx(1) - 20, myy(1))
        g.DrawString("C", fntc, Brushes.Black, myx(2) - 20, myy(2))
        g.DrawLine(pen2b, myx(1), myy(1), myx(2), myy(2))
        g.DrawLine(pen2b, myx(3), myy(3), myx(2), myy(2))
        g.DrawLine(pen2b, myx(1), myy(1), myx(3), myy(3))
        ' D is the foot from C onto AB, E the foot from D onto BC, and F the foot from E onto AB.
        ' Each foot gets a corner mark.
        myon = Tkten(myx(1), myy(1), myx(3), myy(3), myx(2), myy(2))
        myx(4) = myon(1)
        myy(4) = myon(2)
        g.DrawLine(pen2b, myx(2), myy(2), myx(4), myy(4))
        Call rkaku3(myx(1), myy(1), myx(2), myy(2), myx(3), myy(3))
        myon = Tkten(myx(1), myy(1), myx(2), myy(2), myx(4), myy(4))
        myx(5) = myon(1)
        myy(5) = myon(2)
        g.DrawLine(pen2b, myx(5), myy(5), myx(4), myy(4))
        Call rkaku3(myx(2), myy(2), myx(4), myy(4), myx(3), myy(3))
        myon = Tkten(myx(1), myy(1), myx(3), myy(3), myx(5), myy(5))
        myx(6) = myon(1)
        myy(6) = myon(2)
        g.DrawLine(pen2b, myx(5), myy(5), myx(6), myy(6))
        Call rkaku3(myx(2), myy(2), myx(5), myy(5), myx(4), myy(4))
        Call rkaku3(myx(5), myy(5), myx(6), myy(6), myx(4), myy(4))
        g.DrawString("D", fntc, Brushes.Black, myx(4) - 20, myy(4) - 40)
        g.DrawString("E", fntc, Brushes.Black, myx(5) - 20, myy(5))
        g.DrawString("F", fntc, Brushes.Black, myx(6) - 20, myy(6) - 40)
        Dim myu1, myu2 As String
        myu1 = ""
        myu2 = ""
        Dim meio, meio1 As Integer
        meio = 1 * 1 * 8 * 8
        ' Each pair's scale ratio is fixed per case. For "EBF:ABC", BD is 16/5, BE is 64/25 and BF
        ' is 256/125 of a unit, so triangle EBF is 64/125 of ABC and meio:meio1 is 64:125.
        Select Case rnd.Next(0, 6)
            Case 0
                myu1 = "△EBFと△CDE"
                myu2 = "△EBF:△CDE"
                meio = 16
                meio1 = 15
            Case 1
                myu1 = "△EBFと△ACD"
                myu2 = "△EBF:△ACD"
                meio = 64
                meio1 = 75
            Case 2
                myu1 = "△EBFと△ABC"
                myu2 = "△EBF:△ABC"
                meio = 64
                meio1 = 125
            Case 3
                myu1 = "△DEFと△CDE"
                myu2 = "△DEF:△CDE"
                meio = 4
                meio1 = 5
            Case 4
                myu1 = "△DEFと△ACD"
                myu2 = "△DEF:△ACD"
                meio = 16
                meio1 = 25
            Case 5
                myu1 = "△DEFと△ABC"
                myu2 = "△DEF:△ABC"
                meio = 48
                meio1 = 125
        End Select

        monkotas(3) = myu2
        ' Areas scale with the square of the length ratio, so 64:125 is stored as "=4096:15625".
        monkotas(4) = "=" & (meio * meio).ToString & ":" & (meio1 * meio1).ToString
        PictureBox1.Image = img
        Dim fu As String
        fu = "　△ABCで," & myu1 & "の面積比を求めなさい。"
        gyou2(0, 0, "３．", 20)
        gyou2(25, 0, fu, 20)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    ''' <summary>
    ''' Problem 4: a cone cut parallel to its base, drawn in 3D and projected. The answer is the
    ''' volume ratio of the small top cone to the remaining frustum, stored in slot 5.
    ''' </summary>
    Public Sub mon4()
        Dim myx(20) As Integer
        Dim myy(20) As Integer
        Dim myz(20) As Integer
        Dim mx, my, mx1, my1 As Integer
        Dim myxx(20) As Integer
        Dim myyy(20) As Integer
        Dim myzz(20) As Integer

        Dim ax, ay, az, mou1, mou2, mou3, mou4 As Integer
        Dim mystyenn(3) As Integer
        monnum = 4
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim btaia, bunbos, bitai As Integer
        Dim sh, shi, gcment As Integer
        Dim fhen As Integer
        ' Half of the time fhen is 1, which requires the slant length to be a whole number;
        ' otherwise fhen is 50, which allows a root part up to 50.
        If rnd.Next(0, 2) < 1 Then
            fhen = 1
        Else
            fhen = 50
        End If
        Dim aou1, aou2 As Integer
        Dim rainen, house, sum As Integer
        Dim kxx, kyy, kzz As Integer
        ' sh is the scale in pixels per unit. The loop redraws the radius and height until the
        ' slant length fits the fhen rule.
        Do
            Select Case rnd.Next(0, 5)
                Case 0
                    sh = 10
                Case 1
                    sh = 15
                Case 2
                    sh = 20
                Case 3
                    sh = 30
                Case 4
                    sh = 40
            End Select
            ax = 0
            ay = 0
            az = 0
            ' Base plane z = 0: point 4 (r, r) is the base center, points 3 and 6 are its left and
            ' right edges, and point 1 (0,0) is the corner of the square around the base, used as
            ' the ellipse's box origin. Point 8 is the apex at height 300 to 399.
            myx(1) = 0
            myy(1) = 0
            myz(1) = 0
            myx(5) = rnd.Next(150, 200)
            myy(5) = 0
            myz(5) = 0
            myx(3) = 0
            myy(3) = myx(5)
            myz(3) = 0
            myx(4) = myx(5)
            myy(4) = myx(5)
            myz(4) = 0
            myx(6) = myx(5) * 2
            myy(6) = myx(5)
            myz(6) = 0
            myx(7) = myx(5)
            myy(7) = myy(4) * 2
            myz(7) = 0
            myx(8) = myx(4)
            myy(8) = myy(4)
            myz(8) = rnd.Next(300, 400)
            myx(2) = myx(5) / 2
            myy(2) = myy(4)
            myz(2) = myz(8) / 2

            ' Measuring calls in mode 1 with write off: mou1 is the radius and mou2 the height,
            ' each in units of sh, rounded half-to-even.
            mou1 = Senatai(myx(3), myy(3), myx(4), myy(4), sh, 1, "", False, 1, False)
            mou2 = Senatai(myx(4), myz(4), myx(8), myz(8), sh, 1, "", False, 1, False)
            mou3 = Senatai(myx(3), myz(3), myx(8), myz(8), sh, 1, "", False, 1, False)
            ' The divide and multiply by 2 round the height to an even number of units, because
            ' the Integer division result is rounded half-to-even: 15 becomes 16 and 13 becomes
            ' 12.
            mou2 /= 2
            mou2 *= 2
            ' house is the squared slant length. rainen is the largest i up to 1000 whose square
            ' divides it, and sum is the square-free part. Radius 9 and height 18 give 405 = 81·5,
            ' so rainen is 9 and sum is 5, which is accepted only when fhen is 50.
            house = (mou2 ^ 2 + mou1 ^ 2)
            For i = 1 To 1000
                If house Mod (i * i) = 0 Then
                    rainen = i
                End If
            Next
            sum = house / rainen / rainen
        Loop Until sum <= fhen
        ' aou1:aou2 splits the height into the top cone's part and the frustum's part, one of
        ' nineteen pairs with parts from 1 to 5.
        Select Case rnd.Next(0, 19)
            Case 0
                aou1 = 1
                aou2 = 1
            Case 1
                aou1 = 1
                aou2 = 2
            Case 2
                aou1 = 2
                aou2 = 1
            Case 3
                aou1 = 3
                aou2 = 1
            Case 4
                aou1 = 3
                aou2 = 2
            Case 5
                aou1 = 1
                aou2 = 3
            Case 6
                aou1 = 2
                aou2 = 3
            Case 7
                aou1 = 4
                aou2 = 1
            Case 8
                aou1 = 4
                aou2 = 3
            Case 9
                aou1 = 3
                aou2 = 4
            Case 10
                aou1 = 1
                aou2 = 4
            Case 11
                aou1 = 5
                aou2 = 1
            Case 12
                aou1 = 5
                aou2 = 2
            Case 13
                aou1 = 5
                aou2 = 3
            Case 14
                aou1 = 5
                aou2 = 4
            Case 15
                aou1 = 1
                aou2 = 5
            Case 16
                aou1 = 2
                aou2 = 5
            Case 17
                aou1 = 3
                aou2 = 5
            Case 18
                aou1 = 4
                aou2 = 5
        End Select

        ' The cut plane sits at the fraction aou2/(aou1+aou2) of the height from the base. Point 9
        ' is the corner of the square around the cut circle, whose radius is r·aou1/(aou1+aou2);
        ' point 10 is that circle's center and point 11 its left edge.
        myz(9) = myz(1) + (myz(8) - myz(1)) * aou2 / (aou1 + aou2)
        myx(9) = myx(4) - (myx(5) - myx(1)) * aou1 / (aou1 + aou2)
        myy(9) = myy(4) - (myy(3) - myy(1)) * aou1 / (aou1 + aou2)
        myx(10) = myx(4)
        myy(10) = myy(4)
        myz(10) = myz(9)
        myx(11) = myx(9)
        myz(11) = myz(9)
        myy(11) = myy(4)

        ' Only the x tilt of 80° is used. A base circle of radius r therefore projects to an
        ' ellipse r wide and about 0.17·r tall, and height z moves a point about 0.98·z up the
        ' screen.
        kxx = 80
        kyy = 0
        kzz = 0
        For i = 1 To 11
            mystyenn = Turn(ax, ay, az, myx(i), myy(i), myz(i), kxx, kyy, kzz)
            myxx(i) = mystyenn(1)
            myyy(i) = mystyenn(2)
            myzz(i) = mystyenn(3)
        Next

        mx = myxx(1)
        mx1 = myxx(1)
        For i = 2 To 11
            If mx < myxx(i) Then
                mx = myxx(i)
            End If
            If mx1 > myxx(i) Then
                mx1 = myxx(i)
            End If
        Next
        my = myyy(1)
        my1 = myyy(1)
        For i = 2 To 11
            If my < myyy(i) Then
                my = myyy(i)
            End If
            If my1 > myyy(i) Then
                my1 = myyy(i)
            End If
        Next

        ' Shifts the projected points so that their bounding box is centered at (300, 350).
        ax = (mx + mx1) / 2
        ax = 300 - ax
        ay = (my + my1) / 2
        ay = 350 - ay
        For i = 1 To 11
            myxx(i) += ax
            myyy(i) += ay
        Next

        ' The ellipse boxes start at the corner points and are twice the corner-to-center offset.
        ' Arcs from 0° to 180° sweep clockwise through the lower, front half, which is drawn
        ' solid; the back half uses the dashed hpen.
        g.FillEllipse(Brushes.Black, myxx(10) - 4, myyy(10) - 4, 8, 8)

        g.DrawArc(pen2b, myxx(9), myyy(9), 2 * Math.Abs(myxx(10) - myxx(9)), 2 * Math.Abs(myyy(10) - myyy(9)), 0, 180)
        g.DrawArc(hpen, myxx(9), myyy(9), 2 * Math.Abs(myxx(10) - myxx(9)), 2 * Math.Abs(myyy(10) - myyy(9)), 180, 180)

        ' Corner marks at the cut center and the base center show that both radii meet the axis at
        ' right angles.
        Call rkaku3(myxx(11), myyy(11), myxx(10), myyy(10), myxx(8), myyy(8))
        Call rkaku3(myxx(3), myyy(3), myxx(4), myyy(4), myxx(8), myyy(8))
        g.DrawLine(pen1b, myxx(4), myyy(4), myxx(8), myyy(8))

        g.DrawArc(pen2b, myxx(1), myyy(1), 2 * Math.Abs(myxx(5) - myxx(1)), 2 * Math.Abs(myyy(4) - myyy(5)), 0, 180)
        g.DrawArc(hpen, myxx(1), myyy(1), 2 * Math.Abs(myxx(5) - myxx(1)), 2 * Math.Abs(myyy(4) - myyy(5)), 180, 180)
        g.FillEllipse(Brushes.Black, myxx(4) - 4, myyy(4) - 4, 8, 8)

        g.DrawLine(pen2b, myxx(3), myyy(3), myxx(8), myyy(8))
        g.DrawLine(pen2b, myxx(6), myyy(6), myxx(8), myyy(8))
        g.DrawLine(pen1b, myxx(4), myyy(4), myxx(3), myyy(3))
        g.DrawLine(pen1b, myxx(10), myyy(10), myxx(11), myyy(11))

        ' mou4 is the height divided into aou1 + aou2 equal parts and rounded. shi is the top
        ' cone's height and gcment the frustum's height, so the labeled values may differ slightly
        ' from mou2 after rounding.
        mou4 = (mou2) / (aou1 + aou2)
        shi = mou4 * aou1
        gcment = mou4 * aou2
        Call Senatai(myxx(3), myyy(3), myxx(4), myyy(4), 10, 1, mou1.ToString, True, 2, True)
        Call Senatai(myxx(10), myyy(10), myxx(8), myyy(8), 10, 1, shi.ToString, True, 2, True)
        Call Senatai(myxx(4), myyy(4), myxx(10), myyy(10), 10, 1, gcment.ToString, True, 2, True)

        ' Similar cones scale by the cube of the height ratio: the top cone is aou1³ and the
        ' frustum is (aou1 + aou2)³ − aou1³. A 1:1 split gives 1:7, and 2:1 gives 8:19.
        btaia = aou1 * aou1 * aou1
        bunbos = (aou1 + aou2) * (aou1 + aou2) * (aou1 + aou2) - btaia
        bitai = 1
        For i = 1 To 500
            If btaia Mod i = 0 And bunbos Mod i = 0 Then
                bitai = i
            End If
        Next
        btaia /= bitai
        bunbos /= bitai
        monkotas(5) = "円錐:円錐台=" & btaia.ToString & ":" & bunbos.ToString
        PictureBox1.Image = img
        Dim fu As String
        fu = "　図の円錐のように，底面に対して平行に切断したとき，上の高さ" & shi.ToString & "@cm@の円錐と，下の高さ" & gcment.ToString & "@cm@の円錐台の体積比を求めなさい。"
        gyou2(0, 0, "４．", 20)
        gyou2(25, 0, fu, 20)

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub

    ''' <summary>
    ''' Problem 5: rectangle ABCD with E on AD such that angle BEC is right. The answer is ED,
    ''' written to slot 6 as a whole number or as "#p/q#" fraction markup.
    ''' </summary>
    Public Sub mon5()
        Dim myx(20) As Integer
        Dim myy(20) As Integer
        Dim ba, mx, my, mx1, my1, bx As Integer
        monnum = 5
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim mx2, my2 As Integer
        Dim baio As Integer
        Dim ysyoko As Integer
        ' With B at (0,500), A at height h above it and E at distance e along AD, D is placed at e
        ' + h²/e. This makes AE·ED = AB², the condition for a right angle at E. The figure is
        ' rebuilt until D.x < 520.
        Do
            myx(1) = 0
            myy(1) = 500
            myx(3) = 0
            myy(3) = 500 - rnd.Next(120, 300)
            myx(5) = rnd.Next(50, 300)
            myy(5) = myy(3)
            myx(4) = myx(3) + myx(5) + (myy(3) - myy(1)) * (myy(3) - myy(1)) / myx(5)
            myy(4) = myy(3)
            myx(2) = myx(4)
            myy(2) = myy(1)
        Loop Until myx(4) < 520
        Select Case rnd.Next(0, 5)
            Case 0
                baio = 5
            Case 1
                baio = 8
            Case 2
                baio = 10
            Case 3
                baio = 15
            Case 4
                baio = 20
        End Select

        ' Measuring calls with write off: ba is AB and bx is AE, both in units of baio and
        ' rounded. The ba text passed in as the label is not drawn.
        ba = Senatai(myx(3), myy(3), myx(1), myy(1), baio, 1, ba.ToString, False, 1, False)
        bx = Senatai(myx(3), myy(3), myx(5), myy(5), baio, 1, ba.ToString, False, 1, False)
        mx = myx(1)
        mx1 = myx(1)
        my = myy(1)
        my1 = myy(1)
        For i = 2 To 5
            If myx(i) > mx Then
                mx = myx(i)
            End If
            If myx(i) < mx1 Then
                mx1 = myx(i)
            End If
            If myy(i) > my Then
                my = myy(i)
            End If
            If myy(i) < my1 Then
                my1 = myy(i)
            End If
        Next
        mx2 = (mx + mx1) / 2
        my2 = (my + my1) / 2
        ' This figure is centered at (330, 330), 30 px right of the other problems.
        For i = 1 To 5
            myx(i) = myx(i) - (mx2 - 330)
            myy(i) = myy(i) - (my2 - 330)
        Next
        g.DrawString("A", fntc, Brushes.Black, myx(3) - 20, myy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, myx(1) - 20, myy(1))
        g.DrawString("C", fntc, Brushes.Black, myx(2) - 20, myy(2))
        ' The D label moves right when D is within 80 px of E, and the E label drops below AD when
        ' E is within 150 px of A, so the letters do not collide.
        If myx(4) - myx(5) < 80 Then
            g.DrawString("D", fntc, Brushes.Black, myx(4) - 5, myy(4) - 40)
        Else
            g.DrawString("D", fntc, Brushes.Black, myx(4) - 20, myy(4) - 40)
        End If
        If myx(5) - myx(3) < 150 Then
            g.DrawString("E", fntc, Brushes.Black, myx(5) - 12, myy(5) + 20)
        Else
            g.DrawString("E", fntc, Brushes.Black, myx(5) - 20, myy(5) - 40)
        End If
        g.DrawLine(pen2b, myx(1), myy(1), myx(2), myy(2))
        g.DrawLine(pen2b, myx(2), myy(2), myx(4), myy(4))
        g.DrawLine(pen2b, myx(1), myy(1), myx(3), myy(3))
        g.DrawLine(pen2b, myx(3), myy(3), myx(4), myy(4))
        g.DrawLine(pen2b, myx(1), myy(1), myx(5), myy(5))
        g.DrawLine(pen2b, myx(2), myy(2), myx(5), myy(5))


        ' Corner marks go on all four rectangle corners and on the right angle at E.
        Call rkaku3(myx(3), myy(3), myx(1), myy(1), myx(2), myy(2))
        Call rkaku3(myx(1), myy(1), myx(2), myy(2), myx(4), myy(4))
        Call rkaku3(myx(2), myy(2), myx(4), myy(4), myx(3), myy(3))
        Call rkaku3(myx(4), myy(4), myx(3), myy(3), myx(1), myy(1))
        Call rkaku3(myx(1), myy(1), myx(5), myy(5), myx(2), myy(2))

        Call Senatai(myx(1), myy(1), myx(3), myy(3), baio, 2, ba.ToString, True, 2, True)
        Call Senatai(myx(3), myy(3), myx(5), myy(5), baio, 2, bx.ToString, True, 2, True)
        Call Senatai(myx(5), myy(5), myx(4), myy(4), baio, 2, "x", False, 2, True)
        Dim bbja, bbbj As Integer
        ' x = AB²/AE, reduced. AB 6 and AE 4 give 36/4, which reduces to 9 and is stored plainly.
        ' AB 5 and AE 3 give "#25/3#".
        bbja = ba * ba
        bbbj = bx
        ysyoko = 1
        For i = 1 To 500
            If bbja Mod i = 0 And bbbj Mod i = 0 Then
                ysyoko = i
            End If
        Next
        bbja /= ysyoko
        bbbj /= ysyoko
        If bbbj = 1 Then
            monkotas(6) = bbja.ToString
        Else
            monkotas(6) = "#" & bbja.ToString & "/" & bbbj.ToString & "#"
        End If
        PictureBox1.Image = img
        Dim fu As String
        fu = "　下の図の長方形ABCDの辺AD上に，∠BEC=∠Rとなる点Eをとるとき，xの値を求めなさい。"
        gyou2(0, 0, "５．", 20)
        gyou2(25, 0, fu, 20)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub

    ''' <summary>
    ''' Problem 6: two congruent equilateral triangles ABC and DCE on one line BCE, with line FE
    ''' from a point F on AB. The answers are GC in slot 7 and FG:GH:HE in slot 8.
    ''' </summary>
    Public Sub mon6()

        Dim myx(10), myy(10) As Integer
        Dim mx, my, mx1, my1, bx As Integer
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim ba, mx2, my2 As Integer
        ' ba is passed as bai only to mode 2 calls, which do not read it.
        Select Case rnd.Next(0, 6)
            Case 0
                ba = 15
            Case 1
                ba = 20
            Case 2
                ba = 25
            Case 3
                ba = 30
            Case 4
                ba = 40
            Case 5
                ba = 50
        End Select
        ' Side 250 px: B, C and E are 250 px apart on y 500, and A and D are 125·√3 px above the
        ' midpoints of BC and CE.
        myx(1) = 50
        myy(1) = 500
        myx(2) = 300
        myy(2) = 500
        myx(3) = 550
        myy(3) = 500
        myx(4) = 175
        myy(4) = 500 - 125 * Math.Sqrt(3)
        myx(5) = 425
        myy(5) = myy(4)
        mx = myx(1)
        mx1 = myx(1)
        my = myy(1)
        my1 = myy(1)
        For i = 2 To 5
            If myx(i) > mx Then
                mx = myx(i)
            End If
            If myx(i) < mx1 Then
                mx1 = myx(i)
            End If
            If myy(i) > my Then
                my = myy(i)
            End If
            If myy(i) < my1 Then
                my1 = myy(i)
            End If
        Next
        mx2 = (mx + mx1) / 2
        my2 = (my + my1) / 2
        For i = 1 To 5
            myx(i) = myx(i) - (mx2 - 300)
            myy(i) = myy(i) - (my2 - 380)
        Next
        g.DrawLine(pen2b, myx(1), myy(1), myx(3), myy(3))
        g.DrawLine(pen2b, myx(1), myy(1), myx(4), myy(4))
        g.DrawLine(pen2b, myx(2), myy(2), myx(4), myy(4))
        g.DrawLine(pen2b, myx(5), myy(5), myx(2), myy(2))
        g.DrawLine(pen2b, myx(5), myy(5), myx(3), myy(3))

        g.DrawString("A", fntc, Brushes.Black, myx(4) - 20, myy(4) - 40)
        g.DrawString("B", fntc, Brushes.Black, myx(1) - 20, myy(1))
        g.DrawString("C", fntc, Brushes.Black, myx(2) - 20, myy(2))
        g.DrawString("D", fntc, Brushes.Black, myx(5) - 20, myy(5) - 40)
        g.DrawString("E", fntc, Brushes.Black, myx(3) - 20, myy(3))
        Dim ax, ay, az As Integer
        Dim mystyenn(3) As Integer
        Dim mou1 As String = ""
        ' ax:az is AF:FB, and ay is BC's length, a random multiple from 1 to 4 of a per-case base.
        Select Case rnd.Next(0, 7)
            Case 0
                ax = 1
                az = 3
                ay = 4 * rnd.Next(1, 5)
            Case 1
                ax = 1
                az = 4
                ay = 5 * rnd.Next(1, 5)
            Case 2
                ax = 2
                az = 3
                ay = 5 * rnd.Next(1, 5)
            Case 3
                ax = 2
                az = 5
                ay = 7 * rnd.Next(1, 5)
            Case 4
                ax = 3
                az = 4
                ay = 7 * rnd.Next(1, 5)
            Case 5
                ax = 3
                az = 5
                ay = 8 * rnd.Next(1, 5)
            Case 6
                ax = 3
                az = 7
                ay = 10 * rnd.Next(1, 5)
        End Select
        Call Senatai(myx(1), myy(1), myx(2), myy(2), ba, 1, ay.ToString, True, 2, True)
        ' F is moved from A toward B by ax/(ax+az) of AB. G and H are where line FE crosses AC and
        ' DC.
        myx(6) = myx(4) - (myx(4) - myx(1)) * ax / (ax + az)
        myy(6) = myy(4) + (myy(1) - myy(4)) * ax / (ax + az)
        mystyenn = Kouten(myx(6), myy(6), myx(3), myy(3), myx(4), myy(4), myx(2), myy(2))
        myx(7) = mystyenn(1)
        myy(7) = mystyenn(2)
        mystyenn = Kouten(myx(6), myy(6), myx(3), myy(3), myx(5), myy(5), myx(2), myy(2))
        myx(8) = mystyenn(1)
        myy(8) = mystyenn(2)
        g.DrawString("F", fntc, Brushes.Black, myx(6) - 25, myy(6) - 30)
        g.DrawString("G", fntc, Brushes.Black, myx(7) - 5, myy(7) - 30)
        g.DrawString("H", fntc, Brushes.Black, myx(8) - 25, myy(8) - 40)
        g.DrawLine(pen2b, myx(6), myy(6), myx(3), myy(3))
        Call Senatai(myx(7), myy(7), myx(2), myy(2), ba, 1, "x", False, 2, True)
        Dim bbja, bbbj As Integer
        ' GC = ay·az/(2·ax + az), formed with an extra factor of ax + az and then reduced. AF:FB
        ' 1:3 and BC 4 give 48/20, which reduces to 12/5 and is stored as "GC=#12/5#@cm@".
        bbja = ay * az * (ax + az)
        bbbj = (ax + az) * (2 * ax + az)
        Dim ysyoko As Integer = 1
        For i = 1 To 500
            If bbja Mod i = 0 And bbbj Mod i = 0 Then
                ysyoko = i
            End If
        Next
        bbja /= ysyoko
        bbbj /= ysyoko
        If bbbj = 1 Then
            monkotas(7) = bbja.ToString
        Else
            monkotas(7) = "#" & bbja.ToString & "/" & bbbj.ToString & "#"
        End If
        monkotas(7) = "GC=" & monkotas(7) & "@cm@"
        ' The three-way ratio is 2·ax : az : 2·ax + az, reduced by a divisor common to all three.
        ' AF:FB 1:3 gives 2:3:5.
        bbja = 2 * ax
        bbbj = az
        bx = 2 * ax + az
        ysyoko = 1
        For i = 1 To 500
            If bbja Mod i = 0 And bbbj Mod i = 0 And bx Mod i = 0 Then
                ysyoko = i
            End If
        Next
        bbja /= ysyoko
        bbbj /= ysyoko
        bx /= ysyoko
        monkotas(8) = "FG:GH:HE=" & bbja.ToString & ":" & bbbj.ToString & ":" & bx.ToString

        PictureBox1.Image = img
        Dim fu As String
        fu = "　合同な正三角形△ABCと△DCEで，点B,C,Eが一直線上にある。AF:FB=" & ax.ToString & ":" & az.ToString & "で，直線FEと辺AC，DCとの交点をG,Hとすると" _
            & "き，GCの長さとFG:GH:HEの比を求めなさい。"
        gyou2(0, 0, "６．", 20)
        gyou2(25, 0, fu, 20)
    End Sub

    ''' <summary>
    ''' Renders the answers of the last generated problem on the answer panel: its number at y 10,
    ''' then one line per answer slot, 40 px apart.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim h As Integer = 10
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, h)
                ' Answer lines start at y 37, and gyou23 adds its own 12 px.
                gyou23(0, h - 13 + 40, monkotas(1), 15)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, h)
                gyou23(0, h - 13 + 40, monkotas(2), 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, h)
                gyou23(0, h - 13 + 40, monkotas(3), 15)
                gyou23(0, h - 13 + 80, monkotas(4), 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, h)
                gyou23(0, h - 13 + 40, monkotas(5), 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, h)
                ' Problem 5 stores only the value, so the "x=" prefix and the upright "cm" unit
                ' are added here.
                gyou23(0, h - 13 + 40, "x=" & monkotas(6) & "@cm@", 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, h)
                gyou23(0, h - 13 + 40, monkotas(7), 15)
                gyou23(0, h - 13 + 80, monkotas(8), 15)
        End Select
        PictureBox3.Image = img3
    End Sub
    ''' <summary>
    ''' Builds the print page by running all six problems in turn. Each figure is copied off the
    ''' shared surface before the next routine clears it.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Close disposes a shown form, so the later Show calls open fresh default instances.
        Form62.Close()
        Form63.Close()

        ' Column x offsets are 25 and 675, and the rows are at 0, 645 and 1290. Pairs are problems
        ' 1 and 4, then 2 and 5, then 3 and 6. monnum ends at 6.
        Dim j As Integer = 0
        mon1()
        gc.DrawImage(img, 25, j, 600, 600)
        mon4()
        gc.DrawImage(img, 675, j, 600, 600)
        j = 645
        mon2()
        gc.DrawImage(img, 25, j, 600, 600)
        mon5()
        gc.DrawImage(img, 675, j, 600, 600)
        j = 1290
        mon3()
        gc.DrawImage(img, 25, j, 600, 600)
        mon6()
        gc.DrawImage(img, 675, j, 600, 600)
        ' A 1 px divider at x 650 runs down the full page height between the two columns.
        gc.DrawLine(pen1b, 650, 0, 650, 1935)
        Form62.PictureBox1.Image = canvas
        Form62.Show()
        Form63.Show()

    End Sub

    ''' <summary>
    ''' Opens the extra forms that belong to the last generated problem, closing each one first so
    ''' that it reopens.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1
                Form14.Close()
                Form14.Show()
                Form36.Close()
                Form36.Show()
            Case 2
                Form64.Close()
                Form64.Show()
            Case 3
                Form14.Close()
                Form14.Show()
                Form54.Close()
                Form54.Show()
            Case 4
                Form65.Close()
                Form65.Show()
            Case 5
                Form14.Close()
                Form14.Show()
            Case 6
                Form66.Close()
                Form66.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Closes every auxiliary form this form may have opened, so none stays open after it.
    ''' </summary>
    Private Sub Form61_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Form62.Close()
        Form63.Close()
        Form14.Close()
        Form36.Close()
        Form64.Close()
        Form54.Close()
        Form65.Close()
        Form66.Close()
    End Sub

    ''' <summary>
    ''' Offers to copy the figure shown in PictureBox1 to the clipboard after a Yes/No prompt.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim r As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        'ボタンがクリックされたとき
        If r = DialogResult.Yes Then
            'PictureBox (クリックボードにコピー) -------------------
            Dim pic As System.Windows.Forms.PictureBox
            'PictureBoxコントロールの取得
            pic = PictureBox1
            'Picture画像がある場合に画像をコピー
            If Not (pic.Image Is Nothing) Then
                ' The second argument True keeps the image on the clipboard after the application
                ' exits.
                Clipboard.SetDataObject(pic.Image, True)
            End If
            ' Clears only the local reference; the PictureBox and its image are unchanged.
            pic = Nothing
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
