''' <summary>
''' Generates six kinds of randomised geometry exercises on parallel lines and segment ratios,
''' drawing each figure and its question text into the shared 600×600 bitmap img shown in
''' PictureBox1 and keeping the answer in monkotas. Each mon routine picks random vertices,
''' recentres them on (300,330), finds crossings with Kouten, measures lengths with Senatai without
''' drawing, and jumps back with GoTo until the answers come out whole. monnum records the last
''' problem; Button7 renders its answer into img3 through gyou23. Button8 runs all six generators in
''' turn, copying img into canvas after each, since every generator clears the same bitmap.
''' </summary>
Public Class Form51
    ''' <summary>
    ''' The printable sheet. Button8 copies six 600×600 problem images into two columns at x 25 and
    ''' 675 and three rows at y 0, 645 and 1290, so the lowest row ends at 1890, inside the 1935 px
    ''' height. gc is the only Graphics that draws on it.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the working surface for the current problem: every mon routine fills it white, draws
    ''' the figure and question through g, and assigns it to PictureBox1. Because one bitmap serves
    ''' all six generators, a caller that wants to keep a result must copy it before the next
    ''' generator runs, as Button8 does.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(440, 540)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the answer panel shown in PictureBox3. gyou23 and ruto1 draw on it through g3, and
    ''' each mon routine and Button7 wipe it white first, so only the latest answer stays visible.
    ''' </summary>
    Dim img3 As New Bitmap(290, 282)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' img4 is a 400×50 scratch strip used by ruto1, which clears it, lays out one expression and
    ''' then copies the whole strip, white background included, onto img3.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font roles as used below: fnt for ordinary text and numbers in gyou2, gyou23 and ruto1, fnti
    ''' for the £ markup, fntcc (italic) for lowercase variable letters, fntc for the vertex
    ''' letters, fnt1 for length and angle labels, and fntt for the small raised 2 and 3.
    ''' </summary>
    Dim fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)   '太文字10.5
    Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 20)   '太文字10.5
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)   '太文字10.5
    Dim fntc As New System.Drawing.Font("Times New Roman", 26)   '太文字10.5
    Dim fntcc As New System.Drawing.Font("Times New Roman", 23, FontStyle.Italic)   '太文字10.5
    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)   '太文字10.5
    Dim fnt1 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)   '太文字10.5
    Dim fntt As New System.Drawing.Font("ＭＳ Ｐゴシック", 12)   'ルート
    Dim fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)   '太文字10.5
    ''' <summary>
    ''' Black pens by width. pen1b draws thin marks such as fraction bars, overbars and small corner
    ''' marks, pen2b draws figure edges and tick strokes, and pen3b and pen4b serve only as arc pens
    ''' in Kakudo.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    ''' <summary>
    ''' npen is the dashed pen for the bowed length curves; Senatai and Senatailong set its four-on,
    ''' four-off dash pattern on every call before drawing with it.
    ''' </summary>
    Dim npen As New Pen(Color.Black, 1)
    Dim pen2bh As New Pen(Color.Black, 2)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random shared by every generator, so repeated clicks keep drawing from the same sequence
    ''' instead of reseeding each time.
    ''' </summary>
    Dim rnd As New Random
    Public monkota(30) As Integer
    Public monkotas(30) As String
    ''' <summary>
    ''' Number of the last problem generated, 1 to 6; Button7 and Button9 switch on it. At its
    ''' starting value 0, Button7 only clears the answer panel and Button9 does nothing.
    ''' </summary>
    Public monnum As Integer

    ''' <summary>
    ''' Counts bytes in the Shift_JIS encoding, where half-width characters take one byte and
    ''' full-width ones two. Callers compare it with Length to tell the two apart: "a" gives 1
    ''' against Length 1, while a full-width digit gives 2 against Length 1.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is larger than its
    ''' length. iLength must not be negative, since the start index would then pass the end and
    ''' Substring raises an exception.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列の右端から指定された文字数の文字列を取り出す
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length; a
    ''' negative iLength makes Substring raise an exception.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        '文字列の左端から指定された文字数の文字列を取り出す
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' xs is the pen offset from xx in pixels and ss counts used width in half-width units, a
        ' full-width character adding 2; both reset at each wrap. lr and ss2 to ss4 are reused as
        ' scratch x positions inside the fraction case.
        Dim xs, lr, lrr, ss, ss2, ss3, ss4, ofs, cc As Integer
        Dim ruto As String
        Dim tab As Integer = 40
        ' The 12 px shift lowers the baseline so that numerators drawn 12 px above it and letters
        ' raised 6 px above it stay inside the bitmap when yy is 0.
        yy = 12 + yy
        xs = 0 'x座標
        ss = 0
        ' The loop count is fixed from the original length and each pass removes at least one
        ' character at its end. Tokens that swallow several characters in one pass append spaces
        ' to st, so the string never runs empty before the count is used up; leftover passes only
        ' advance over blank spaces.
        For i = 1 To st.Length
            ' Lowercase letters are treated as variables: italic font, raised 6 px, 22 px wide for
            ' the broad m and w and 15 px otherwise, each counting one half-width unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xs, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xs = xs + 22
                Else
                    xs = xs + 15
                End If
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' The ~ and ^ tokens draw a small raised 3 or 2 in the 12 pt font and advance only
                ' 12 px, so exponents sit close to the preceding character.
                g.DrawString("3", fntt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + 12
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Root token &r&: after dropping the opening marker, IndexOf finds the closing
                ' one, r is the text between, and st is cut back to start at the closing marker,
                ' which the removal at the end of the pass then drops. Example: "&3&cm" gives r =
                ' "3", and the next pass starts at "cm" followed by padding spaces.
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("&")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                ' The root sign takes 19 px before the radicand, and the pen then advances 16 px
                ' per radicand character plus 24. The overbar runs back from the new pen position
                ' over the radicand width, so for a one-character radicand it spans 24 to 40 px
                ' past the old pen position, with the radicand drawn from 22.
                g.DrawString("√", fnt, Brushes.Black, xx + xs + 3, yy)
                g.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3 + 19, yy)

                xs = xs + ruto.Length * 16 + 24
                ' The root counts as one half-width unit on top of its radicand when deciding
                ' where to wrap.
                ss = ss + ruto.Length + 1
                g.DrawLine(pen1b, xx + xs - (ruto.Length * 16), yy + 1, xx + xs, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' Plain token @t@: t is drawn upright in the normal font, which keeps unit letters
                ' such as cm out of the italic variable style; each character advances 16 px and
                ' counts one unit.
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("@")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + ruto.Length * 16
                ss = ss + ruto.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                ' Arc token ¢t¢: t is drawn upright, then an arc 24 px wide and 10 px tall is
                ' drawn over it near the text's middle; start angle 185 with sweep 170 covers the
                ' upper half of the ellipse in screen coordinates.
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("¢")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + ruto.Length * 16
                ss = ss + ruto.Length
                g.DrawArc(pen1b, xx + xs - (ruto.Length * 8) - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "£" Then
                ' Italic token £t£ in fnti: its width comes from the Shift_JIS byte count, since
                ' LenB minus Length is the number of full-width characters in t.
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("£")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g.DrawString(ruto, fnti, Brushes.Black, xx + xs + 3, yy)

                ' All half-width: 32 px and one unit per character. Otherwise full-width
                ' characters get 32 px and half-width ones 14 px. Example: one full-width and two
                ' half-width characters give LenB 4 and Length 3, so 32 + 2 × 14 = 60 px, and ss
                ' grows by 1 + 2 / 2 = 2.
                If ruto.Length = LenB(ruto) Then
                    xs = xs + ruto.Length * 32
                    ss = ss + ruto.Length
                Else
                    xs = xs + (LenB(ruto) - ruto.Length) * 32 + (ruto.Length - (LenB(ruto) - ruto.Length)) * 14
                    ss = ss + (LenB(ruto) - ruto.Length) + (ruto.Length - (LenB(ruto) - ruto.Length)) / 2
                End If

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks a plus 2 px above and a minus 8 px below the baseline to form a
                ' plus-minus sign 17 px wide.
                g.DrawString("+", fnt, Brushes.Black, xx + xs + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + xs + 3, yy + 8)
                xs = xs + 17
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + 12
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction token #n/d#: the first IndexOf splits off the numerator at the slash,
                ' the second the denominator at the closing #, padding st each time so the
                ' fixed-length loop keeps characters to consume. Example: "#3/4#cm" gives n = "3"
                ' and d = "4", and st continues at the closing #.
                st = st.Remove(0, 1) + " "
                ss3 = st.IndexOf("/")
                Dim syo As String = Strings.Left(st, ss3)
                st = st.Remove(0, ss3 + 1) + "   　  "
                ss3 = st.IndexOf("#")
                Dim ma As String = Strings.Left(st, ss3)
                st = st.Remove(0, ss3) + "    　 "
                ' A numerator of "0" prints just 0, and a denominator of "1" prints the numerator
                ' inline at 15 px per character, so callers may emit #n/1# without getting a
                ' stacked fraction.
                If syo = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + xs, yy)
                    xs = xs + 15
                    ss = ss + 1
                ElseIf ma = "1" Then
                    g.DrawString(syo, fnt, Brushes.Black, xx + xs, yy)
                    xs = xs + syo.Length * 15
                    ss = ss + syo.Length
                Else
                    ' Denominator longer: the numerator moves right 7 px, half a character, per
                    ' extra denominator character and sits 12 px above the baseline; the
                    ' denominator sits 11 px below it and the bar 13 px below. Example: "#1/12#"
                    ' gives a 7 px shift and a bar from 5 to 38 px past the pen position.
                    If syo.Length < ma.Length Then
                        ofs = (ma.Length - syo.Length) * 7
                        g.DrawString(syo, fnt, Brushes.Black, xx + xs + 5 + ofs, yy - 12)
                        g.DrawString(ma, fnt, Brushes.Black, xx + xs + 5, 23 + yy - 12)

                        cc = ma.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + cc + 7, 25 + yy - 12)
                        xs = xs + cc + 7 + 5
                        ss = ss + ma.Length + 1
                    Else
                        ' Numerator at least as long: it is drawn one character at a time at 14 px
                        ' each so that a root sign inside it can be found. A root sets lrr to 6,
                        ' widening the bar and the advance by 6 px, and cc to 2, nudging the
                        ' denominator 2 px right; ss2 marks the overbar start 20 px past the
                        ' root's left edge.
                        ofs = (syo.Length - ma.Length) * 7
                        lr = xx + xs + 5
                        lrr = 0
                        ss2 = 0
                        ss4 = 0
                        cc = 0
                        ss3 = 0
                        For i2 = 0 To syo.Length - 1
                            If syo.Substring(i2, 1) = "√" Then
                                g.DrawString("√", fnt, Brushes.Black, lr, yy - 12)
                                ss2 = lr + 15 + 5
                                lr = lr + 15 + 2
                                lrr = 6
                                cc = 2
                            Else
                                If syo.Substring(i2, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, lr, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, lr, yy - 4)
                                    lr = lr + 14
                                Else
                                    g.DrawString(syo.Substring(i2, 1), fnt, Brushes.Black, lr, yy - 12)
                                    lr = lr + 14
                                End If
                            End If
                            ' After a root, a plus or minus ends the radicand: ss3 records the x 5
                            ' px into that sign, so in "√3+1" the overbar stops at the plus
                            ' instead of running over the 1.
                            If lrr = 6 Then
                                If syo.Substring(i2, 1) = "+" Or syo.Substring(i2, 1) = "-" Then
                                    ss3 = lr + 5 - 14
                                End If
                            End If

                        Next
                        ' Without a recorded sign, or with one lying past the end, the overbar
                        ' runs to 5 px past the last numerator character.
                        If lrr = 6 Then
                            ss4 = lr + 5
                            If ss4 > ss3 And ss3 > 0 Then
                                g.DrawLine(pen1b, ss2, yy - 11, ss3, yy - 11)
                            Else
                                g.DrawLine(pen1b, ss2, yy - 11, ss4, yy - 11)
                            End If
                        End If


                        ' Here the centring shift ofs applies to the denominator, since the
                        ' numerator is the longer part. Example: numerator "√3+1" over "2" gives
                        ' ofs = (4 − 1) × 7 = 21, so the 2 starts 5 + 21 + 2 px past the pen
                        ' position and the bar ends 70 px past it.
                        g.DrawString(ma, fnt, Brushes.Black, xx + xs + 5 + ofs + cc, 23 + yy - 12)

                        cc = syo.Length * 13 + 5


                        g.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + cc + 7 + lrr, 25 + yy - 12)
                        xs = xs + cc + 7 + 5 + lrr
                        ss = ss + syo.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn upright: 14 px and one unit when half-width, 28 px
                ' and two units when full-width, except the degree sign, which LenB counts as two
                ' bytes but which advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xs, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '半角
                    xs = xs + 14
                    ss = ss + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xs = xs + 12
                    Else
                        xs = xs + 28
                    End If
                    ss = ss + 2
                End If


            End If
            ' Wrap test: a line ends once ss reaches twice su or the pen passes 27 px per su. With
            ' su = 20 that is 40 half-width units or 540 px, whichever comes first.
            If ss >= su * 2 Or xs > 27 * su Then
                ' If the next character is a full stop or comma, it is drawn at the end of the
                ' current line and removed, so punctuation never starts the next line; the
                ' appended space keeps the loop's character budget.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xs, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                lr = xs
                ss = 0
                ' tab is the line spacing: every wrap moves down 40 px and resets the pen to xx.
                yy = yy + tab
                xs = 0
            End If
            ' Drops the character just handled, or the closing marker of a multi-character token.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout and markup rules as gyou2, drawn on g3 for the answer panel instead of g; a
    ''' change to the markup handling has to be made in both routines to keep questions and answers
    ''' consistent.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim xs, lr, lrr, ss, ss2, ss3, ss4, ofs, cc As Integer
        Dim ruto As String
        Dim tab As Integer = 40
        yy = 12 + yy
        xs = 0 'x座標
        ss = 0
        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + xs, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    xs = xs + 22
                Else
                    xs = xs + 15
                End If
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + 12
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("&")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g3.DrawString("√", fnt, Brushes.Black, xx + xs + 3, yy)
                g3.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3 + 19, yy)
                xs = xs + ruto.Length * 16 + 24
                ss = ss + ruto.Length + 1
                g3.DrawLine(pen1b, xx + xs - (ruto.Length * 16), yy + 1, xx + xs, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("@")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g3.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + ruto.Length * 16
                ss = ss + ruto.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                ss3 = st.IndexOf("¢")
                ruto = Strings.Left(st, ss3)
                Dim Moji As String = ""
                For hh = 1 To ruto.Length + 2
                    Moji = Moji + " "
                Next
                st = st.Remove(0, ss3) + Moji
                g3.DrawString(ruto, fnt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + ruto.Length * 16
                ss = ss + ruto.Length
                g3.DrawArc(pen1b, xx + xs - (ruto.Length * 8) - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + xs + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + xs + 3, yy + 8)
                xs = xs + 17
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + xs + 3, yy)
                xs = xs + 12
                ss = ss + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                ss3 = st.IndexOf("/")
                Dim syo As String = Strings.Left(st, ss3)
                st = st.Remove(0, ss3 + 1) + "   　  "
                ss3 = st.IndexOf("#")
                Dim ma As String = Strings.Left(st, ss3)
                st = st.Remove(0, ss3) + "    　 "
                If syo = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + xs, yy)
                    xs = xs + 15
                    ss = ss + 1
                ElseIf ma = "1" Then
                    g3.DrawString(syo, fnt, Brushes.Black, xx + xs, yy)
                    xs = xs + syo.Length * 15
                    ss = ss + syo.Length
                Else
                    If syo.Length < ma.Length Then
                        ofs = (ma.Length - syo.Length) * 7
                        g3.DrawString(syo, fnt, Brushes.Black, xx + xs + 5 + ofs, yy - 12)
                        g3.DrawString(ma, fnt, Brushes.Black, xx + xs + 5, 23 + yy - 12)
                        cc = ma.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + cc + 7, 25 + yy - 12)
                        xs = xs + cc + 7 + 5
                        ss = ss + ma.Length + 1
                    Else
                        ofs = (syo.Length - ma.Length) * 7
                        lr = xx + xs + 5
                        lrr = 0
                        ss2 = 0
                        ss4 = 0
                        cc = 0
                        ss3 = 0
                        For i2 = 0 To syo.Length - 1
                            If syo.Substring(i2, 1) = "√" Then
                                g3.DrawString("√", fnt, Brushes.Black, lr, yy - 12)
                                ss2 = lr + 15 + 5
                                lr = lr + 15 + 2
                                lrr = 6
                                cc = 2
                            Else
                                If syo.Substring(i2, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, lr, yy - 14)
                                    g3.DrawString("-", fnt, Brushes.Black, lr, yy - 4)
                                    lr = lr + 14
                                Else
                                    g3.DrawString(syo.Substring(i2, 1), fnt, Brushes.Black, lr, yy - 12)
                                    lr = lr + 14
                                End If
                            End If
                            If lrr = 6 Then
                                If syo.Substring(i2, 1) = "+" Or syo.Substring(i2, 1) = "-" Then
                                    ss3 = lr + 5 - 14
                                End If
                            End If
                        Next
                        If lrr = 6 Then
                            ss4 = lr + 5
                            If ss4 > ss3 And ss3 > 0 Then
                                g3.DrawLine(pen1b, ss2, yy - 11, ss3, yy - 11)
                            Else
                                g3.DrawLine(pen1b, ss2, yy - 11, ss4, yy - 11)
                            End If
                        End If
                        g3.DrawString(ma, fnt, Brushes.Black, xx + xs + 5 + ofs + cc, 23 + yy - 12)
                        cc = syo.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xs + 5, 25 + yy - 12, xx + xs + cc + 7 + lrr, 25 + yy - 12)
                        xs = xs + cc + 7 + 5 + lrr
                        ss = ss + syo.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + xs, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then '半角
                    xs = xs + 14
                    ss = ss + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        xs = xs + 12
                    Else
                        xs = xs + 28
                    End If
                    ss = ss + 2
                End If
            End If
            If ss >= su * 2 Or xs > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + xs, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                lr = xs
                ss = 0
                yy = yy + tab
                xs = 0
            End If
            st = st.Remove(0, 1)
        Next

    End Sub
    ''' <summary>
    ''' Returns in slots 1 and 2 the foot of the perpendicular from C to the line through A and B.
    ''' kaku chooses what is drawn on g: 0 nothing, 1 the perpendicular, 2 or 3 the perpendicular
    ''' plus a 20 px right-angle mark on one side or the other.
    ''' </summary>
    Public Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        Dim t1, t11 As Integer
        Dim ten(2) As Integer
        ' t1 is the squared length of AB, and t11 / t1 is the x of C projected onto the line.
        ' Example: A(0,0), B(10,0), C(4,7) gives t1 = 100 and t11 = 400, so the foot is at x = 4
        ' and y = 0.
        t1 = (ay - by) ^ 2 + (ax - bx) ^ 2
        t11 = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ten(1) = t11 / t1
        ' y comes from the line's slope, so A and B must differ in x; a vertical AB divides by
        ' zero, and storing that result in the Integer slot raises an overflow.
        ten(2) = (ay - by) * (ten(1) - bx) / (ax - bx) + by
        Select Case kaku
            Case 0
                '図がないとき
            Case 1
                g.DrawLine(pen2b, cx, cy, ten(1), ten(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, ten(1), ten(2))
                ' tt is the direction from the foot toward C in degrees. The mark's corners are 20
                ' px along that direction, 20 px turned 90 degrees, and 20 × 1.41 px at 45 degrees
                ' between them, closing a small square at the foot; case 3 mirrors it with −90 and
                ' −45.
                Dim tt As Single = Math.Atan2(cy - ten(2), cx - ten(1)) / Math.PI * 180
                Dim myLength As Integer = 20
                Dim a1x As Integer = ten(1) + myLength * Math.Cos(tt / 180 * Math.PI)
                Dim a1y As Integer = ten(2) + myLength * Math.Sin(tt / 180 * Math.PI)
                Dim x2 As Integer = myLength * Math.Cos((90 + tt) / 180 * Math.PI)
                Dim y2 As Integer = myLength * Math.Sin((90 + tt) / 180 * Math.PI)
                x2 = ten(1) + x2
                y2 = ten(2) + y2
                Dim bx1, by1 As Integer
                bx1 = myLength * 1.41 * Math.Cos((tt + 45) / 180 * Math.PI)
                by1 = myLength * 1.41 * Math.Sin((tt + 45) / 180 * Math.PI)
                bx1 = ten(1) + bx1
                by1 = ten(2) + by1
                g.DrawLine(pen1b, a1x, a1y, bx1, by1)
                g.DrawLine(pen1b, x2, y2, bx1, by1)
            Case 3
                g.DrawLine(pen2b, cx, cy, ten(1), ten(2))
                Dim tt As Single = Math.Atan2(cy - ten(2), cx - ten(1)) / Math.PI * 180
                Dim myLength As Integer = 20
                Dim a1x As Integer = ten(1) + myLength * Math.Cos(tt / 180 * Math.PI)
                Dim a1y As Integer = ten(2) + myLength * Math.Sin(tt / 180 * Math.PI)
                Dim x2 As Integer = myLength * Math.Cos((-90 + tt) / 180 * Math.PI)
                Dim y2 As Integer = myLength * Math.Sin((-90 + tt) / 180 * Math.PI)
                x2 = ten(1) + x2
                y2 = ten(2) + y2
                Dim bx1, by1 As Integer
                bx1 = myLength * 1.41 * Math.Cos((tt - 45) / 180 * Math.PI)
                by1 = myLength * 1.41 * Math.Sin((tt - 45) / 180 * Math.PI)
                bx1 = ten(1) + bx1
                by1 = ten(2) + by1
                g.DrawLine(pen1b, a1x, a1y, bx1, by1)
                g.DrawLine(pen1b, x2, y2, bx1, by1)
        End Select
        Return ten
    End Function

    ''' <summary>
    ''' Draws a solid bowed curve from A to B with a length label beside it. With bai above 0 the
    ''' label is the pixel length divided by bai, rounded; otherwise it is sh. sen appends cm, and
    ''' syurui = 1 bends the curve to the side of positive angles from AB, any other value to the
    ''' opposite side.
    ''' </summary>
    Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim kaku As Single
        Dim kaku2 As Single
        Dim sty As String
        Dim stm As String
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' Depth comes from angles off the AB direction: kaku = atan(80 / length), scaled by 1.3,
        ' 1.2 and 1.0 for the points at 1/7, 2/7 and 3/7 of the length from each end, mirrored at
        ' B. kaku2 = atan(110 / length) gives two farther points whose midpoint anchors the label.
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim aax, aay, bbx, bby, ccx, ccy, ddx, ddy, eex, eey, ffx, ffy As Integer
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
        Dim hx, hy As Integer
        ' The label anchor is the midpoint of the two kaku2 points, which lies on the
        ' perpendicular bisector of AB on the curve's side.
        hx = (ggx + hhx) / 2
        hy = (ggy + hhy) / 2
        sty = ""
        If bai > 0 Then
            stm = Math.Round(kyori / bai).ToString
            If sen Then
                sty = "cm"
            End If
            stm = stm + sty
            Dim mo2 As Integer = stm.Length / 2 * 15
            ' mo2 centres the label assuming 15 px per character, so "12cm" starts 30 px left of
            ' the anchor.
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        Else
            stm = sh
            If sen Then
                sty = "cm"
            End If
            stm = stm + sty
            Dim mo2 As Integer = stm.Length / 2 * 15
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        End If

        ' DrawCurve with tension 0.2 passes through all eight points with little rounding, so the
        ' shape follows the polyline from A through the six offset points to B.
        Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ccx, ccy),
                             New Point(ddx, ddy), New Point(eex, eey), New Point(ffx, ffy), New Point(bx, by)}
        g.DrawCurve(pen1b, pt, 0.2)

    End Sub

    ''' <summary>
    ''' Measures segment AB and, when write is True, draws a dashed bowed curve beside it with a
    ''' label. bai is pixels per unit, syurui picks the side as in senho3, sh is the caller's label,
    ''' sen appends cm. modori: 0 shows sh and returns length / bai, 1 shows rounded length / bai
    ''' and returns the same, 2 shows sh with root and fraction layout and returns pixels, 3 shows
    ''' length / bai and returns pixels. Modes 0 and 1 need a nonzero bai, or the Integer result
    ''' overflows.
    ''' </summary>
    Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim bb, kaku, kaku2 As Single
        Dim sen1, st, cst As String
        Dim L As Integer
        Dim aax, aay, bbx, bby, ddx, ddy, eex, eey, ffx, ffy, ggx, ggy As Integer
        Dim eex2, eey2, ffx2, ffy2 As Integer
        Dim hx, hy As Integer
        Dim tx, ty As Integer
        Dim kyori, rx As Integer
        Dim hei, tate As Integer
        ' hei and tate are AB's midpoint, used below to tell whether the label anchor is too close
        ' to the segment.
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' kyori is the pixel length, held as a whole number.
        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' The curve's control points sit at 1/7, 2/7 and 3/7 of the length from each end, turned
        ' away from AB by multiples of kaku = atan(80/length). For long segments the deepest
        ' point is about 3/7·80 ≈ 34 px off the line. kaku2, from 110 px, puts the label beyond
        ' the curve.
        kaku = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        kaku2 = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        ' With syurui = 1 the offset angles are added on the A side and subtracted on the B side,
        ' measured from the reversed direction, so both halves bend the same way; the other branch
        ' flips every sign. The 1.5 factor at the 1/7 points makes the curve leave the ends more
        ' steeply than the 3/7 points.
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
        ' The anchor is the midpoint of the two kaku2 points, on the perpendicular bisector of AB.
        hx = (eex2 + ffx2) / 2
        hy = (eey2 + ffy2) / 2
        ' Short segments put the anchor near the line: at a length of 70 px, kaku2 is about 57.5
        ' degrees and the 30 px arms end about 25 px off the line, a squared distance near 640,
        ' under 1000, so the anchor's x distance from the midpoint is stretched by 1.8. Only x is
        ' scaled.
        If (hx - hei) ^ 2 + (hy - tate) ^ 2 < 1000 Then
            hx = (hx - hei) * 1.8 + hei
        End If
        ' Moves the anchor 10 px left for syurui 1 and 10 px right otherwise.
        If syurui = 1 Then
            hx = hx - 10
        Else
            hx = hx + 10
        End If
        sen1 = ""
        Select Case modori
            ' Mode 0 shows sh as given; with write False nothing at all is drawn and only the
            ' return value matters.
            Case 0
                cst = sh
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    ' A variable label such as x goes in italic and moves 20 px further toward the
                    ' syurui side; the cm unit follows 2 px after an assumed 15 px per character.
                    If cst >= "a" And cst < "{" Then
                        If syurui = 1 Then
                            hx = hx + 20
                        Else
                            hx = hx - 20
                        End If

                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        ' Numeric labels are drawn one character at a time at 14 px, with a root
                        ' sign taking 19 px, and rx remembers where the radicand starts. Example:
                        ' "2√3" puts the root 14 px in, the 3 at 33 px, and an overbar from 33 px
                        ' to 54 px.
                        cst = sh
                        tx = hx - L
                        rx = 0
                        For i = 1 To cst.Length
                            If Strings.Left(cst, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, tx, hy - 12)
                                tx = tx + 14 + 5
                                rx = tx
                            Else
                                g.DrawString(Strings.Left(cst, 1), fnt1, Brushes.Black, tx, hy - 12)
                                tx = tx + 14
                            End If
                            cst = cst.Substring(1)
                        Next
                        ' The overbar runs from the radicand start to 7 px past the last
                        ' character, so everything after the root is covered; without a root rx
                        ' stays 0 and no bar is drawn.
                        ty = tx + 7
                        If rx <> 0 Then
                            g.DrawLine(pen2b, rx, hy - 12 + 2, ty, hy - 12 + 1)
                        End If
                        g.DrawString(sen1, fnt1, Brushes.Black, tx + 5, hy - 12)
                    End If
                End If
                ' Mode 0 returns the length in units converted to Integer, the same number mode 1
                ' returns, since sh only affects the drawing.
                Senatai = kyori / bai
            Case 1
                ' Math.Round rounds half to even. Storing kyori/bai in the Integer result does the
                ' same, so the label and the returned value agree: 250 px at bai 20 gives 12.5,
                ' and both give 12.
                cst = Math.Round(kyori / bai).ToString
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    ' In mode 1 the sideways 20 px shift applies to every label, numeric or not,
                    ' before the italic test.
                    If syurui = 1 Then
                        hx = hx + 20
                    Else
                        hx = hx - 20
                    End If
                    If cst >= "a" And cst < "{" Then
                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        g.DrawString(cst, fnt1, Brushes.Black, hx - L, hy - 12)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15, hy - 12)
                    End If
                End If
                Senatai = kyori / bai
            ' Mode 2 is the drawing mode the generators use: sh is shown as given, with the #
            ' fraction markup and √ handled, and the pixel length is returned.
            Case 2
                cst = sh
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    ' A label starting with # is a fraction in the gyou2 form #n/d#, laid out in
                    ' fnt1 from tx = anchor x − L with its reference line ty 9 px above the
                    ' anchor.
                    If Strings.Left(cst, 1) = "#" Then
                        cst = sh
                        tx = hx - L
                        ty = hy - 20 + 11
                        ' These locals start at 0: seil2 is the pen offset, seil4 the centring
                        ' shift, seil5 a running x or the bar width, seil6 the extra 6 px a root
                        ' adds to the bar, seil7 the overbar start and seil8 the denominator
                        ' nudge.
                        Dim seil2, seil3, seil4, seil5, seil6, seil7, seil8, seil9, seil10 As Integer
                        ' Parsing matches gyou2: drop the #, cut the numerator at the slash, cut
                        ' the denominator at the closing #; both markers must be present, or
                        ' Strings.Left receives −1 and raises an exception.
                        cst = cst.Remove(0, 1) + " "
                        seil10 = cst.IndexOf("/")
                        Dim syo As String = Strings.Left(cst, seil10)
                        cst = cst.Remove(0, seil10 + 1) + "   　  "
                        seil10 = cst.IndexOf("#")
                        Dim ma As String = Strings.Left(cst, seil10)
                        cst = cst.Remove(0, seil10) + "    　 "
                        If syo = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, tx + seil2, ty)
                            seil2 = seil2 + 15
                            seil3 = seil3 + 1
                        ElseIf ma = "1" Then
                            g.DrawString(syo, fnt1, Brushes.Black, tx + seil2, ty)
                            seil2 = seil2 + syo.Length * 15
                            seil3 = seil3 + syo.Length
                        Else
                            ' Shorter numerator: shifted 7 px per extra denominator character and
                            ' drawn 13 px above ty, denominator 11 px below, bar 13 px below ty.
                            If syo.Length < ma.Length Then
                                seil4 = (ma.Length - syo.Length) * 7
                                g.DrawString(syo, fnt1, Brushes.Black, tx + seil2 + 5 + seil4, ty - 13)
                                g.DrawString(ma, fnt1, Brushes.Black, tx + seil2 + 5, 23 + ty - 12)
                                seil5 = ma.Length * 13 + 5
                                g.DrawLine(pen2b, tx + seil2 + 5, 25 + ty - 12, tx + seil2 + seil5 + 7, 25 + ty - 12)

                                seil2 = seil2 + seil5 + 7 + 5
                                seil3 = seil3 + ma.Length + 1
                            Else
                                seil4 = (syo.Length - ma.Length) * 7
                                seil5 = tx + seil2 + 5
                                seil6 = 0
                                seil7 = 0
                                seil9 = 0
                                seil8 = 0
                                ' Longer numerator: a root is handled as in gyou2 but with no stop
                                ' at a plus or minus, so the overbar always runs from 20 px past
                                ' the root to 5 px past the last numerator character.
                                For i2 = 0 To syo.Length - 1
                                    If syo.Substring(i2, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, seil5, ty - 12)
                                        seil7 = seil5 + 15 + 5

                                        seil5 = seil5 + 15 + 2
                                        seil6 = 6
                                        seil8 = 2
                                    Else
                                        g.DrawString(syo.Substring(i2, 1), fnt1, Brushes.Black, seil5, ty - 13)
                                        seil5 = seil5 + 14
                                    End If
                                Next
                                If seil6 = 6 Then
                                    seil9 = seil5 + 5
                                    g.DrawLine(pen2b, seil7, ty - 10, seil9, ty - 10)
                                End If
                                g.DrawString(ma, fnt1, Brushes.Black, tx + seil2 + 5 + seil4 + seil8, 23 + ty - 12)
                                seil5 = syo.Length * 13 + 5
                                g.DrawLine(pen2b, tx + seil2 + 5, 25 + ty - 12, tx + seil2 + seil5 + 7 + seil6, 25 + ty - 12)
                            End If
                        End If
                        ' The cm unit is placed after the fraction; in the two inline branches
                        ' seil5 and seil6 stay 0, so it lands 12 px past the end of the inline
                        ' text.
                        If sen Then
                            g.DrawString(sen1, fnt1, Brushes.Black, tx + seil2 + seil5 + 7 + seil6 + 5, hy - 12)
                        End If
                    Else
                        ' In mode 2 a variable label moves 10 px toward the syurui side, which
                        ' cancels the 10 px nudge made earlier and leaves it on the unshifted
                        ' anchor.
                        If cst >= "a" And cst < "{" Then
                            If syurui = 1 Then
                                hx = hx + 20 - 10
                            Else
                                hx = hx - 20 + 10
                            End If
                            g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                            g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                        Else
                            cst = sh
                            tx = hx - L
                            rx = 0
                            For i = 1 To cst.Length
                                If Strings.Left(cst, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, tx, hy - 12)
                                    tx = tx + 14 + 5
                                    rx = tx
                                Else
                                    g.DrawString(Strings.Left(cst, 1), fnt1, Brushes.Black, tx, hy - 12)
                                    tx = tx + 14
                                End If
                                cst = cst.Substring(1)
                            Next
                            ty = tx + 7
                            If rx <> 0 Then
                                g.DrawLine(pen2b, rx, hy - 12 + 2, ty, hy - 12 + 1)
                            End If
                            If sen Then
                                g.DrawString(sen1, fnt1, Brushes.Black, tx + 5, hy - 12)
                            End If
                        End If
                    End If
                End If
                ' Returns the pixel length; kyori is already whole, so the rounding changes
                ' nothing and bai plays no part in this mode.
                Senatai = Math.Round(kyori)
            Case 3
                ' Mode 3 labels like mode 1 but without the extra 20 px sideways shift, and
                ' returns pixels instead of units.
                cst = Math.Round(kyori / bai).ToString
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    If cst >= "a" And cst < "{" Then
                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        g.DrawString(cst, fnt1, Brushes.Black, hx - L, hy - 12)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15, hy - 12)
                    End If
                End If
                Senatai = Math.Round(kyori)
        End Select
        ' The dashed curve goes through A, the six offset points and B; it is drawn after the
        ' label.
        If write Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' Same modes, parameters and results as Senatai, with a deeper curve: offsets are based on 150
    ''' and 170 px instead of 80 and 110, and the anchor nudge after the closeness test is 20 px
    ''' instead of 10.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim bb, kaku, kaku2 As Single
        Dim sen1, st, cst As String
        Dim L As Integer
        Dim aax, aay, bbx, bby, ddx, ddy, eex, eey, ffx, ffy, ggx, ggy As Integer
        Dim eex2, eey2, ffx2, ffy2 As Integer
        Dim hx, hy As Integer
        Dim tx, ty As Integer
        Dim kyori, rx As Integer
        Dim hei, tate As Integer
        hei = (ax + bx) / 2
        tate = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' For a long segment the deepest control point lies about 3/7 × 150 ≈ 64 px off the line,
        ' and the label anchor correspondingly farther out.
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
        hx = (eex2 + ffx2) / 2
        hy = (eey2 + ffy2) / 2
        ' Same 1.8 stretch of the x distance as in Senatai for an anchor within about 31.6 px, the
        ' square root of 1000, of the midpoint.
        If (hx - hei) ^ 2 + (hy - tate) ^ 2 < 1000 Then
            hx = (hx - hei) * 1.8 + hei
        End If
        If syurui = 1 Then
            hx = hx - 20
        Else
            hx = hx + 20
        End If
        sen1 = ""
        Select Case modori
            Case 0
                cst = sh
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    If sh >= "a" And sh < "{" Then
                        If syurui = 1 Then
                            hx = hx + 20
                        Else
                            hx = hx - 20
                        End If

                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        cst = sh
                        tx = hx - L
                        rx = 0
                        For i = 1 To cst.Length
                            If Strings.Left(cst, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, tx, hy - 12)
                                tx = tx + 14 + 5
                                rx = tx
                            Else
                                g.DrawString(Strings.Left(cst, 1), fnt1, Brushes.Black, tx, hy - 12)
                                tx = tx + 14
                            End If
                            cst = cst.Substring(1)
                        Next
                        ty = tx + 7
                        If rx <> 0 Then
                            g.DrawLine(pen2b, rx, hy - 12 + 2, ty, hy - 12 + 1)
                        End If
                        g.DrawString(sen1, fnt1, Brushes.Black, tx + 5, hy - 12)
                    End If
                End If
                Senatailong = kyori / bai
            Case 1
                cst = Math.Round(kyori / bai).ToString
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    If syurui = 1 Then
                        hx = hx + 20
                    Else
                        hx = hx - 20
                    End If
                    If cst >= "a" And cst < "{" Then
                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        g.DrawString(cst, fnt1, Brushes.Black, hx - L, hy - 12)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15, hy - 12)
                    End If
                End If
                Senatailong = kyori / bai
            Case 2
                cst = sh
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    If Strings.Left(cst, 1) = "#" Then
                        cst = sh
                        tx = hx - L
                        ty = hy - 20 + 11
                        Dim seil2, seil3, seil4, seil5, seil6, seil7, seil8, seil9, seil10 As Integer
                        cst = cst.Remove(0, 1) + " "
                        seil10 = cst.IndexOf("/")
                        Dim syo As String = Strings.Left(cst, seil10)
                        cst = cst.Remove(0, seil10 + 1) + "   　  "
                        seil10 = cst.IndexOf("#")
                        Dim ma As String = Strings.Left(cst, seil10)
                        cst = cst.Remove(0, seil10) + "    　 "
                        If syo = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, tx + seil2, ty)
                            seil2 = seil2 + 15
                            seil3 = seil3 + 1
                        ElseIf ma = "1" Then
                            g.DrawString(syo, fnt1, Brushes.Black, tx + seil2, ty)
                            seil2 = seil2 + syo.Length * 15
                            seil3 = seil3 + syo.Length
                        Else
                            If syo.Length < ma.Length Then
                                seil4 = (ma.Length - syo.Length) * 7
                                g.DrawString(syo, fnt1, Brushes.Black, tx + seil2 + 5 + seil4, ty - 13)
                                g.DrawString(ma, fnt1, Brushes.Black, tx + seil2 + 5, 23 + ty - 12)
                                seil5 = ma.Length * 13 + 5
                                g.DrawLine(pen2b, tx + seil2 + 5, 25 + ty - 12, tx + seil2 + seil5 + 7, 25 + ty - 12)

                                seil2 = seil2 + seil5 + 7 + 5
                                seil3 = seil3 + ma.Length + 1
                            Else
                                seil4 = (syo.Length - ma.Length) * 7
                                seil5 = tx + seil2 + 5
                                seil6 = 0
                                seil7 = 0
                                seil9 = 0
                                seil8 = 0
                                For i2 = 0 To syo.Length - 1
                                    If syo.Substring(i2, 1) = "√" Then
                                        g.DrawString("√", fnt1, Brushes.Black, seil5, ty - 12)
                                        seil7 = seil5 + 15 + 5

                                        seil5 = seil5 + 15 + 2
                                        seil6 = 6
                                        seil8 = 2
                                    Else
                                        g.DrawString(syo.Substring(i2, 1), fnt1, Brushes.Black, seil5, ty - 13)
                                        seil5 = seil5 + 14
                                    End If
                                Next
                                If seil6 = 6 Then
                                    seil9 = seil5 + 5
                                    g.DrawLine(pen2b, seil7, ty - 10, seil9, ty - 10)
                                End If
                                g.DrawString(ma, fnt1, Brushes.Black, tx + seil2 + 5 + seil4 + seil8, 23 + ty - 12)
                                seil5 = syo.Length * 13 + 5
                                g.DrawLine(pen2b, tx + seil2 + 5, 25 + ty - 12, tx + seil2 + seil5 + 7 + seil6, 25 + ty - 12)
                            End If
                        End If
                        If sen Then
                            g.DrawString(sen1, fnt1, Brushes.Black, tx + seil2 + seil5 + 7 + seil6 + 5, hy - 12)
                        End If
                    Else
                        If sh >= "a" And sh < "{" Then
                            If syurui = 1 Then
                                ' Here a mode 2 variable label moves the full 20 px, cancelling
                                ' the 20 px nudge made above, so it too sits on the unshifted
                                ' anchor.
                                hx = hx + 20
                            Else
                                hx = hx - 20
                            End If
                            g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                            g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                        Else
                            cst = sh
                            tx = hx - L
                            rx = 0
                            For i = 1 To cst.Length
                                If Strings.Left(cst, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, tx, hy - 12)
                                    tx = tx + 14 + 5
                                    rx = tx
                                Else
                                    g.DrawString(Strings.Left(cst, 1), fnt1, Brushes.Black, tx, hy - 12)
                                    tx = tx + 14
                                End If
                                cst = cst.Substring(1)
                            Next
                            ty = tx + 7
                            If rx <> 0 Then
                                g.DrawLine(pen2b, rx, hy - 12 + 2, ty, hy - 12 + 1)
                            End If
                            If sen Then
                                g.DrawString(sen1, fnt1, Brushes.Black, tx + 5, hy - 12)
                            End If
                        End If
                    End If
                End If
                Senatailong = Math.Round(kyori)
            Case 3
                cst = Math.Round(kyori / bai).ToString
                If sen Then
                    sen1 = "cm"
                End If
                st = cst + sen1
                L = st.Length / 2 * 15
                If write Then
                    If cst >= "a" And cst < "{" Then
                        g.DrawString(cst, fntcc, Brushes.Black, hx - L, hy - 18)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15 + 2, hy - 12)
                    Else
                        g.DrawString(cst, fnt1, Brushes.Black, hx - L, hy - 12)
                        g.DrawString(sen1, fnt1, Brushes.Black, hx - L + cst.Length * 15, hy - 12)
                    End If
                End If
                Senatailong = Math.Round(kyori)
        End Select
        If write Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' Returns, without drawing, the raw label anchor of Senatailong's geometry: the midpoint of
    ''' the two points 3/7 of the length from each end, turned by atan(170 / length), before the
    ''' closeness stretch and sideways nudge. The result is in slots 1 and 2.
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim bb, kaku, kaku2 As Single
        Dim aax, aay, bbx, bby, hei, tate, kyori, kyori5, kyori4, kyori3 As Integer
        Dim ccx, ccy As Integer
        Dim syuturyoku(2) As Integer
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
        ccx = (aax + bbx) / 2
        ccy = (aay + bby) / 2
        syuturyoku(1) = ccx
        syuturyoku(2) = ccy
        Return syuturyoku
    End Function
    ''' <summary>
    ''' Returns Senatai's raw label anchor on the 110 px basis, in slots 1 and 2, with no stretch or
    ''' nudge applied; callers must add any offset themselves.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim bb, kaku, kaku2 As Single
        Dim aax, aay, bbx, bby, hei, tate, kyori, kyori5, kyori4, kyori3 As Integer
        Dim ccx, ccy As Integer
        Dim syuturyoku(2) As Integer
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
        ccx = (aax + bbx) / 2
        ccy = (aay + bby) / 2
        syuturyoku(1) = ccx
        syuturyoku(2) = ccy
        Return syuturyoku
    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees and returns the result in slots 1 and 2,
    ''' rounded to whole pixels. With y growing downward, a positive angle turns clockwise on
    ''' screen: centre (0,0), point (10,0) and 90 degrees give (0,10), below the centre.
    ''' </summary>
    Public Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim dx, dy As Integer
        Dim syuturyoku(2) As Integer
        Dim ra As Single
        ra = an / 180 * Math.PI
        Dim sx, sy As Integer
        sx = xx - cx
        sy = yy - cy
        dx = cx + sx * Math.Cos(ra) - sy * Math.Sin(ra)
        dy = cy + sx * Math.Sin(ra) + sy * Math.Cos(ra)
        syuturyoku(1) = dx
        syuturyoku(2) = dy
        Return syuturyoku
    End Function
    ''' <summary>
    ''' Returns in slots 1 and 2 the crossing of the infinite line through points 1 and 2 with the
    ''' one through points 3 and 4; it may lie beyond either segment, which the generators use to
    ''' extend sides. Parallel lines give a zero denominator, and storing that result in an Integer
    ''' raises an overflow.
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim syuturyoku(2) As Integer
        Dim x, y, bunsi, bunbo As Integer
        Dim hosei As Boolean
        ' hosei is set False just above, so the second formula is the one that runs.
        hosei = False
        If hosei Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            x = bunsi / bunbo
            If x1 <> x2 Then
                y = (y2 - y1) * (x - x1) / (x2 - x1) + y1
            Else
                y = (y4 - y3) * (x - x3) / (x4 - x3) + y3
            End If
        Else
            ' x and y are solved with the same determinant written twice with roles swapped.
            ' Example: lines (0,0)-(10,10) and (0,10)-(10,0) give 1000 / 200 for x and −1000 /
            ' −200 for y, so the crossing is (5,5).
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            ' The products hold up to three coordinate terms in Integer arithmetic; coordinates of
            ' a few hundred pixels keep them far below the Integer limit.
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            x = bunsi / bunbo
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            y = bunsi / bunbo
        End If
        syuturyoku(1) = x
        syuturyoku(2) = y
        Return syuturyoku
    End Function
    ''' <summary>
    ''' Draws two parallel 16 px strokes, 6 px apart, across the segment's midpoint: a horizontal
    ''' pair around the midpoint is rotated by the segment's angle plus 90 degrees, so the strokes
    ''' cross the segment at right angles.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim x(4), y(4), kx(4), ky(4), cx, cy As Integer
        Dim kaku As Single
        Dim tx(2) As Integer
        cx = (x1 + x2) / 2
        cy = (y1 + y2) / 2
        kaku = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        x(1) = -8 + cx
        x(2) = 8 + cx
        x(3) = -8 + cx
        x(4) = 8 + cx
        y(1) = -3 + cy
        y(2) = -3 + cy
        y(3) = 3 + cy
        y(4) = 3 + cy

        For i = 1 To 4
            tx = Tenkaiten(cx, cy, x(i), y(i), kaku + 90)
            kx(i) = tx(1)
            ky(i) = tx(2)
        Next
        g.DrawLine(pen2b, kx(1), ky(1), kx(2), ky(2))
        g.DrawLine(pen2b, kx(3), ky(3), kx(4), ky(4))
    End Sub
    ''' <summary>
    ''' Same double stroke placed on a circle: built horizontally at radius rr to the right of (cx,
    ''' cy), straddling the circle, then rotated to the mid angle between an1 and an2 in degrees.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(4), y(4), kx(4), ky(4) As Integer
        Dim tx(2) As Integer
        x(1) = cx + rr - 8
        x(2) = cx + rr + 8
        x(3) = cx + rr - 8
        x(4) = cx + rr + 8
        y(1) = cy - 3
        y(2) = cy - 3
        y(3) = cy + 3
        y(4) = cy + 3
        For i = 1 To 4
            tx = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            kx(i) = tx(1)
            ky(i) = tx(2)
        Next
        g.DrawLine(pen2b, kx(1), ky(1), kx(2), ky(2))
        g.DrawLine(pen2b, kx(3), ky(3), kx(4), ky(4))
    End Sub
    ''' <summary>
    ''' Single-stroke form of KoEkigo: one 16 px radial stroke crossing the circle of radius rr at
    ''' the mid angle.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim x(2), y(2), kx(2), ky(2) As Integer
        Dim tx(2) As Integer
        x(1) = cx + rr - 8
        x(2) = cx + rr + 8
        y(1) = cy
        y(2) = cy
        For i = 1 To 2
            tx = Tenkaiten(cx, cy, x(i), y(i), (an1 + an2) / 2)
            kx(i) = tx(1)
            ky(i) = tx(2)
        Next
        g.DrawLine(pen2b, kx(1), ky(1), kx(2), ky(2))
    End Sub

    ''' <summary>
    ''' Measures the angle at (x2, y2) between the rays to points 1 and 3 and, when kei is True,
    ''' marks it. sen picks the arc: 0 none, 1 to 4 one arc of pen width 1 to 4, 5 to 7 a second arc
    ''' 3 px further out. hyouji picks the label: 0 none, 1 measured degrees, 2 st italic, 3 st with
    ''' a degree sign, 4 st upright; in modes 1 and 3 a 90 draws a square corner instead. siti is
    ''' the arc radius, hiti the label's distance along the bisector.
    ''' </summary>
    Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kaku, kaku1, kaku2, kaku3, ss As Single
        Dim okikae(4) As Single
        Dim xx2, yy2, xx3, yy3 As Integer
        Dim pens As Pen
        Dim pens2 As Pen
        ' Ray directions in degrees from Atan2 in screen coordinates, each between −180 and 180.
        kaku1 = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        kaku2 = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        If ka Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' When the two directions are more than 180 apart, kaku1 moves by a full turn so the pair
        ' spans the smaller angle. Example: 170 and −170 are 340 apart; kaku1 becomes −190,
        ' leaving a 20 degree gap from −190 to −170.
        If Math.Abs(kaku2 - kaku1) > 180 Then
            If kaku1 + 360 < 360 Then
                kaku1 = 360 + kaku1
            Else
                kaku1 = -360 + kaku1
            End If
        End If
        ' kaku is the smaller direction and ss the positive sweep, matching DrawArc's start angle
        ' and clockwise sweep in degrees.
        If kaku1 > kaku2 Then
            kaku = kaku2
            kaku3 = kaku1
            ss = kaku1 - kaku2
        Else
            kaku = kaku1
            kaku3 = kaku2
            ss = kaku2 - kaku1
        End If
        Dim rui, stk As String
        pens = pen1b
        pens2 = pen1b
        If kei Then
            Select Case sen
                Case 1
                    pens = pen1b
                Case 2
                    pens = pen2b
                Case 3
                    pens = pen3b
                Case 4
                    pens = pen4b
                Case 5
                    pens = pen1b
                    pens2 = pen1b
                Case 6
                    pens = pen2b
                    pens2 = pen2b
                Case 7
                    pens = pen1b
                    pens2 = pen3b
            End Select

            stk = st
            Select Case hyouji
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                        Case 5 To 7
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                            g.DrawArc(pens2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku, ss)
                    End Select
                Case 1
                    ' The label is the rounded absolute difference, which after the normalisation
                    ' above is at most 180.
                    rui = Math.Round(Math.Abs(kaku2 - kaku1)).ToString
                    If rui = "90" Then
                        ' Right-angle square: corners at siti along each ray and the far corner
                        ' siti × 1.42, about √2 times, along the direction 45 degrees past kaku,
                        ' which is the bisector when the angle is 90.
                        xx2 = x2 + siti * Math.Cos(kaku / 180 * Math.PI)
                        yy2 = y2 + siti * Math.Sin(kaku / 180 * Math.PI)
                        Dim xx4, yy4 As Integer
                        xx4 = x2 + siti * 1.42 * Math.Cos((kaku + 45) / 180 * Math.PI)
                        yy4 = y2 + siti * 1.42 * Math.Sin((kaku + 45) / 180 * Math.PI)
                        xx3 = x2 + siti * Math.Cos(kaku3 / 180 * Math.PI)
                        yy3 = y2 + siti * Math.Sin(kaku3 / 180 * Math.PI)
                        g.DrawLine(pen2b, xx2, yy2, xx4, yy4)
                        g.DrawLine(pen2b, xx3, yy3, xx4, yy4)
                    Else
                        Dim ax, ay As Integer
                        ' Labels are centred at hiti along the bisector, shifted left by half the
                        ' text width at 15 px per character and up 15 px.
                        ax = x2 + hiti * Math.Cos((kaku + kaku3) / 2 / 180 * Math.PI)
                        ay = y2 + hiti * Math.Sin((kaku + kaku3) / 2 / 180 * Math.PI)
                        g.DrawString(rui + "°", fnt1, Brushes.Black, ax - (rui.Length / 2 * 15), ay - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                            Case 5 To 7
                                g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                                g.DrawArc(pens2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku, ss)
                        End Select
                    End If
                Case 2
                    Dim ax, ay As Integer
                    ax = x2 + hiti * Math.Cos((kaku + kaku3) / 2 / 180 * Math.PI)
                    ay = y2 + hiti * Math.Sin((kaku + kaku3) / 2 / 180 * Math.PI)
                    g.DrawString(stk, fntcc, Brushes.Black, ax - (stk.Length / 2 * 15) - 5, ay - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                        Case 5 To 7
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                            g.DrawArc(pens2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku, ss)
                    End Select
                Case 3
                    ' Mode 3 shows st verbatim, so the square corner appears only when the caller
                    ' passes exactly "90".
                    rui = st
                    If rui = "90" Then
                        xx2 = x2 + siti * Math.Cos(kaku / 180 * Math.PI)
                        yy2 = y2 + siti * Math.Sin(kaku / 180 * Math.PI)
                        Dim xx4, yy4 As Integer
                        xx4 = x2 + siti * 1.42 * Math.Cos((kaku + 45) / 180 * Math.PI)
                        yy4 = y2 + siti * 1.42 * Math.Sin((kaku + 45) / 180 * Math.PI)
                        xx3 = x2 + siti * Math.Cos(kaku3 / 180 * Math.PI)
                        yy3 = y2 + siti * Math.Sin(kaku3 / 180 * Math.PI)
                        g.DrawLine(pen2b, xx2, yy2, xx4, yy4)
                        g.DrawLine(pen2b, xx3, yy3, xx4, yy4)
                    Else
                        Dim ax, ay As Integer
                        ax = x2 + hiti * Math.Cos((kaku + kaku3) / 2 / 180 * Math.PI)
                        ay = y2 + hiti * Math.Sin((kaku + kaku3) / 2 / 180 * Math.PI)
                        g.DrawString(stk + "°", fnt1, Brushes.Black, ax - (stk.Length / 2 * 15), ay - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                            Case 5 To 7
                                g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                                g.DrawArc(pens2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku, ss)
                        End Select
                    End If
                Case 4
                    rui = st
                    Dim ax, ay As Integer
                    ax = x2 + hiti * Math.Cos((kaku + kaku3) / 2 / 180 * Math.PI)
                    ay = y2 + hiti * Math.Sin((kaku + kaku3) / 2 / 180 * Math.PI)
                    g.DrawString(rui, fntc, Brushes.Black, ax - (rui.Length / 2 * 15) - 10, ay)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                        Case 5 To 7
                            g.DrawArc(pens, x2 - siti, y2 - siti, siti * 2, siti * 2, kaku, ss)
                            g.DrawArc(pens2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, kaku, ss)
                    End Select
            End Select
        End If

        ' Results in slots 1 to 4: kaku1 after any full-turn shift, kaku2, their signed
        ' difference, and the rounded absolute difference in degrees.
        okikae(1) = kaku1
        okikae(2) = kaku2
        okikae(3) = kaku2 - kaku1
        okikae(4) = Math.Round(Math.Abs(kaku2 - kaku1))
        Return okikae
    End Function
    ''' <summary>
    ''' Returns in slots 1 and 2 the point dd pixels beyond point 2 on the line from point 1 through
    ''' point 2; cos(180 − a) and the subtracted sin(180 − a) together step away from point 1.
    ''' Example: (0,0), (10,0) and dd 5 give (15,0).
    ''' </summary>
    Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim sx, sy As Integer
        Dim kaku As Single
        Dim syuturyoku(2) As Integer
        kaku = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        sx = x2 + dd * Math.Cos((180 - kaku) / 180 * Math.PI)
        sy = y2 - dd * Math.Sin((180 - kaku) / 180 * Math.PI)
        syuturyoku(1) = sx
        syuturyoku(2) = sy
        Return syuturyoku
    End Function
    ''' <summary>
    ''' Lays out a number of the form (bb ± soto√naka) / sita on img4, copies the strip to img3 at
    ''' (xx, yy) and returns the width used in pixels. fugo picks the sign: 0 none, 1 plus, 2 minus,
    ''' 3 plus-minus. A coefficient of 1 is left out, a denominator of 1 gives an inline expression,
    ''' and otherwise the numerator is set over a bar with the denominator below.
    ''' </summary>
    Function ruto1(xx As Integer, yy As Integer, bb As Integer, fugo As Integer, soto As Integer, naka As Integer, sita As Integer) As Integer
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        Dim BB1, BB2, st, st2 As String
        Dim x1 As Integer = 0
        Dim yy2 As Integer
        BB2 = soto.ToString
        ' A radicand of 1 makes the root a whole number, so soto is folded into bb by the sign,
        ' the result is reduced with sita, and soto becomes 0 so no root is drawn. Example: bb 4,
        ' plus, soto 2, naka 1, sita 4 gives 6/4, reduced to 3/2.
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case 2
                    bb = bb - soto
            End Select
            Dim gcd As Integer = 1
            ' Keeps the largest value up to 100 dividing both. Mod keeps the dividend's sign, so a
            ' negative bb still finds positive divisors; when bb is 0 every value divides it, so
            ' sita alone decides and becomes 1 if it is 100 or less.
            For i = 1 To 100
                If bb Mod i = 0 And sita Mod i = 0 Then
                    gcd = i
                End If
            Next
            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then
                BB1 = ""
            Else
                BB1 = bb.ToString
            End If
            soto = 0
        End If
        If bb = 0 Then
            BB1 = ""
        Else
            BB1 = bb.ToString
        End If
        st = naka.ToString
        st2 = sita.ToString

        ' Inline form: whole part, sign, optional coefficient, the 17 px root sign, then the
        ' radicand with an overbar from 5 px into it to 5 px past its end, all at y 13 to sit
        ' mid-strip.
        If sita = 1 Then
            g4.DrawString(BB1, fnt, Brushes.Black, 0, 13)
            x1 = BB1.Length * 14
            If soto = 0 Then
                Select Case fugo
                    Case 0
                    Case 1
                        x1 = BB1.Length * 14
                    Case 2
                        x1 = BB1.Length * 14
                    Case 3
                End Select
            Else
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, x1, 13)
                        x1 = x1 + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, x1, 13)
                        x1 = x1 + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, x1, 10)
                        g4.DrawString("-", fnt, Brushes.Black, x1, 19)
                        x1 = x1 + 14
                End Select
                If soto = 1 Then
                    BB2 = ""
                Else
                    BB2 = soto.ToString
                    g4.DrawString(BB2, fnt, Brushes.Black, x1, 13)
                    x1 = x1 + BB2.Length * 14
                End If


                g4.DrawString("√", fnt, Brushes.Black, x1, 13)
                x1 = x1 + 17
                g4.DrawString(st, fnt, Brushes.Black, x1, 13)
                g4.DrawLine(pen1b, x1 + 5, 14, x1 + st.Length * 14 + 5, 14)
                x1 = x1 + st.Length * 14 + 5
            End If
        Else
            If soto = 0 Then
                ' Fraction without a root: the longer of numerator and denominator sets the bar,
                ' and the shorter one moves 7 px per missing character to centre it; numerator at
                ' y 0, denominator at 25, bar at 26.
                If BB1.Length <= st2.Length Then
                    g4.DrawString(st2, fnt, Brushes.Black, 0, 25)
                    yy2 = (st2.Length - BB1.Length) * 7
                    g4.DrawString(BB1, fnt, Brushes.Black, yy2, 0)
                    g4.DrawLine(pen1b, 3, 26, st2.Length * 14 + 3, 26)
                    x1 = st2.Length * 14 + 1
                Else
                    yy2 = (BB1.Length - st2.Length) * 7
                    g4.DrawString(BB1, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(st2, fnt, Brushes.Black, yy2, 25)
                    g4.DrawLine(pen1b, 3, 26, BB1.Length * 14 + 3, 26)
                    x1 = BB1.Length * 14 + 1
                End If
            Else
                ' Fraction with a root: the numerator expression is built left to right at y 0,
                ' the bar runs from 3 px to 2 px past the radicand's overbar, and the denominator
                ' is centred under it at (bar end − 3 − 14 × digits) / 2. Example: a bar ending at
                ' 73 px with a one-digit denominator places it at 28 px.
                g4.DrawString(BB1, fnt, Brushes.Black, 0, 0)
                x1 = BB1.Length * 14
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, x1, 0)
                        x1 = x1 + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, x1, 0)
                        x1 = x1 + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, x1, -3)
                        g4.DrawString("-", fnt, Brushes.Black, x1, 6)
                        x1 = x1 + 14
                End Select
                If soto = 1 Then
                    BB2 = ""
                Else
                    BB2 = soto.ToString
                    g4.DrawString(BB2, fnt, Brushes.Black, x1, 0)
                    x1 = x1 + BB2.Length * 14
                End If


                g4.DrawString("√", fnt, Brushes.Black, x1, 0)
                x1 = x1 + 17
                g4.DrawString(st, fnt, Brushes.Black, x1, 0)
                g4.DrawLine(pen1b, x1 + 5, 1, x1 + st.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 3, 26, x1 + st.Length * 14 + 5 + 2, 26)
                yy2 = (x1 + st.Length * 14 + 5 + 2 - 3 - st2.Length * 14) / 2
                g4.DrawString(st2, fnt, Brushes.Black, yy2, 25)
                x1 = x1 + st.Length * 14 + 7
            End If

        End If

        ' With naka 1, no sign and bb ending as 0, the value is drawn from BB2, the string of soto
        ' taken before soto was cleared.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(BB2, fnt, Brushes.Black, 0, 13)
            x1 = BB2.Length * 14
        End If
        ' The whole 400×50 strip, background included, is copied, so anything already on img3
        ' under that rectangle is covered.
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return x1
    End Function
    ''' <summary>
    ''' Draws a 20 px corner mark at vertex 2 between the rays to points 1 and 3. The far corner is
    ''' the vector sum of the two 20 px points about the vertex, so the mark is a parallelogram
    ''' corner, square only when the rays meet at 90 degrees. Angles are held as whole degrees.
    ''' </summary>
    Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)
        Dim kaku1, kaku2, rr As Integer
        rr = 20
        kaku1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        kaku2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        Dim x1, y1, x2, y2, x4, y4 As Integer
        x1 = fx2 + rr * Math.Cos(kaku1 / 180 * Math.PI)
        y1 = fy2 + rr * Math.Sin(kaku1 / 180 * Math.PI)

        x2 = fx2 + rr * Math.Cos(kaku2 / 180 * Math.PI)
        y2 = fy2 + rr * Math.Sin(kaku2 / 180 * Math.PI)
        x4 = x1 + x2 - fx2
        y4 = y1 + y2 - fy2
        g.DrawLine(pen1b, x1, y1, x4, y4)
        g.DrawLine(pen1b, x2, y2, x4, y4)
    End Sub


    ''' <summary>
    ''' Rotates (xx, yy, zz) about the axis through (xx0, yy0, zz0) parallel to z by an degrees,
    ''' returning x, y, z in slots 1 to 3; z is unchanged and results are rounded to whole units.
    ''' </summary>
    Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim txx(3) As Integer
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        y2 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        z2 = zz
        txx(1) = x2
        txx(2) = y2
        txx(3) = z2
        Return txx
    End Function
    ''' <summary>
    ''' Rotation about the x-parallel axis through the centre; x is kept, with the same slot layout
    ''' and rounding as zturn.
    ''' </summary>
    Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim txx(3) As Integer
        y2 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        x2 = xx
        txx(1) = x2
        txx(2) = y2
        txx(3) = z2
        Return txx
    End Function
    ''' <summary>
    ''' Rotation about the y-parallel axis, with the sine signs arranged so a positive angle turns z
    ''' toward x; y is kept.
    ''' </summary>
    Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim x2, y2, z2 As Integer
        Dim txx(3) As Integer
        x2 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        z2 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        y2 = yy
        txx(1) = x2
        txx(2) = y2
        txx(3) = z2
        Return txx
    End Function
    ''' <summary>
    ''' Applies the z rotation by a3, then x by a1, then y by a2, each about the same centre. The
    ''' order matters because rotations do not commute, and each step rounds to whole units, so up
    ''' to half a unit of error per step can build up.
    ''' </summary>
    Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()
        Dim z2(3) As Integer
        Dim x2(3) As Integer
        Dim y2(3) As Integer
        z2 = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        x2 = xturn(xx0, yy0, zz0, z2(1), z2(2), z2(3), a1)
        y2 = yturn(xx0, yy0, zz0, x2(1), x2(2), x2(3), a2)
        Return y2
    End Function

    ''' <summary>
    ''' Each problem button only runs its generator, which redraws figure and question and sets
    ''' monnum.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Problem 1: trapezoid ABCD with AD and BC horizontal, diagonals meeting at I, and a
    ''' horizontal EF between them. Slots: 1 B, 2 C, 3 A, 4 D, 5 E on AB, 6 F on CD, 7 I, 8 G on BD,
    ''' 9 H on AC, 14 and 15 the ends of EF's line. The layout is redrawn until every shown length
    ''' and the asked ratio are whole.
    ''' </summary>
    Sub mon1()
        Dim xx(15), yy(15), kten(2) As Integer
        monnum = 1
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        ' Each generator first wipes the answer panel, so the previous problem's answer never
        ' stays beside a new question.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim tt, tr, nd, nr, di, dr As Integer
        Dim bai, tr1, dr1, dd As Integer
        Dim tyu, ttyu, tnaka, tsita, ima, imaya As Integer
        Dim dai1 As String

        ' bai is the pixels-per-unit scale for measuring; a larger bai gives smaller whole-number
        ' lengths for the same figure.
        Select Case rnd.Next(0, 6)
            Case 0
                bai = 5
            Case 1
                bai = 8
            Case 2
                bai = 10
            Case 3
                bai = 16
            Case 4
                bai = 20
            Case 5
                bai = 25
        End Select
        Dim ip As Integer = 1
' Retry point. After 50 rejected layouts at one scale, a new scale is drawn and the count
' restarts.
over1:
        If ip > 50 Then
            Select Case rnd.Next(0, 6)
                Case 0
                    bai = 5
                Case 1
                    bai = 8
                Case 2
                    bai = 10
                Case 3
                    bai = 16
                Case 4
                    bai = 20
                Case 5
                    bai = 25
            End Select
            ip = 1
        End If
        ' B and C share the bottom line y = 530 and A and D share a random upper line, so AD and
        ' BC are parallel by construction.
        xx(1) = rnd.Next(50, 100)
        yy(1) = 530
        xx(2) = rnd.Next(450, 550)
        yy(2) = 530
        xx(3) = rnd.Next(100, 300)
        yy(3) = rnd.Next(130, 250)
        ' Redraws D until AD is more than 100 px long.
        Do
            xx(4) = rnd.Next(xx(3), 500)
        Loop While xx(4) - xx(3) <= 100
        yy(4) = yy(3)

        ' tt, tr, tnaka and tsita first hold the bounding box (max x, min x, max y, min y) of the
        ' four vertices; the shift below moves the box centre to (300, 330). The same variables
        ' are reused afterwards for lengths.
        tt = xx(1)
        tr = xx(1)
        tnaka = yy(1)
        tsita = yy(1)
        For i = 2 To 4
            If xx(i) > tt Then
                tt = xx(i)
            End If
            If xx(i) < tr Then
                tr = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tt + tr) / 2
        ttyu = (tnaka + tsita) / 2
        For i = 1 To 4
            xx(i) = xx(i) - (tyu - 300)
            yy(i) = yy(i) - (ttyu - 330)
        Next

        ' EF's line is horizontal at a random height at least 80 px inside AD and BC; the x ends
        ' 100 and 500 only fix a direction for Kouten.
        xx(14) = 100
        yy(14) = rnd.Next(yy(3) + 80, yy(1) - 80)

        xx(15) = 500
        yy(15) = yy(14)

        kten = Kouten(xx(1), yy(1), xx(3), yy(3), xx(14), yy(14), xx(15), yy(15))
        xx(5) = kten(1)
        yy(5) = kten(2)

        kten = Kouten(xx(2), yy(2), xx(4), yy(4), xx(14), yy(14), xx(15), yy(15))
        xx(6) = kten(1)
        yy(6) = kten(2)

        kten = Kouten(xx(2), yy(2), xx(3), yy(3), xx(1), yy(1), xx(4), yy(4))
        xx(7) = kten(1)
        yy(7) = kten(2)

        kten = Kouten(xx(14), yy(14), xx(15), yy(15), xx(1), yy(1), xx(4), yy(4))
        xx(8) = kten(1)
        yy(8) = kten(2)

        kten = Kouten(xx(2), yy(2), xx(3), yy(3), xx(14), yy(14), xx(15), yy(15))
        xx(9) = kten(1)
        yy(9) = kten(2)

        ' Measure-only calls: with write False nothing is drawn and the label argument is ignored.
        ' tt is AB, tr is EA, nd is AD and nr is BC, each in whole units.
        tt = Senatai(xx(1), yy(1), xx(3), yy(3), bai, 1, tt.ToString, False, 1, False)
        tr = Senatai(xx(5), yy(5), xx(3), yy(3), bai, 1, tt.ToString, False, 1, False)
        nd = Senatai(xx(3), yy(3), xx(4), yy(4), bai, 1, tt.ToString, False, 1, False)
        nr = Senatai(xx(1), yy(1), xx(2), yy(2), bai, 1, tt.ToString, False, 1, False)
        ' By similar triangles EF = AD + (BC − AD) × EA / AB, and tr1 is EB. Example: AD 4, BC 10,
        ' AB 6, EA 2 gives EF = 4 + 6 × 2 / 6 = 6.
        di = nr - nd
        dr1 = tr * di / tt
        dr = dr1 + nd
        tr1 = tt - tr
        ip = ip + 1
        If tr * di Mod tt = 0 And nd <> nr And tr <> tr1 And Math.Abs(yy(7) - yy(14)) > 50 Then
        Else
            GoTo over1
        End If

        ' Vertex letters are offset by hand: left-side points to the left, right-side ones to the
        ' right, crossing points below their line.
        g.DrawString("A", fntc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, xx(2), yy(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, xx(4), yy(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, xx(5) - 35, yy(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, xx(6), yy(6) - 20)
        g.DrawString("G", fntc, Brushes.Black, xx(8) - 15, yy(8))
        g.DrawString("H", fntc, Brushes.Black, xx(9) - 25, yy(9))
        g.DrawString("I", fntc, Brushes.Black, xx(7) - 12, yy(7))

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        g.DrawLine(pen2b, xx(2), yy(2), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(2), yy(2), xx(3), yy(3))
        g.DrawLine(pen2b, xx(1), yy(1), xx(4), yy(4))
        ' Drawn length curves: BC and AD on opposite sides, and AB split into BE and EA, each with
        ' its whole-number label.
        Senatai(xx(1), yy(1), xx(2), yy(2), bai, 1, nr.ToString, True, 2, True)
        Senatai(xx(3), yy(3), xx(4), yy(4), bai, 2, nd.ToString, True, 2, True)
        Senatai(xx(1), yy(1), xx(5), yy(5), bai, 2, tr1.ToString, True, 2, True)
        Senatai(xx(5), yy(5), xx(3), yy(3), bai, 2, tr.ToString, True, 2, True)

        dai1 = ""
        ' The selector is the constant 3, so every run asks the ratio question of Case 3; Cases 0
        ' to 2 run only if that constant is changed.
        Select Case 3
            Case 0
                monkotas(1) = "EF=" + dr.ToString + "@cm@"
                dai1 = "　下図でAD//BC//EFのとき，EFの長さを求めなさい。"
            Case 1
                ' Case 1: EG = AD × EB / AB, formed as nd × tr1 over tr + tr1 and reduced by a
                ' divisor search up to 500; HF has the same value.
                ima = nd * tr1
                imaya = tr + tr1
                tt = 1
                For i = 1 To 500
                    If ima Mod i = 0 And imaya Mod i = 0 Then
                        tt = i
                    End If
                Next
                ima = ima / tt
                imaya = imaya / tt
                If imaya = 1 Then
                    monkotas(1) = ima.ToString + "@cm@"
                Else
                    monkotas(1) = "#" + ima.ToString + "/" + imaya.ToString + "#@cm@"
                End If
                If rnd.Next(0, 2) < 1 Then
                    dai1 = "　下図でAD//BC//EFのとき，EGの長さを求めなさい。"
                    monkotas(1) = "EG=" + monkotas(1)
                Else
                    dai1 = "　下図でAD//BC//EFのとき，HFの長さを求めなさい。"
                    monkotas(1) = "HF=" + monkotas(1)
                End If

            Case 2
                dai1 = "　下図でAD//BC//EFのとき，GHの長さを求めなさい。"
                ' Case 2: GH = EF − EG − HF, written over the common denominator AB as dr × tt − 2
                ' × nd × tr1.
                ima = dr * tt - 2 * nd * tr1
                imaya = tt
                tt = 1
                For i = 1 To 500
                    If ima Mod i = 0 And imaya Mod i = 0 Then
                        tt = i
                    End If
                Next
                ima = ima / tt
                imaya = imaya / tt
                If imaya = 1 Then
                    monkotas(1) = ima.ToString + "@cm@"
                Else
                    monkotas(1) = "#" + ima.ToString + "/" + imaya.ToString + "#@cm@"
                End If
                monkotas(1) = "GH=" + monkotas(1)
            Case 3
                If yy(7) < yy(14) Then
                    dai1 = "　下図でAD//BC//EFのとき，BG:GI:IDの比を簡単な整数比で求めなさい。"
                    ' With BG:GD = EB:EA and BI:ID = BC:AD, scaling BD to AB × (AD + BC) gives BG
                    ' = EB(AD + BC), GI = BC·EA − AD·EB, ID = AD·AB. Example: AD 4, BC 10, AB 6,
                    ' EA 2, EB 4 gives 56:4:24, reduced to 14:1:6.
                    dd = nd * tt
                    dr = nr * tr - nd * tr1
                    nd = tr1 * (nd + nr)
                    tt = 1
                    ' Keeps the largest value up to nd that divides all three parts.
                    For i = 1 To nd
                        If nd Mod i = 0 And dr Mod i = 0 And dd Mod i = 0 Then
                            tt = i
                        End If
                    Next
                    nd = nd / tt
                    dr = dr / tt
                    dd = dd / tt
                    monkotas(1) = "BG:GI:ID=" + nd.ToString + ":" + dr.ToString + ":" + dd.ToString
                Else
                    dai1 = "　下図でAD//BC//EFのとき，BI:IG:GDの比を簡単な整数比で求めなさい。"
                    dd = tr * (nd + nr)
                    dr = nd * tr1 - nr * tr
                    nd = nr * tt
                    tt = 1
                    ' Largest common divisor of the three parts, searched up to the first part.
                    For i = 1 To nd
                        If nd Mod i = 0 And dr Mod i = 0 And dd Mod i = 0 Then
                            tt = i
                        End If
                    Next
                    nd = nd / tt
                    dr = dr / tt
                    dd = dd / tt
                    monkotas(1) = "BI:IG:GD=" + nd.ToString + ":" + dr.ToString + ":" + dd.ToString
                End If
        End Select
        ' The question goes onto img after the figure: the number at x 0 and the text from x 25,
        ' wrapping at su 20.
        PictureBox1.Image = img
        gyou2(0, 0, "１．", 20)
        gyou2(25, 0, dai1, 20)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Problem 2: triangle ABC (slots 1 B, 2 C, 3 A) with DE parallel to BC at AD:DB = nd:dr, F on
    ''' BC with BF = DE so that EF is parallel to AB, and G on AB where the parallel to AC through F
    ''' lands. Since GB:AB = BF:BC = AD:AB, the answer AG:GB is the given ratio reversed.
    ''' </summary>
    Sub mon2()
        Dim xx(20), yy(20), kten(2) As Integer
        monnum = 2
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        xx(1) = 100
        yy(1) = 500
        ' Only three vertices: B at (100, 500), C 300 to 399 px to its right, A at a random upper
        ' point; the bounding-box shift then centres them as in mon1.
        xx(2) = xx(1) + rnd.Next(300, 400)
        yy(2) = yy(1)

        xx(3) = rnd.Next(xx(1), 400)
        yy(3) = rnd.Next(130, 250)

        Dim tt As Integer = xx(1)
        Dim tr As Integer = xx(1)
        Dim tnaka As Integer = yy(1)
        Dim tsita As Integer = yy(1)
        Dim tyu, ttyu As Integer
        Dim nd, dr As Integer
        Dim dai, dai1, dai2 As String

        For i = 2 To 3
            If xx(i) > tt Then
                tt = xx(i)
            End If
            If xx(i) < tr Then
                tr = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tt + tr) / 2
        ttyu = (tnaka + tsita) / 2
        For i = 1 To 3
            xx(i) = xx(i) - (tyu - 300)
            yy(i) = yy(i) - (ttyu - 330)
        Next
        g.DrawString("A", fntc, Brushes.Black, xx(3) - 20, yy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, xx(2), yy(2) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(2), yy(2))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        dai1 = ""
        dai2 = ""
        ' Fifteen preset ratio pairs; dai1 is printed in the question and dai2, the same pair
        ' reversed, becomes the answer. Example: AD:DB = 2:3 gives AG:GB = 3:2.
        Select Case rnd.Next(0, 15)
            Case 0
                nd = 1
                dr = 2
                dai1 = "AD:DB=1:2"
                dai2 = "AG:GB=2:1"
            Case 1
                nd = 1
                dr = 3
                dai1 = "AD:DB=1:3"
                dai2 = "AG:GB=3:1"
            Case 2
                nd = 1
                dr = 4
                dai1 = "AD:DB=1:4"
                dai2 = "AG:GB=4:1"
            Case 3
                nd = 2
                dr = 1
                dai1 = "AD:DB=2:1"
                dai2 = "AG:GB=1:2"
            Case 4
                nd = 2
                dr = 3
                dai1 = "AD:DB=2:3"
                dai2 = "AG:GB=3:2"
            Case 5
                nd = 2
                dr = 5
                dai1 = "AD:DB=2:5"
                dai2 = "AG:GB=5:2"
            Case 6
                nd = 3
                dr = 2
                dai1 = "AD:DB=3:2"
                dai2 = "AG:GB=2:3"
            Case 7
                nd = 3
                dr = 4
                dai1 = "AD:DB=3:4"
                dai2 = "AG:GB=4:3"
            Case 8
                nd = 3
                dr = 5
                dai1 = "AD:DB=3:5"
                dai2 = "AG:GB=5:3"
            Case 9
                nd = 4
                dr = 3
                dai1 = "AD:DB=4:3"
                dai2 = "AG:GB=3:4"
            Case 10
                nd = 4
                dr = 5
                dai1 = "AD:DB=4:5"
                dai2 = "AG:GB=5:4"
            Case 11
                nd = 5
                dr = 2
                dai1 = "AD:DB=5:2"
                dai2 = "AG:GB=2:5"
            Case 12
                nd = 5
                dr = 3
                dai1 = "AD:DB=5:3"
                dai2 = "AG:GB=3:5"
            Case 13
                nd = 5
                dr = 4
                dai1 = "AD:DB=5:4"
                dai2 = "AG:GB=4:5"
            Case 14
                nd = 5
                dr = 6
                dai1 = "AD:DB=5:6"
                dai2 = "AG:GB=6:5"


        End Select
        xx(4) = 0
        xx(5) = 600
        ' DE's height divides A's and B's y in the ratio nd:dr; the line from x 0 to 600 then
        ' crosses AB at D and AC at E.
        yy(4) = yy(3) + (yy(1) - yy(3)) * nd / (nd + dr)
        yy(5) = yy(4)

        kten = Kouten(xx(1), yy(1), xx(3), yy(3), xx(4), yy(4), xx(5), yy(5))
        xx(6) = kten(1)
        yy(6) = kten(2)
        g.DrawString("D", fntc, Brushes.Black, xx(6) - 45, yy(6) - 20)
        g.FillEllipse(Brushes.Black, xx(6) - 4, yy(6) - 4, 8, 8)

        kten = Kouten(xx(2), yy(2), xx(3), yy(3), xx(4), yy(4), xx(5), yy(5))
        xx(7) = kten(1)
        yy(7) = kten(2)
        g.DrawString("E", fntc, Brushes.Black, xx(7) + 5, yy(7) - 20)
        g.FillEllipse(Brushes.Black, xx(7) - 4, yy(7) - 4, 8, 8)
        ' F is B shifted by DE's horizontal length, making DBFE a parallelogram because DE is
        ' horizontal like BC.
        xx(8) = xx(1) + xx(7) - xx(6)
        yy(8) = yy(1)
        g.DrawString("F", fntc, Brushes.Black, xx(8) - 20, yy(8) + 5)
        g.FillEllipse(Brushes.Black, xx(8) - 4, yy(8) - 4, 8, 8)

        ' Point 9 is A moved left by the length FC at A's height, so the line from F to it runs
        ' parallel to CA; its crossing with AB is G.
        xx(9) = xx(3) - (xx(2) - xx(8))
        yy(9) = yy(3)
        kten = Kouten(xx(1), yy(1), xx(3), yy(3), xx(8), yy(8), xx(9), yy(9))
        xx(10) = kten(1)
        yy(10) = kten(2)
        ' G's label moves to the right side when D is within 40 px horizontally, so the two
        ' letters do not overlap.
        If xx(6) > xx(10) - 40 And xx(6) < xx(10) + 40 Then
            g.DrawString("G", fntc, Brushes.Black, xx(10) + 5, yy(10) - 20)
        Else
            g.DrawString("G", fntc, Brushes.Black, xx(10) - 45, yy(10) - 20)
        End If
        g.FillEllipse(Brushes.Black, xx(10) - 4, yy(10) - 4, 8, 8)

        g.DrawLine(pen2b, xx(6), yy(6), xx(7), yy(7))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(8), yy(8), xx(10), yy(10))

        ' Only the reversed ratio is stored; no length is measured, so this figure needs no
        ' whole-number check.
        monkotas(2) = dai2
        PictureBox1.Image = img
        dai = "　△ABCにおいて,DE//BC,EF//AB,GF//ACで," + dai1 + "のとき，AG:GBの比を求めなさい。"

        gyou2(0, 0, "２．", 20)
        gyou2(25, 0, dai, 20)
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Problem 3: triangle ABC (slots 1 B, 2 C, 3 A) with D the midpoint of AB, E and F trisecting
    ''' AC, and G where line DE meets line BC beyond B. Applying the midpoint theorem twice, DE = x
    ''' gives BF = 2x, GD = 3x and GE = 4x; two of these four are shown, one as x.
    ''' </summary>
    Sub mon3()
        Dim xx(20), yy(20), kten(2), ix, bai1, nd, dr As Integer
        monnum = 3
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim bb As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                bb = 5
            Case 1
                bb = 8
            Case 2
                bb = 10
            Case 3
                bb = 16
            Case 4
                bb = 20
            Case 5
                bb = 25
        End Select
        Dim tyu, ttyu, tnaka, tsita, tt, tr As Integer
        Dim dai As String
over1:

        xx(1) = rnd.Next(250, 350)
        yy(1) = 500
        xx(2) = 500
        yy(2) = yy(1)
        ' A stays at least 50 px right of B, and E and F are placed at one and two thirds of the
        ' way from A to C.
        xx(3) = rnd.Next(xx(1) + 50, 450)
        yy(3) = rnd.Next(130, 250)
        xx(4) = (xx(1) + xx(3)) / 2
        yy(4) = (yy(1) + yy(3)) / 2
        xx(5) = xx(3) + (xx(2) - xx(3)) / 3
        yy(5) = yy(3) + (yy(2) - yy(3)) / 3
        xx(6) = xx(3) + (xx(2) - xx(3)) * 2 / 3
        yy(6) = yy(3) + (yy(2) - yy(3)) * 2 / 3
        ' G is the crossing of line DE with line BC, which can fall well left of B; the check
        ' below limits how far.
        kten = Kouten(xx(4), yy(4), xx(5), yy(5), xx(1), yy(1), xx(2), yy(2))
        xx(7) = kten(1)
        yy(7) = kten(2)
        tt = xx(1)
        tr = xx(1)
        tnaka = yy(1)
        tsita = yy(1)

        For i = 2 To 7
            If xx(i) > tt Then
                tt = xx(i)
            End If
            If xx(i) < tr Then
                tr = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tt + tr) / 2
        ttyu = (tnaka + tsita) / 2
        For i = 1 To 7
            xx(i) = xx(i) - (tyu - 300)
            yy(i) = yy(i) - (ttyu - 330)
        Next
        ' Rejects layouts where G ends up 550 px or more left of C after centring, and redraws.
        If xx(2) - xx(7) >= 550 Then
            GoTo over1
        End If
        ' Only DE is measured; the other three lengths are exact multiples of it, so every label
        ' and answer is whole regardless of rounding.
        ix = Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, ix.ToString, False, 1, False)
        bai1 = ix * 2
        nd = ix * 3
        dr = ix * 4
        g.DrawString("A", fntc, Brushes.Black, xx(3) - 20, yy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 20, yy(1) + 0)
        g.DrawString("C", fntc, Brushes.Black, xx(2), yy(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, xx(4) - 35, yy(4) - 30)
        g.DrawString("E", fntc, Brushes.Black, xx(5) + 5, yy(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, xx(6) + 5, yy(6) - 20)
        g.DrawString("G", fntc, Brushes.Black, xx(7) - 35, yy(7) - 20)

        g.DrawLine(pen2b, xx(7), yy(7), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(2), yy(2))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        g.DrawLine(pen2b, xx(7), yy(7), xx(5), yy(5))
        g.DrawLine(pen2b, xx(1), yy(1), xx(6), yy(6))
        ' Twelve combinations of one given length and the unknown x among DE, BF, GD and GE;
        ' curves on GE go on the other side from those on GD. monkotas(3) gets the value of the
        ' segment labelled x.
        Select Case rnd.Next(0, 12)
            Case 0
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, "x", False, 2, True)
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, bai1.ToString, True, 2, True)
                monkotas(3) = ix.ToString
            Case 1
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, "x", False, 2, True)
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, nd.ToString, True, 2, True)
                monkotas(3) = ix.ToString
            Case 2
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, "x", False, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, dr.ToString, True, 2, True)
                monkotas(3) = ix.ToString
            Case 3
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, "x", False, 2, True)
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, nd.ToString, True, 2, True)
                monkotas(3) = bai1.ToString
            Case 4
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, "x", False, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, dr.ToString, True, 2, True)
                monkotas(3) = bai1.ToString
            Case 5
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, "x", False, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, dr.ToString, True, 2, True)
                monkotas(3) = nd.ToString
            Case 6
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, ix.ToString, True, 2, True)
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, "x", False, 2, True)
                monkotas(3) = bai1.ToString
            Case 7
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, ix.ToString, True, 2, True)
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, "x", False, 2, True)
                monkotas(3) = nd.ToString
            Case 8
                Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, ix.ToString, True, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, "x", False, 2, True)
                monkotas(3) = dr.ToString
            Case 9
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, bai1.ToString, True, 2, True)
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, "x", False, 2, True)
                monkotas(3) = nd.ToString
            Case 10
                Senatai(xx(1), yy(1), xx(6), yy(6), bb, 1, bai1.ToString, True, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, "x", False, 2, True)
                monkotas(3) = dr.ToString
            Case 11
                Senatai(xx(7), yy(7), xx(4), yy(4), bb, 1, nd.ToString, True, 2, True)
                Senatai(xx(7), yy(7), xx(5), yy(5), bb, 2, "x", False, 2, True)
                monkotas(3) = dr.ToString
        End Select
        PictureBox1.Image = img
        dai = "　△ABCにおいて,AD=DB,AE=EF=FCのとき，xの値を求めなさい。"
        gyou2(0, 0, "３．", 20)
        gyou2(25, 0, dai, 20)
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    Sub mon4()
        Dim xx(20), yy(20), kten(2), ix, bai1, i2 As Integer
        monnum = 4
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim bb As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                bb = 5
            Case 1
                bb = 8
            Case 2
                bb = 10
            Case 3
                bb = 16
            Case 4
                bb = 20
            Case 5
                bb = 25
        End Select
        Dim tyu, ttyu, tnaka, tsita, tt, tr As Integer
        Dim dai As String

over1:

        xx(1) = rnd.Next(150, 300)
        yy(1) = 500
        xx(2) = 500
        yy(2) = yy(1)
        xx(3) = rnd.Next(xx(1) + 50, 450)
        yy(3) = rnd.Next(130, 250)
        xx(4) = (xx(1) + xx(3)) / 2
        yy(4) = (yy(1) + yy(3)) / 2
        ' E, F and G divide AC from A into four equal parts.
        xx(5) = xx(3) + (xx(2) - xx(3)) / 4
        yy(5) = yy(3) + (yy(2) - yy(3)) / 4
        xx(6) = xx(3) + (xx(2) - xx(3)) * 2 / 4
        yy(6) = yy(3) + (yy(2) - yy(3)) * 2 / 4
        xx(7) = xx(3) + (xx(2) - xx(3)) * 3 / 4
        yy(7) = yy(3) + (yy(2) - yy(3)) * 3 / 4

        xx(9) = xx(1) + (xx(2) - xx(1)) / 2
        yy(9) = yy(1)
        kten = Kouten(xx(4), yy(4), xx(5), yy(5), xx(1), yy(1), xx(2), yy(2))
        xx(8) = kten(1)
        yy(8) = kten(2)
        tt = xx(1)
        tr = xx(1)
        tnaka = yy(1)
        tsita = yy(1)

        For i = 2 To 9
            If xx(i) > tt Then
                tt = xx(i)
            End If
            If xx(i) < tr Then
                tr = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tt + tr) / 2
        ttyu = (tnaka + tsita) / 2
        For i = 1 To 9
            xx(i) = xx(i) - (tyu - 300)
            yy(i) = yy(i) - (ttyu - 330)
        Next
        ' Same width check as problem 3: H must stay less than 550 px left of C after centring.
        If xx(2) - xx(8) >= 550 Then
            GoTo over1
        End If
        ix = Senatai(xx(4), yy(4), xx(5), yy(5), bb, 1, ix.ToString, False, 1, False)
        bai1 = ix * 2
        i2 = ix * 3
        g.DrawString("A", fntc, Brushes.Black, xx(3) - 20, yy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 20, yy(1) + 0)
        g.DrawString("C", fntc, Brushes.Black, xx(2), yy(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, xx(4) - 35, yy(4) - 30)
        g.DrawString("E", fntc, Brushes.Black, xx(5) + 5, yy(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, xx(6) + 5, yy(6) - 20)
        g.DrawString("G", fntc, Brushes.Black, xx(7) + 5, yy(7) - 20)
        g.DrawString("H", fntc, Brushes.Black, xx(8) - 35, yy(8) - 20)
        g.DrawString("I", fntc, Brushes.Black, xx(9) - 20, yy(9) + 0)

        g.DrawLine(pen2b, xx(8), yy(8), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(2), yy(2))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        g.DrawLine(pen2b, xx(7), yy(7), xx(9), yy(9))
        g.DrawLine(pen2b, xx(1), yy(1), xx(6), yy(6))
        g.DrawLine(pen2b, xx(8), yy(8), xx(5), yy(5))
        ' Six combinations among IG = x, HD = 2x and HE = 3x, one of them shown as x; monkotas(4)
        ' holds the value of the unknown.
        Select Case rnd.Next(0, 6)
            Case 0
                Senatai(xx(9), yy(9), xx(7), yy(7), bb, 1, "x", False, 2, True)
                Senatai(xx(8), yy(8), xx(4), yy(4), bb, 1, bai1.ToString, True, 2, True)
                monkotas(4) = ix.ToString
            Case 1
                Senatai(xx(8), yy(8), xx(4), yy(4), bb, 1, "x", False, 2, True)
                Senatai(xx(8), yy(8), xx(5), yy(5), bb, 2, i2.ToString, True, 2, True)
                monkotas(4) = bai1.ToString
            Case 2
                Senatai(xx(8), yy(8), xx(5), yy(5), bb, 2, "x", False, 2, True)
                Senatai(xx(9), yy(9), xx(7), yy(7), bb, 1, ix.ToString, True, 2, True)
                monkotas(4) = i2.ToString
            Case 3
                Senatai(xx(9), yy(9), xx(7), yy(7), bb, 1, ix.ToString, True, 2, True)
                Senatai(xx(8), yy(8), xx(4), yy(4), bb, 1, "x", False, 2, True)
                monkotas(4) = bai1.ToString
            Case 4
                Senatai(xx(8), yy(8), xx(4), yy(4), bb, 1, bai1.ToString, True, 2, True)
                Senatai(xx(8), yy(8), xx(5), yy(5), bb, 2, "x", False, 2, True)
                monkotas(4) = i2.ToString
            Case 5
                Senatai(xx(8), yy(8), xx(5), yy(5), bb, 2, i2.ToString, True, 2, True)
                Senatai(xx(9), yy(9), xx(7), yy(7), bb, 1, "x", False, 2, True)
                monkotas(4) = ix.ToString
        End Select
        PictureBox1.Image = img
        dai = "　△ABCで,AD=DB,AE=EF=FG=GC,BI=ICのとき，xの値を求めなさい。"
        gyou2(0, 0, "４．", 20)
        gyou2(25, 0, dai, 20)
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Problem 5: triangle ABC with DE parallel to BC at AD:DB = nd2:nr2, G dividing DC as nd3:nr3,
    ''' F where AG crosses DE and H where it meets BC. Given FE, BH = FE × (nd2 + nr2)² × nd3 /
    ''' (nd2² × nr3), because AF:AH = AD:AB scales DF to BH and FE to HC, and DF:HC = DG:GC.
    ''' </summary>
    Sub mon5()
        Dim xx(20), yy(20), kten(2), ix, bai1, bai2 As Integer
        monnum = 5
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' This problem uses larger scales, 15 to 50 px per unit, so the given FE is a small whole
        ' number.
        Dim bai As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                bai = 15
            Case 1
                bai = 20
            Case 2
                bai = 25
            Case 3
                bai = 30
            Case 4
                bai = 40
            Case 5
                bai = 50
        End Select
        Dim tt, tr, nd2, nr2, nd3, nr3 As Integer
        Dim tyu, ttyu, tnaka, tsita As Integer
        Dim dai, dai1, dai2 As String
        dai1 = ""
        dai2 = ""
        Dim ip As Integer = 1
Over11:
        If ip > 50 Then
            Select Case rnd.Next(0, 6)
                Case 0
                    bai = 15
                Case 1
                    bai = 20
                Case 2
                    bai = 25
                Case 3
                    bai = 30
                Case 4
                    bai = 40
                Case 5
                    bai = 50
            End Select
            ip = 1
        End If
        ' The question states the ratio as, for example, 2AD=DB for AD:DB = 1:2; nd2 and nr2 hold
        ' the pair in AD:DB order.
        Select Case rnd.Next(0, 10)
            Case 0
                nd2 = 1
                nr2 = 1
                dai1 = "AD=DB,AE=EC"
            Case 1
                nd2 = 1
                nr2 = 2
                dai1 = "2AD=DB,2AE=EC"
            Case 2
                nd2 = 1
                nr2 = 3
                dai1 = "3AD=DB,3AE=EC"
            Case 3
                nd2 = 2
                nr2 = 1
                dai1 = "AD=2DB,AE=2EC"
            Case 4
                nd2 = 3
                nr2 = 1
                dai1 = "AD=3DB,AE=3EC"
            Case 5
                nd2 = 4
                nr2 = 3
                dai1 = "3AD=4DB,3AE=4EC"
            Case 6
                nd2 = 3
                nr2 = 4
                dai1 = "4AD=3DB,4AE=3EC"
            Case 7
                nd2 = 5
                nr2 = 3
                dai1 = "3AD=5DB,3AE=5EC"
            Case 8
                nd2 = 5
                nr2 = 4
                dai1 = "4AD=5DB,4AE=5EC"
            Case 9
                nd2 = 4
                nr2 = 5
                dai1 = "5AD=4DB,5AE=4EC"
        End Select
        Select Case rnd.Next(0, 7)
            Case 0
                nd3 = 1
                nr3 = 1
                dai2 = "DG:GC=1:1"
            Case 1
                nd3 = 1
                nr3 = 2
                dai2 = "DG:GC=1:2"
            Case 2
                nd3 = 1
                nr3 = 3
                dai2 = "DG:GC=1:3"
            Case 3
                nd3 = 2
                nr3 = 1
                dai2 = "DG:GC=2:1"
            Case 4
                nd3 = 3
                nr3 = 1
                dai2 = "DG:GC=3:1"
            Case 5
                nd3 = 3
                nr3 = 2
                dai2 = "DG:GC=3:2"
            Case 6
                nd3 = 2
                nr3 = 3
                dai2 = "DG:GC=2:3"
        End Select
' Only x is recentred here; y stays as drawn, with A between 130 and 199 and BC at 500.
over1:
        xx(1) = 100
        yy(1) = 500
        xx(2) = xx(1) + rnd.Next(300, 450)
        yy(2) = yy(1)
        xx(3) = rnd.Next(50, 550)
        yy(3) = rnd.Next(130, 200)
        ' Redraws until C and A both lie left of x 550 before centring.
        If xx(2) >= 550 Or xx(3) >= 550 Then
            GoTo over1
        End If
        tt = xx(1)
        tr = xx(1)
        tnaka = yy(1)
        tsita = yy(1)
        For i = 2 To 3
            If xx(i) > tr Then
                tr = xx(i)
            End If
            If xx(i) < tt Then
                tt = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tr + tt) / 2
        ttyu = (tnaka + tsita) / 2
        For i = 1 To 3
            xx(i) = xx(i) - (tyu - 300)
        Next
        xx(9) = 100
        ' DE's height divides A's and B's y as nd2:nr2, and its crossings with AB and AC give D
        ' and E.
        yy(9) = yy(3) + (yy(1) - yy(3)) * nd2 / (nd2 + nr2)
        xx(10) = 500
        yy(10) = yy(9)
        kten = Kouten(xx(9), yy(9), xx(10), yy(10), xx(1), yy(1), xx(3), yy(3))
        xx(4) = kten(1)
        yy(4) = kten(2)

        kten = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2), yy(2), xx(3), yy(3))
        xx(5) = kten(1)
        yy(5) = kten(2)
        ' G is placed on DC at the fraction nd3 / (nd3 + nr3) of the way from D.
        xx(6) = xx(4) + (xx(2) - xx(4)) * nd3 / (nd3 + nr3)
        yy(6) = yy(4) + (yy(2) - yy(4)) * nd3 / (nd3 + nr3)
        kten = Kouten(xx(3), yy(3), xx(6), yy(6), xx(4), yy(4), xx(5), yy(5))
        xx(7) = kten(1)
        yy(7) = kten(2)

        kten = Kouten(xx(3), yy(3), xx(6), yy(6), xx(1), yy(1), xx(2), yy(2))
        xx(8) = kten(1)
        yy(8) = kten(2)

        ' At scale 1 the measurement gives FE in pixels; layouts with FE of 50 px or less jump
        ' back, redrawing both ratios, and after 50 such jumps the scale is redrawn. tr then holds
        ' FE in units at the chosen scale.
        tt = Senatai(xx(7), yy(7), xx(5), yy(5), 1, 1, tt.ToString, False, 1, False)
        ip = ip + 1
        If tt <= 50 Then
            GoTo Over11
        End If
        tr = Senatai(xx(7), yy(7), xx(5), yy(5), bai, 1, tt.ToString, False, 1, False)

        g.DrawString("A", fntc, Brushes.Black, xx(3) - 20, yy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 20, yy(1) + 5)
        g.DrawString("C", fntc, Brushes.Black, xx(2) - 20, yy(2) + 5)
        g.DrawString("D", fntc, Brushes.Black, xx(4) - 40, yy(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, xx(5) + 5, yy(5) - 20)
        ' F's label is placed 30 px further left when A lies to the right of H.
        If xx(3) > xx(8) Then
            g.DrawString("F", fntc, Brushes.Black, xx(7) - 30, yy(7) - 40)
        Else
            g.DrawString("F", fntc, Brushes.Black, xx(7), yy(7) - 40)
        End If
        g.DrawString("G", fntc, Brushes.Black, xx(6), yy(6) - 30)
        g.DrawString("H", fntc, Brushes.Black, xx(8) - 20, yy(8) + 5)
        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        g.DrawLine(pen2b, xx(3), yy(3), xx(2), yy(2))
        g.DrawLine(pen2b, xx(4), yy(4), xx(5), yy(5))
        g.DrawLine(pen2b, xx(3), yy(3), xx(8), yy(8))
        g.DrawLine(pen2b, xx(4), yy(4), xx(2), yy(2))
        dai = "　△ABCで，" + dai1 + "，" + dai2 + "，FE=" + tr.ToString + "@cm@のとき，BHの長さを求めなさい。"
        ' Answer as a reduced fraction. Example: AD:DB = 1:2, DG:GC = 1:1 and FE = 2 give 9 × 1 ×
        ' 2 over 1 × 1 × 1, so BH = 18; a denominator other than 1 is written in the #n/d# markup.
        bai1 = (nd2 + nr2) * (nd2 + nr2) * nd3 * tr
        bai2 = nd2 * nd2 * nr3
        ix = 1
        ' Trial division up to 500 finds the common divisor used to reduce the fraction.
        For i = 1 To 500
            If bai1 Mod i = 0 And bai2 Mod i = 0 Then
                ix = i
            End If
        Next
        bai1 = bai1 / ix
        bai2 = bai2 / ix
        If bai2 = 1 Then
            monkotas(5) = bai1.ToString
        Else
            monkotas(5) = "#" + bai1.ToString + "/" + bai2.ToString + "#"
        End If
        monkotas(5) = "BH=" + monkotas(5)
        PictureBox1.Image = img

        gyou2(0, 0, "５．", 20)
        gyou2(25, 0, dai, 20)
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Problem 6: trapezoid ABCD with AD and BC horizontal and diagonals meeting at E. Triangles
    ''' AED and CEB are similar in the ratio AD:BC, and ABE and AED share the height from A with
    ''' BE:ED = BC:AD, so the areas are AD² : AD·BC : BC².
    ''' </summary>
    Sub mon6()
        Dim xx(10), yy(10), kten(2) As Integer
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim bai As Integer
        Select Case rnd.Next(0, 6)
            Case 0
                bai = 15
            Case 1
                bai = 20
            Case 2
                bai = 25
            Case 3
                bai = 30
            Case 4
                bai = 40
            Case 5
                bai = 50
        End Select
        Dim tt, tr, tnaka, tsita, tyu, ttyu As Integer
        Dim ix, ix2, bai1, bai2, bai3, ib2 As Integer
        Dim dai As String
over1:
        xx(1) = 100
        yy(1) = 500
        xx(2) = rnd.Next(450, 500)
        yy(2) = 500
        xx(3) = rnd.Next(150, 200)
        yy(3) = rnd.Next(200, 250)
        xx(4) = rnd.Next(xx(3) + 100, xx(2))
        yy(4) = yy(3)
        tt = xx(1)
        tr = xx(1)
        tnaka = yy(1)
        tsita = yy(1)

        For i = 2 To 4
            If xx(i) > tr Then
                tr = xx(i)
            End If
            If xx(i) < tt Then
                tt = xx(i)
            End If
            If yy(i) > tnaka Then
                tnaka = yy(i)
            End If
            If yy(i) < tsita Then
                tsita = yy(i)
            End If
        Next
        tyu = (tt + tr) / 2
        ttyu = (tnaka + tsita) / 2

        For i = 1 To 4
            xx(i) = xx(i) - (tyu - 300)
            yy(i) = yy(i) - (ttyu - 330)
        Next
        ' The fourth point passed is (A's x, D's y), which is A itself because A and D share a
        ' height, so this crosses BD with CA.
        kten = Kouten(xx(1), yy(1), xx(4), yy(4), xx(2), yy(2), xx(3), yy(4))
        xx(5) = kten(1)
        yy(5) = kten(2)
        ix = Senatai(xx(3), yy(3), xx(4), yy(4), bai, 1, ix.ToString, False, 1, False)
        ix2 = Senatai(xx(1), yy(1), xx(2), yy(2), bai, 1, ix.ToString, False, 1, False)
        ' Layouts with AD equal to BC, where the ratio would be 1:1:1, are redrawn.
        If ix = ix2 Then
            GoTo over1
        End If


        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(1), yy(1), xx(3), yy(3))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(4), yy(4), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(2), yy(2))
        g.DrawLine(pen2b, xx(4), yy(4), xx(1), yy(1))
        g.DrawString("A", fntc, Brushes.Black, xx(3) - 40, yy(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, xx(1) - 40, yy(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, xx(2) + 5, yy(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, xx(4) + 5, yy(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, xx(5) - 17, yy(5) - 45)


        Senatai(xx(1), yy(1), xx(2), yy(2), bai, 1, ix2.ToString, True, 2, True)
        Senatai(xx(3), yy(3), xx(4), yy(4), bai, 2, ix.ToString, True, 2, True)

        bai1 = 1
        ' AD and BC are reduced by their common divisor before squaring. Example: AD 4 and BC 6
        ' reduce to 2 and 3, giving 4:6:9.
        For i = 1 To 100
            If ix Mod i = 0 And ix2 Mod i = 0 Then
                bai1 = i
            End If
        Next
        ix = ix / bai1
        ix2 = ix2 / bai1
        bai2 = ix * ix
        bai3 = ix * ix2
        ib2 = ix2 * ix2
        bai1 = 1
        For i = 1 To 100
            If bai2 Mod i = 0 And bai3 Mod i = 0 And ib2 Mod i = 0 Then
                bai1 = i
            End If
        Next
        bai2 = bai2 / bai1
        bai3 = bai3 / bai1
        ib2 = ib2 / bai1
        monkotas(6) = "△AED：△ABE：△EBC"
        monkotas(7) = "=" + bai2.ToString + ":" + bai3.ToString + ":" + ib2.ToString
        PictureBox1.Image = img
        dai = "下図で，△AED：△ABE：△EBCの面積の比を求めなさい。"
        gyou2(0, 0, "６．", 20)
        gyou2(25, 0, dai, 20)
    End Sub
    ''' <summary>
    ''' Shows the answer for the last generated problem in img3: the number at the top, the markup
    ''' answer below it through gyou23 with su 15, which wraps at 30 half-width units or 405 px.
    ''' Problems 3 and 4 store bare numbers, so x= and the cm unit are added here.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim tion As Integer
        tion = 10
        Select Case monnum
            Case 1

                g3.DrawString("１．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, monkotas(1), 15)

            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, monkotas(2), 15)


            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, "x=" + monkotas(3) + "@cm@", 15)

            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, "x=" + monkotas(4) + "@cm@", 15)

            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, monkotas(5) + "@cm@", 15)

            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, tion)

                gyou23(0, tion - 13 + 40, monkotas(6), 15)

                gyou23(0, tion - 13 + 80, monkotas(7), 15)

        End Select
        PictureBox3.Image = img3
    End Sub
    ''' <summary>
    ''' Builds the printable sheet in canvas by running the generators in the order 1, 4, 2, 5, 3, 6
    ''' and copying img after each call into two columns of three rows; every generator clears img,
    ''' so each copy must follow its generator at once. Afterwards monnum is 6 and monkotas holds
    ''' all six answers. Form52 and Form53 are closed first and shown again at the end.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Form52.Close()
        Form53.Close()
        Dim tiz As Integer = 0
        mon1()
        gc.DrawImage(img, 25, tiz, 600, 600)
        mon4()
        gc.DrawImage(img, 675, tiz, 600, 600)
        tiz = 645
        mon2()
        gc.DrawImage(img, 25, tiz, 600, 600)
        mon5()
        gc.DrawImage(img, 675, tiz, 600, 600)
        tiz = 1290
        mon3()
        gc.DrawImage(img, 25, tiz, 600, 600)
        mon6()
        gc.DrawImage(img, 675, tiz, 600, 600)

        ' Vertical rule between the columns, halfway between the left column's right edge at 625
        ' and the right column's start at 675.
        gc.DrawLine(pen1b, 650, 0, 650, 1935)

        Form52.PictureBox1.Image = canvas
        Form52.Show()
        Form53.Show()
    End Sub

    ''' <summary>
    ''' Opens the companion forms that go with the current problem. Each default form instance is
    ''' closed before being shown, so it starts anew instead of keeping its earlier state.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Select Case monnum
            Case 1
                Form14.Close()
                Form14.Show()
                Form35.Close()
                Form35.Show()
                Form46.Close()
                Form46.Show()
            Case 2
                Form14.Close()
                Form14.Show()
            Case 3
                Form36.Close()
                Form36.Show()
            Case 4
                Form36.Close()
                Form36.Show()
            Case 5
                Form14.Close()
                Form14.Show()
            Case 6
                Form14.Close()
                Form14.Show()
                Form54.Close()
                Form54.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Closing this form also closes every companion form it may have opened, including the sheet
    ''' preview.
    ''' </summary>
    Private Sub Form51_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form52.Close()
        Form53.Close()
        Form14.Close()
        Form35.Close()
        Form46.Close()
        Form36.Close()
        Form54.Close()
    End Sub

    ''' <summary>
    ''' After a yes answer, copies the current problem image to the clipboard; the True argument
    ''' keeps the data there after the program exits. Nothing is copied while PictureBox1 has no
    ''' image.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If Not (.Image Is Nothing) Then Clipboard.SetDataObject(.Image, True)
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
