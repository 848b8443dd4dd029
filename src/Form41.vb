''' <summary>
''' Generates randomized geometry exercises on parallel lines, midpoints and parallelograms, draws
''' each figure and its question text into one shared 600×600 bitmap, and keeps the answer strings
''' for later display. Each of the six problem routines clears that bitmap, picks random points and
''' a scale in pixels per centimetre, and retries until the measured lengths give whole-number
''' answers. It then draws the segments and dashed dimension curves through Senatai or Senatailong,
''' writes the question with gyou2, stores its answer in monkotas and records its number in monnum.
''' The answer button reads monnum and monkotas and lays the answer out with gyou23 on a second
''' bitmap, so a problem routine must run first. The combined-sheet button runs all six routines in
''' turn and copies the bitmap into a larger canvas after each one.
''' </summary>
Public Class Form41
    ''' <summary>
    ''' Combined worksheet: three rows of two 600×600 figures, at x 25 and 675 and at y 0, 645 and
    ''' 1290, which fits inside 1300×1935; gc draws into it from the combined-sheet button.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Working figure bitmap: every problem routine clears it to white and draws on it through g,
    ''' and it is then shown in PictureBox1. Because each routine reuses it, a figure has to be
    ''' copied out before the next routine runs.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(440, 540)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Answer panel drawn on by gyou23, ruto1 and the answer button through g3, and shown in
    ''' PictureBox3. Clearing covers PictureBox3's width and height rather than the bitmap's own
    ''' 245×282.
    ''' </summary>
    Dim img3 As New Bitmap(245, 282)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Scratch strip for ruto1: it is filled white, the expression is composed from its top-left
    ''' corner, and then the whole 400×50 strip is pasted onto img3, covering whatever was under
    ''' that area.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' fnt draws ordinary text and digits. fntcc, an italic serif, draws lowercase variable
    ''' letters. fntt is the small size for superscripts, fnti is used for "£" runs, fntc for point
    ''' names and fnt1 for dimension and angle labels.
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
    ''' <summary>
    ''' pen1b draws thin details such as fraction bars, ticks and right-angle marks, and pen2b draws
    ''' figure segments. npen and hpen get dash patterns at run time; npen gets its pattern in
    ''' Senatai and Senatailong, so every dimension curve is dashed.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen2bh As New Pen(Color.Black, 2)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    Public monkota(30) As Integer
    Public monkotas(30) As String
    ''' <summary>
    ''' Number of the problem generated last, set by each problem routine. The answer button and
    ''' Button9 branch on it; while it is still 0, the answer button only clears the panel and
    ''' Button9 does nothing.
    ''' </summary>
    Public monnum As Integer
    ' 文字列を Shift JIS コードのバイト数として取得する。(半角：1　全角：2)
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' gyou2 compares this with Length to tell the two widths apart. "A" gives 1, equal to its
        ' length, while "あ" gives 2 against a length of 1.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter: sRight("12345",
    ''' 2) is "45" and sRight("ab", 5) is "ab". A negative iLength passes the check and makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function

    ''' <summary>
    ''' Same rule from the start of the string: sLeft("12345", 2) is "12". A negative iLength makes
    ''' Substring(0, iLength) throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If

    End Function

    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx As Integer
        Dim nx As Integer
        Dim len As Integer = 40
        ' The 12 px drop sets the baseline for every case. Numerators are drawn 12 px above it and
        ' denominators 11 px below, so yy = 0 still keeps a numerator inside the bitmap.
        yy = 12 + yy
        mx = 0 '１行の文字長さ
        nx = 0 '１行の文字数
        ' The pass count is fixed at the original length, but multi-character tokens are handled
        ' in a single pass. Each such token therefore pads st with at least as many spaces as it
        ' consumed, and the leftover passes draw blanks instead of calling Remove on an empty
        ' string.
        For k = 1 To st.Length
            ' True for a single character from "a" to "z" in the compare order. "m" and "w" get a
            ' wider 22 px advance; other letters get 15 px.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx = mx + 22
                Else
                    mx = mx + 15
                End If
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("&")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t

                ' The root sign takes 19 px and each radicand character is budgeted 16 px. The
                ' overline drawn afterwards runs back from the new mx across s.Length × 16 px: for
                ' "12", mx grows by 56 and the bar covers the last 32 px.
                g.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                g.DrawString(s, fnt, Brushes.Black, xx + mx + 3 + 19, yy)
                mx = mx + s.Length * 16 + 24
                nx = nx + s.Length + 1
                g.DrawLine(pen1b, xx + mx - s.Length * 16, yy + 1, xx + mx, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("@")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t
                g.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                nx = nx + s.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("¢")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t
                g.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                nx = nx + s.Length
                g.DrawArc(pen1b, xx + mx - s.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "£" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("£")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t
                g.DrawString(s, fnti, Brushes.Black, xx + mx + 3, yy)
                ' With no full-width character, every character is still budgeted 32 px.
                If s.Length = LenB(s) Then
                    mx = mx + s.Length * 32
                    nx = nx + s.Length
                Else
                    ' Mixed runs count full-width characters as LenB minus Length, budgeting 32 px
                    ' each and 14 px for the rest. "□" (one character, two bytes) advances 32 px
                    ' and adds 1 to nx; "ab□" advances 60 px and adds 2.
                    mx = mx + (LenB(s) - s.Length) * 32 + (s.Length - (LenB(s) - s.Length)) * 14
                    nx = nx + (LenB(s) - s.Length) + (s.Length - (LenB(s) - s.Length)) / 2
                End If
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx = mx + 17
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                Dim w As Integer = st.IndexOf("/")
                Dim m1 As String = Strings.Left(st, w)
                st = st.Remove(0, w + 1) + "   　  "
                w = st.IndexOf("#")
                Dim m2 As String = Strings.Left(st, w)
                st = st.Remove(0, w) + "    　 "
                ' A numerator of "0" collapses to a single 0, and a denominator of "1" to the bare
                ' numerator; both are drawn on the text line instead of stacked.
                If m1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + 15
                    nx = nx + 1
                ElseIf m2 = "1" Then
                    g.DrawString(m1, fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + m1.Length * 15
                    nx = nx + m1.Length
                Else
                    ' Shorter numerator: it moves right 7 px per missing character to sit centred
                    ' over the denominator.
                    If m1.Length < m2.Length Then
                        Dim sa As Integer
                        sa = (m2.Length - m1.Length) * 7
                        Dim l As Integer
                        g.DrawString(m1, fnt, Brushes.Black, xx + mx + 5 + sa, yy - 12)
                        g.DrawString(m2, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)
                        ' The bar length is 13 px per denominator character plus 5. For "#1/12#",
                        ' sa = 7, l = 31, the bar is 33 px long, mx grows by 43 and nx by 3.
                        l = m2.Length * 13 + 5
                        g.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + l + 7, 25 + yy - 12)
                        mx = mx + l + 7 + 5
                        nx = nx + m2.Length + 1
                    Else
                        Dim sa As Integer
                        sa = (m1.Length - m2.Length) * 7
                        Dim l As Integer
                        Dim l1 As Integer = xx + mx + 5
                        Dim n As Integer = 0
                        Dim l2 As Integer = 0
                        Dim l3 As Integer = 0
                        Dim l4 As Integer = 0
                        Dim l5 As Integer = 0

                        ' Each numerator character advances 14 px, and "√" advances 17 px. After a
                        ' "√", n = 6 widens the fraction by 6 px, l2 marks where the root's
                        ' overline starts, and l5 records the position of the last "+" or "-" that
                        ' follows the root.
                        For p = 0 To m1.Length - 1
                            If m1.Substring(p, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, l1, yy - 12)
                                l2 = l1 + 15 + 5
                                l1 = l1 + 15 + 2
                                n = 6
                                l4 = 2

                            ElseIf m1.Substring(p, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, l1, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, l1, yy - 4)
                                l1 = l1 + 14
                            Else
                                g.DrawString(m1.Substring(p, 1), fnt, Brushes.Black, l1, yy - 12)
                                l1 = l1 + 14
                            End If
                            ' Only signs seen after the "√" count, because n is still 0 before it.
                            ' For "√2+1" the overline stops at the "+", while for "1+√2" it runs
                            ' to the end of the numerator.
                            If n = 6 Then
                                If m1.Substring(p, 1) = "+" Or m1.Substring(p, 1) = "-" Then
                                    l5 = l1 + 5 - 14
                                End If
                            End If
                        Next
                        ' The overline ends at l5 when a later sign was found, and otherwise 5 px
                        ' past the last numerator character.
                        If n = 6 Then
                            l3 = l1 + 5
                            If l3 > l5 And l5 > 0 Then
                                g.DrawLine(pen1b, l2, yy - 11, l5, yy - 11)
                            Else
                                g.DrawLine(pen1b, l2, yy - 11, l3, yy - 11)

                            End If

                        End If
                        g.DrawString(m2, fnt, Brushes.Black, xx + mx + 5 + sa + l4, 23 + yy - 12)
                        l = m1.Length * 13 + 5
                        g.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + l + 7 + n, 25 + yy - 12)
                        mx = mx + l + 7 + 5 + n
                        nx = nx + m1.Length + 1
                    End If
                End If
            Else
                ' Any other character. Half-width ones, where Length equals LenB, advance 14 px
                ' and count 1; full-width ones advance 28 px and count 2. "°" is handled inside
                ' the full-width branch with only a 12 px advance.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    mx = mx + 14
                    nx = nx + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx = mx + 12
                    Else
                        mx = mx + 28
                    End If
                    nx = nx + 2
                End If
            End If
            ' Wrap test after each token: with su = 20, a line ends once it holds 40 half-width
            ' units or runs past 540 px.
            If nx >= su * 2 Or mx > 27 * su Then
                ' A following "。", "，", "," or "｡" is drawn at the end of this line rather than
                ' opening the next one. Appending a space and removing the current character here,
                ' together with the Remove at the end of the pass, consumes the mark without
                ' shortening the padding.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                Dim wx As Integer
                wx = mx
                nx = 0
                yy = yy + len
                mx = 0
            End If
            ' Drops the token just handled. For delimited tokens this removes the closing
            ' delimiter that was left at the front.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout and markup as gyou2, but it draws through g3 onto the answer panel. It has no
    ''' "£" case, so a "£" here is drawn as an ordinary character, and changes to one routine's
    ''' markup do not carry over to the other.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx As Integer
        Dim nx As Integer
        Dim len As Integer = 40
        yy = 12 + yy
        mx = 0 '１行の文字長さ
        nx = 0 '１行の文字数
        For k = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx = mx + 22
                Else
                    mx = mx + 15
                End If
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("&")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t

                g3.DrawString("√", fnt, Brushes.Black, xx + mx + 3, yy)
                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3 + 19, yy)
                mx = mx + s.Length * 16 + 24
                nx = nx + s.Length + 1
                g3.DrawLine(pen1b, xx + mx - s.Length * 16, yy + 1, xx + mx, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("@")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t
                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                nx = nx + s.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                Dim w As Integer = st.IndexOf("¢")
                Dim s As String = Strings.Left(st, w)
                Dim t As String = ""
                For j = 1 To s.Length + 2
                    t += " "
                Next
                st = st.Remove(0, w) + t
                g3.DrawString(s, fnt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + s.Length * 16
                nx = nx + s.Length
                g3.DrawArc(pen1b, xx + mx - s.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx = mx + 17
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                Dim w As Integer = st.IndexOf("/")
                Dim m1 As String = Strings.Left(st, w)
                st = st.Remove(0, w + 1) + "   　  "
                w = st.IndexOf("#")
                Dim m2 As String = Strings.Left(st, w)
                st = st.Remove(0, w) + "    　 "
                If m1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + 15
                    nx = nx + 1
                ElseIf m2 = "1" Then
                    g3.DrawString(m1, fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + m1.Length * 15
                    nx = nx + m1.Length
                Else
                    If m1.Length < m2.Length Then
                        Dim sa As Integer
                        sa = (m2.Length - m1.Length) * 7
                        Dim l As Integer
                        g3.DrawString(m1, fnt, Brushes.Black, xx + mx + 5 + sa, yy - 12)
                        g3.DrawString(m2, fnt, Brushes.Black, xx + mx + 5, 23 + yy - 12)
                        l = m2.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + l + 7, 25 + yy - 12)
                        mx = mx + l + 7 + 5
                        nx = nx + m2.Length + 1
                    Else
                        Dim sa As Integer
                        sa = (m1.Length - m2.Length) * 7
                        Dim l As Integer
                        Dim l1 As Integer = xx + mx + 5
                        Dim n As Integer = 0
                        Dim l2 As Integer = 0
                        Dim l3 As Integer = 0
                        Dim l4 As Integer = 0
                        Dim l5 As Integer = 0

                        For p = 0 To m1.Length - 1
                            If m1.Substring(p, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, l1, yy - 12)
                                l2 = l1 + 15 + 5
                                l1 = l1 + 15 + 2
                                n = 6
                                l4 = 2

                            ElseIf m1.Substring(p, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, l1, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, l1, yy - 4)
                                l1 = l1 + 14
                            Else
                                g3.DrawString(m1.Substring(p, 1), fnt, Brushes.Black, l1, yy - 12)
                                l1 = l1 + 14
                            End If
                            If n = 6 Then
                                If m1.Substring(p, 1) = "+" Or m1.Substring(p, 1) = "-" Then
                                    l5 = l1 + 5 - 14
                                End If
                            End If
                        Next
                        If n = 6 Then
                            l3 = l1 + 5
                            If l3 > l5 And l5 > 0 Then
                                g3.DrawLine(pen1b, l2, yy - 11, l5, yy - 11)
                            Else
                                g3.DrawLine(pen1b, l2, yy - 11, l3, yy - 11)

                            End If

                        End If
                        g3.DrawString(m2, fnt, Brushes.Black, xx + mx + 5 + sa + l4, 23 + yy - 12)
                        l = m1.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + l + 7 + n, 25 + yy - 12)
                        mx = mx + l + 7 + 5 + n
                        nx = nx + m1.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + mx, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    mx = mx + 14
                    nx = nx + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        mx = mx + 12
                    Else
                        mx = mx + 28
                    End If
                    nx = nx + 2
                End If
            End If
            ' The answer button passes su = 15, so answer lines wrap at 30 half-width units or
            ' beyond 405 px.
            If nx >= su * 2 Or mx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + mx, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                Dim wx As Integer
                wx = mx
                nx = 0
                yy = yy + len
                mx = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Foot H of the perpendicular from C to line AB, returned in elements 1 and 2. x comes from
    ''' ruto2 / kansu2, and y from the line through B with slope (ay − by) / (ax − bx). A(0,0),
    ''' B(10,0) and C(5,5) give kansu2 = 100, ruto2 = 500 and H = (5,0). The y step divides by ax −
    ''' bx, so A and B must not share an x coordinate. kaku 0 only computes, 1 also draws CH, and 2
    ''' and 3 add a right-angle mark on one side or the other.
    ''' </summary>
    Public Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        Dim kansu2 As Integer
        Dim ruto2 As Integer
        Dim dx1(2) As Integer
        '垂線の足Ｈ
        kansu2 = (ay - by) ^ 2 + (ax - bx) ^ 2
        ruto2 = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        dx1(1) = ruto2 / kansu2
        dx1(2) = (ay - by) * (dx1(1) - bx) / (ax - bx) + by
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, dx1(1), dx1(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, dx1(1), dx1(2))
                ' kak is the direction from H toward C in degrees. x1 lies 20 px from H along it,
                ' x2 lies 20 px from H at 90° to it, and x3 lies about 20·√2 px along the 45° line
                ' between them; the lines x1–x3 and x2–x3 close a square corner. Case 3 mirrors
                ' this with −90° and −45°.
                Dim kak As Single
                kak = Math.Atan2(cy - dx1(2), cx - dx1(1)) / Math.PI * 180
                Dim rh As Integer = 20
                Dim x1 As Integer = dx1(1) + rh * Math.Cos(kak / 180 * Math.PI)
                Dim y1 As Integer = dx1(2) + rh * Math.Sin(kak / 180 * Math.PI)
                Dim x2 As Integer = rh * Math.Cos((90 + kak) / 180 * Math.PI)
                Dim y2 As Integer = rh * Math.Sin((90 + kak) / 180 * Math.PI)
                x2 = dx1(1) + x2
                y2 = dx1(2) + y2
                Dim x3 As Integer = rh * 1.41 * Math.Cos((kak + 45) / 180 * Math.PI)
                Dim y3 As Integer = rh * 1.41 * Math.Sin((kak + 45) / 180 * Math.PI)
                x3 = dx1(1) + x3
                y3 = dx1(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)
            Case 3
                g.DrawLine(pen2b, cx, cy, dx1(1), dx1(2))
                Dim kak As Single
                kak = Math.Atan2(cy - dx1(2), cx - dx1(1)) / Math.PI * 180
                Dim rh As Integer = 20
                Dim x1 As Integer = dx1(1) + rh * Math.Cos(kak / 180 * Math.PI)
                Dim y1 As Integer = dx1(2) + rh * Math.Sin(kak / 180 * Math.PI)
                Dim x2 As Integer = rh * Math.Cos((-90 + kak) / 180 * Math.PI)
                Dim y2 As Integer = rh * Math.Sin((-90 + kak) / 180 * Math.PI)
                x2 = dx1(1) + x2
                y2 = dx1(2) + y2
                Dim x3 As Integer = rh * 1.41 * Math.Cos((kak - 45) / 180 * Math.PI)
                Dim y3 As Integer = rh * 1.41 * Math.Sin((kak - 45) / 180 * Math.PI)
                x3 = dx1(1) + x3
                y3 = dx1(2) + y3
                g.DrawLine(pen1b, x1, y1, x3, y3)
                g.DrawLine(pen1b, x2, y2, x3, y3)
        End Select

        twoone = dx1
    End Function

    ''' <summary>
    ''' Draws a solid curved dimension line from A to B, bowed to one side, plus a label. The curve
    ''' runs through A, through three points at 1/7, 2/7 and 3/7 of the length from A, rotated off
    ''' AB by 1.3, 1.2 and 1.0 times kaku, through the mirrored three from B, and ends at B. Since
    ''' kaku = atan(80 / length), short segments bow more steeply. syurui = 1 rotates one way and
    ''' any other value the other way. A length of 280 gives kaku ≈ 15.9° and offsets of 40, 80 and
    ''' 120 px.
    ''' </summary>
    Public Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer,
                      syurui As Integer, sh As String, sen As Boolean)
        Dim bb As Single '直線ABと直線x軸の角度を求める
        Dim kaku As Single
        Dim kaku2 As Single
        Dim sty, stm, st2 As String
        ' Direction of AB in degrees, measured clockwise on screen because y grows downward.
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim aax, bbx, ccx, ddx, eex, ffx As Integer
        Dim aay, bby, ccy, ddy, eey, ffy As Integer
        Dim ggx, ggy, hhx, hhy As Integer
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
        ' The label anchor is the midpoint of the two 3/7 points taken at the wider angle kaku2 =
        ' atan(110 / length), so it sits farther from AB than the curve's middle.
        Dim hx As Integer = (ggx + hhx) / 2
        Dim hy As Integer = (ggy + hhy) / 2
        sty = ""

        ' bai ≤ 0 uses sh as the label; otherwise the label is the length divided by bai and
        ' rounded, so 200 px with bai 8 gives "25". sen appends "cm". The label is centred by 15
        ' px per character, so "25cm" shifts left 30 px.
        If bai <= 0 Then
            stm = sh
            If sen Then sty = "cm"
            stm += sty
            Dim mo2 As Integer = (stm.Length / 2) * 15


            ' Labels between "a" and "{" (the character after "z"), that is, labels starting with
            ' a lowercase letter, use the italic serif font raised 8 px; all others use fnt1.
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)

            End If
        Else
            stm = Math.Round(kyori / bai).ToString
            If sen Then sty = "cm"
            stm += sty
            Dim mo2 As Integer = (stm.Length / 2) * 15


            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)

            End If
        End If

        Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ccx, ccy),
                             New Point(ddx, ddy), New Point(eex, eey), New Point(ffx, ffy), New Point(bx, by)}

        ' A tension of 0.2 keeps the cardinal spline close to the polyline through the eight
        ' points.
        g.DrawCurve(pen1b, pt, 0.2F)

    End Sub

    ''' <summary>
    ''' Dashed dimension curve that also returns a length, so the problem routines call it with
    ''' write = False just to measure. modori selects label and result: 0 labels with sh and returns
    ''' length / bai; 1 labels with the rounded length / bai and returns length / bai; 2 labels with
    ''' sh, allowing "#a/b#", and returns the pixel length; 3 labels with length / bai and returns
    ''' the pixel length. bai must be non-zero in modes 0, 1 and 3. Mode 1 on (100,530)–(300,530)
    ''' with bai 10 returns 20.
    ''' </summary>
    Public Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String,
                            sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim bb As Single '直線ABと直線x軸の角度を求める
        Dim kaku As Single
        Dim kaku2 As Single
        Dim hst, st, st2 As String
        Dim hei, tate As Integer
        Dim sanaba As Integer
        Dim zx, l, ln As Integer
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        ' Every call assigns the same 4-on, 4-off pattern to the shared npen before drawing.
        npen.DashPattern = New Single() {4, 4, 4, 4}

        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' The length is rounded to whole pixels here, before any division, so every returned unit
        ' length starts from this integer.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim aax, bbx, ddx, eex, ffx, ggx As Integer
        Dim aay, bby, ddy, eey, ffy, ggy As Integer
        Dim eex2, eey2, ffx2, ffy2 As Integer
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
        ' Label anchor as in senho3. If it lands within about 31.6 px of AB's midpoint (squared
        ' distance under 1000), its horizontal offset from the midpoint is stretched by 1.8. For a
        ' horizontal 200 px segment, kaku2 ≈ 28.8° and the anchor is about 41 px off the line, so
        ' no stretch happens.
        Dim cx1 As Integer = (eex2 + ffx2) / 2
        Dim cy1 As Integer = (eey2 + ffy2) / 2
        If (cx1 - hei) ^ 2 + (cy1 - tate) ^ 2 < 1000 Then
            cx1 = (cx1 - hei) * 1.8 + hei
        End If
        ' The anchor then moves 10 px left for syurui = 1 and 10 px right otherwise.
        If syurui = 1 Then
            cx1 = cx1 - 10
        Else
            cx1 = cx1 + 10

        End If
        hst = ""
        Select Case modori
            Case 0
                st = sh
                If sen Then hst = "cm"
                st2 = st + hst
                ' Centring counts the label and "cm" together at 15 px per character, even though
                ' they are drawn separately.
                sanaba = (st2.Length / 2) * 15

                ' Lowercase label in mode 0: the 20 px shift reverses the earlier 10 px one,
                ' leaving a net 10 px the other way. "cm" follows at 15 px per label character
                ' plus 2.
                If write Then

                    If sh >= "a" And st < "{" Then
                        If syurui = 1 Then
                            cx1 = cx1 + 20
                        Else
                            cx1 = cx1 - 20

                        End If

                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                    Else
                        ' Other labels are drawn one character at a time, 14 px each and 19 px for
                        ' "√". rax marks the first character after the last "√", and when it is
                        ' set an overline runs from there to 7 px past the end; "2√3" gets a bar
                        ' over "3". "cm" follows 5 px after the text.
                        st = sh
                        zx = cx1 - sanaba
                        Dim rax As Integer = 0
                        Dim lax As Integer = 0
                        For k = 1 To st.Length
                            If Strings.Left(st, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, zx, cy1 - 12)
                                zx = zx + 14 + 5
                                rax = zx
                            Else
                                g.DrawString(Strings.Left(st, 1), fnt1, Brushes.Black, zx, cy1 - 12)
                                zx = zx + 14
                            End If
                            st = st.Substring(1)
                        Next
                        lax = zx + 7
                        If rax <> 0 Then
                            g.DrawLine(pen2b, rax, cy1 - 12 + 2, lax, cy1 - 12 + 1)

                        End If

                        g.DrawString(hst, fnt1, Brushes.Black, zx + 5, cy1 - 12)
                    End If
                End If

                ' kyori / bai is a Double, and assigning it to the Integer result rounds halves to
                ' even, so 250 px with bai 20 gives 12.
                Senatai = kyori / bai


            Case 1
                ' The label is built even when write is False; only the drawing is skipped.
                ' Numeric labels do not start with a lowercase letter, so they take the fnt1
                ' branch.
                st = Math.Round(kyori / bai).ToString
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15

                If write Then
                    If syurui = 1 Then
                        cx1 = cx1 + 20
                    Else
                        cx1 = cx1 - 20

                    End If
                    If st >= "a" And st < "{" Then
                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)
                    Else
                        g.DrawString(st, fnt1, Brushes.Black, cx1 - sanaba, cy1 - 12)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15, cy1 - 12)
                    End If
                End If

                Senatai = kyori / bai

            Case 2
                st = sh
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15
                If write Then


                    ' Fraction labels in mode 2 are parsed as in gyou2 but drawn in fnt1 with the
                    ' 2 px pen, around zy = cy1 − 9. A "√" in the numerator widens the bar by 6 px
                    ' and overlines the rest of the numerator up to 5 px past its end.
                    If Strings.Left(st, 1) = "#" Then
                        st = sh
                        ' zx is centred using sanaba, which counts the whole "#a/b#" text
                        ' including its markers, so the fraction starts further left than its
                        ' drawn width alone would put it.
                        zx = cx1 - sanaba
                        Dim zy As Integer = cy1 - 20 + 11

                        st = st.Remove(0, 1) + " "
                        Dim w As Integer = st.IndexOf("/")
                        Dim m1 As String = Strings.Left(st, w)
                        st = st.Remove(0, w + 1) + "   　  "
                        w = st.IndexOf("#")
                        Dim m2 As String = Strings.Left(st, w)
                        st = st.Remove(0, w) + "    　 "
                        Dim sx As Integer = 0
                        Dim sy As Integer = 0
                        ' As in gyou2, a "0" numerator or a "1" denominator is drawn flat on one
                        ' line.
                        If m1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, zx + sx, zy)
                            sx = sx + 15
                            sy = sy + 1
                        ElseIf m2 = "1" Then
                            g.DrawString(m1, fnt1, Brushes.Black, zx + sx, zy)
                            sx = sx + m1.Length * 15
                            sy = sy + m1.Length
                        Else
                            If m1.Length < m2.Length Then
                                Dim wx As Integer
                                wx = (m2.Length - m1.Length) * 7
                                g.DrawString(m1, fnt1, Brushes.Black, zx + sx + 5 + wx, zy - 13)
                                g.DrawString(m2, fnt1, Brushes.Black, zx + sx + 5, 23 + zy - 12)
                                l = m2.Length * 13 + 5
                                g.DrawLine(pen2b, zx + sx + 5, 25 + zy - 12, zx + sx + l + 7, 25 + zy - 12)
                                sx = sx + l + 7 + 5
                                sy = sy + m2.Length + 1
                            Else
                                Dim wx As Integer


                                wx = (m1.Length - m2.Length) * 7
                                Dim lx As Integer = zx + sx + 5
                                ln = 0
                                Dim lx2 As Integer = 0
                                Dim lx3 As Integer = 0
                                Dim lx4 As Integer = 0
                                For h = 0 To m1.Length - 1
                                    If m1.Substring(h, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, lx, zy - 12)
                                        lx2 = lx + 15 + 5
                                        lx = lx + 15 + 2
                                        ln = 6
                                        lx4 = 2
                                    Else
                                        g.DrawString(m1.Substring(h, 1), fnt1, Brushes.Black, lx, zy - 13)
                                        lx = lx + 14
                                    End If
                                Next
                                If ln = 6 Then
                                    lx3 = lx + 5
                                    g.DrawLine(pen2b, lx2, zy - 10, lx3, zy - 10)

                                End If
                                g.DrawString(m2, fnt1, Brushes.Black, zx + sx + 5 + wx + lx4, 23 + zy - 12)
                                l = m1.Length * 13 + 5
                                g.DrawLine(pen2b, zx + sx + 5, 25 + zy - 12, zx + sx + l + 7 + ln, 25 + zy - 12)

                            End If

                        End If
                        ' The "cm" position uses l and ln from the stacked branches; they remain 0
                        ' on the flat branches, so "cm" then sits at zx + 12.
                        If sen Then
                            g.DrawString(hst, fnt1, Brushes.Black, zx + sx + l + 7 + ln + 5, cy1 - 12)
                        End If
                    Else
                        ' Lowercase labels in mode 2: the net +20 − 10 cancels the earlier 10 px
                        ' side shift, so they sit on the anchor itself.
                        If sh >= "a" And st < "{" Then
                            If syurui = 1 Then
                                cx1 = cx1 + 20 - 10
                            Else
                                cx1 = cx1 - 20 + 10
                            End If

                            g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                            g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                        Else
                            st = sh
                            zx = cx1 - sanaba
                            Dim rax As Integer = 0
                            Dim lax As Integer = 0
                            For k = 1 To st.Length
                                If Strings.Left(st, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, zx, cy1 - 12)
                                    zx = zx + 14 + 5
                                    rax = zx
                                Else
                                    g.DrawString(Strings.Left(st, 1), fnt1, Brushes.Black, zx, cy1 - 12)
                                    zx = zx + 14
                                End If
                                st = st.Substring(1)
                            Next
                            lax = zx + 7
                            If rax <> 0 Then
                                g.DrawLine(pen2b, rax, cy1 - 12 + 2, lax, cy1 - 12 + 1)

                            End If
                            If sen Then
                                g.DrawString(hst, fnt1, Brushes.Black, zx + 5, cy1 - 12)
                            End If
                        End If
                    End If
                End If

                ' Modes 2 and 3 return the rounded pixel length; mode 2 does not use bai at all.
                Senatai = Math.Round(kyori)

            ' Unlike mode 1, mode 3 applies no extra 20 px shift to the label.
            Case 3
                st = Math.Round(kyori / bai).ToString
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15
                If write Then

                    If st >= "a" And st < "{" Then
                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                    Else
                        g.DrawString(st, fnt1, Brushes.Black, cx1 - sanaba, cy1 - 12)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15, cy1 - 12)

                    End If
                End If
                Senatai = Math.Round(kyori)
        End Select
        ' The curve is drawn last, after the label, and only when write is True.
        If write Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2F)
        End If
    End Function
    ''' <summary>
    ''' Same as Senatai with a deeper bow: kaku and kaku2 use 150 and 170 instead of 80 and 110. For
    ''' a 200 px segment, kaku is about 36.9° instead of 21.8°, so the curve stands further off the
    ''' line. mon2 and mon6 use it for some sides.
    ''' </summary>
    Public Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String,
                            sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim bb As Single '直線ABと直線x軸の角度を求める
        Dim kaku As Single
        Dim kaku2 As Single
        Dim hst, st, st2 As String
        Dim hei, tate As Integer
        Dim sanaba As Integer
        Dim zx, l, ln As Integer
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}

        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        kaku = Math.Abs(Math.Atan2(150, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(170, kyori) * 180 / Math.PI)
        Dim aax, bbx, ddx, eex, ffx, ggx As Integer
        Dim aay, bby, ddy, eey, ffy, ggy As Integer
        Dim eex2, eey2, ffx2, ffy2 As Integer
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
        Dim cx1 As Integer = (eex2 + ffx2) / 2
        Dim cy1 As Integer = (eey2 + ffy2) / 2
        If (cx1 - hei) ^ 2 + (cy1 - tate) ^ 2 < 1000 Then
            cx1 = (cx1 - hei) * 1.8 + hei
        End If
        ' The side shift here is 20 px. In modes 0, 1 and 2 a lowercase or mode 1 label moves back
        ' by 20 px and ends on the anchor, while mode 3 keeps the full shift.
        If syurui = 1 Then
            cx1 = cx1 - 20
        Else
            cx1 = cx1 + 20

        End If
        hst = ""
        Select Case modori
            Case 0
                st = sh
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15

                If write Then

                    If sh >= "a" And st < "{" Then
                        If syurui = 1 Then
                            cx1 = cx1 + 20
                        Else
                            cx1 = cx1 - 20
                        End If

                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                    Else
                        st = sh
                        zx = cx1 - sanaba
                        Dim rax As Integer = 0
                        Dim lax As Integer = 0
                        For k = 1 To st.Length
                            If Strings.Left(st, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, zx, cy1 - 12)
                                zx = zx + 14 + 5
                                rax = zx
                            Else
                                g.DrawString(Strings.Left(st, 1), fnt1, Brushes.Black, zx, cy1 - 12)
                                zx = zx + 14
                            End If
                            st = st.Substring(1)
                        Next
                        lax = zx + 7
                        If rax <> 0 Then
                            g.DrawLine(pen2b, rax, cy1 - 12 + 2, lax, cy1 - 12 + 1)

                        End If

                        g.DrawString(hst, fnt1, Brushes.Black, zx + 5, cy1 - 12)
                    End If
                End If

                Senatailong = kyori / bai


            Case 1
                st = Math.Round(kyori / bai).ToString
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15

                If write Then
                    If syurui = 1 Then
                        cx1 = cx1 + 20
                    Else
                        cx1 = cx1 - 20

                    End If
                    If st >= "a" And st < "{" Then
                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)
                    Else
                        g.DrawString(st, fnt1, Brushes.Black, cx1 - sanaba, cy1 - 12)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15, cy1 - 12)
                    End If
                End If

                Senatailong = kyori / bai

            Case 2
                st = sh
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15
                If write Then


                    ' Mode 2 parses and draws fractions and roots exactly as Senatai does.
                    If Strings.Left(st, 1) = "#" Then
                        st = sh
                        zx = cx1 - sanaba
                        Dim zy As Integer = cy1 - 20 + 11

                        st = st.Remove(0, 1) + " "
                        Dim w As Integer = st.IndexOf("/")
                        Dim m1 As String = Strings.Left(st, w)
                        st = st.Remove(0, w + 1) + "   　  "
                        w = st.IndexOf("#")
                        Dim m2 As String = Strings.Left(st, w)
                        st = st.Remove(0, w) + "    　 "
                        Dim sx As Integer = 0
                        Dim sy As Integer = 0
                        If m1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, zx + sx, zy)
                            sx = sx + 15
                            sy = sy + 1
                        ElseIf m2 = "1" Then
                            g.DrawString(m1, fnt1, Brushes.Black, zx + sx, zy)
                            sx = sx + m1.Length * 15
                            sy = sy + m1.Length
                        Else
                            If m1.Length < m2.Length Then
                                Dim wx As Integer
                                wx = (m2.Length - m1.Length) * 7
                                g.DrawString(m1, fnt1, Brushes.Black, zx + sx + 5 + wx, zy - 13)
                                g.DrawString(m2, fnt1, Brushes.Black, zx + sx + 5, 23 + zy - 12)
                                l = m2.Length * 13 + 5
                                g.DrawLine(pen2b, zx + sx + 5, 25 + zy - 12, zx + sx + l + 7, 25 + zy - 12)
                                sx = sx + l + 7 + 5
                                sy = sy + m2.Length + 1
                            Else
                                Dim wx As Integer


                                wx = (m1.Length - m2.Length) * 7
                                Dim lx As Integer = zx + sx + 5
                                ln = 0
                                Dim lx2 As Integer = 0
                                Dim lx3 As Integer = 0
                                Dim lx4 As Integer = 0
                                For h = 0 To m1.Length - 1
                                    If m1.Substring(h, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, lx, zy - 12)
                                        lx2 = lx + 15 + 5
                                        lx = lx + 15 + 2
                                        ln = 6
                                        lx4 = 2
                                    Else
                                        g.DrawString(m1.Substring(h, 1), fnt1, Brushes.Black, lx, zy - 13)
                                        lx = lx + 14
                                    End If
                                Next
                                If ln = 6 Then
                                    lx3 = lx + 5
                                    g.DrawLine(pen2b, lx2, zy - 10, lx3, zy - 10)

                                End If
                                g.DrawString(m2, fnt1, Brushes.Black, zx + sx + 5 + wx + lx4, 23 + zy - 12)
                                l = m1.Length * 13 + 5
                                g.DrawLine(pen2b, zx + sx + 5, 25 + zy - 12, zx + sx + l + 7 + ln, 25 + zy - 12)

                            End If

                        End If
                        If sen Then
                            g.DrawString(hst, fnt1, Brushes.Black, zx + sx + l + 7 + ln + 5, cy1 - 12)
                        End If
                    Else
                        If sh >= "a" And st < "{" Then
                            If syurui = 1 Then
                                cx1 = cx1 + 20
                            Else
                                cx1 = cx1 - 20
                            End If

                            g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                            g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                        Else
                            st = sh
                            zx = cx1 - sanaba
                            Dim rax As Integer = 0
                            Dim lax As Integer = 0
                            For k = 1 To st.Length
                                If Strings.Left(st, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, zx, cy1 - 12)
                                    zx = zx + 14 + 5
                                    rax = zx
                                Else
                                    g.DrawString(Strings.Left(st, 1), fnt1, Brushes.Black, zx, cy1 - 12)
                                    zx = zx + 14
                                End If
                                st = st.Substring(1)
                            Next
                            lax = zx + 7
                            If rax <> 0 Then
                                g.DrawLine(pen2b, rax, cy1 - 12 + 2, lax, cy1 - 12 + 1)

                            End If
                            If sen Then
                                g.DrawString(hst, fnt1, Brushes.Black, zx + 5, cy1 - 12)
                            End If
                        End If
                    End If
                End If

                Senatailong = Math.Round(kyori)

            Case 3
                st = Math.Round(kyori / bai).ToString
                If sen Then hst = "cm"
                st2 = st + hst
                sanaba = (st2.Length / 2) * 15
                If write Then

                    If st >= "a" And st < "{" Then
                        g.DrawString(st, fntcc, Brushes.Black, cx1 - sanaba, cy1 - 18)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15 + 2, cy1 - 12)

                    Else
                        g.DrawString(st, fnt1, Brushes.Black, cx1 - sanaba, cy1 - 12)
                        g.DrawString(hst, fnt1, Brushes.Black, cx1 - sanaba + st.Length * 15, cy1 - 12)

                    End If
                End If
                Senatailong = Math.Round(kyori)
        End Select
        If write Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2F)
        End If
    End Function

    ''' <summary>
    ''' Returns in elements 1 and 2 the label anchor that Senatailong starts from for the same
    ''' segment and side: the midpoint of the two 3/7 points at angle atan(170 / length). It draws
    ''' nothing and leaves out the proximity stretch and the 20 px side shift applied there.
    ''' </summary>
    Public Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer,
                                  syurui As Integer) As Integer()
        Dim bb As Single '直線ABと直線x軸の角度を求める
        Dim kaku As Single
        Dim kaku2 As Single
        Dim hei, tate As Integer


        Dim aax, aay As Integer
        Dim bbx, bby As Integer
        Dim kyori, kyori5, kyori4, kyori3 As Integer
        Dim kekka(2) As Integer
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        kyori5 = kyori / 7
        kyori4 = kyori * 2 / 7
        kyori3 = kyori * 3 / 7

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
        kekka(1) = (aax + bbx) / 2
        kekka(2) = (aay + bby) / 2
        Return kekka
    End Function
    ''' <summary>
    ''' Same as Senlonghyouji, but for Senatai's geometry, using atan(110 / length) and again
    ''' leaving out the stretch and the 10 px shift.
    ''' </summary>
    Public Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer,
                                  syurui As Integer) As Integer()
        Dim bb As Single '直線ABと直線x軸の角度を求める
        Dim kaku As Single
        Dim kaku2 As Single
        Dim hei, tate As Integer

        Dim aax, aay As Integer
        Dim bbx, bby As Integer
        Dim kyori, kyori5, kyori4, kyori3 As Integer
        Dim kekka(2) As Integer
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI

        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        kyori5 = kyori / 7
        kyori4 = kyori * 2 / 7
        kyori3 = kyori * 3 / 7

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
        kekka(1) = (aax + bbx) / 2
        kekka(2) = (aay + bby) / 2
        Return kekka
    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees with the standard rotation matrix. Because
    ''' screen y grows downward, positive angles turn clockwise on screen: (10, 0) about (0, 0) by
    ''' 90 gives (0, 10), straight below the centre. The rounded results are placed in elements 1
    ''' and 2.
    ''' </summary>
    Public Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim kekka(2) As Integer
        Dim ann As Single
        Dim kx, ky, kx1, ky1 As Integer
        ann = an / 180 * Math.PI
        kx = xx - cx
        ky = yy - cy
        kx1 = cx + kx * Math.Cos(ann) - ky * Math.Sin(ann)
        ky1 = cy + kx * Math.Sin(ann) + ky * Math.Cos(ann)
        kekka(1) = kx1
        kekka(2) = ky1
        Tenkaiten = kekka

    End Function
    '２直線の交点を求める
    Public Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        ' Intersection of the infinite lines P1P2 and P3P4, returned in elements 1 and 2. Parallel
        ' or coincident lines make a denominator 0, and converting the quotient to Integer then
        ' fails, so callers must pass lines that cross. The problem routines often give one line
        ' as horizontal, a point and the same point shifted 200 px.
        Dim pmx(2) As Integer


        Dim bunbo, bunsi As Integer
        Dim mx, my As Integer
        Dim flag As Boolean = False
        If flag Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            mx = bunsi / bunbo
            If x1 <> x2 Then
                my = (y2 - y1) * (mx - x1) / (x2 - x1) + y1
            Else
                my = (y4 - y3) * (mx - x3) / (x4 - x3) + y3
            End If
        Else
            ' Each term multiplies three coordinate values. With coordinates in the 0 to 600 range
            ' each term stays below about 2.2e8, inside Integer. Example: (0,0)-(10,10) with
            ' (0,10)-(10,0) gives x = 1000 / 200 = 5 and y = -1000 / -200 = 5.
            '分母を求める
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            '分子を求める
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            'Ｘを求める
            mx = bunsi / bunbo
            '分母を求める
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            '分子を求める
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            'Ｙを求める
            my = bunsi / bunbo
        End If
        pmx(1) = mx
        pmx(2) = my
        Return pmx
    End Function
    Public Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim ex1(4), ey1(4), ex2(4), ey2(4) As Integer
        Dim rx, ry As Integer
        Dim k(2) As Integer
        rx = (x1 + x2) / 2
        ry = (y1 + y2) / 2
        Dim kaku As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI

        ex1(1) = -8 + rx
        ex1(2) = 8 + rx
        ex1(3) = -8 + rx
        ex1(4) = 8 + rx
        ey1(1) = -3 + ry
        ey1(2) = -3 + ry
        ey1(3) = 3 + ry
        ey1(4) = 3 + ry
        For xk = 1 To 4
            k = Tenkaiten(rx, ry, ex1(xk), ey1(xk), kaku + 90)
            ex2(xk) = k(1)
            ey2(xk) = k(2)

        Next
        g.DrawLine(pen2b, ex2(1), ey2(1), ex2(2), ey2(2))
        g.DrawLine(pen2b, ex2(3), ey2(3), ex2(4), ey2(4))
    End Sub
    ''' <summary>
    ''' Equal-angle mark: two radial ticks, 6 px apart, crossing the arc of radius rr about (cx,
    ''' cy). They start along the positive x axis from rr − 8 to rr + 8 and are rotated to the mean
    ''' of an1 and an2 in degrees, the bisector of the arc.
    ''' </summary>
    Public Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim ex1(4), ey1(4), ex2(4), ey2(4) As Integer
        Dim k(2) As Integer

        ex1(1) = cx + rr - 8
        ex1(2) = cx + rr + 8
        ex1(3) = cx + rr - 8
        ex1(4) = cx + rr + 8

        ey1(1) = cy - 3
        ey1(2) = cy - 3
        ey1(3) = cy + 3
        ey1(4) = cy + 3

        For xk = 1 To 4
            k = Tenkaiten(cx, cy, ex1(xk), ey1(xk), (an1 + an2) / 2)
            ex2(xk) = k(1)
            ey2(xk) = k(2)

        Next
        g.DrawLine(pen2b, ex2(1), ey2(1), ex2(2), ey2(2))
        g.DrawLine(pen2b, ex2(3), ey2(3), ex2(4), ey2(4))

    End Sub
    ''' <summary>
    ''' Single-tick form of KoEkigo: one 16 px radial tick through the arc on the bisector.
    ''' </summary>
    Public Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim ex1(2), ey1(2), ex2(2), ey2(2) As Integer
        Dim k(2) As Integer

        ex1(1) = cx + rr - 8
        ex1(2) = cx + rr + 8
        ey1(1) = cy
        ey1(2) = cy
        For xk = 1 To 2
            k = Tenkaiten(cx, cy, ex1(xk), ey1(xk), (an1 + an2) / 2)
            ex2(xk) = k(1)
            ey2(xk) = k(2)

        Next
        g.DrawLine(pen2b, ex2(1), ey2(1), ex2(2), ey2(2))

    End Sub
    '３角形での角度を求める
    Public Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()

        ' Angle at vertex P2 between the rays to P1 and P3, taken from two Atan2 directions in
        ' degrees. Elements 1 and 2 hold the directions after adjustment, 3 their signed
        ' difference and 4 the rounded size. With kei False only the optional sides are drawn,
        ' which is how mon5 measures. Vertex (0,0) with P1 (10,0) and P3 (0,10) gives 0°, 90° and
        ' size 90.
        Dim rr As Single, kaku1 As Single
        Dim kaku2 As Single
        Dim kaku(4) As Single, mx, my As Integer
        kaku(1) = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        kaku(2) = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' When the directions are more than 180° apart, direction 1 moves by 360°. For 170° and
        ' −170°, 170 + 360 is not below 360, so direction 1 becomes −190°, and the span from −190°
        ' to −170° is 20°.
        If Math.Abs(kaku(2) - kaku(1)) > 180 Then
            If kaku(1) + 360 < 360 Then
                kaku(1) = 360 + kaku(1)
            Else
                kaku(1) = -360 + kaku(1)
            End If
        End If

        ' DrawArc sweeps clockwise on screen from its start angle, so the smaller direction is the
        ' start and the difference is the sweep, which is at most 180°.
        If kaku(1) > kaku(2) Then
            kaku1 = kaku(1)
            kaku2 = kaku(2)
            rr = kaku(1) - kaku(2)
        Else
            kaku1 = kaku(2)
            kaku2 = kaku(1)
            rr = kaku(2) - kaku(1)
        End If
        Dim moji As String
        Dim pen1 As Pen = pen1b
        Dim pen2 As Pen = pen1b
        ' sen picks pens: 1 to 4 give a single arc of width 1 to 4, and 5 to 7 a double arc whose
        ' second arc is 3 px further out (widths 1/1, 2/2, 1/3). 0 or any value outside 1 to 7
        ' draws no arc. siti is the arc radius and hiti the label's distance along the bisector.
        If kei Then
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
            moji = st
            ' hyouji below 0 draws nothing, 0 the arc alone, 1 the measured size with "°", 2 the
            ' text st in italic, 3 st with "°", and 4 st in the upright serif font. In modes 1 and
            ' 3, a label of exactly "90" becomes a square corner instead of an arc and a number.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)

                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku2, rr)

                    End Select
                Case 1
                    ' The size is rounded before the text comparison, so 89.6° also becomes "90"
                    ' and gets the square mark.
                    moji = Math.Round(Math.Abs(kaku(2) - kaku(1))).ToString
                    If moji = "90" Then
                        Dim x11, y11, x22, y22, x33, y33 As Integer
                        ' Corner points lie siti px along each side and about siti·√2 px along the
                        ' 45° line from the start direction; the two lines meeting at that
                        ' diagonal point form the mark.
                        x11 = x2 + siti * Math.Cos(kaku2 / 180 * Math.PI)
                        y11 = y2 + siti * Math.Sin(kaku2 / 180 * Math.PI)
                        x22 = x2 + siti * 1.42 * Math.Cos((kaku2 + 45) / 180 * Math.PI)
                        y22 = y2 + siti * 1.42 * Math.Sin((kaku2 + 45) / 180 * Math.PI)
                        x33 = x2 + siti * Math.Cos(kaku1 / 180 * Math.PI)
                        y33 = y2 + siti * Math.Sin(kaku1 / 180 * Math.PI)
                        g.DrawLine(pen2b, x11, y11, x22, y22)
                        g.DrawLine(pen2b, x33, y33, x22, y22)

                    Else
                        ' The label sits hiti px out along the bisector, centred by 15 px per
                        ' character and raised 15 px.
                        mx = x2 + hiti * Math.Cos((kaku2 + kaku1) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((kaku2 + kaku1) / 2 / 180 * Math.PI)
                        g.DrawString(moji + "°", fnt1, Brushes.Black, mx - (moji.Length / 2) * 15, my - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)
                            Case 5 To 7
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)

                                g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku2, rr)

                        End Select


                    End If

                Case 2
                    mx = x2 + hiti * Math.Cos((kaku2 + kaku1) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((kaku2 + kaku1) / 2 / 180 * Math.PI)
                    ' Variable labels are shifted 5 px further left and 20 px up so the italic
                    ' letter sits over the bisector point.
                    g.DrawString(moji, fntcc, Brushes.Black, mx - (moji.Length / 2) * 15 - 5, my - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)

                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku2, rr)

                    End Select

                Case 3
                    moji = st
                    If moji = "90" Then
                        Dim x11, y11, x22, y22, x33, y33 As Integer
                        x11 = x2 + siti * Math.Cos(kaku2 / 180 * Math.PI)
                        y11 = y2 + siti * Math.Sin(kaku2 / 180 * Math.PI)
                        x22 = x2 + siti * 1.42 * Math.Cos((kaku2 + 45) / 180 * Math.PI)
                        y22 = y2 + siti * 1.42 * Math.Sin((kaku2 + 45) / 180 * Math.PI)
                        x33 = x2 + siti * Math.Cos(kaku1 / 180 * Math.PI)
                        y33 = y2 + siti * Math.Sin(kaku1 / 180 * Math.PI)
                        g.DrawLine(pen2b, x11, y11, x22, y22)
                        g.DrawLine(pen2b, x33, y33, x22, y22)

                    Else
                        mx = x2 + hiti * Math.Cos((kaku2 + kaku1) / 2 / 180 * Math.PI)
                        my = y2 + hiti * Math.Sin((kaku2 + kaku1) / 2 / 180 * Math.PI)
                        g.DrawString(moji + "°", fnt1, Brushes.Black, mx - (moji.Length / 2) * 15, my - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)
                            Case 5 To 7
                                g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)

                                g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku2, rr)

                        End Select


                    End If

                Case 4
                    moji = st
                    mx = x2 + hiti * Math.Cos((kaku2 + kaku1) / 2 / 180 * Math.PI)
                    my = y2 + hiti * Math.Sin((kaku2 + kaku1) / 2 / 180 * Math.PI)
                    g.DrawString(moji, fntc, Brushes.Black, mx - (moji.Length / 2) * 15 - 10, my)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)
                        Case 5 To 7
                            g.DrawArc(pen1, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku2, rr)

                            g.DrawArc(pen2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku2, rr)

                    End Select


            End Select
        End If

        ' Element 3 is signed (direction 2 minus direction 1); element 4 is the rounded size that
        ' mon5 reads.
        kaku(3) = kaku(2) - kaku(1)
        kaku(4) = Math.Round(Math.Abs(kaku(2) - kaku(1)))
        Kakudo = kaku

    End Function
    'x1、ｙ1点からx2,y2点に長さdd離れた点を求める
    Public Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        ' Point dd px beyond P2 on line P1P2, continuing away from P1. kaku is the direction from
        ' P2 back to P1, and cos(180 − kaku) with −sin(180 − kaku) reverses it. P1 (0,0), P2
        ' (10,0) and dd 5 give (15, 0).
        Dim kekka(2) As Integer
        Dim kaku As Single
        Dim ydkx, ydky As Integer
        kaku = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        ydkx = x2 + dd * Math.Cos((180 - kaku) / 180 * Math.PI)
        ydky = y2 - dd * Math.Sin((180 - kaku) / 180 * Math.PI)
        kekka(1) = ydkx
        kekka(2) = ydky
        Return kekka
    End Function
    '分数の表示
    Public Function ruto1(xx As Integer, yy As Integer, bb As Integer,
                      fugo As Integer, soto As Integer, naka As Integer, sita As Integer) As Integer
        ' Composes (bb ± soto√naka) / sita on img4, pastes the strip onto img3 at (xx, yy) and
        ' returns the width used. fugo gives the sign: 0 none, 1 "+", 2 "−", 3 "±". When naka is 1
        ' the root disappears: soto is added to or subtracted from bb, bb and sita are divided by
        ' their largest common divisor up to 100, and soto becomes 0. bb 3, fugo 1, soto 1, naka 1
        ' and sita 2 give "2".
        Dim znum1, znum2 As String
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        Dim ss11 As String
        ss11 = soto.ToString
        Dim stt, stt1 As String
        Dim bunsuba, bunsun As Integer
        bunsuba = 0
        stt1 = naka.ToString
        stt = sita.ToString
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case 2
                    bb = bb - soto
            End Select
            Dim gcd As Integer = 1
            ' Tries every k from 1 to 100, so the reduction is complete only while the common
            ' divisor is at most 100. With bb = 0 every k divides bb, so sita loses its largest
            ' divisor up to 100; 6 becomes 1.
            For k = 1 To 100
                If bb Mod k = 0 And sita Mod k = 0 Then
                    gcd = k
                End If
            Next
            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then znum1 = "" Else znum1 = bb.ToString


            soto = 0
        End If
        ' A zero integer part gives empty text and so prints nothing.
        If bb = 0 Then znum1 = "" Else znum1 = bb.ToString

        stt1 = naka.ToString
        stt = sita.ToString
        ' Denominator 1 is laid out on one line at y 13 with 14 px per character. A soto of 1 is
        ' left implicit before "√", and the overline starts 5 px into the radicand.
        If sita = 1 Then
            g4.DrawString(znum1, fnt, Brushes.Black, 0, 13)
            bunsuba = znum1.Length * 14
            If soto = 0 Then
                Select Case fugo
                    Case 0
                    Case 1
                        bunsuba = znum1.Length * 14
                    Case 2
                        bunsuba = znum1.Length * 14
                    Case 3
                End Select
            Else
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, bunsuba, 13)
                        bunsuba = bunsuba + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, bunsuba, 13)
                        bunsuba = bunsuba + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, bunsuba, 10)
                        g4.DrawString("-", fnt, Brushes.Black, bunsuba, 19)
                        bunsuba = bunsuba + 14
                End Select
                If soto = 1 Then
                    ss11 = ""
                Else
                    ss11 = soto.ToString

                    g4.DrawString(ss11, fnt, Brushes.Black, bunsuba, 13)
                    bunsuba = bunsuba + ss11.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, bunsuba, 13)
                bunsuba = bunsuba + 17
                g4.DrawString(stt1, fnt, Brushes.Black, bunsuba, 13)
                g4.DrawLine(pen1b, bunsuba + 5, 14, bunsuba + stt1.Length * 14 + 5, 14)
                bunsuba = bunsuba + stt1.Length * 14 + 5
            End If
        Else
            ' A fraction without a root centres the shorter of numerator and denominator by 7 px
            ' per character of difference. The numerator goes at y 0, the denominator at y 25 and
            ' the bar at y 26.
            If soto = 0 Then
                If znum1.Length <= stt.Length Then
                    Dim wx As Integer
                    g4.DrawString(stt, fnt, Brushes.Black, 0, 25)
                    wx = (stt.Length - znum1.Length) * 7
                    g4.DrawString(znum1, fnt, Brushes.Black, wx, 0)
                    g4.DrawLine(pen1b, 0 + 3, 26, stt.Length * 14 + 0 + 3, 26)
                    bunsuba = stt.Length * 14 + 0 + 1
                Else
                    Dim wx As Integer
                    wx = (znum1.Length - stt.Length) * 7
                    g4.DrawString(znum1, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(stt, fnt, Brushes.Black, wx, 25)
                    g4.DrawLine(pen1b, 0 + 3, 26, znum1.Length * 14 + 0 + 3, 26)
                    bunsuba = znum1.Length * 14 + 0 + 1
                End If

            Else
                ' A fraction with a root draws the whole numerator on top, runs the bar under all
                ' of it, and centres the denominator under the bar.
                g4.DrawString(znum1, fnt, Brushes.Black, 0, 0)
                bunsuba = znum1.Length * 14
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, bunsuba, 0)
                        bunsuba = bunsuba + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, bunsuba, 0)
                        bunsuba = bunsuba + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, bunsuba, -3)
                        g4.DrawString("-", fnt, Brushes.Black, bunsuba, 6)
                        bunsuba = bunsuba + 14
                End Select
                If soto = 1 Then
                    ss11 = ""
                Else
                    ss11 = soto.ToString
                    g4.DrawString(ss11, fnt, Brushes.Black, bunsuba, 0)
                    bunsuba = bunsuba + ss11.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, bunsuba, 0)
                bunsuba = bunsuba + 17
                g4.DrawString(stt1, fnt, Brushes.Black, bunsuba, 0)
                g4.DrawLine(pen1b, bunsuba + 5, 1, bunsuba + stt1.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 0 + 3, 26, bunsuba + stt1.Length * 14 + 5 + 2, 26)
                Dim wx As Integer
                ' The offset is half of (bar end − 3 − denominator width). A bar ending at 80 over
                ' "2" gives (80 − 3 − 14) / 2 = 31.5, which becomes 32.
                wx = (bunsuba + stt1.Length * 14 + 5 + 2 - 0 - 3 - stt.Length * 14) / 2
                g4.DrawString(stt, fnt, Brushes.Black, wx, 25)
                bunsuba = bunsuba + stt1.Length * 14 + 5 + 2
            End If
        End If
        ' When everything reduces away (bb 0, no sign, naka 1, sita 1), nothing has been drawn.
        ' The original soto text saved in ss11 at the start is drawn instead, since the reset of
        ' soto above does not touch ss11.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(ss11, fnt, Brushes.Black, 0, 13)
            bunsuba = ss11.Length * 14
        End If
        ' The full 400×50 strip is pasted, white background included.
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return bunsuba
    End Function
    '直角の表示をする
    Public Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer,
                     fy3 As Integer)
        ' Right-angle mark at P2: points 20 px along each ray, plus their parallelogram corner x3
        ' = x1 + x2 − P2. Rays along the axes from (0,0) give (20,0), (0,20) and (20,20). The
        ' directions are Integers, so they are rounded to whole degrees.
        Dim kaku1, kaku2 As Integer '角度を求める
        Dim hh As Integer = 20
        '直線ΑΒの角度
        kaku1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        kaku2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim x1, x2, y1, y2 As Integer
        x1 = fx2 + hh * Math.Cos(kaku1 / 180 * Math.PI)
        y1 = fy2 + hh * Math.Sin(kaku1 / 180 * Math.PI)
        x2 = fx2 + hh * Math.Cos(kaku2 / 180 * Math.PI)
        y2 = fy2 + hh * Math.Sin(kaku2 / 180 * Math.PI)


        Dim x3, y3 As Integer
        x3 = x1 + x2 - fx2
        y3 = y1 + y2 - fy2
        g.DrawLine(pen1b, x1, y1, x3, y3)
        g.DrawLine(pen1b, x2, y2, x3, y3)

    End Sub

    Public Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        ' Rotates a 3-D point by an degrees about the axis through (xx0, yy0, zz0) parallel to z.
        ' z is copied unchanged, x and y are rounded, and the results go in elements 1 to 3. xturn
        ' and yturn below do the same about the x and y axes.
        Dim kxx, kyy, kzz As Integer
        Dim tyo(3) As Integer
        kxx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        kyy = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        kzz = zz

        tyo(1) = kxx
        tyo(2) = kyy
        tyo(3) = kzz
        Return tyo
    End Function
    Public Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        Dim kxx, kyy, kzz As Integer
        Dim tyo(3) As Integer
        kyy = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        kzz = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        kxx = xx
        tyo(1) = kxx
        tyo(2) = kyy
        tyo(3) = kzz
        Return tyo
    End Function
    Public Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                          zz As Integer, an As Integer) As Integer()
        Dim kxx, kyy, kzz As Integer
        Dim tyo(3) As Integer
        kxx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        kzz = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        kyy = yy
        tyo(1) = kxx
        tyo(2) = kyy
        tyo(3) = kzz
        Return tyo
    End Function
    Public Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer,
                         zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()
        ' Applies z by a3, then x by a1, then y by a2 about the same centre; the order matters
        ' because rotations do not commute. Each step rounds to whole units, so the result can
        ' differ from an exact rotation by about a unit.
        Dim g1(3), g2(3), g3(3) As Integer
        g1 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        g2 = xturn(xx0, yy0, zz0, g1(1), g1(2), g1(3), a1)
        g3 = yturn(xx0, yy0, zz0, g2(1), g2(2), g2(3), a2)
        Return g3
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    '問題１
    Sub mon1()
        ' Problem one: AB ∥ DC ∥ MN, with M where AC meets BD, asking for one of AB, DC or MN. P5
        ' = B + (D − C) and P6 = N + (D − C) give lines through B and N parallel to CD. M is where
        ' BD meets the line through N, and A is where the line through B meets CM, so AC passes
        ' through M by construction.
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim sensu, kx, ky, gx, gy, tai, nme As Integer
        Dim kt(2) As Integer
        Dim nbun As Integer
        monnum = 1
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        ' nbun is the scale in pixels per centimetre for the printed lengths.
        Select Case rnd.Next(0, 6)
            Case 0
                nbun = 5
            Case 1
                nbun = 8
            Case 2
                nbun = 10
            Case 3
                nbun = 16
            Case 4
                nbun = 20
            Case 5
                nbun = 25
        End Select
        Dim kaisu As Integer = 1
        Do
            ' After 50 failed layouts a new scale is drawn and the count restarts, so the search
            ' does not stay on one scale.
            If kaisu > 50 Then
                Select Case rnd.Next(0, 6)
                    Case 0
                        nbun = 5
                    Case 1
                        nbun = 8
                    Case 2
                        nbun = 10
                    Case 3
                        nbun = 16
                    Case 4
                        nbun = 20
                    Case 5
                        nbun = 25
                End Select
                kaisu = 1
            End If
            ' B is fixed at (100, 530), C is random on the same baseline, D is at x 500 at a
            ' random height, and N is random between x 150 and 50 px left of C.
            x(1) = 100
            y(1) = 530
            x(2) = rnd.Next(300, 500)
            y(2) = 530
            x(3) = 500
            y(3) = rnd.Next(130, 400)
            x(4) = rnd.Next(150, x(2) - 50)
            y(4) = 530
            x(5) = x(1) + x(3) - x(2)
            y(5) = y(3)
            x(6) = x(4) + x(3) - x(2)
            y(6) = y(3)
            kt = Kouten(x(1), y(1), x(3), y(3), x(4), y(4), x(6), y(6))
            x(7) = kt(1)
            y(7) = kt(2)
            kt = Kouten(x(1), y(1), x(5), y(5), x(2), y(2), x(7), y(7))
            x(8) = kt(1)
            y(8) = kt(2)
            ' Every point moves up by half of how far D lies below y 130, so D ends midway between
            ' its random height and 130; D at 330 moves to 230.
            y(9) = (y(3) - 130) / 2
            For kk = 1 To 8
                y(kk) = y(kk) - y(9)

            Next

            ' Measuring only (write False, mode 1): sensu is AB and kx is DC in whole centimetres.
            ' The label argument has no effect here.
            sensu = Senatai(x(1), y(1), x(8), y(8), nbun, 1, sensu.ToString, False, 1, False)
            kx = Senatai(x(2), y(2), x(3), y(3), nbun, 1, sensu.ToString, False, 1, False)
            gy = sensu + kx
            kaisu = kaisu + 1

        Loop Until (sensu * kx) Mod gy = 0 And y(8) > 130 And Not (sensu = kx)
        ' MN = AB·DC / (AB + DC), which the loop has required to be whole, along with A's y above
        ' 130 and AB ≠ DC. AB 6 and DC 3 give MN = 18 / 9 = 2.
        gx = sensu * kx / gy

        g.DrawString("A", fntc, Brushes.Black, x(8) - 20, y(8) - 40)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(3) - 20, y(3) - 40)
        g.DrawString("N", fntc, Brushes.Black, x(4) - 20, y(4) + 5)
        g.DrawString("M", fntc, Brushes.Black, x(7) - 20, y(7) - 40)
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(8), y(8))
        g.DrawLine(pen2b, x(2), y(2), x(8), y(8))
        g.DrawLine(pen2b, x(4), y(4), x(7), y(7))


        ' One of the three lengths becomes x and the answer; the other two are labelled with their
        ' centimetre values plus "cm" through mode 2. Side 2 on AB bows its curve the opposite way
        ' from DC and MN.
        Select Case rnd.Next(0, 3)
            Case 0
                nme = Senatai(x(1), y(1), x(8), y(8), nbun, 2, sensu.ToString, True, 2, True)
                nme = Senatai(x(2), y(2), x(3), y(3), nbun, 1, kx.ToString, True, 2, True)
                nme = Senatai(x(4), y(4), x(7), y(7), nbun, 1, "x", False, 2, True)
                monkotas(1) = gx.ToString
            Case 1
                nme = Senatai(x(2), y(2), x(3), y(3), nbun, 1, kx.ToString, True, 2, True)
                nme = Senatai(x(4), y(4), x(7), y(7), nbun, 1, gx.ToString, True, 2, True)
                nme = Senatai(x(1), y(1), x(8), y(8), nbun, 2, "x", False, 2, True)
                monkotas(1) = sensu.ToString
            Case 2
                nme = Senatai(x(1), y(1), x(8), y(8), nbun, 2, sensu.ToString, True, 2, True)
                nme = Senatai(x(4), y(4), x(7), y(7), nbun, 1, gx.ToString, True, 2, True)
                nme = Senatai(x(2), y(2), x(3), y(3), nbun, 1, "x", False, 2, True)
                monkotas(1) = kx.ToString
        End Select


        '作図
        PictureBox1.Image = img
        Dim mon As String
        ' gyou2 draws the number at x 0 and the question from x 25 with 20-character lines, on top
        ' of the figure in the same bitmap.
        mon = "　下図でAB//DC//MNのとき，xの長さを求めなさい。"
        Call gyou2(0, 0, "１．", 20)
        Call gyou2(25, 0, mon, 20)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Problem two: trapezoid ABCD with AD ∥ BC, E where BD meets CA, and F on AD with EF ∥ AB. P8
    ''' is where line BA meets the horizontal through E, and F = A + (E − P8) keeps EF parallel to
    ''' AB. sensu is BC, kx is AD and gy is AB.
    ''' </summary>
    Sub mon2()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim sensu, kx, ky, gx, gy, tai, nme As Integer
        Dim kt(2) As Integer
        Dim nbun As Integer
        monnum = 2
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 6)
            Case 0
                nbun = 5
            Case 1
                nbun = 8
            Case 2
                nbun = 10
            Case 3
                nbun = 16
            Case 4
                nbun = 20
            Case 5
                nbun = 25
        End Select
        Dim kaisu As Integer = 1
        Do
            If kaisu > 50 Then
                Select Case rnd.Next(0, 6)
                    Case 0
                        nbun = 5
                    Case 1
                        nbun = 8
                    Case 2
                        nbun = 10
                    Case 3
                        nbun = 16
                    Case 4
                        nbun = 20
                    Case 5
                        nbun = 25
                End Select
                kaisu = 1
            End If
            x(1) = 100 '作図計画
            y(1) = 530
            x(2) = rnd.Next(300, 500)
            y(2) = 530
            ' A is random in x 100 to 299 and y 130 to 399. D is at A's height, at least 50 px to
            ' its right, which keeps AD parallel to BC.
            x(3) = rnd.Next(100, 300)
            y(3) = rnd.Next(130, 400)
            x(4) = rnd.Next(x(3) + 50, 510)
            y(4) = y(3)
            ' E = BD ∩ CA. The second line through E is horizontal, from E to the point 200 px
            ' left of it.
            kt = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            x(5) = kt(1)
            y(5) = kt(2)

            x(7) = x(5) - 200
            y(7) = y(5)
            kt = Kouten(x(1), y(1), x(3), y(3), x(5), y(5), x(7), y(7))
            x(8) = kt(1)
            y(8) = kt(2)
            x(6) = x(3) + x(5) - x(8)
            y(6) = y(3)

            y(9) = (y(3) - 130) / 2
            For kk = 1 To 8
                y(kk) = y(kk) - y(9)

            Next

            sensu = Senatai(x(1), y(1), x(2), y(2), nbun, 1, sensu.ToString, False, 1, False)
            kx = Senatai(x(3), y(3), x(4), y(4), nbun, 1, sensu.ToString, False, 1, False)
            gy = Senatai(x(3), y(3), x(1), y(1), nbun, 1, sensu.ToString, False, 1, False)

            kaisu = kaisu + 1

        Loop Until (gy * kx Mod (sensu + kx) = 0) And x(4) - x(3) > 150
        ' EF = AB·AD / (BC + AD), which the loop has required to be whole, with AD also wider than
        ' 150 px. AB 6, AD 4 and BC 8 give EF = 24 / 12 = 2.
        gx = gy * kx / (sensu + kx)
        '作図
        g.DrawString("A", fntc, Brushes.Black, x(3) - 40, y(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(4), y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(5) - 20, y(5) + 5)
        g.DrawString("F", fntc, Brushes.Black, x(6) - 20, y(6) - 40)

        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))

        g.DrawLine(pen2b, x(5), y(5), x(6), y(6))
        ' Either EF or AB is the unknown x. AD uses Senatailong with syurui 2, so its label sits
        ' on the other side with the deeper curve.
        Select Case rnd.Next(0, 2)
            Case 0
                nme = Senatai(x(1), y(1), x(2), y(2), nbun, 1, sensu.ToString, True, 2, True)
                nme = Senatailong(x(3), y(3), x(4), y(4), nbun, 2, kx.ToString, True, 2, True)
                nme = Senatai(x(3), y(3), x(1), y(1), nbun, 1, gy.ToString, True, 2, True)
                nme = Senatai(x(5), y(5), x(6), y(6), nbun, 2, "x", False, 2, True)
                monkotas(2) = gx.ToString
            Case 1
                nme = Senatai(x(1), y(1), x(2), y(2), nbun, 1, sensu.ToString, True, 2, True)
                nme = Senatailong(x(3), y(3), x(4), y(4), nbun, 2, kx.ToString, True, 2, True)
                nme = Senatai(x(5), y(5), x(6), y(6), nbun, 2, gx.ToString, True, 2, True)
                nme = Senatai(x(3), y(3), x(1), y(1), nbun, 1, "x", False, 2, True)
                monkotas(2) = gy.ToString

        End Select


        '作図
        PictureBox1.Image = img
        Dim mon As String
        mon = "　下図でAD//BC,AB//FEのとき，xの長さを求めなさい。"
        Call gyou2(0, 0, "２．", 20)
        Call gyou2(25, 0, mon, 20)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Problem three: parallelogram ABCD with B(80,530), C(400,530), A(150,350) and D = A + C − B.
    ''' F lies on AD with AF:FD = ex1:ex2, G is where BF meets line CD, and E is where BF meets CA.
    ''' The answers come from the ratio alone, not from measured lengths.
    ''' </summary>
    Sub mon3()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tai As Integer
        Dim nme As Integer
        Dim kt(2) As Integer
        monnum = 3
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 6)
            Case 0
                tai = 5
            Case 1
                tai = 8
            Case 2
                tai = 10
            Case 3
                tai = 16
            Case 4
                tai = 20
            Case 5
                tai = 25
        End Select
        x(1) = 80
        y(1) = 530
        x(2) = 400
        y(2) = 530
        x(3) = 150
        y(3) = 350
        x(4) = x(3) + x(2) - x(1)
        y(4) = y(3)
        Dim ex1, ex2, sana, sabu, sax, sanab As Integer
        Dim st, st1, st2, st3, st4, st5 As String
        st1 = ""
        st2 = ""
        st3 = ""
        ' Ten fixed ratios; st2 is the matching text inserted into the question.
        Select Case rnd.Next(0, 10)
            Case 0
                ex1 = 1
                ex2 = 1
                st2 = "AF:FD=1:1"
            Case 1
                ex1 = 2
                ex2 = 1
                st2 = "AF:FD=2:1"
            Case 2
                ex1 = 3
                ex2 = 1
                st2 = "AF:FD=3:1"
            Case 3
                ex1 = 4
                ex2 = 1
                st2 = "AF:FD=4:1"

            Case 4
                ex1 = 5
                ex2 = 1
                st2 = "AF:FD=5:1"

            Case 5
                ex1 = 3
                ex2 = 2
                st2 = "AF:FD=3:2"

            Case 6
                ex1 = 4
                ex2 = 3
                st2 = "AF:FD=4:3"

            Case 7
                ex1 = 5
                ex2 = 2
                st2 = "AF:FD=5:2"
            Case 8
                ex1 = 5
                ex2 = 3
                st2 = "AF:FD=5:3"
            Case 9
                ex1 = 5
                ex2 = 4
                st2 = "AF:FD=5:4"
        End Select

        ' A ratio of 3:2 puts F 320·3/5 = 192 px right of A.
        x(5) = x(3) + (x(2) - x(1)) * ex1 / (ex1 + ex2)
        y(5) = y(3)

        kt = Kouten(x(1), y(1), x(5), y(5), x(2), y(2), x(4), y(4))
        x(6) = kt(1)
        y(6) = kt(2)
        kt = Kouten(x(1), y(1), x(5), y(5), x(2), y(2), x(3), y(3))
        x(7) = kt(1)
        y(7) = kt(2)
        '図の作成
        g.DrawString("A", fntc, Brushes.Black, x(3) - 40, y(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(4), y(4) - 20)
        g.DrawString("F", fntc, Brushes.Black, x(5) - 20, y(5) + 5)
        g.DrawString("G", fntc, Brushes.Black, x(6) - 20, y(6) - 40)
        g.DrawString("E", fntc, Brushes.Black, x(7) - 20, y(7) - 40)

        ' CD is drawn as the segment from C to G, which passes through D.
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))

        g.DrawLine(pen2b, x(2), y(2), x(6), y(6))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(6), y(6))
        '問題決定
        Select Case rnd.Next(0, 3)
            ' With AF:FD = a:b, triangles EAF and ECB give BE:EF = (a+b):a, and DG ∥ AB gives
            ' FG:FB = b:a. So BE:EF:FG = a(a+b) : a² : b(2a+b); for 2:1 this is 6:4:5. All three
            ' are divided by their largest common divisor up to 100.
            Case 0
                st1 = "　£□£ABCDにおいて，辺AD上に" + st2 + "となる点F，BFとCDのそれぞれの延長の交点を点G，ACとBFの交点を点Eとするとき，BE：EF：FGの比を求めなさい。"
                sana = ex1 * (ex1 + ex2)
                sabu = ex1 * ex1
                sax = ex2 * (2 * ex1 + ex2)
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sana Mod k = 0 And sabu Mod k = 0 And sax Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sana = sana / wakaru
                sabu = sabu / wakaru
                sax = sax / wakaru
                monkotas(3) = "BE:EF:FG=" + sana.ToString + ":" + sabu.ToString + ":" + sax.ToString

            ' BE is a whole number of centimetres from 4 to 10, and FG = BE·b(2a+b) / (a(a+b)) is
            ' stored as a whole number or as "#n/d#" with "@cm@" so gyou23 stacks it. Ratio 2:1
            ' with BE 4 reduces 20/6 to "FG=#10/3#@cm@".
            Case 1
                sana = ex1 * (ex1 + ex2)
                sax = ex2 * (2 * ex1 + ex2)

                sanab = rnd.Next(4, 11)
                Dim sa1, sa2 As Integer
                sa1 = sax * sanab
                sa2 = sana
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sa1 Mod k = 0 And sa2 Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sa1 = sa1 / wakaru
                sa2 = sa2 / wakaru
                If sa2 = 1 Then
                    monkotas(3) = "FG=" + sa1.ToString + "@cm@"
                Else
                    monkotas(3) = "FG=#" + sa1.ToString + "/" + sa2.ToString + "#@cm@"
                End If

                st1 = "　£□£ABCDにおいて，辺AD上に" + st2 + "となる点F，BFとCDのそれぞれの延長の交点を点G，ACとBFの交点を点E，BE=" + sanab.ToString + "@cm@とするとき，FGの長さを求めなさい。"
            ' The area ratio of △EBC to △FDG is computed as a(a+b)² : b²(2a+b) and reduced the
            ' same way; for 1:1 it is 4:3.
            Case 2
                sana = ex1 * (ex1 + ex2) * (ex1 + ex2)
                sabu = ex2 * ex2 * (2 * ex1 + ex2)
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sana Mod k = 0 And sabu Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sana = sana / wakaru
                sabu = sabu / wakaru
                monkotas(3) = "面積比　" + sana.ToString + ":" + sabu.ToString
                ' "£□£" makes gyou2 draw the square sign as one italic run 32 px wide.
                st1 = "　£□£ABCDにおいて，辺AD上に" + st2 + "となる点F，BFとCDのそれぞれの延長の交点を点G，ACとBFの交点を点Eとするとき，△EBCと△FDGの面積比を求めなさい。"


        End Select
        '作図


        PictureBox1.Image = img
        Call gyou2(0, 0, "３．", 20)
        Call gyou2(25, 0, st1, 20)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Problem four: parallelogram ABCD with E on AD extended beyond D so that AD:DE = ex1:ex2, F
    ''' where BE meets CA, and G where BE meets CD. A(120,280), E(500,280) and B(50,450) are fixed.
    ''' AD is the 380 px from A to E scaled by ex1/(ex1+ex2), and C = B + AD; ratio 3:2 gives AD =
    ''' 228 px.
    ''' </summary>
    Sub mon4()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tai As Integer
        Dim nme As Integer
        Dim kt(2) As Integer
        monnum = 4
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Select Case rnd.Next(0, 6)
            Case 0
                tai = 5
            Case 1
                tai = 8
            Case 2
                tai = 10
            Case 3
                tai = 16
            Case 4
                tai = 20
            Case 5
                tai = 25
        End Select

        Dim ex1, ex2, sana, sabu, sax, sanab As Integer
        Dim st, st1, st2, st3, st4, st5 As String
        st1 = ""
        st2 = ""
        st3 = ""
        Dim ken As Integer
        Select Case rnd.Next(0, 10)
            Case 0
                ex1 = 1
                ex2 = 1
                st2 = "AD:DE=1:1"
            Case 1
                ex1 = 2
                ex2 = 1
                st2 = "AD:DE=2:1"
            Case 2
                ex1 = 3
                ex2 = 1
                st2 = "AD:DE=3:1"
            Case 3
                ex1 = 4
                ex2 = 1
                st2 = "AD:DE=4:1"

            Case 4
                ex1 = 5
                ex2 = 1
                st2 = "AD:DE=5:1"

            Case 5
                ex1 = 3
                ex2 = 2
                st2 = "AD:DE=3:2"

            Case 6
                ex1 = 4
                ex2 = 3
                st2 = "AD:DE=4:3"

            Case 7
                ex1 = 5
                ex2 = 2
                st2 = "AD:DE=5:2"
            Case 8
                ex1 = 5
                ex2 = 3
                st2 = "AD:DE=5:3"
            Case 9
                ex1 = 5
                ex2 = 4
                st2 = "AD:DE=5:4"
        End Select


        '図の作成
        x(3) = 120
        y(3) = 280


        x(5) = 500
        y(5) = y(3)
        x(1) = 50
        y(1) = 450
        Dim xxx As Integer = x(5) - x(3)
        xxx = xxx * ex1 / (ex1 + ex2)
        x(2) = x(1) + xxx
        y(2) = y(1)

        x(4) = x(3) + xxx
        y(4) = y(3)

        ' Lines BE and CD give G, stored at index 6; BE and CA give F at index 7.
        kt = Kouten(x(1), y(1), x(5), y(5), x(2), y(2), x(4), y(4))
        x(6) = kt(1)
        y(6) = kt(2)
        kt = Kouten(x(1), y(1), x(5), y(5), x(2), y(2), x(3), y(3))
        x(7) = kt(1)
        y(7) = kt(2)

        g.DrawString("A", fntc, Brushes.Black, x(3) - 20, y(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 20, y(4) - 40)
        g.DrawString("E", fntc, Brushes.Black, x(5) - 20, y(5) - 40)
        g.DrawString("G", fntc, Brushes.Black, x(6) - 5, y(6) - 5)
        g.DrawString("F", fntc, Brushes.Black, x(7) - 10, y(7) - 40)

        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(3), y(3), x(5), y(5))

        g.DrawLine(pen2b, x(2), y(2), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(5), y(5))
        '問題作成
        Select Case rnd.Next(0, 3)
            ' Triangles FBC and FEA give BF:FE = a:(a+b), and GE:GB = DE:BC = b:a. So BF:FG:GE =
            ' a(a+b) : a² : b(2a+b), the same triple as problem three.
            Case 0
                st1 = "　£□£ABCDにおいて，ADの延長上に" + st2 + "となる点E，ACとBEの交点を点F，BEとCDの交点を点Gとするとき，BF：FG：GEの比を求めなさい。"
                sana = ex1 * (ex1 + ex2)
                sabu = ex1 * ex1
                sax = ex2 * (2 * ex1 + ex2)
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sana Mod k = 0 And sabu Mod k = 0 And sax Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sana = sana / wakaru
                sabu = sabu / wakaru
                sax = sax / wakaru
                monkotas(4) = "BF:FG:GE=" + sana.ToString + ":" + sabu.ToString + ":" + sax.ToString
            Case 1
                sana = ex1 * (ex1 + ex2)
                sax = ex2 * (2 * ex1 + ex2)

                ' Given BF from 4 to 10 cm, GE = BF·b(2a+b) / (a(a+b)), stored whole or as a
                ' "#n/d#" fraction.
                sanab = rnd.Next(4, 11)
                Dim sa1, sa2 As Integer
                sa1 = sax * sanab
                sa2 = sana
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sa1 Mod k = 0 And sa2 Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sa1 = sa1 / wakaru
                sa2 = sa2 / wakaru
                If sa2 = 1 Then
                    monkotas(4) = "GE=" + sa1.ToString + "@cm@"
                Else
                    monkotas(4) = "GE=#" + sa1.ToString + "/" + sa2.ToString + "#@cm@"
                End If

                st1 = "　£□£ABCDにおいて，ADの延長上に" + st2 + "となる点E，ACとBEの交点を点F，BEとCDの交点を点G，BF=" + sanab.ToString + "@cm@とするとき，GEの長さを求めなさい。"
            ' The area ratio of △FBC to △DGE is computed as a²(a+b) : b²(2a+b); for 1:1 it is 2:3.
            Case 2
                sana = ex1 * ex1 * (ex1 + ex2)
                sabu = ex2 * ex2 * (2 * ex1 + ex2)
                Dim wakaru As Integer = 1
                For k = 1 To 100
                    If sana Mod k = 0 And sabu Mod k = 0 Then
                        wakaru = k
                    End If
                Next
                sana = sana / wakaru
                sabu = sabu / wakaru
                monkotas(4) = "面積比　" + sana.ToString + ":" + sabu.ToString
                st1 = "　£□£ABCDにおいて，ADの延長上に" + st2 + "となる点E，ACとBEの交点を点F，BEとCDの交点を点Gとするとき，△FBCと△DGEの面積比を求めなさい。"

        End Select

        '作図
        PictureBox1.Image = img
        Call gyou2(0, 0, "４．", 20)
        Call gyou2(25, 0, st1, 20)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Problem five, the midpoint theorem: B(100,500) and C(500,500) are fixed, A is random above
    ''' them, and D and E are the midpoints of AB and AC. DE is about 200 px, measured in whole
    ''' centimetres at scale tai, and BC is stated as twice that; tai 8 gives DE 25 and BC 50.
    ''' </summary>
    Sub mon5()
        Dim x(6), y(6) As Integer
        Dim tai, soutai, bclen As Integer
        Dim kakd As Single()
        Dim kaku1, kaku2, kaku3 As Integer
        monnum = 5
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 6)
            Case 0
                tai = 5
            Case 1
                tai = 8
            Case 2
                tai = 10
            Case 3
                tai = 16
            Case 4
                tai = 20
            Case 5
                tai = 25
        End Select
        x(1) = 100
        y(1) = 500
        x(2) = x(1) + 400
        y(2) = y(1)
        x(3) = rnd.Next(70, 530)
        y(3) = rnd.Next(130, 250)
        ' Midpoints are rounded to whole pixels, so DE can differ from 200 px by a pixel or so.
        x(4) = (x(1) + x(3)) / 2
        y(4) = (y(1) + y(3)) / 2
        x(5) = (x(2) + x(3)) / 2
        y(5) = (y(2) + y(3)) / 2
        soutai = Senatai(x(4), y(4), x(5), y(5), tai, 1, soutai.ToString, False, 1, False)
        bclen = soutai * 2

        g.DrawString("A", fntc, Brushes.Black, x(3) - 20, y(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 40, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(5) + 5, y(5) - 20)

        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(3), y(3), x(2), y(2))
        g.DrawLine(pen2b, x(4), y(4), x(5), y(5))
        ' With kei False these calls only measure. The vertex is the middle point, so kaku1 is
        ' angle A and kaku2 angle C, both rounded. kaku3 = 180 − kaku1 − kaku2 stands for angle B,
        ' so the shown angles always add up to 180.
        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 35, 1, "x", 60, False, False)
        kaku1 = kakd(4)
        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 35, 1, "x", 60, False, False)
        kaku2 = kakd(4)
        kaku3 = 180 - kaku1 - kaku2
        ' Either DE is x and BC is labelled, or the reverse. The y part marks one of angle ADE
        ' (equal to B since DE ∥ BC), angle B, angle A or angle DEA (equal to C), and shows two
        ' other angles from which y follows.
        Select Case rnd.Next(0, 3)
            Case 0
                Senatai(x(1), y(1), x(2), y(2), tai, 1, bclen.ToString, True, 2, True)
                Senatai(x(4), y(4), x(5), y(5), tai, 1, "x", False, 2, True)
                monkotas(5) = soutai.ToString
                Select Case rnd.Next(0, 4)
                    Case 0
                        ' Case 0 shows B and C, and y is ADE, which equals B.
                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 3, kaku3.ToString, 50, False, True)
                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 1
                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 3, kaku1.ToString, 50, False, True)

                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 2
                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 3, kaku1.ToString, 50, False, True)

                        ' Case 2 puts y on angle B itself and shows A together with DEA, which
                        ' equals C.
                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        kakd = Kakudo(x(4), y(4), x(5), y(5), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 3

                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 2, "y", 50, False, True)

                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 3, kaku3.ToString, 50, False, True)
                        kakd = Kakudo(x(4), y(4), x(5), y(5), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        monkotas(6) = kaku1.ToString
                End Select

            Case 1
                Senatai(x(4), y(4), x(5), y(5), tai, 1, soutai.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), tai, 1, "x", True, 2, True)
                monkotas(5) = bclen.ToString
                Select Case rnd.Next(0, 4)
                    Case 0
                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 3, kaku3.ToString, 50, False, True)
                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 1
                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 3, kaku1.ToString, 50, False, True)

                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 2
                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 3, kaku1.ToString, 50, False, True)

                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 2, "y", 50, False, True)
                        kakd = Kakudo(x(4), y(4), x(5), y(5), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        monkotas(6) = kaku3.ToString
                    Case 3

                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 2, "y", 50, False, True)

                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 3, kaku3.ToString, 50, False, True)
                        kakd = Kakudo(x(4), y(4), x(5), y(5), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        monkotas(6) = kaku1.ToString
                End Select
            Case 2
                Senatai(x(1), y(1), x(2), y(2), tai, 1, bclen.ToString, True, 2, True)
                Senatai(x(4), y(4), x(5), y(5), tai, 2, "x", False, 2, True)
                monkotas(5) = soutai.ToString
                ' The selector is the constant 1, so its Case 1 runs: A and C are shown and y is
                ' angle EDB at D, the supplement of ADE, hence 180 − kaku3.
                Select Case 1
                    Case 0
                        kakd = Kakudo(x(2), y(2), x(1), y(1), x(3), y(3), 2, 25, 3, kaku3.ToString, 50, False, True)
                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(1), y(1), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = (180 - kaku3).ToString

                    Case 1
                        kakd = Kakudo(x(1), y(1), x(3), y(3), x(2), y(2), 2, 25, 3, kaku1.ToString, 50, False, True)

                        kakd = Kakudo(x(1), y(1), x(2), y(2), x(3), y(3), 2, 25, 3, kaku2.ToString, 50, False, True)
                        kakd = Kakudo(x(5), y(5), x(4), y(4), x(1), y(1), 2, 25, 2, "y", 50, False, True)
                        monkotas(6) = (180 - kaku3).ToString
                End Select
        End Select
        Dim mon As String
        mon = "　△ABCにおいて，点D，Eがそれぞれ辺AB，ACの中点のとき，xとyの値を求めなさい。"
        PictureBox1.Image = img
        Call gyou2(0, 0, "５．", 20)
        Call gyou2(25, 0, mon, 20)


    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Problem six: D, E and F are the midpoints of AB, AC and BC. The figure is centred
    ''' horizontally on x 300, and the midlines DE, DF and FE are measured in centimetres at scale
    ''' tai. The outer loop repeats until all three differ, drawing a new scale from 15 to 50 after
    ''' 50 tries.
    ''' </summary>
    Sub mon6()
        Dim x(6), y(6) As Integer
        Dim tai, soutai, sana, sabu As Integer
        Dim syomonkou As String
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim hh, hw As Integer
        Dim hmax, hmin, wmax, wmin As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                tai = 15
            Case 1
                tai = 20
            Case 2
                tai = 25
            Case 3
                tai = 30
            Case 4
                tai = 40
            Case 5
                tai = 50
        End Select
        Dim kaisu As Integer = 1
        Do
            If kaisu > 50 Then
                Select Case rnd.Next(0, 6)
                    Case 0
                        tai = 15
                    Case 1
                        tai = 20
                    Case 2
                        tai = 25
                    Case 3
                        tai = 30
                    Case 4
                        tai = 40
                    Case 5
                        tai = 50
                End Select
                kaisu = 1
            End If
            ' Redraws C and A until both lie left of x 550.
            Do
                x(1) = 100
                y(1) = 500
                x(2) = x(1) + rnd.Next(200, 450)
                y(2) = y(1)
                x(3) = rnd.Next(50, 550)
                y(3) = rnd.Next(130, 200)

            Loop Until x(2) < 550 And x(3) < 550
            '大きいの
            wmin = x(1)
            wmax = x(1)
            hmin = y(1)
            hmax = y(1)
            For k = 2 To 3
                If x(k) > wmax Then
                    wmax = x(k)
                End If
                If x(k) < wmin Then
                    wmin = x(k)
                End If
                If y(k) > hmax Then
                    hmax = y(k)
                End If
                If y(k) < hmin Then
                    hmin = y(k)
                End If
            Next
            ' Horizontal centre of the bounding box; each vertex then moves by hw − 300, so wmin
            ' 50 and wmax 530 give hw 290 and a 10 px shift right. Only x coordinates move.
            hw = (wmax + wmin) / 2
            hh = (hmax + hmin) / 2

            For k = 1 To 3
                x(k) = x(k) - (hw - 300)
            Next

            x(4) = (x(1) + x(3)) / 2
            y(4) = (y(1) + y(3)) / 2
            x(5) = (x(2) + x(3)) / 2
            y(5) = (y(2) + y(3)) / 2
            x(6) = (x(2) + x(1)) / 2
            y(6) = (y(2) + y(1)) / 2

            ' Measured after the shift, so the midpoints match the drawn figure.
            soutai = Senatai(x(4), y(4), x(5), y(5), tai, 1, soutai.ToString, False, 1, False)
            sana = Senatai(x(4), y(4), x(6), y(6), tai, 1, soutai.ToString, False, 1, False)
            sabu = Senatai(x(6), y(6), x(5), y(5), tai, 1, soutai.ToString, False, 1, False)
            kaisu = kaisu + 1

        Loop Until soutai <> sana And soutai <> sabu And sana <> sabu
        soutai = Senatai(x(4), y(4), x(5), y(5), tai, 1, soutai.ToString, False, 1, False)
        g.DrawString("A", fntc, Brushes.Black, x(3) - 20, y(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 20, y(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 20, y(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 40, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(5) + 5, y(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, x(6) - 20, y(6) + 5)
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(3), y(3), x(2), y(2))
        g.DrawLine(pen2b, x(4), y(4), x(5), y(5))
        g.DrawLine(pen2b, x(4), y(4), x(6), y(6))
        g.DrawLine(pen2b, x(6), y(6), x(5), y(5))
        '問題
        syomonkou = ""
        Select Case rnd.Next(0, 2)
            Case 0
                ' Case 0 labels the three midlines and asks for the perimeter, 2·(DE + DF + FE),
                ' since each side is twice the midline parallel to it.
                Senatai(x(4), y(4), x(5), y(5), tai, 2, soutai.ToString, True, 2, True)
                Senatai(x(4), y(4), x(6), y(6), tai, 1, sana.ToString, True, 2, True)
                Senatai(x(6), y(6), x(5), y(5), tai, 1, sabu.ToString, True, 2, True)
                syomonkou = "　△ABCにおいて，点D,E,Fがそれぞれ辺AB,AC,BCの中点のとき，AB+BC+CAの長さを求めなさい。"
                ' SetValue with index 7 writes the slot the answer button reads for problem six.
                monkotas.SetValue("AB+BC+CA=" + ((soutai + sana + sabu) * 2).ToString, 7)
            Case 1
                ' Case 1 labels the sides instead: BC = 2·DE, AB = 2·FE and CA = 2·DF, and asks
                ' for the sum of the midlines. When E lies right of x 450, CA gets Senatai's
                ' shallower curve.
                Senatailong(x(1), y(1), x(2), y(2), tai, 1, (soutai * 2).ToString, True, 2, True)
                Senatailong(x(1), y(1), x(3), y(3), tai, 2, (sabu * 2).ToString, True, 2, True)
                If x(5) > 450 Then

                    Senatai(x(3), y(3), x(2), y(2), tai, 2, (sana * 2).ToString, True, 2, True)
                Else
                    Senatailong(x(3), y(3), x(2), y(2), tai, 2, (sana * 2).ToString, True, 2, True)
                End If
                syomonkou = "　△ABCにおいて，点D,E,Fがそれぞれ辺AB,AC,BCの中点のとき，ED+DF+FEの長さを求めなさい。"
                monkotas.SetValue("ED+DF+FE=" + (soutai + sana + sabu).ToString, 7)
        End Select
        PictureBox1.Image = img
        Call gyou2(0, 0, "６．", 20)
        Call gyou2(25, 0, syomonkou, 20)

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim hyy As Integer = 10
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, "x=" + monkotas(1) + "@cm@", 15)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, "x=" + monkotas(2) + "@cm@", 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, monkotas(3), 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, monkotas(4), 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, "x=" + monkotas(5) + "@cm@", 15)
                Call gyou23(0, hyy - 13 + 80, "y=" + monkotas(6) + "°", 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, hyy)
                Call gyou23(0, hyy - 13 + 40, monkotas(7) + "@cm@", 15)
        End Select

        PictureBox3.Image = img3

    End Sub

    ''' <summary>
    ''' Builds a worksheet of all six problems. Each routine redraws img, which is copied into
    ''' canvas before the next runs, two per row at y 0, 645 and 1290, with a divider at x 650.
    ''' canvas is never cleared, since each run repaints the same six areas. Each routine writes its
    ''' own monkotas slot, so all six answers remain, and monnum ends at 6.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form42.Close()
        Form43.Close()
        Dim py As Integer = 0
        mon1()
        gc.DrawImage(img, 25, py, 600, 600)

        mon4()
        gc.DrawImage(img, 675, py, 600, 600)
        py = 645
        mon2()
        gc.DrawImage(img, 25, py, 600, 600)
        mon5()
        gc.DrawImage(img, 675, py, 600, 600)

        py = 1290
        mon3()
        gc.DrawImage(img, 25, py, 600, 600)
        mon6()
        gc.DrawImage(img, 675, py, 600, 600)
        gc.DrawLine(pen1b, 650, 0, 650, 1935)
        ' Form42's PictureBox1 receives the shared canvas bitmap itself.
        Form42.PictureBox1.Image = canvas
        Form42.Show()
        Form43.Show()
    End Sub

    ''' <summary>
    ''' Opens the form tied to the last problem, closing it first and then showing it again.
    ''' Problems five and six share Form36, and three and four each open two forms.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1
                Form44.Close()
                Form44.Show()
            Case 2
                Form45.Close()
                Form45.Show()
            Case 3
                Form46.Close()
                Form46.Show()
                Form47.Close()
                Form47.Show()
            Case 4
                Form48.Close()
                Form48.Show()
                Form49.Close()
                Form49.Show()
            Case 5, 6
                Form36.Close()
                Form36.Show()
        End Select

    End Sub

    ''' <summary>
    ''' Closing this form also closes every companion form that the buttons above can open.
    ''' </summary>
    Private Sub Form41_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form42.Close()
        Form43.Close()


        Form44.Close()
        Form45.Close()
        Form46.Close()
        Form47.Close()
        Form48.Close()
        Form49.Close()
        Form36.Close()

    End Sub

    ''' <summary>
    ''' After a Yes answer, copies the figure to the clipboard; the True argument keeps the data
    ''' there after the application exits. The image includes the question text, because gyou2 draws
    ''' onto the same bitmap.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
                                             MessageBoxButtons.YesNo,
                                              MessageBoxIcon.Information)
        If (result = DialogResult.Yes) Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
