''' <summary>
''' Generates six randomized exercises on parallel lines and proportional segments. It draws each
''' figure and its question text into shared bitmaps and keeps the answers for a hint view and a
''' printed sheet. Each of mon1 to mon6 clears img and img3, picks a pixels-per-centimetre scale,
''' and retries random vertices until the measured lengths give an acceptable answer. It then draws
''' the sides using Kouten for crossing points and Senatai for curved length labels, stores the
''' answer in monkotas and sets monnum. gyou2 and gyou23 typeset strings with a small inline markup
''' for fractions, roots and exponents, onto img and img3 respectively. Button7 writes the answer
''' for monnum into img3, and Button8 runs all six generators, copying img into canvas after each
''' one because the next call erases it.
''' </summary>
Public Class Form31
    ''' <summary>
    ''' Printable sheet that Button8 fills with six 600 by 600 figures. The columns start at x 25
    ''' and 675 and the rows at y 0, 645 and 1290. The last row ends at 1890, leaving 45 px of the
    ''' 1935 px height below it.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Working figure for the current problem. Every generator paints it white and redraws it, and
    ''' the drawing helpers, apart from gyou23 and ruto1, draw through g. Its content therefore
    ''' lasts only until the next generator runs.
    ''' </summary>
    Private img As Bitmap = New Bitmap(600, 600)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As Bitmap = New Bitmap(440, 540)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Hint and answer picture shown in PictureBox3. Every generator clears it; Button7, gyou23 and
    ''' ruto1 draw on it. Its 245 by 282 size limits how much wrapped answer text is visible.
    ''' </summary>
    Private img3 As Bitmap = New Bitmap(245, 282)
    Private g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Scratch strip for ruto1. It is cleared white at the start of each call, drawn from its own
    ''' origin, and then copied whole into img3 at the caller's position.
    ''' </summary>
    Private img4 As Bitmap = New Bitmap(400, 50)
    Private g4 As Graphics = Graphics.FromImage(img4)
    Private pic As Bitmap = New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fonts by role as the code uses them: fnt for problem text and fractions, fntcc (italic) for
    ''' lowercase variable letters, fntt for small exponents, fnt1 for length labels, and fntc for
    ''' vertex letters.
    ''' </summary>
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    'ペン、ブラシ、フォント作成
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen are shared Pen objects whose DashPattern is reassigned during use: hpen by
    ''' each generator, npen by Senatai and Senatailong. The setting stays on the object, so every
    ''' later drawing with the same pen is dashed as well.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen2bh As New Pen(Color.Black, 2)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random for the form's lifetime, so every generator and every retry draws from a single
    ''' shared sequence.
    ''' </summary>
    Dim rnd As New Random

    Public monkota(30) As Integer
    ''' <summary>
    ''' Answer text per problem, indexed 1 to 6 by problem number; entry 0 stays empty. A fractional
    ''' answer is stored in the #numerator/denominator# markup that gyou23 renders as a stacked
    ''' fraction.
    ''' </summary>
    Public monkotas(30) As String
    ''' <summary>
    ''' Number of the generator that ran last. Button7 uses it to choose which answer to show, and
    ''' Button9 to choose which explanation form to open; it is 0 until a problem has been made.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' Counts the bytes of the text in Shift_JIS. gyou2 compares this with the character count to
    ''' tell a single-byte (half-width) character from a double-byte (full-width) one; for example
    ''' "A" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes the Substring start lie past the end, which throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then    'iLengthのほうが stTargetより大きい場合
            Return (stTarget)
        Else
            Return (stTarget.Substring(stTarget.Length - iLength))
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes Substring throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then    'iLengthのほうが stTargetより大きい場合
            Return (stTarget)
        Else
            Return (stTarget.Substring(0, iLength))
        End If
    End Function
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim str1, str2, str3, bbb, sss As String
        Dim c, d, k1, ii, jj, kk, ll, mm, nn, ory, ry, ry1 As Integer
        Dim asx As Integer
        Dim ct As Integer
        Dim dx As Integer = 40
        Dim nokori As Integer

        ' 12 px offset so the first line sits below the caller's y. Fraction numerators are drawn
        ' at yy - 12, which puts them exactly at the caller's y.
        yy = 12 + yy
        c = 0 'ドットサイズ
        d = 0 'ドットサイズ

        ' The bound is read once from the starting length, so the loop runs exactly that many
        ' passes. Each pass ends by removing one character. Markup that eats several characters in
        ' one pass pads st with spaces, so later passes still have a character to remove instead
        ' of calling Remove on an empty string.
        For i = 1 To st.Length
            ' Lowercase letters are algebra variables. They are drawn italic and raised 6 px,
            ' taking 22 px for the broad m and w and 15 px otherwise, and count as one half-width
            ' unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '数式
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + c, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then c += 22 Else c += 15
                d += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ marks a cube: a small 3 drawn at the top of the line in the 12 pt font, taking
                ' 12 px.
                g.DrawString("3", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1
            ElseIf Strings.Left(st, 1) = "&" Then '四角
                ' Root markup. Example "&12&x" (5 passes): bbb becomes "12", and st becomes "&x"
                ' followed by 7 spaces. The end-of-pass removal drops the closing &, pass 2 draws
                ' x, and passes 3 to 5 draw spaces. The padding (bbb.Length + 5 in all) exceeds
                ' the bbb.Length + 1 passes left over, so st never runs out.
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("&")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g.DrawString("√", fnt, Brushes.Black, xx + c + 3, yy)
                g.DrawString(bbb, fnt, Brushes.Black, xx + c + 3 + 19, yy)
                c = c + bbb.Length * 16 + 24
                d += bbb.Length + 1
                ' Drawn after c has advanced, so xx + c - bbb.Length * 16 is where the radicand's
                ' allotted width begins. The bar covers only the radicand, 1 px below yy; "12"
                ' gets a 32 px bar.
                g.DrawLine(pen1b, xx + c - bbb.Length * 16, yy + 1, xx + c, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @text@ draws its content in fnt at 16 px per character with no decoration.
                ' Button7 uses it to place "cm" after the answer. Padding works as for the root
                ' markup.
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("@")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g.DrawString(bbb, fnt, Brushes.Black, xx + c + 3, yy)
                c = c + bbb.Length * 16
                d += bbb.Length
            ElseIf Strings.Left(st, 1) = "§" Then '円の半径
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("§")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g.DrawString(bbb, fnt, Brushes.Black, xx + c + 3, yy)
                c = c + bbb.Length * 16
                d += bbb.Length
                ' Arc over the text: a 24 by 10 box starting at 185° and sweeping 170° clockwise,
                ' i.e. its upper half. It starts bbb.Length * 8 + 8 px back from the new c, which
                ' centres it near the middle of bbb.
                g.DrawArc(pen1b, xx + c - bbb.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Plus drawn 2 px up and minus 8 px down in the same column, together forming a
                ' plus-minus sign 17 px wide.
                g.DrawString("+", fnt, Brushes.Black, xx + c + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + c + 3, yy + 8)
                c += 17
                d += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' ^ marks a square: a small 2 at the top of the line, taking 12 px and one unit of
                ' d.
                g.DrawString("2", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction markup. For "#3/4#", once the leading # is gone str1 is "3". After
                ' cutting through the slash, str2 is "4" and st starts with the closing #, which
                ' the end-of-pass removal drops. Each cut appends padding, including full-width
                ' spaces, for the same reason as the root markup.
                st = st.Remove(0, 1) + " " '約分
                k1 = st.IndexOf("/")
                str1 = Strings.Left(st, k1)
                st = st.Remove(0, k1 + 1) + "   　  "
                k1 = st.IndexOf("#")
                str2 = Strings.Left(st, k1)
                st = st.Remove(0, k1) + "    　 "
                ' A zero numerator prints a plain 0, and a denominator of 1 prints the numerator
                ' inline. So "#0/5#" shows 0 and "#7/1#" shows 7, with no bar in either case.
                If str1 = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + c, yy) 'x
                    c = c + 15
                    d += 1
                Else
                    If str2 = "1" Then
                        g.DrawString(str1, fnt, Brushes.Black, xx + c, yy) 'x
                        c = c + str1.Length * 15
                        d += str1.Length

                    Else
                        '分子分母の大きさを比較
                        If str1.Length < str2.Length Then
                            ' Shorter numerator: shifted right 7 px per missing character so it
                            ' centres over the denominator; "3" over "12" moves 7 px. The
                            ' numerator sits at yy - 12, the denominator at yy + 11 and the bar at
                            ' yy + 13, with the bar sized from the denominator's length.
                            kk = (str2.Length - str1.Length) * 7
                            g.DrawString(str1, fnt, Brushes.Black, xx + c + 5 + kk, yy - 12)
                            g.DrawString(str2, fnt, Brushes.Black, xx + c + 5, 23 + yy - 12)
                            ll = str2.Length * 13 + 5
                            g.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7, 25 + yy - 12)
                            c = c + ll + 7 + 5
                            d += str2.Length + 1
                        Else
                            ' Numerator at least as long as the denominator: it is drawn one
                            ' character at a time at 14 px spacing so a root sign inside it can be
                            ' handled. The denominator is centred under it by kk.
                            kk = (str1.Length - str2.Length) * 7 '記号以外の文字

                            mm = xx + c + 5
                            nn = 0
                            ory = 0
                            ry = 0
                            ry1 = 0
                            asx = 0
                            For j = 0 To str1.Length - 1
                                'ルート
                                If str1.Substring(j, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, mm, yy - 12)
                                    ' nn marks where the vinculum starts (20 px past the sign's
                                    ' slot) while mm advances only 17. asx widens the fraction bar
                                    ' by 6 px and ory shifts the denominator 2 px right to leave
                                    ' room for the root.
                                    nn = mm + 20
                                    mm = mm + 17
                                    asx = 6
                                    ory = 2
                                ElseIf str1.Substring(j, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, mm, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, mm, yy - 4)
                                    mm = mm + 14
                                Else
                                    g.DrawString(str1.Substring(j, 1), fnt, Brushes.Black, mm, yy - 12)
                                    mm = mm + 14
                                End If
                                ' Once a root has been seen (asx = 6), each later + or - sets ry
                                ' to 5 px into that sign's slot, so the vinculum can stop before
                                ' it. If there are several signs, the last one wins.
                                If asx = 6 Then
                                    If str1.Substring(j, 1) = "+" Or str1.Substring(j, 1) = "-" Then
                                        ry = mm + 5 - 14
                                    End If
                                End If
                            Next
                            ' Vinculum end: ry when a sign followed the root, otherwise the end of
                            ' the numerator plus 5. For "√3+1" starting at mm = X, the bar starts
                            ' at X + 20 and the + begins at X + 31, so ry = X + 36 and ry1 = X +
                            ' 64; the bar stops over the 3. For "1+√3" ry stays 0 and the bar
                            ' reaches ry1.
                            If asx = 6 Then
                                ry1 = mm + 5
                                If ry1 > ry And ry > 0 Then
                                    g.DrawLine(pen1b, nn, yy - 11, ry, yy - 11)
                                Else
                                    g.DrawLine(pen1b, nn, yy - 11, ry1, yy - 11)
                                End If
                            End If
                            '分母
                            g.DrawString(str2, fnt, Brushes.Black, xx + c + 5 + kk + ory, 23 + yy - 12)
                            ' The bar width comes from the numerator: 13 px per character plus 5,
                            ' then 7 px and asx more. c advances past the bar plus 5 px, and d
                            ' counts the numerator's characters plus one.
                            ll = str1.Length * 13 + 5
                            g.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7 + asx, 25 + yy - 12)
                            c = c + ll + 7 + 5 + asx
                            d += str1.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character is drawn in fnt. One Shift_JIS byte means half-width: 14 px
                ' and one unit of d. Two bytes mean full-width: 28 px and two units. The degree
                ' sign is double-byte in Shift_JIS but narrow, so it takes only 12 px.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + c, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    c = c + 14
                    d += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        c = c + 12
                    Else
                        c = c + 28
                    End If
                    d += 2
                End If
            End If

            ' Wrap when d reaches two units per full-width character of su, or when c passes 27 px
            ' per character. With su = 20 a line holds 40 half-width or 20 full-width characters,
            ' or ends once c exceeds 540 px. The next line is 40 px lower and starts again at xx.
            If d >= su * 2 Or c > 27 * su Then
                ' Punctuation that would begin the next line is drawn at the end of this one
                ' instead. Appending a space and removing one character discards the character
                ' already drawn, so the end-of-pass removal takes the punctuation and the pass
                ' count still matches the remaining text.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + c, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ct = c
                d = 0
                yy = yy + dx
                c = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same typesetting, markup and wrapping rules as gyou2, but drawing on g3 (the hint picture)
    ''' instead of g. The two bodies match apart from the target surface.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim str1, str2, str3, bbb, sss As String
        Dim c, d, k1, ii, jj, kk, ll, mm, nn, ory, ry, ry1 As Integer
        Dim asx As Integer
        Dim ct As Integer
        Dim dx As Integer = 40
        Dim nokori As Integer

        yy = 12 + yy
        c = 0 'ドットサイズ
        d = 0 'ドットサイズ

        For i = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '数式
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + c, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then c += 22 Else c += 15
                d += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1
            ElseIf Strings.Left(st, 1) = "&" Then '四角
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("&")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g3.DrawString("√", fnt, Brushes.Black, xx + c + 3, yy)
                g3.DrawString(bbb, fnt, Brushes.Black, xx + c + 3 + 19, yy)
                c = c + bbb.Length * 16 + 24
                d += bbb.Length + 1
                g3.DrawLine(pen1b, xx + c - bbb.Length * 16, yy + 1, xx + c, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("@")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g3.DrawString(bbb, fnt, Brushes.Black, xx + c + 3, yy)
                c = c + bbb.Length * 16
                d += bbb.Length
            ElseIf Strings.Left(st, 1) = "§" Then '円の半径
                st = st.Remove(0, 1) + "   "
                k1 = st.IndexOf("§")
                bbb = Strings.Left(st, k1)
                sss = ""
                For j = 1 To bbb.Length + 2
                    sss = sss + " "
                Next
                st = st.Remove(0, k1) + sss
                g3.DrawString(bbb, fnt, Brushes.Black, xx + c + 3, yy)
                c = c + bbb.Length * 16
                d += bbb.Length
                g3.DrawArc(pen1b, xx + c - bbb.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + c + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + c + 3, yy + 8)
                c += 17
                d += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " " '約分
                k1 = st.IndexOf("/")
                str1 = Strings.Left(st, k1)
                st = st.Remove(0, k1 + 1) + "   　  "
                k1 = st.IndexOf("#")
                str2 = Strings.Left(st, k1)
                st = st.Remove(0, k1) + "    　 "
                If str1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + c, yy) 'x
                    c = c + 15
                    d += 1
                Else
                    If str2 = "1" Then
                        g3.DrawString(str1, fnt, Brushes.Black, xx + c, yy) 'x
                        c = c + str1.Length * 15
                        d += str1.Length

                    Else
                        '分子分母の大きさを比較
                        If str1.Length < str2.Length Then
                            kk = (str2.Length - str1.Length) * 7
                            g3.DrawString(str1, fnt, Brushes.Black, xx + c + 5 + kk, yy - 12)
                            g3.DrawString(str2, fnt, Brushes.Black, xx + c + 5, 23 + yy - 12)
                            ll = str2.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7, 25 + yy - 12)
                            c = c + ll + 7 + 5
                            d += str2.Length + 1
                        Else
                            kk = (str1.Length - str2.Length) * 7 '記号以外の文字

                            mm = xx + c + 5
                            nn = 0
                            ory = 0
                            ry = 0
                            ry1 = 0
                            asx = 0
                            For j = 0 To str1.Length - 1
                                'ルート
                                If str1.Substring(j, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, mm, yy - 12)
                                    nn = mm + 20
                                    mm = mm + 17
                                    asx = 6
                                    ory = 2
                                ElseIf str1.Substring(j, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, mm, yy - 14)
                                    g3.DrawString("-", fnt, Brushes.Black, mm, yy - 4)
                                    mm = mm + 14
                                Else
                                    g3.DrawString(str1.Substring(j, 1), fnt, Brushes.Black, mm, yy - 12)
                                    mm = mm + 14
                                End If
                                If asx = 6 Then
                                    If str1.Substring(j, 1) = "+" Or str1.Substring(j, 1) = "-" Then
                                        ry = mm + 5 - 14
                                    End If
                                End If
                            Next
                            If asx = 6 Then
                                ry1 = mm + 5
                                If ry1 > ry And ry > 0 Then
                                    g3.DrawLine(pen1b, nn, yy - 11, ry, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, nn, yy - 11, ry1, yy - 11)
                                End If
                            End If
                            '分母
                            g3.DrawString(str2, fnt, Brushes.Black, xx + c + 5 + kk + ory, 23 + yy - 12)
                            ll = str1.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7 + asx, 25 + yy - 12)
                            c = c + ll + 7 + 5 + asx
                            d += str1.Length + 1
                        End If
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + c, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    c = c + 14
                    d += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        c = c + 12
                    Else
                        c = c + 28
                    End If
                    d += 2
                End If
            End If

            If d >= su * 2 Or c > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + c, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ct = c
                d = 0
                yy = yy + dx
                c = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Foot of the perpendicular from C to line AB, returned in elements 1 and 2. kaku 0 only
    ''' computes; 1 also draws the perpendicular from C. 2 and 3 add a 20 px right-angle mark at the
    ''' foot, on opposite sides of the perpendicular.
    ''' </summary>
    Public Function twoone( _
        ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal kaku As Integer) As Integer()
        'kaku=0、AからBCにおろした線が描かれない
        Dim rr As Integer
        Dim hk1 As Integer
        Dim kk(2) As Integer
        ' x of the foot is B plus the projection of BC onto AB, with rr the squared length of AB,
        ' rearranged over a single denominator. Example: A(0,0), B(100,0), C(30,40) give rr =
        ' 10000 and hk1 = 300000, so the foot is at x 30, y 0. A and B must differ, or rr is zero.
        rr = (ay - by) ^ 2 + (ax - bx) ^ 2
        hk1 = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        kk(1) = hk1 / rr
        ' y follows from AB's slope and divides by ax - bx, so AB must not be vertical. A zero
        ' divisor yields a non-finite Double, and storing it in the Integer element throws
        ' OverflowException.
        kk(2) = (ay - by) * (kk(1) - bx) / (ax - bx) + by
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, kk(1), kk(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, kk(1), kk(2))
                Dim p As Single
                ' p is the direction from the foot towards C, in degrees. rx1/ry1 lies 20 px along
                ' it, rx2/ry2 20 px at p + 90, and rx3/ry3 20 × 1.41 px at p + 45, which is the
                ' square's far corner. The two short lines close a square corner at the foot.
                p = Math.Atan2(cy - kk(2), cx - kk(1)) / Math.PI * 180.0
                Dim kakudo As Integer = 20
                Dim rx1, ry1 As Integer
                Dim rx2, ry2 As Integer
                rx1 = kk(1) + kakudo * Math.Cos(p / 180.0F * Math.PI)
                ry1 = kk(2) + kakudo * Math.Sin(p / 180.0F * Math.PI)
                rx2 = kakudo * Math.Cos((90.0F + p) / 180.0F * Math.PI)
                ry2 = kakudo * Math.Sin((90.0F + p) / 180.0F * Math.PI)
                rx2 = kk(1) + rx2
                ry2 = kk(2) + ry2        '2つめの線の終点の座標を代入
                Dim rx3, ry3 As Integer   '3つめの線の終点座標を入れる
                rx3 = kakudo * 1.41 * Math.Cos((p + 45) / 180.0F * Math.PI)
                ry3 = kakudo * 1.41 * Math.Sin((p + 45) / 180.0F * Math.PI)
                rx3 = kk(1) + rx3
                ry3 = kk(2) + ry3                 '3つめの線の終点座標を入れる
                g.DrawLine(pen1b, rx1, ry1, rx3, ry3)              '2点を結ぶ直線を描く
                g.DrawLine(pen1b, rx2, ry2, rx3, ry3)
            Case 3
                g.DrawLine(pen2b, cx, cy, kk(1), kk(2))
                Dim p As Single
                p = Math.Atan2(cy - kk(2), cx - kk(1)) / Math.PI * 180.0
                Dim kakudo As Integer = 20
                Dim rx1, ry1 As Integer
                Dim rx2, ry2 As Integer
                rx1 = kk(1) + kakudo * Math.Cos(p / 180.0F * Math.PI)
                ry1 = kk(2) + kakudo * Math.Sin(p / 180.0F * Math.PI)
                ' Mirror of case 2: the second leg and the corner use p - 90 and p - 45, putting
                ' the square on the other side of the perpendicular.
                rx2 = kakudo * Math.Cos((-90.0F + p) / 180.0F * Math.PI)
                ry2 = kakudo * Math.Sin((-90.0F + p) / 180.0F * Math.PI)
                rx2 = kk(1) + rx2
                ry2 = kk(2) + ry2        '2つめの線の終点の座標を代入
                Dim rx3, ry3 As Integer   '3つめの線の終点座標を入れる
                rx3 = kakudo * 1.41 * Math.Cos((p - 45) / 180.0F * Math.PI)
                ry3 = kakudo * 1.41 * Math.Sin((p - 45) / 180.0F * Math.PI)
                rx3 = kk(1) + rx3
                ry3 = kk(2) + ry3                 '3つめの線の終点座標を入れる
                g.DrawLine(pen1b, rx1, ry1, rx3, ry3)              '2点を結ぶ直線を描く
                g.DrawLine(pen1b, rx2, ry2, rx3, ry3)
        End Select
        ' Element 0 of the returned array is never set; callers read indices 1 and 2, and Integer
        ' storage rounds both to whole pixels.
        Return kk
    End Function
    ''' <summary>
    ''' Draws a solid curved span from A to B on g, with its length label near the middle of the
    ''' curve. syurui 1 bows the curve one way (positive angle offsets, clockwise on screen) and any
    ''' other value bows it the other way. With bai &gt; 0 the label is the pixel length divided by
    ''' bai and rounded; otherwise sh is shown. sen appends "cm".
    ''' </summary>
    Public Sub senho3(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean)
        '問題の濃淡線　2cmごと
        '二直線の傾きを求める

        Dim rx1, ry1, rx2, ry2, rx3, ry3, rx4, ry4 As Integer
        Dim rx5, ry5, rx6, ry6, rx7, ry7, rx8, ry8 As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7, x8, y8, x9, y9 As Integer
        Dim rxx, ryy As Integer 'テキスト表示のｘｙ座標
        Dim rheisin, rheisou As Integer '並行線のずれ
        Dim radtan As Double = Math.Atan2(by - ay, bx - ax) '傾きからアークタンジェント(結果は-piからpiまで)
        Dim rkakudo As Single = radtan * 180.0 / Math.PI '結果を60分法に変換
        Dim rkakudo1, rkakudo2 As Single
        Dim kotae, kotae1 As String
        Dim len2, seikei, hosin As Integer '各傾き正n角形描画用半径　2022.07.04追加
        Dim a0, a1, a2 As Integer
        Dim b0, b1, b2 As Integer
        Dim rra As Integer
        Dim rrny As Integer
        Dim len1 As Integer '2点間の距離
        Dim syo1 As Integer
        Dim syo2 As Integer
        Dim syo3 As Integer

        ' Distance rounded to whole pixels when stored in the Integer; for example (0,0) to (3,4)
        ' gives 5.
        len1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        '筋を引く。
        '6当分
        syo1 = len1 / 7
        ' The control points sit 1/7, 2/7 and 3/7 of the length from each end, each rounded to
        ' whole pixels. For len1 = 280 they are at 40, 80 and 120.
        syo2 = len1 * 2 / 7
        syo3 = len1 * 3 / 7
        ' Offset angles that shrink as the span grows: atan2(80, len1) in degrees is about 16° for
        ' 280 px, and rkakudo2, based on 110, is about 21°. The inner points turn by 1.3, 1.2 and
        ' 1.0 times rkakudo1, turning most near the ends.
        rkakudo1 = Math.Abs(Math.Atan2(80, len1) * 180 / Math.PI)
        rkakudo2 = Math.Abs(Math.Atan2(110, len1) * 180 / Math.PI)
        '上楕円
        If syurui = 1 Then

            x2 = ax + syo1 * Math.Cos((rkakudo + rkakudo1 * 1.3) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo + rkakudo1 * 1.3) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            ' Points on B's half are measured from B pointing back toward A (180 + rkakudo), with
            ' the offset subtracted, so both halves bow to the same side.
            x5 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo - rkakudo1 * 1.3) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo - rkakudo1 * 1.3) / 180 * Math.PI)
            ' x8/y8 and x9/y9 are not on the curve. They use the wider rkakudo2 and mark where the
            ' label goes; their midpoint becomes rxx, ryy.
            x8 = ax + syo3 * Math.Cos((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
        Else
            '下楕円
            x2 = ax + syo1 * Math.Cos((rkakudo - rkakudo1 * 1.3) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo - rkakudo1 * 1.3) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x5 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo + rkakudo1 * 1.3) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo + rkakudo1 * 1.3) / 180 * Math.PI)
            x8 = ax + syo3 * Math.Cos((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
        End If
        '表示座標
        rxx = (x8 + x9) / 2
        ryy = (y8 + y9) / 2
        kotae = ""
        ' bai > 0 labels the scaled length; for example 280 px with bai 20 gives "14", or "14cm"
        ' with sen. A bai of 0 or below shows sh instead.
        If bai > 0 Then
            kotae1 = Math.Round(len1 / bai).ToString
            If sen = True Then kotae = "cm"
            kotae1 = kotae1 + kotae
            ' Centring offset of 15 px per half character: "14cm" gives 30. Storing into an
            ' Integer rounds half to even, so a 3-character label gives 22.5, which rounds to 22.
            Dim mo2 As Integer = (kotae1.Length) / 2 * 15
            ' Labels starting with a to z ("{" is the character after "z") are variable names.
            ' They are drawn in the italic font, 8 px higher than the upright labels.
            If kotae1 >= "a" And kotae1 < "{" Then
                g.DrawString(kotae1, fntcc, Brushes.Black, (rxx - mo2), (ryy - 20))
            Else
                g.DrawString(kotae1, fnt1, Brushes.Black, (rxx - mo2), (ryy - 12))
            End If

        Else
            kotae1 = sh
            If sen = True Then kotae = "cm"
            kotae1 = kotae1 + kotae
            Dim mo2 As Integer = (kotae1.Length) / 2 * 15
            If kotae1 >= "a" And kotae1 < "{" Then
                g.DrawString(kotae1, fntcc, Brushes.Black, (rxx - mo2), (ryy - 20))
            Else
                g.DrawString(kotae1, fnt1, Brushes.Black, (rxx - mo2), (ryy - 12))
            End If

        End If

        Dim curvePoints() As Point = {
                    New Point(ax, ay),
                    New Point(x2, y2),
                    New Point(x3, y3),
                    New Point(x4, y4),
                    New Point(x5, y5),
                    New Point(x6, y6),
                    New Point(x7, y7),
                    New Point(bx, by)
                }
        ' Cardinal spline through A, the six control points and B. Tension 0.2 keeps the curve
        ' close to the straight segments between the points.
        g.DrawCurve(pen1b, curvePoints, 0.2F)
    End Sub
    ''' <summary>
    ''' Measures segment A–B in units of bai pixels and, when write is True, draws a dashed curved
    ''' span with a label beside it. modori 0 labels sh and returns round(len1 / bai). Mode 1 labels
    ''' that rounded value and returns it. Mode 2 labels sh (understanding #a/b# fractions and √)
    ''' and returns the pixel length. Mode 3 labels the rounded value without the extra shift and
    ''' returns the pixel length. The generators use mode 1 with write False to measure and mode 2
    ''' with write True to draw.
    ''' </summary>
    Public Function Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer,
                            ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String,
                            ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer

        Dim rx1, ry1, rx2, ry2, rx3, ry3, rx4, ry4 As Integer
        Dim rx5, ry5, rx6, ry6, rx7, ry7, rx8, ry8 As Integer
        Dim rx9, ry9, rx10, ry10 As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7, x8, y8, x9, y9 As Integer

        Dim kukan_cx, kukan_cy As Integer

        Dim rxx, ryy As Integer 'テキスト表示のｘｙ座標
        Dim rheisin, rheisou As Integer '並行線のずれ
        Dim kotae As String '答え
        Dim rkotae As String 'x
        Dim kotae0, kotae1, kotae2 As String
        Dim rkakudo, rkakudo1, rkakudo2 As Single
        Dim len2, seikei, syoaa As Integer '各傾き正n角形描画用半径　2022.07.04追加
        Dim rax As Integer
        Dim rbx As Integer
        Dim rbb As Integer
        Dim rx As Integer
        Dim ry As Integer
        Dim len1 As Integer '2点間の距離
        Dim syo1 As Integer
        Dim syo2 As Integer
        Dim syo3 As Integer
        Dim i As Integer
        Dim syoa As Integer
        Dim syob As Integer
        Dim syoc As Integer
        Dim mozisu As Integer
        Dim kazu0 As Integer
        Dim kazu1 As Integer
        Dim kazu As Integer
        Dim jj As Integer
        Dim kaizyo As Integer
        Dim i2, sp1, bunsi, bunbo, ss, rr, aa, bb, asx, ory As Integer
        Dim bb0, bb1, bb2, bb3, bb4, bb5 As String
        Dim k1, ll, mm, nn, rrny, rra As Integer
        Dim str1, str2 As String

        ' Segment midpoint, used to push a crowded label outward.
        kukan_cx = (ax + bx) / 2 : kukan_cy = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}
        '2つの座標の角度を求める
        rkakudo = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        '6当分
        syo1 = len1 / 7
        syo2 = len1 * 2 / 7
        syo3 = len1 * 3 / 7

        ' Same construction as senho3, but the end points turn by 1.5 times rkakudo1, so the
        ' dashed curve leaves A and B more steeply. For len1 = 200, rkakudo1 is about 21.8°,
        ' giving about 32.7° at the ends.
        rkakudo1 = Math.Abs(Math.Atan2(80, len1) * 180 / Math.PI)
        rkakudo2 = Math.Abs(Math.Atan2(110, len1) * 180 / Math.PI)
        '上楕円
        If syurui = 1 Then
            x2 = ax + syo1 * Math.Cos((rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            x5 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            x8 = ax + syo3 * Math.Cos((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
        Else
            '下楕円
            x2 = ax + syo1 * Math.Cos((rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x5 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            x8 = ax + syo3 * Math.Cos((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
        End If
        '表示座標
        rxx = (x8 + x9) / 2 : ryy = (y8 + y9) / 2
        'x=出力のためのx座標
        If (rxx - kukan_cx) ^ 2 + (ryy - kukan_cy) ^ 2 < 1000 Then
            ' If the label anchor lies within √1000 (about 31.6 px) of the midpoint, its x
            ' distance from the midpoint is stretched 1.8 times and y is unchanged. For example,
            ' 20 px to the right becomes 36.
            rxx = (rxx - kukan_cx) * 1.8 + kukan_cx
        End If
        ' Nudges the label 10 px along x: left for syurui 1, right otherwise.
        If syurui = 1 Then rxx = rxx - 10 Else rxx = rxx + 10
        kotae = ""
        Select Case modori
            Case 0 '古い方法
                kotae0 = sh
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    ' sh starting with a lowercase letter is drawn italic. The 20 px counter-shift
                    ' more than undoes the earlier nudge: for syurui 1, the -10 and +20 leave a
                    ' net +10.
                    If sh >= "a" And kotae0 < "{" Then
                        If syurui = 1 Then rxx = rxx + 20 Else rxx = rxx - 20
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        kotae0 = sh
                        rax = rxx - ly
                        bb = 0 : rbb = 0
                        ' Drawn character by character so a root sign can get its vinculum.
                        ' Example "2√3" from rax = R: 2 at R, √ at R + 14, then rax = bb = R + 33,
                        ' 3 at R + 33, rax = R + 47. The bar runs from R + 33 to R + 54, just
                        ' above the text.
                        For j = 1 To kotae0.Length
                            If Strings.Left(kotae0, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, rax, ryy - 12)
                                rax = rax + 14 + 5
                                bb = rax
                            Else
                                g.DrawString(Strings.Left(kotae0, 1), fnt1, Brushes.Black, rax, ryy - 12)
                                rax = rax + 14
                            End If
                            kotae0 = kotae0.Substring(1)
                        Next
                        rbb = rax + 7
                        ' bb stays 0 when sh has no root sign, and then no bar is drawn.
                        If bb <> 0 Then g.DrawLine(pen2b, bb, ryy - 12 + 2, rbb, ryy - 12 + 1)
                        g.DrawString(kotae, fnt1, Brushes.Black, rax + 5, (ryy - 12))
                    End If
                End If
                ' bai must be non-zero here and in mode 1. With bai 0, len1 / bai is an infinite
                ' Double, and the rounded result cannot be stored in the Integer return value.
                Senatai = Math.Round(len1 / bai)
            Case 1
                ' The label is the measured length in units; for example 250 px with bai 25 gives
                ' "10".
                kotae0 = Math.Round(len1 / bai).ToString
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    ' The ±20 reverses the ±10 nudge and adds 10 px the other way, and it applies
                    ' to every mode-1 label.
                    If syurui = 1 Then rxx = rxx + 20 Else rxx = rxx - 20
                    If kotae0 >= "a" And kotae0 < "{" Then
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        g.DrawString(kotae0, fnt1, Brushes.Black, (rxx - ly), (ryy - 12))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15), (ryy - 12))
                    End If
                End If
                Senatai = Math.Round(len1 / bai)
            Case 2
                ' Mode 2 is the generators' drawing mode. The label is the caller's text: a
                ' number, "x", or a fraction in #a/b# markup. The return value is the pixel
                ' length, not the unit length.
                kotae0 = sh
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    ' Fraction label, parsed as in gyou2 but drawn with fnt1 and a 2 px bar. It is
                    ' anchored at rax = rxx - ly and rbb = ryy - 9, which puts the bar about 4 px
                    ' below ryy. "#15/2#" gives str1 = "15" and str2 = "2".
                    If Strings.Left(kotae0, 1) = "#" Then
                        kotae0 = sh
                        rax = rxx - ly
                        rbb = ryy - 20 + 11
                        kotae0 = kotae0.Remove(0, 1) + " "
                        k1 = kotae0.IndexOf("/")
                        str1 = Strings.Left(kotae0, k1)
                        kotae0 = kotae0.Remove(0, k1 + 1) + "   　  "
                        k1 = kotae0.IndexOf("#")
                        str2 = Strings.Left(kotae0, k1)
                        kotae0 = kotae0.Remove(0, k1) + "    　 "
                        If str1 = "0" Then
                            ' rrny and rra are locals that start at 0 on every call, so rax + rrny
                            ' is simply rax here.
                            g.DrawString("0", fnt1, Brushes.Black, rax + rrny, rbb) 'x
                            rrny = rrny + 15
                            rra = rra + 1
                        Else
                            If str2 = "1" Then
                                g.DrawString(str1, fnt1, Brushes.Black, rax + rrny, rbb) 'x
                                rrny = rrny + str1.Length * 15
                                rra = rra + str1.Length

                            Else
                                '分子分母の大きさを比較
                                If str1.Length < str2.Length Then
                                    ' A shorter numerator is centred by 7 px per missing character
                                    ' and drawn 1 px higher than in gyou2.
                                    rbx = (str2.Length - str1.Length) * 7
                                    g.DrawString(str1, fnt1, Brushes.Black, rax + rrny + 5 + rbx, rbb - 13)
                                    g.DrawString(str2, fnt1, Brushes.Black, rax + rrny + 5, 23 + rbb - 12)
                                    ll = str2.Length * 13 + 5
                                    g.DrawLine(pen2b, rax + rrny + 5, 25 + rbb - 12, rax + rrny + ll + 7, 25 + rbb - 12)
                                    rra = rra + str2.Length + 1

                                Else
                                    ' Numerator at least as long as the denominator: it is drawn
                                    ' per character so a root gets its own vinculum. Here the
                                    ' vinculum always runs to the numerator's end plus 5 px.
                                    rbx = (str1.Length - str2.Length) * 7
                                    mm = rax + rrny + 5
                                    nn = 0
                                    ory = 0
                                    ry1 = 0
                                    asx = 0
                                    For j = 0 To str1.Length - 1
                                        'ルート
                                        If str1.Substring(j, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, mm, rbb - 12)
                                            nn = mm + 20
                                            mm = mm + 17
                                            asx = 6
                                            ory = 2
                                        Else
                                            g.DrawString(str1.Substring(j, 1), fnt1, Brushes.Black, mm, rbb - 13)
                                            mm = mm + 14
                                        End If
                                    Next
                                    If asx = 6 Then
                                        ry1 = mm + 5
                                        g.DrawLine(pen2b, nn, rbb - 10, ry1, rbb - 10)
                                    End If
                                    '分母
                                    g.DrawString(str2, fnt1, Brushes.Black, rax + rrny + 5 + rbx + ory, 23 + rbb - 12)
                                    ll = str1.Length * 13 + 5
                                    g.DrawLine(pen2b, rax + rrny + 5, 25 + rbb - 12, rax + rrny + ll + 7 + asx, 25 + rbb - 12)
                                End If
                            End If
                        End If
                        If sen = True Then '単位を表示する。
                            g.DrawString(kotae, fnt1, Brushes.Black, rax + rrny + ll + 7 + asx + 5, (ryy - 12))
                        End If
                    Else
                        ' Lowercase label such as "x": italic. The +20 - 10 (or -20 + 10) exactly
                        ' cancels the earlier ±10 nudge, so the letter sits at the unshifted
                        ' anchor.
                        If sh >= "a" And kotae0 < "{" Then
                            If syurui = 1 Then rxx = rxx + 20 - 10 Else rxx = rxx - 20 + 10
                            g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                            g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                        Else
                            kotae0 = sh
                            rax = rxx - ly
                            bb = 0 : rbb = 0
                            For j = 1 To kotae0.Length
                                If Strings.Left(kotae0, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, rax, ryy - 12)
                                    rax = rax + 14 + 5
                                    bb = rax
                                Else
                                    g.DrawString(Strings.Left(kotae0, 1), fnt1, Brushes.Black, rax, ryy - 12)
                                    rax = rax + 14
                                End If
                                kotae0 = kotae0.Substring(1)
                            Next
                            rbb = rax + 7
                            If bb <> 0 Then g.DrawLine(pen2b, bb, ryy - 12 + 2, rbb, ryy - 12 + 1)
                            If sen = True Then
                                g.DrawString(kotae, fnt1, Brushes.Black, rax + 5, (ryy - 12))
                            End If
                        End If
                    End If
                End If
                ' Mode 2 returns the pixel length. len1 is already whole, so rounding leaves it
                ' unchanged.
                Senatai = Convert.ToInt32(Math.Round(len1))
            Case 3
                ' Mode 3: a numeric label as in mode 1, but without the ±20 adjustment, so it
                ' keeps the ±10 nudge.
                kotae0 = Math.Round(len1 / bai).ToString
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    If kotae0 >= "a" And kotae0 < "{" Then
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        g.DrawString(kotae0, fnt1, Brushes.Black, (rxx - ly), (ryy - 12))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15), (ryy - 12))
                    End If
                End If
                Senatai = Convert.ToInt32(Math.Round(len1))
        End Select
        ' The curve is drawn after the label and only when write is True. With write False the
        ' call draws nothing; it only sets npen's dash pattern and returns the length.
        If write = True Then
            Dim curvePoints() As Point = {
                    New Point(ax, ay),
                    New Point(x2, y2),
                    New Point(x3, y3),
                    New Point(x4, y4),
                    New Point(x5, y5),
                    New Point(x6, y6),
                    New Point(x7, y7),
                    New Point(bx, by)
                }

            g.DrawCurve(npen, curvePoints, 0.2F)
        End If

    End Function
    ''' <summary>
    ''' Same parameters, modes and return values as Senatai, for longer spans. The offsets come from
    ''' atan2(150, len1) and atan2(170, len1) instead of 80 and 110, so the curve bows further out,
    ''' and the label nudge is 20 px instead of 10.
    ''' </summary>
    Public Function Senatailong(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim rx1, ry1, rx2, ry2, rx3, ry3, rx4, ry4 As Integer
        Dim rx5, ry5, rx6, ry6, rx7, ry7, rx8, ry8 As Integer
        Dim rx9, ry9, rx10, ry10 As Integer
        Dim x2, y2, x3, y3, x4, y4, x5, y5, x6, y6, x7, y7, x8, y8, x9, y9 As Integer
        Dim rxx, ryy As Integer 'テキスト表示のｘｙ座標
        Dim rheisin, rheisou As Integer '並行線のずれ
        Dim kotae As String '答え
        Dim rkotae As String 'x
        Dim kotae0, kotae1, kotae2 As String
        Dim rkakudo1, rkakudo2 As Single
        Dim len2, seikei, syoaa As Integer '各傾き正n角形描画用半径　2022.07.04追加
        Dim rax As Integer
        Dim rbx As Integer
        Dim rbb As Integer
        Dim rx As Integer
        Dim ry As Integer
        Dim len1 As Integer '2点間の距離
        Dim syo1 As Integer
        Dim syo2 As Integer
        Dim syo3 As Integer
        Dim i As Integer
        Dim syoa As Integer
        Dim syob As Integer
        Dim syoc As Integer
        Dim mozisu As Integer
        Dim kazu0 As Integer
        Dim kazu1 As Integer
        Dim kazu As Integer
        Dim jj As Integer
        Dim kaizyo As Integer
        Dim i2, sp1, bunsi, bunbo, ss, rr, aa, bb, asx, ory As Integer
        Dim bb0, bb1, bb2, bb3, bb4, bb5 As String
        Dim rrx, rry As Integer '相似の中心
        Dim rkakudo As Single  '間隔の表示角度
        Dim ii, ll, mm, nn, rrny, rra As Integer
        Dim str1, str2 As String

        rrx = (ax + bx) / 2 : rry = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}

        '2つの座標の角度を求める
        rkakudo = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        '6当分
        syo1 = len1 / 7
        syo2 = len1 * 2 / 7
        syo3 = len1 * 3 / 7
        ' For len1 = 200 these are about 36.9° and 40.4°, and the end points turn 1.5 times the
        ' first, about 55°.
        rkakudo1 = Math.Abs(Math.Atan2(150, len1) * 180 / Math.PI)
        rkakudo2 = Math.Abs(Math.Atan2(170, len1) * 180 / Math.PI)
        '上楕円
        If syurui = 1 Then
            x2 = ax + syo1 * Math.Cos((rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            x5 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            x8 = ax + syo3 * Math.Cos((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
        Else
            '下楕円
            x2 = ax + syo1 * Math.Cos((rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            y2 = ay + syo1 * Math.Sin((rkakudo - rkakudo1 * 1.5) / 180 * Math.PI)
            x3 = ax + syo2 * Math.Cos((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            y3 = ay + syo2 * Math.Sin((rkakudo - rkakudo1 * 1.2) / 180 * Math.PI)
            x4 = ax + syo3 * Math.Cos((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            y4 = ay + syo3 * Math.Sin((rkakudo - rkakudo1 * 1.0F) / 180 * Math.PI)
            x5 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            y5 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo1 * 1.0F) / 180 * Math.PI)
            x6 = bx + syo2 * Math.Cos((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            y6 = by + syo2 * Math.Sin((180 + rkakudo + rkakudo1 * 1.2) / 180 * Math.PI)
            x7 = bx + syo1 * Math.Cos((180 + rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            y7 = by + syo1 * Math.Sin((180 + rkakudo + rkakudo1 * 1.5) / 180 * Math.PI)
            x8 = ax + syo3 * Math.Cos((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
        End If
        '表示座標
        rxx = (x8 + x9) / 2 : ryy = (y8 + y9) / 2
        'x=出力のためのx座標
        If (rxx - rrx) ^ 2 + (ryy - rry) ^ 2 < 1000 Then
            rxx = (rxx - rrx) * 1.8 + rrx
        End If
        ' A 20 px nudge. Mode 1 and the lowercase-letter branches of modes 0 and 2 add the
        ' opposite 20 px, which returns those labels exactly to the anchor.
        If syurui = 1 Then rxx = rxx - 20 Else rxx = rxx + 20

        kotae = ""
        Select Case modori
            Case 0 '古い方法
                kotae0 = sh
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    If sh >= "a" And kotae0 < "{" Then
                        ' Undoes the 20 px nudge, leaving the italic letter at the anchor.
                        If syurui = 1 Then rxx = rxx + 20 Else rxx = rxx - 20
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        kotae0 = sh
                        rax = rxx - ly
                        bb = 0 : rbb = 0
                        For j = 1 To kotae0.Length
                            If Strings.Left(kotae0, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, rax, ryy - 12)
                                rax = rax + 14 + 5
                                bb = rax
                            Else
                                g.DrawString(Strings.Left(kotae0, 1), fnt1, Brushes.Black, rax, ryy - 12)
                                rax = rax + 14
                            End If
                            kotae0 = kotae0.Substring(1)
                        Next
                        rbb = rax + 7
                        If bb <> 0 Then g.DrawLine(pen2b, bb, ryy - 12 + 2, rbb, ryy - 12 + 1)
                        g.DrawString(kotae, fnt1, Brushes.Black, rax + 5, (ryy - 12))
                    End If
                End If
                Senatailong = Math.Round(len1 / bai)
            Case 1
                kotae0 = Math.Round(len1 / bai).ToString
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    If syurui = 1 Then rxx = rxx + 20 Else rxx = rxx - 20
                    If kotae0 >= "a" And kotae0 < "{" Then
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        g.DrawString(kotae0, fnt1, Brushes.Black, (rxx - ly), (ryy - 12))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15), (ryy - 12))
                    End If
                End If
                Senatailong = Math.Round(len1 / bai)
            Case 2
                kotae0 = sh
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    If Strings.Left(kotae0, 1) = "#" Then
                        kotae0 = sh
                        rax = rxx - ly
                        rbb = ryy - 20 + 11
                        kotae0 = kotae0.Remove(0, 1) + " "
                        ii = kotae0.IndexOf("/")
                        str1 = Strings.Left(kotae0, ii)
                        kotae0 = kotae0.Remove(0, ii + 1) + "   　  "
                        ii = kotae0.IndexOf("#")
                        str2 = Strings.Left(kotae0, ii)
                        kotae0 = kotae0.Remove(0, ii) + "    　 "
                        If str1 = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, rax + rrny, rbb) 'x
                            rrny = rrny + 15
                            rra = rra + 1
                        Else
                            If str2 = "1" Then
                                g.DrawString(str1, fnt1, Brushes.Black, rax + rrny, rbb) 'x
                                rrny = rrny + str1.Length * 15
                                rra = rra + str1.Length
                            Else
                                '分子分母の大きさを比較
                                If str1.Length < str2.Length Then
                                    rbx = (str2.Length - str1.Length) * 7
                                    g.DrawString(str1, fnt1, Brushes.Black, rax + rrny + 5 + rbx, rbb - 13)
                                    g.DrawString(str2, fnt1, Brushes.Black, rax + rrny + 5, 23 + rbb - 12)
                                    ll = str2.Length * 13 + 5
                                    g.DrawLine(pen2b, rax + rrny + 5, 25 + rbb - 12, rax + rrny + ll + 7, 25 + rbb - 12)
                                    rra = rra + str2.Length + 1
                                Else
                                    rbx = (str1.Length - str2.Length) * 7
                                    mm = rax + rrny + 5
                                    nn = 0
                                    ory = 0
                                    ry1 = 0
                                    asx = 0
                                    For j = 0 To str1.Length - 1
                                        'ルート
                                        If str1.Substring(j, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, mm, rbb - 12)
                                            nn = mm + 20
                                            mm = mm + 17
                                            asx = 6
                                            ory = 2
                                        Else
                                            g.DrawString(str1.Substring(j, 1), fnt1, Brushes.Black, mm, rbb - 13)
                                            mm = mm + 14
                                        End If
                                    Next
                                    If asx = 6 Then
                                        ry1 = mm + 5
                                        g.DrawLine(pen2b, nn, rbb - 10, ry1, rbb - 10)
                                    End If
                                    '分母
                                    g.DrawString(str2, fnt1, Brushes.Black, rax + rrny + 5 + rbx + ory, 23 + rbb - 12)
                                    ll = str1.Length * 13 + 5
                                    g.DrawLine(pen2b, rax + rrny + 5, 25 + rbb - 12, rax + rrny + ll + 7 + asx, 25 + rbb - 12)
                                End If
                            End If
                        End If
                        If sen = True Then '単位を表示する。
                            g.DrawString(kotae, fnt1, Brushes.Black, rax + rrny + ll + 7 + asx + 5, (ryy - 12))
                        End If
                    Else
                        If sh >= "a" And kotae0 < "{" Then
                            ' As in mode 0: cancels the 20 px nudge so the italic letter sits at
                            ' the anchor.
                            If syurui = 1 Then rxx = rxx + 20 Else rxx = rxx - 20
                            g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                            g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                        Else
                            kotae0 = sh
                            rax = rxx - ly
                            bb = 0 : rbb = 0
                            For j = 1 To kotae0.Length
                                If Strings.Left(kotae0, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, rax, ryy - 12)
                                    rax = rax + 14 + 5
                                    bb = rax
                                Else
                                    g.DrawString(Strings.Left(kotae0, 1), fnt1, Brushes.Black, rax, ryy - 12)
                                    rax = rax + 14
                                End If
                                kotae0 = kotae0.Substring(1)
                            Next
                            rbb = rax + 7
                            If bb <> 0 Then g.DrawLine(pen2b, bb, ryy - 12 + 2, rbb, ryy - 12 + 1)
                            If sen = True Then
                                g.DrawString(kotae, fnt1, Brushes.Black, rax + 5, (ryy - 12))
                            End If
                        End If
                    End If
                End If

                Senatailong = Convert.ToInt32(Math.Round(len1))
            Case 3
                kotae0 = Math.Round(len1 / bai).ToString
                If sen = True Then kotae = "cm"
                kotae1 = kotae0 + kotae
                Dim ly As Integer = (kotae1.Length) / 2 * 15
                If write = True Then
                    If kotae0 >= "a" And kotae0 < "{" Then
                        g.DrawString(kotae0, fntcc, Brushes.Black, (rxx - ly), (ryy - 18))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15 + 2), (ryy - 12))
                    Else
                        g.DrawString(kotae0, fnt1, Brushes.Black, (rxx - ly), (ryy - 12))
                        g.DrawString(kotae, fnt1, Brushes.Black, (rxx - ly + kotae0.Length * 15), (ryy - 12))
                    End If
                End If
                Senatailong = Convert.ToInt32(Math.Round(len1))
        End Select
        If write = True Then
            Dim curvePoints() As Point = {
                    New Point(ax, ay),
                    New Point(x2, y2),
                    New Point(x3, y3),
                    New Point(x4, y4),
                    New Point(x5, y5),
                    New Point(x6, y6),
                    New Point(x7, y7),
                    New Point(bx, by)
                }

            g.DrawCurve(npen, curvePoints, 0.2F)
        End If
    End Function
    ''' <summary>
    ''' Returns the label anchor that Senatailong starts from for A–B and side syurui, in elements 1
    ''' and 2, without drawing anything. It omits Senatailong's 1.8 stretch and 20 px nudge, giving
    ''' the raw midpoint of the x8 and x9 points.
    ''' </summary>
    Public Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()

        Dim rx1, ry1, rx2, ry2, rx3, ry3, rx4, ry4 As Integer
        Dim rx5, ry5, rx6, ry6, rx7, ry7, rx8, ry8 As Integer
        Dim rx9, ry9, rx10, ry10 As Integer
        Dim x8, y8, x9, y9 As Integer
        Dim rxx, ryy As Integer 'テキスト表示のｘｙ座標
        Dim rheisin, rheisou As Integer '並行線のずれ
        Dim kotae As String '答え
        Dim rkotae As String 'x
        Dim rkakudo As Single
        Dim rkakudo1, rkakudo2 As Single
        Dim c1, c2 As Integer
        Dim rax As Integer
        Dim rbx As Integer
        Dim rx As Integer
        Dim ry As Integer
        Dim len1 As Integer '2点間の距離
        Dim syo1 As Integer
        Dim syo2 As Integer
        Dim syo3 As Integer
        Dim cordinate(2) As Integer

        Dim rrx, rry As Integer '相似の中心
        rrx = (ax + bx) / 2
        rry = (ay + by) / 2

        '2つの座標の角度を求める
        rkakudo = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        '6等分
        syo1 = len1 / 7
        syo2 = len1 * 2 / 7
        syo3 = len1 * 3 / 7
        rkakudo1 = Math.Abs(Math.Atan2(150, len1) * 180 / Math.PI)
        rkakudo2 = Math.Abs(Math.Atan2(170, len1) * 180 / Math.PI)
        '上楕円
        If syurui = 1 Then
            x8 = ax + syo3 * Math.Cos((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
        Else
            '下楕円
            x8 = ax + syo3 * Math.Cos((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
        End If
        '表示座標
        rxx = (x8 + x9) / 2 : ryy = (y8 + y9) / 2
        ' Indices 1 and 2 hold x and y, rounded to whole pixels; index 0 is left at 0.
        cordinate(1) = rxx : cordinate(2) = ryy
        Return cordinate
    End Function
    ''' <summary>
    ''' Counterpart of Senlonghyouji for the shorter curve: the same computation using atan2(110,
    ''' len1). It matches the anchor used by Senatai and senho3 before their adjustments.
    ''' </summary>
    Public Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()

        Dim rx1, ry1, rx2, ry2, rx3, ry3, rx4, ry4 As Integer
        Dim rx5, ry5, rx6, ry6, rx7, ry7, rx8, ry8 As Integer
        Dim rx9, ry9, rx10, ry10 As Integer
        Dim x8, y8, x9, y9 As Integer
        Dim rxx, ryy As Integer 'テキスト表示のｘｙ座標
        Dim rheisin, rheisou As Integer '並行線のずれ
        Dim kotae As String '答え
        Dim rkotae As String 'x
        Dim rkakudo As Single
        Dim rkakudo1, rkakudo2 As Single
        Dim c1, c2 As Integer
        Dim rax As Integer
        Dim rbx As Integer
        Dim rx As Integer
        Dim ry As Integer
        Dim len1 As Integer '2点間の距離
        Dim syo1 As Integer
        Dim syo2 As Integer
        Dim syo3 As Integer
        Dim cordinate(2) As Integer

        Dim rrx, rry As Integer '相似の中心
        rrx = (ax + bx) / 2
        rry = (ay + by) / 2

        '2つの座標の角度を求める
        rkakudo = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        len1 = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)

        '6等分
        syo1 = len1 / 7
        syo2 = len1 * 2 / 7
        syo3 = len1 * 3 / 7
        rkakudo1 = Math.Abs(Math.Atan2(80, len1) * 180 / Math.PI)
        rkakudo2 = Math.Abs(Math.Atan2(110, len1) * 180 / Math.PI)
        '上楕円
        If syurui = 1 Then
            x8 = ax + syo3 * Math.Cos((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
        Else
            '下楕円
            x8 = ax + syo3 * Math.Cos((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            y8 = ay + syo3 * Math.Sin((rkakudo - rkakudo2 * 1.0F) / 180 * Math.PI)
            x9 = bx + syo3 * Math.Cos((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
            y9 = by + syo3 * Math.Sin((180 + rkakudo + rkakudo2 * 1.0F) / 180 * Math.PI)
        End If
        '表示座標
        rxx = (x8 + x9) / 2 : ryy = (y8 + y9) / 2
        cordinate(1) = rxx : cordinate(2) = ryy
        Return cordinate
    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees using the standard rotation matrix. Screen y
    ''' points down, so positive angles turn clockwise on screen. Example: (110, 100) about (100,
    ''' 100) by 90 gives (100, 110). Results are rounded to whole pixels, with x and y in elements 1
    ''' and 2.
    ''' </summary>
    Public Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal an As Single) As Integer()
        Dim tx, ty, r, s, t, u As Integer
        Dim tkaku(2) As Integer
        Dim rha As Single = an / 180.0F * Math.PI  'ラジアンに変換
        '(xx,yy)を原点(cx,cy)に移動して回転行列をかける => cx,cy加算する
        s = xx - cx : t = yy - cy
        tx = cx + s * Math.Cos(rha) - t * Math.Sin(rha)
        ty = cy + s * Math.Sin(rha) + t * Math.Cos(rha)
        tkaku(1) = tx : tkaku(2) = ty
        Return tkaku
    End Function
    ''' <summary>
    ''' Intersection of the infinite line through the first two points with the infinite line
    ''' through the last two. The crossing need not lie between the given ends; it is returned in
    ''' elements 1 and 2.
    ''' </summary>
    Public Function Kouten( _
        ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer,
        ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer()
        '             (x1,y1)  (x2,y2)                                                 (x3,y3) (x4,y4）
        Dim kk(2) As Integer
        Dim KX As Integer
        Dim KY As Integer
        Dim bunbo As Integer
        Dim bunsi As Integer
        Dim gao As Boolean = False
        If gao = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 - (y4 - y3) * (x2 - x1) * x3
            KX = bunsi / bunbo
            If x1 <> x2 Then
                KY = (y2 - y1) * (KX - x1) / (x2 - x1) + y1
            Else
                KY = (y4 - y3) * (KX - x3) / (x4 - x3) + y3
            End If
        Else
            ' bunbo is the cross product of the two directions and is zero for parallel lines. The
            ' division then gives an infinite or NaN Double, and the Integer assignment throws
            ' OverflowException. All products are Integer; coordinate differences above about 1290
            ' can overflow Int32, while the 600 px figures stay near 10^8.
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            ' Example from mon1 with E at x 150 and D at x 350: B(100,530)-D(350,130) meets
            ' C(500,530)-E(150,130). bunbo = 240000 and bunsi = 64000000, so KX = 266.7, rounded
            ' to 267.
            KX = bunsi / bunbo
            ' y uses the same formula with x and y swapped. Its denominator is the negated bunbo,
            ' and the swapped numerator matches it in sign; in the example y comes out at 263.
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            KY = bunsi / bunbo
        End If
        ' Both coordinates are stored rounded to whole pixels; element 0 of the result is left at
        ' 0.
        kk(1) = KX
        kk(2) = KY

        Return kk
    End Function
    ''' <summary>
    ''' Equal-length tick marks: two 16 px strokes, 6 px apart, crossing the segment at its midpoint
    ''' and perpendicular to it.
    ''' </summary>
    Public Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim cx1(4) As Integer '長方形の座標をいれる
        Dim cy1(4) As Integer
        Dim cx2(4) As Integer '長方形の回転後の座標をいれる
        Dim cy2(4) As Integer
        Dim cx As Integer '回転の中心座標
        Dim cy As Integer
        Dim cordinate(2) As Integer '回転後求めた座標を入れる
        Dim rkakudo As Single  '回転の角度
        cx = (x1 + x2) / 2 : cy = (y1 + y2) / 2
        rkakudo = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        '一つめの線の座標を代入
        cx1(1) = -8 + cx : cx1(2) = 8 + cx : cx1(3) = -8 + cx : cx1(4) = 8 + cx
        ' Corners of a 16 by 6 box around the midpoint. Corners 1–2 and 3–4 form the two strokes,
        ' 3 px either side of the centre.
        cy1(1) = -3 + cy : cy1(2) = -3 + cy : cy1(3) = 3 + cy : cy1(4) = 3 + cy

        For i = 1 To 4
            ' rkakudo points from the second point to the first. Adding 90° turns the box so its
            ' long sides stand perpendicular to the segment.
            cordinate = Tenkaiten(cx, cy, cx1(i), cy1(i), rkakudo + 90.0F) '回転後の座標を求めるサブルーチンを呼び出す
            cx2(i) = cordinate(1) : cy2(i) = cordinate(2)    '配列に代入
        Next
        g.DrawLine(pen2b, cx2(1), cy2(1), cx2(2), cy2(2))              '2点を結ぶ直線を描く
        g.DrawLine(pen2b, cx2(3), cy2(3), cx2(4), cy2(4))              'それぞれの2点を結ぶ直線を描く

    End Sub
    ''' <summary>
    ''' Equal-angle marks: two 16 px strokes, 6 px apart, lying along the bisector of an1 and an2
    ''' and centred at radius rr from (cx, cy). They cross an arc of radius rr drawn around the same
    ''' centre. Angles are in degrees, clockwise on screen.
    ''' </summary>
    Public Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim cx1(4) As Integer  '点の座標
        Dim cy1(4) As Integer
        Dim cx2(4) As Integer  '回転後の点の座標
        Dim cy2(4) As Integer
        Dim cordinate(2) As Integer

        '一つめの線の座標を代入
        cx1(1) = cx + rr - 8 : cx1(2) = cx + rr + 8 : cx1(3) = cx + rr - 8 : cx1(4) = cx + rr + 8
        cy1(1) = cy - 3 : cy1(2) = cy - 3 : cy1(3) = cy + 3 : cy1(4) = cy + 3
        For i = 1 To 4
            ' The bisector is a plain average, so an1 and an2 must not straddle the 0/360 wrap:
            ' 350 and 10 give 180, not 0.
            cordinate = Tenkaiten(cx, cy, cx1(i), cy1(i), (an1 + an2) / 2) '回転後の座標を求めるサブルーチンを呼び出す
            cx2(i) = cordinate(1) : cy2(i) = cordinate(2) '一つめの線の回転後座標を代入
        Next
        g.DrawLine(pen2b, cx2(1), cy2(1), cx2(2), cy2(2))              '2点を結ぶ直線を描く
        g.DrawLine(pen2b, cx2(3), cy2(3), cx2(4), cy2(4))              'それぞれの2点を結ぶ直線を描く
    End Sub
    ''' <summary>
    ''' Single-stroke form of KoEkigo: one 16 px stroke along the bisector, centred at radius rr.
    ''' </summary>
    Public Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim cx1(2) As Integer  '点の座標
        Dim cy1(2) As Integer
        Dim cx2(2) As Integer  '回転後の点の座標
        Dim cy2(2) As Integer
        Dim cordinate(2) As Integer

        '一つめの線の座標を代入
        cx1(1) = cx + rr - 8 : cx1(2) = cx + rr + 8
        cy1(1) = cy : cy1(2) = cy
        For i = 1 To 2
            cordinate = Tenkaiten(cx, cy, cx1(i), cy1(i), (an1 + an2) / 2) '回転後の座標を求めるサブルーチンを呼び出す
            cx2(i) = cordinate(1) : cy2(i) = cordinate(2) '一つめの線の回転後座標を代入
        Next
        g.DrawLine(pen2b, cx2(1), cy2(1), cx2(2), cy2(2))              '2点を結ぶ直線を描く
    End Sub
    ''' <summary>
    ''' Angle at vertex (x2, y2) between the rays to (x1, y1) and (x3, y3). ka draws both rays with
    ''' the 2 px pen; kei enables the arc and label, chosen by sen and hyouji. siti is the arc
    ''' radius and hiti the label's distance from the vertex. Elements 1 to 4 return the wrapped ray
    ''' directions, their signed difference and its rounded absolute value, whether or not anything
    ''' is drawn.
    ''' </summary>
    Public Function Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal sen As Integer, ByVal siti As Integer, ByVal hyouji As Integer, ByVal st As String, ByVal hiti As Integer, ByVal ka As Boolean, ByVal kei As Boolean) As Single()

        Dim dori(4) As Single 'この線の傾き

        Dim keisen(2) As Integer '直線の傾き

        Dim j, k As Integer

        Dim heikei As Single '並行線の傾き

        Dim xx, xx1, xx2 As Single
        Dim rkakudo As Single
        Dim rheikei As Single '並行の傾き
        Dim keta As Integer
        Dim ten As Integer
        Dim nn As Integer
        Dim rkai As Integer
        Dim ruke As Integer
        Dim hendou As Integer
        Dim rtoki As Integer
        Dim rtokisu As String
        Dim rtokin As Long
        Dim rtokim As Integer
        Dim rtokim2 As Integer
        Dim rtokim3 As Integer

        Dim rtokin1 As Integer
        Dim rtokin2 As Integer
        Dim rtoki2 As Single
        Dim ii As Integer
        Dim hennite As Single
        Dim hennite0, hennite1, hennite2 As Single
        Dim kwchir As String
        Dim gg As Integer
        Dim idou As Single ' 2012.08.17
        Dim sin1 As Single  '2012.08.17
        Dim sin2 As Single  '2013.01.07
        Dim rnn As Boolean = False 'テストで1.5を2に表示させるには、Trueにする。
        Dim soko, soko1, soko2, soko3 As Integer

        Dim kten1, kten2, kten3 As Boolean

        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)                        'それぞれの2点を結ぶ直線を描く
        End If
        '2つめの点を中心とした傾きを示す

        Dim tan1 As Single
        Dim tan2 As Single
        Dim tan3 As Single
        ' Directions are measured with y pointing down, so they are clockwise angles from the +x
        ' axis. This matches DrawArc's start and sweep convention.
        tan1 = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        tan2 = Math.Atan2(y3 - y2, x3 - x2) * 180.0 / Math.PI

        ' Keeps the smaller angle: if the two directions differ by more than 180°, tan1 moves by a
        ' full turn. Example: tan1 = -170 and tan2 = 170 make tan1 190, so the difference is 20°
        ' and the arc spans 170 to 190 rather than going the 340° way round.
        If Math.Abs(tan2 - tan1) > 180 Then
            If tan1 + 360 < 360 Then
                tan1 = 360 + tan1
            Else
                tan1 = -360 + tan1
            End If
        End If

        Dim rak, rak1, taku As Single
        ' rak is the start direction and taku the positive sweep for DrawArc. rak1 is the other
        ' ray, used for the right-angle mark and the bisector.
        If tan1 > tan2 Then
            rak1 = tan1 : rak = tan2 : taku = tan1 - tan2
        Else
            rak1 = tan2 : rak = tan1 : taku = tan2 - tan1
        End If

        Dim kaku As String
        'ペンの色を最初は黒にする。
        Dim pan11 As Pen = pen1b
        Dim pan12 As Pen = pen1b
        If kei = True Then

            ' sen 1 to 4 set the width in px of a single arc. Values 5 to 7 add a second arc 3 px
            ' further out, with pen pairs 1/1, 2/2 and 1/3. Any other value keeps the 1 px pen,
            ' and values outside 1 to 7 draw no arc.
            Select Case sen '線の種類
                Case 1
                    pan11 = pen1b
                Case 2
                    pan11 = pen2b
                Case 3
                    pan11 = pen3b
                Case 4
                    pan11 = pen4b
                Case 5
                    pan11 = pen1b : pan12 = pen1b
                Case 6
                    pan11 = pen2b : pan12 = pen2b
                Case 7
                    pan11 = pen1b : pan12 = pen3b
            End Select

            kaku = st

            ' hyouji below 0 draws nothing, and 0 draws only the arc. 1 labels the measured angle,
            ' or draws a square if it rounds to 90. 2 draws st in italic with the arc. 3 draws st
            ' with a degree sign, or a square when st is "90". 4 draws st upright and lower.
            Select Case hyouji
                Case Is < 0
                    '指示なし
                Case 0
                    '弧を描く

                    Select Case sen '線の種類
                        Case 0
                        Case 1 To 4

                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                        Case 5 To 7
                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                            ' The outer arc's box grows by 3 px on every side, so its radius is
                            ' siti + 3.
                            g.DrawArc(pan12, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, rak, taku)
                    End Select



                Case 1
                    ' Mode 1 ignores st and labels the measured angle rounded to whole degrees. A
                    ' result of exactly "90" switches to the square mark.
                    kaku = Math.Round(Math.Abs(tan2 - tan1)).ToString
                    If kaku = "90" Then
                        ' Right-angle square: one point siti along each ray, joined to a point
                        ' siti × 1.42 out on the 45° line between them, which is about √2 times
                        ' siti, the square's far corner. No arc or label is drawn in this case.
                        rkai = x2 + siti * Math.Cos(rak / 180.0F * Math.PI) 'この点から放射状に線を伸ばす
                        ruke = y2 + siti * Math.Sin(rak / 180.0F * Math.PI)
                        hendou = x2 + siti * 1.42 * Math.Cos((rak + 45.0F) / 180.0F * Math.PI) 'この点から放射状に線を伸ばす
                        rtoki = y2 + siti * 1.42 * Math.Sin((rak + 45.0F) / 180.0F * Math.PI)
                        rtokin1 = x2 + siti * Math.Cos(rak1 / 180.0F * Math.PI) '上弦の終点の座標を代入
                        rtokin2 = y2 + siti * Math.Sin(rak1 / 180.0F * Math.PI) '上弦の終点の座標を代入
                        g.DrawLine(pen2b, rkai, ruke, hendou, rtoki)                  '2つの直線を描く
                        g.DrawLine(pen2b, rtokin1, rtokin2, hendou, rtoki)                  '2つの直線を描く
                    Else
                        '角度の表示位置
                        rtokin1 = x2 + hiti * Math.Cos(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                        ' The label goes hiti px out along the bisector, shifted left 7.5 px per
                        ' character and up 15 px; "45" starts 15 px left of the bisector point.
                        rtokin2 = y2 + hiti * Math.Sin(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                        '原点に最も近い角度を表示
                        g.DrawString(kaku + "°", fnt1, Brushes.Black, rtokin1 - kaku.Length / 2 * 15, rtokin2 - 15)
                        Select Case sen '線の種類
                            Case 0
                            Case 1 To 4

                                g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                            Case 5 To 7
                                g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                                g.DrawArc(pan12, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, rak, taku)
                        End Select

                    End If


                Case 2
                    rtokin1 = x2 + hiti * Math.Cos(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                    rtokin2 = y2 + hiti * Math.Sin(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                    ' Italic label from st, shifted 5 px further left and 20 px up compared with
                    ' the degree labels.
                    g.DrawString(kaku, fntcc, Brushes.Black, rtokin1 - kaku.Length / 2 * 15 - 5, rtokin2 - 20)
                    '円弧を描く

                    Select Case sen '線の種類
                        Case 0
                        Case 1 To 4

                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                        Case 5 To 7
                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                            g.DrawArc(pan12, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, rak, taku)
                    End Select

                Case 3
                    ' Mode 3 compares st itself with "90", so the caller, not the measured angle,
                    ' decides whether the square appears.
                    kaku = st
                    If kaku = "90" Then
                        rkai = x2 + siti * Math.Cos(rak / 180.0F * Math.PI) 'この点から放射状に線を伸ばす
                        ruke = y2 + siti * Math.Sin(rak / 180.0F * Math.PI)
                        hendou = x2 + siti * 1.42 * Math.Cos((rak + 45.0F) / 180.0F * Math.PI) 'この点から放射状に線を伸ばす
                        rtoki = y2 + siti * 1.42 * Math.Sin((rak + 45.0F) / 180.0F * Math.PI)
                        rtokin1 = x2 + siti * Math.Cos(rak1 / 180.0F * Math.PI) '上弦の終点の座標を代入
                        rtokin2 = y2 + siti * Math.Sin(rak1 / 180.0F * Math.PI) '上弦の終点の座標を代入
                        g.DrawLine(pen2b, rkai, ruke, hendou, rtoki)                  '2つの直線を描く
                        g.DrawLine(pen2b, rtokin1, rtokin2, hendou, rtoki)                  '2つの直線を描く
                    Else
                        '角度の表示位置
                        rtokin1 = x2 + hiti * Math.Cos(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                        rtokin2 = y2 + hiti * Math.Sin(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                        '原点に最も近い角度を表示
                        g.DrawString(kaku + "°", fnt1, Brushes.Black, rtokin1 - kaku.Length / 2 * 15, rtokin2 - 15)
                        '円弧を描く

                        Select Case sen '線の種類
                            Case 0
                            Case 1 To 4

                                g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                            Case 5 To 7
                                g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                                g.DrawArc(pan12, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, rak, taku)
                        End Select

                    End If
                Case 4
                    kaku = st
                    rtokin1 = x2 + hiti * Math.Cos(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                    rtokin2 = y2 + hiti * Math.Sin(((rak + rak1) / 2.0F) / 180.0F * Math.PI)
                    ' Upright fntc label, shifted 10 px further left and not raised, so it sits at
                    ' or below the bisector point.
                    g.DrawString(kaku, fntc, Brushes.Black, rtokin1 - kaku.Length / 2 * 15 - 10, rtokin2)
                    '円弧を描く

                    Select Case sen '線の種類
                        Case 0
                        Case 1 To 4

                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                        Case 5 To 7
                            g.DrawArc(pan11, x2 - siti, y2 - siti, siti * 2, siti * 2, rak, taku)
                            g.DrawArc(pan12, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, rak, taku)
                    End Select

            End Select

        End If

        ' tan1 is returned after any full-turn adjustment, so dori(1) can lie outside -180 to 180.
        ' dori(3) is signed, positive when tan2 is clockwise of tan1.
        dori(1) = tan1 '左下
        dori(2) = tan2  '元
        dori(3) = tan2 - tan1 '計算式
        dori(4) = Math.Round(Math.Abs(tan2 - tan1))
        Return dori
    End Function

    ''' <summary>
    ''' Closes the four companion forms together with this one.
    ''' </summary>
    Private Sub Form31_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        My.Forms.Form32.Close()
        My.Forms.Form33.Close()
        My.Forms.Form34.Close()
        My.Forms.Form35.Close()
    End Sub
    ''' <summary>
    ''' Point dd px beyond (x2, y2) on the line from (x1, y1) through (x2, y2). kakudo points from
    ''' the second point to the first, and cos(180 - k) = -cos k, so the step leads away from the
    ''' first point. Example: (0,0), (100,0) and dd 50 give (150, 0).
    ''' </summary>
    Public Function Entyou(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal dd As Integer) As Integer()
        Dim ee1 As Integer
        Dim ff1 As Integer
        Dim kk(2) As Integer
        Dim kakudo As Single   '2点を結ぶ直線の角度
        '延長線上の点を求める

        kakudo = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        '点Bの座標は、中心座標を原点とした座標にコサインかけてX座標、サインかけてY座標を求める。
        ee1 = x2 + dd * Math.Cos((180.0F - kakudo) / 180.0F * Math.PI)
        ff1 = y2 - dd * Math.Sin((180.0F - kakudo) / 180.0F * Math.PI)
        kk(1) = ee1
        kk(2) = ff1
        Return kk
    End Function
    ''' <summary>
    ''' Typesets (bb fugo soto√naka) / sita on img4, copies it into img3 at (xx, yy), and returns
    ''' the drawn width in px. fugo 0 writes no sign, 1 plus, 2 minus, 3 plus-minus. A coefficient
    ''' soto of 1 is not written, and a zero bb is omitted.
    ''' </summary>
    Public Function ruto1(ByVal xx As Integer, ByVal yy As Integer, ByVal bb As Integer, ByVal fugo As Integer, ByVal soto As Integer, ByVal naka As Integer, ByVal sita As Integer) As Integer
        '分母の数値が分子より小さいとき
        Dim str1, str2 As String
        Dim max, min As Integer
        Dim str3 As String
        Dim rutoaa1 As String = soto.ToString
        Dim str5, ni As String
        Dim nax, sa, gcd As Integer
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)

        ' With naka = 1 the root equals 1. For fugo 1 or 2, soto is added to or subtracted from
        ' bb, the result is reduced with sita, and soto is cleared so no radical is drawn.
        If naka = 1 Then
            '中が１のときは約分できる。
            '符号
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case 2
                    bb = bb - soto
            End Select
            gcd = 1
            ' Largest common divisor of bb and sita up to 100, found by trying every i. Example:
            ' bb = 6 + 2 = 8 and sita = 4 have divisors 1, 2 and 4, so gcd is 4, leaving 2 over 1,
            ' drawn as a plain 2. With bb = 0 every i divides bb, so sita is divided by its own
            ' largest divisor up to 100.
            For i = 1 To 100
                If bb Mod i = 0 And sita Mod i = 0 Then
                    gcd = i
                End If
            Next
            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then
                str3 = ""
            Else
                str3 = bb.ToString
            End If
            soto = 0
        End If
        ' Recomputed on every call so str3 is set even when naka is not 1; an empty string
        ' suppresses a zero leading term.
        If bb = 0 Then
            str3 = ""
        Else
            str3 = bb.ToString
        End If
        str5 = naka.ToString
        ni = sita.ToString
        ' Denominator 1: everything goes on one line at y 13.
        If sita = 1 Then
            g4.DrawString(str3, fnt, Brushes.Black, 0, 13) '分子
            nax = str3.Length * 14
            If soto = 0 Then
                Select Case fugo
                    Case 0 '無記入
                    Case 1
                        nax = str3.Length * 14
                    Case 2
                        nax = str3.Length * 14
                    Case 3
                        '空白
                End Select
            Else
                Select Case fugo
                    Case 0 '無記入
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, nax, 13) '符号
                        nax = nax + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, nax, 13) '符号
                        nax = nax + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, nax, 10) '符号
                        g4.DrawString("-", fnt, Brushes.Black, nax, 19) '符号
                        nax = nax + 14
                End Select
                ' A coefficient of 1 is not written before the root, so 1√3 shows as √3.
                If soto = 1 Then
                    rutoaa1 = ""
                Else
                    rutoaa1 = soto.ToString
                    g4.DrawString(rutoaa1, fnt, Brushes.Black, nax, 13) '符号
                    nax = nax + rutoaa1.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, nax, 13) '符号
                nax = nax + 17
                g4.DrawString(str5, fnt, Brushes.Black, nax, 13) 'x
                ' Vinculum 1 px below the strip's top, from 5 px into the radicand to its end at
                ' 14 px per character.
                g4.DrawLine(pen1b, nax + 5, 14, nax + str5.Length * 14 + 5, 14) 'それぞれの2点を結ぶ直線を描く

                nax = nax + str5.Length * 14 + 5
            End If

        Else
            ' Plain fraction: the shorter of numerator and denominator is indented 7 px per
            ' character of difference, and the bar at y 26 spans the longer one.
            If soto = 0 Then
                If str3.Length <= ni.Length Then
                    g4.DrawString(ni, fnt, Brushes.Black, 0, 25) '下の分母
                    sa = (ni.Length - str3.Length) * 7 '分子と分母の差を求める。
                    g4.DrawString(str3, fnt, Brushes.Black, sa, 0) '上の分子
                    g4.DrawLine(pen1b, 3, 26, ni.Length * 14 + 3, 26)
                    nax = ni.Length * 14 + 1
                Else
                    sa = (str3.Length - ni.Length) * 7 '分子と分母の差を求める。
                    g4.DrawString(str3, fnt, Brushes.Black, 0, 0) '上の分子
                    g4.DrawString(ni, fnt, Brushes.Black, sa, 25) '下の分母
                    g4.DrawLine(pen1b, 3, 26, str3.Length * 14 + 3, 26)
                    nax = str3.Length * 14 + 1
                End If
            Else
                '前の数が１以外のとき
                '分数の上
                '分子の表示
                g4.DrawString(str3, fnt, Brushes.Black, 0, 0) '分子
                ' Compound numerator on the top line, in order: term, sign, coefficient, root and
                ' radicand, with nax tracking x.
                nax = str3.Length * 14
                '符号
                Select Case fugo
                    Case 0 '無記入
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, nax, 0) '符号
                        nax = nax + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, nax, 0) '符号
                        nax = nax + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, nax, -3) '符号
                        g4.DrawString("-", fnt, Brushes.Black, nax, 6) '符号
                        nax = nax + 14
                End Select
                If soto = 1 Then
                    rutoaa1 = ""
                Else
                    rutoaa1 = soto.ToString
                    g4.DrawString(rutoaa1, fnt, Brushes.Black, nax, 0) '符号
                    nax = nax + rutoaa1.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, nax, 0) '符号
                nax = nax + 17
                g4.DrawString(str5, fnt, Brushes.Black, nax, 0) 'x
                g4.DrawLine(pen1b, nax + 5, 1, nax + str5.Length * 14 + 5, 1)
                ' Fraction bar at y 26, spanning the whole numerator plus 2 px.
                g4.DrawLine(pen1b, 3, 26, nax + str5.Length * 14 + 5 + 2, 26)
                '分数の下(末項)
                sa = (nax + str5.Length * 14 + 5 + 2 - 3 - ni.Length * 14) / 2
                ' sa is half of the bar width left over after the denominator's 14 px per
                ' character. A bar ending at 100 with "4" gives (100 - 3 - 14) / 2 = 41.5, which
                ' rounds to 42.
                g4.DrawString(ni, fnt, Brushes.Black, sa, 25)
                nax = nax + str5.Length * 14 + 7
            End If
        End If
        ' A zero bb with no sign, naka 1 and sita 1 leaves nothing drawn above. In that case the
        ' original soto, captured in rutoaa1 before it was cleared, is written alone.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(rutoaa1, fnt, Brushes.Black, 0, 13) '符号
            nax = rutoaa1.Length * 14
        End If
        ' Copies the whole 400 by 50 strip, including its white background, so it covers anything
        ' already in that area of img3.
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return nax
    End Function

    ''' <summary>
    ''' Right-angle mark at (fx2, fy2): points 20 px along each ray, plus the fourth vertex of the
    ''' parallelogram they span, joined by two lines. Ray directions are stored as whole degrees.
    ''' Example: vertex (100, 100) with rays at 0° and 90° gives (120, 100), (100, 120) and corner
    ''' (120, 120).
    ''' </summary>
    Public Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim rx1, ry1, rx2, ry2 As Integer
        Dim rkakudo, rkakudo1 As Integer
        Dim syoa As Integer = 20
        rkakudo = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180.0 / Math.PI
        rkakudo1 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180.0 / Math.PI
        rx1 = fx2 + syoa * Math.Cos(rkakudo / 180 * Math.PI) '終点の座標を代入
        ry1 = fy2 + syoa * Math.Sin(rkakudo / 180 * Math.PI)
        rx2 = fx2 + syoa * Math.Cos(rkakudo1 / 180 * Math.PI) '終点の座標を代入
        ry2 = fy2 + syoa * Math.Sin(rkakudo1 / 180 * Math.PI)
        Dim rx3 As Integer = rx1 + rx2 - fx2
        Dim ry3 As Integer = ry1 + ry2 - fy2
        g.DrawLine(pen1b, rx1, ry1, rx3, ry3)    '2点を結ぶ直線を描く
        g.DrawLine(pen1b, rx2, ry2, rx3, ry3)
    End Sub
    ''' <summary>
    ''' Rotates (xx, yy, zz) about the z-axis through (xx0, yy0) by an degrees, leaving z unchanged.
    ''' The result is returned in elements 1 to 3, rounded to whole units.
    ''' </summary>
    Public Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim rx1, ry1, rz1 As Integer
        Dim txz(3) As Integer
        rx1 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        ry1 = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        rz1 = zz
        txz(1) = rx1
        txz(2) = ry1
        txz(3) = rz1
        Return txz
    End Function
    ''' <summary>
    ''' Rotates about the x-axis through (yy0, zz0): y and z turn, and x is kept.
    ''' </summary>
    Public Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ry2, rz2, rx2 As Integer
        Dim txz(3) As Integer
        ry2 = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        rz2 = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        rx2 = xx
        txz(1) = rx2
        txz(2) = ry2
        txz(3) = rz2
        Return txz
    End Function
    ''' <summary>
    ''' Rotates about the y-axis. The sine terms have the opposite sign to the other two, so with an
    ''' = 90 a point on +z moves to +x.
    ''' </summary>
    Public Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim rx3, rz3, ry3 As Integer
        Dim txz(3) As Integer
        rx3 = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        rz3 = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ry3 = yy
        txz(1) = rx3
        txz(2) = ry3
        txz(3) = rz3
        Return txz
    End Function
    ''' <summary>
    ''' Applies z by a3, then x by a1, then y by a2; the order changes the result. Each step rounds
    ''' to Integer, so an error of up to half a unit per step can build up.
    ''' </summary>
    Public Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim zt(3) As Integer
        Dim zt1(3) As Integer
        Dim zt2(3) As Integer
        zt = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        zt1 = xturn(xx0, yy0, zz0, zt(1), zt(2), zt(3), a1)
        zt2 = yturn(xx0, yy0, zz0, zt1(1), zt1(2), zt1(3), a2)
        Return zt2
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Problem 1, an hourglass: B(100, 530) and C(500, 530) are fixed, E and D are random on y =
    ''' 130, and A is where BD crosses CE. Triangles ABC and ADE are similar, so AE = AD × CA / BA.
    ''' Layouts are redrawn until that answer is whole and BA differs from CA. One of BA, AD, CA and
    ''' AE is then shown as x, and its value goes to monkotas(1).
    ''' </summary>
    Public Sub mon1()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tx, ty As Integer
        Dim k1x, k1y, k2x, k2y As Integer
        Dim cc(2) As Integer
        monnum = 1
        Dim len1, len2 As Integer '問題に書く長さ
        Dim kwcc As Integer
        Dim tokusu As Integer
        Dim kotae As Integer
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' kwcc is pixels per centimetre. Senatai divides pixel lengths by it, so 250 px shows as
        ' 10 cm when kwcc is 25.
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            ' After 50 rejected layouts a new scale is drawn and the count restarts, which changes
            ' every measured length for the following tries.
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            ' B and C are reset on every pass together with the random points, so each retry
            ' starts from the same base.
            x(1) = 100
            y(1) = 530
            x(2) = 500
            y(2) = 530
            x(3) = rnd.Next(100, 300)
            y(3) = 130

            ' D must lie more than 100 px right of E. E is below 300, so the range up to 499
            ' always leaves room for that.
            Do
                x(4) = rnd.Next(x(3), 500)
            Loop While x(4) - x(3) <= 100

            y(4) = y(3)
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            ' A is the crossing of BD and CE.
            x(5) = cc(1)
            y(5) = cc(2)
            ' Mode 1 with write False only measures, giving BA, AD and CA in whole centimetres at
            ' the current scale. The string argument is not read in this mode.
            len1 = Senatai(x(1), y(1), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            tokusu = Senatai(x(2), y(2), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            i = i + 1
        Loop Until (len2 * tokusu) Mod len1 = 0 And len1 <> tokusu
        ' Example: BA 20, AD 10 and CA 16 give AE = 8. The loop condition guarantees the division
        ' is exact.
        kotae = (len2 * tokusu) / len1
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(5) + 5, y(5) - 10)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 30, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 5, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 5, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(3) - 30, y(3) - 20)
        ' BD, CE, and the two parallels BC and ED.
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        'どの線の長さを書かないか　ランダムに決める
        Select Case rnd.Next(0, 4)
            ' Each case labels three known sides and puts x on the fourth; the stored answer is
            ' the hidden side's value. syurui chooses which side each curve bows to.
            Case 0
                '長さを表示する。
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, "x", False, 2, True)
                monkotas(1) = len1.ToString
            Case 1
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, "x", False, 2, True)
                monkotas(1) = len2.ToString
            Case 2
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, "x", False, 2, True)
                monkotas(1) = tokusu.ToString
            Case 3
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, "x", False, 2, True)
                monkotas(1) = kotae.ToString
        End Select
        ' PictureBox1 holds this same Bitmap object, so the question text drawn next becomes part
        ' of it. Button8 copies img only after the generator returns, so the copy includes the
        ' text.
        PictureBox1.Image = img
        Dim mo As String = "　下図でED//BCのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "１．", 20)
        ' The question number goes at x 0 and the statement at x 25, wrapping at 20 full-width
        ' characters.
        gyou2(25, 0, mo, 20)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Problem 2: the hourglass turned over. E(100, 130) and D(500, 130) are fixed, and B and C are
    ''' random on y = 530. The same three lengths are measured, but AE may be a fraction: it is
    ''' reduced and, when not whole, shown in #a/b# markup.
    ''' </summary>
    Public Sub mon2()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tx, ty As Integer
        Dim k1x, k1y, k2x, k2y As Integer
        Dim cc(2) As Integer
        monnum = 2
        Dim len1, len2 As Integer '問題に書く長さ
        Dim kwcc As Integer
        Dim tokusu As Integer
        Dim kotae, mok, mon, p1 As Integer
        Dim no As String
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            ' B lies between 100 and 299, and C more than 100 px to its right but below 500.
            x(1) = rnd.Next(100, 300)
            y(1) = 530
            Do
                x(2) = rnd.Next(x(1), 500)
            Loop While x(2) - x(1) <= 100
            y(2) = y(1)
            x(3) = 100
            y(3) = 130
            x(4) = 500
            y(4) = 130
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            x(5) = cc(1)
            y(5) = cc(2)
            len1 = Senatai(x(1), y(1), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            tokusu = Senatai(x(2), y(2), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            i = i + 1
            kotae = (len2 * tokusu) / len1
            ' Reduces AD × CA over BA by their largest common divisor up to 100. Example: AD 10,
            ' CA 15 and BA 20 give 150/20, which reduces by 10 to 15/2. A layout is accepted once
            ' the reduced numerator is below 100 and BA differs from CA.
            mok = len2 * tokusu
            mon = len1
            p1 = 1
            For jj = 1 To 100
                If mok Mod jj = 0 And mon Mod jj = 0 Then
                    p1 = jj
                End If
            Next
            mok = mok / p1
            mon = mon / p1
        Loop Until mok < 100 And len1 <> tokusu
        ' Whole answers are stored as plain digits (the Integer converts implicitly). Others are
        ' stored as, for example, "#15/2#", which Senatai mode 2 and gyou23 draw stacked.
        If mon = 1 Then
            no = mok
        Else
            no = "#" + mok.ToString + "/" + mon.ToString + "#"
        End If
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(5) + 5, y(5) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 30, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 5, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 5, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(3) - 30, y(3) - 20)
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        'どの線の長さを書かないか　ランダムに決める
        Select Case rnd.Next(0, 4)
            Case 0
                '長さを表示する。
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, no, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, "x", False, 2, True)
                monkotas(2) = len1.ToString
            Case 1
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, no, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, "x", False, 2, True)
                monkotas(2) = len2.ToString
            Case 2
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, no, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, "x", False, 2, True)
                monkotas(2) = tokusu.ToString
            Case 3
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, "x", False, 2, True)
                monkotas(2) = no
        End Select
        PictureBox1.Image = img
        Dim mo As String = "　下図でED//BCのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "２．", 20)
        gyou2(25, 0, mo, 20)
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Problem 3: mon1's layout and acceptance test. The fourth length offered is the whole side CE
    ''' = CA + AE, drawn along E–C, alongside BA, AD and CA. A's letter is placed left of the
    ''' crossing.
    ''' </summary>
    Public Sub mon3()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim cc(2) As Integer
        monnum = 3
        Dim len1, len2 As Integer '問題に書く長さ
        Dim kwcc As Integer
        Dim tokusu As Integer
        Dim kotae, tokusu1 As Integer
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            x(1) = 100
            y(1) = 530
            x(2) = 500
            y(2) = 530
            x(3) = rnd.Next(100, 300)
            y(3) = 130
            Do
                x(4) = rnd.Next(x(3), 500)
            Loop While x(4) - x(3) <= 100
            y(4) = y(3)
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            x(5) = cc(1)
            y(5) = cc(2)
            len1 = Senatai(x(1), y(1), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            tokusu = Senatai(x(2), y(2), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            i = i + 1
        Loop Until (len2 * tokusu) Mod len1 = 0 And len1 <> tokusu
        kotae = (len2 * tokusu) / len1
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(5) - 45, y(5) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 30, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 5, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 5, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(3) - 30, y(3) - 20)
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        'どの線の長さを書かないか　ランダムに決める
        tokusu1 = tokusu + kotae
        ' tokusu1 is CE. Each case hides one of BA, AD, CA and CE, and monkotas(3) receives the
        ' hidden value.
        Select Case rnd.Next(0, 4)
            Case 0
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, "x", False, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 1, tokusu1.ToString, True, 2, True)
                monkotas(3) = len1.ToString
            Case 1
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 1, tokusu1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, "x", False, 2, True)
                monkotas(3) = len2.ToString
            Case 2
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 1, tokusu1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, "x", False, 2, True)
                monkotas(3) = tokusu.ToString
            Case 3
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 1, "x", False, 2, True)
                monkotas(3) = tokusu1.ToString
        End Select
        PictureBox1.Image = img
        Dim mo As String = "　下図でED//BCのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "３．", 20)
        gyou2(25, 0, mo, 20)

    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Problem 4: mon2's layout with B and C random, but the third measured side is BC itself. The
    ''' answer DE = AD × BC / BA must be whole.
    ''' </summary>
    Public Sub mon4()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tx, ty As Integer
        Dim k1x, k1y, k2x, k2y As Integer
        Dim cc(2) As Integer
        monnum = 4
        Dim len1, len2 As Integer '問題に書く長さ
        Dim kwcc As Integer
        Dim tokusu As Integer
        Dim kotae As Integer
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            x(1) = rnd.Next(100, 300)
            y(1) = 530
            Do
                x(2) = rnd.Next(x(1), 500)
            Loop While x(2) - x(1) <= 100
            y(2) = y(1)
            x(3) = 100
            y(3) = 130
            x(4) = 500
            y(4) = 130
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            x(5) = cc(1)
            y(5) = cc(2)
            len1 = Senatai(x(1), y(1), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            ' Here tokusu is BC, measured from B to C, not CA.
            tokusu = Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, False, 1, False)
            i = i + 1
        Loop Until (len2 * tokusu) Mod len1 = 0 And len1 <> tokusu
        kotae = (len2 * tokusu) / len1
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(5) + 5, y(5) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 30, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 5, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 5, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(3) - 30, y(3) - 20)
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        'どの線の長さを書かないか　ランダムに決める
        Select Case rnd.Next(0, 4)
            Case 0
                '長さを表示する。
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, "x", False, 2, True)
                monkotas(4) = len1.ToString
            Case 1
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, "x", False, 2, True)
                monkotas(4) = len2.ToString
            Case 2
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, kotae.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, "x", False, 2, True)
                monkotas(4) = tokusu.ToString
            Case 3
                '長さを表示する。
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, len1.ToString, True, 2, True)
                Senatai(x(5), y(5), x(4), y(4), kwcc, 1, len2.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, "x", False, 2, True)
                monkotas(4) = kotae.ToString
        End Select
        PictureBox1.Image = img
        Dim mo As String = "　下図でED//BCのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "４．", 20)
        gyou2(25, 0, mo, 20)
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Problem 5: mon1's layout, measuring BC, ED and CA. AE = ED × CA / BC must be whole, and CE =
    ''' CA + AE.
    ''' </summary>
    Public Sub mon5()
        Dim x(20) As Integer
        Dim y(20) As Integer
        Dim tx, ty As Integer
        Dim k1x, k1y, k2x, k2y As Integer
        Dim cc(2) As Integer
        monnum = 5
        Dim len1, len2 As Integer '問題に書く長さ
        Dim kwcc As Integer
        Dim tokusu As Integer
        Dim kotae, tokusu1 As Integer
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            x(1) = 100
            y(1) = 530
            x(2) = 500
            y(2) = 530
            x(3) = rnd.Next(100, 300)
            y(3) = 130
            Do
                x(4) = rnd.Next(x(3), 500)
            Loop While x(4) - x(3) <= 100
            y(4) = y(3)
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(4), y(4), x(2), y(2), x(3), y(3))
            x(5) = cc(1)
            y(5) = cc(2)
            ' len1 is BC and len2 is ED, so the tested product is ED × CA over BC.
            len1 = Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(3), y(3), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            tokusu = Senatai(x(2), y(2), x(5), y(5), kwcc, 1, len1.ToString, False, 1, False)
            i = i + 1
        Loop Until (len2 * tokusu) Mod len1 = 0 And len1 <> tokusu
        kotae = (len2 * tokusu) / len1
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(5) - 45, y(5) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 30, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 5, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 5, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(3) - 30, y(3) - 20)
        g.DrawLine(pen2b, x(1), y(1), x(4), y(4))
        g.DrawLine(pen2b, x(2), y(2), x(3), y(3))
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        'どの線の長さを書かないか　ランダムに決める
        tokusu1 = tokusu + kotae
        ' The selector is the constant 3, so x is CE and tokusu1 is the stored answer.
        Select Case 3
            Case 0
                '長さを表示する。
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 2, tokusu1.ToString, True, 2, True)
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, "x", False, 2, True)
                monkotas(5) = len1.ToString
            Case 1
                '長さを表示する。
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 2, tokusu1.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, "x", False, 2, True)
                monkotas(5) = len2.ToString
            Case 2
                '長さを表示する。
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 2, tokusu1.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 2, "x", False, 2, True)
                monkotas(5) = tokusu.ToString
            Case 3
                '長さを表示する。
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(2), y(2), x(5), y(5), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(3), y(3), x(2), y(2), kwcc, 2, "x", False, 2, True)
                monkotas(5) = tokusu1.ToString
        End Select
        PictureBox1.Image = img
        Dim mo As String = "　下図でED//BCのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "５．", 20)
        gyou2(25, 0, mo, 20)
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Problem 6, a trapezoid: B(100, 530) and C(500, 530) are fixed, and A and D are random on y =
    ''' 130. A random horizontal line between y 180 and 479 meets BA at E and CD at F. With BA, EA,
    ''' AD and BC measured, EF = AD + EA × (BC - AD) / BA.
    ''' </summary>
    Public Sub mon6()
        Dim x(10) As Integer
        Dim y(10) As Integer
        Dim cc(2) As Integer
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5} 'ダッシュを描く
        'ヒントの絵をクリア
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        '問題をクリア
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Dim len1, len2, len3 As Integer '問題に書く長さ
        Dim tokusu1, tokusu2, tokusu3, tokusu4 As Integer
        Dim kwcc As Integer
        Dim tokusu As Integer
        Select Case rnd.Next(0, 6) '単位を設定
            Case 0
                kwcc = 5
            Case 1
                kwcc = 8
            Case 2
                kwcc = 10
            Case 3
                kwcc = 16
            Case 4
                kwcc = 20
            Case 5
                kwcc = 25
        End Select
        Dim i As Integer = 1
        Do
            If i > 50 Then
                Select Case rnd.Next(0, 6) '単位を設定
                    Case 0
                        kwcc = 5
                    Case 1
                        kwcc = 8
                    Case 2
                        kwcc = 10
                    Case 3
                        kwcc = 16
                    Case 4
                        kwcc = 20
                    Case 5
                        kwcc = 25
                End Select
                i = 1
            End If
            x(1) = 100
            y(1) = 530
            x(2) = 500
            y(2) = 530
            x(3) = rnd.Next(100, 300)
            y(3) = 130
            Do
                x(4) = rnd.Next(x(3), 500)
            Loop While x(4) - x(3) <= 100
            y(4) = y(3)
            x(7) = 100
            y(7) = rnd.Next(180, 480)
            x(8) = 500
            y(8) = y(7)
            '交点を求める 2点目はA
            cc = Kouten(x(1), y(1), x(3), y(3), x(7), y(7), x(8), y(8))
            ' E lies on BA and F on CD, both on the horizontal line through y(7).
            x(5) = cc(1)
            y(5) = cc(2)
            cc = Kouten(x(2), y(2), x(4), y(4), x(7), y(7), x(8), y(8))
            x(6) = cc(1)
            y(6) = cc(2)
            ' BA, EA, AD and BC, each in whole centimetres at the current scale.
            len1 = Senatai(x(1), y(1), x(3), y(3), kwcc, 1, len1.ToString, False, 1, False)
            len2 = Senatai(x(5), y(5), x(3), y(3), kwcc, 1, len1.ToString, False, 1, False)
            tokusu = Senatai(x(3), y(3), x(4), y(4), kwcc, 1, len1.ToString, False, 1, False)
            len3 = Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len1.ToString, False, 1, False)
            ' tokusu1 is BC - AD. A layout is accepted when EA × tokusu1 is divisible by BA and AD
            ' differs from BC.
            tokusu1 = len3 - tokusu
            i = i + 1
        Loop Until (len2 * tokusu1) Mod len1 = 0 And tokusu <> len3
        ' Example: BA 20, EA 5, AD 10 and BC 30 give tokusu1 20, tokusu2 5, EF 15 and BE 15.
        tokusu2 = (len2 * tokusu1) / len1 '三角形BC           2022.07.14訂正 BC-CD
        tokusu3 = tokusu2 + tokusu 'AD
        tokusu4 = len1 - len2 'BE
        '図形を描く
        g.DrawString("A", fntc, Brushes.Black, x(3) - 35, y(3) - 20)
        g.DrawString("B", fntc, Brushes.Black, x(1) - 35, y(1) - 20)
        g.DrawString("C", fntc, Brushes.Black, x(2) - 0, y(2) - 20)
        g.DrawString("D", fntc, Brushes.Black, x(4) - 0, y(4) - 20)
        g.DrawString("E", fntc, Brushes.Black, x(5) - 35, y(5) - 20)
        g.DrawString("F", fntc, Brushes.Black, x(6) - 0, y(6) - 20)
        g.DrawLine(pen2b, x(1), y(1), x(2), y(2))
        g.DrawLine(pen2b, x(3), y(3), x(4), y(4))
        g.DrawLine(pen2b, x(1), y(1), x(3), y(3))
        g.DrawLine(pen2b, x(2), y(2), x(4), y(4))
        g.DrawLine(pen2b, x(5), y(5), x(6), y(6))
        ' The selector is the constant 4, so x is EF and tokusu3 is the stored answer. The other
        ' labels show BC, AD, BE and EA.
        Select Case 4
            Case 0
                ''長さを表示する。
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, tokusu.ToString, True, 2, True) 'DE=CD
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, tokusu4.ToString, True, 2, True) 'BE=BC-EC
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, len2.ToString, True, 2, True) 'EC
                Senatai(x(5), y(5), x(6), y(6), kwcc, 2, tokusu3.ToString, True, 2, True) 'AD
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, "x", False, 2, True)
                monkotas(6) = len3.ToString
            Case 1
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len3.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, tokusu4.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(5), y(5), x(6), y(6), kwcc, 2, tokusu3.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, "x", False, 2, True)
                monkotas(6) = tokusu.ToString
            Case 2
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len3.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(5), y(5), x(6), y(6), kwcc, 2, tokusu3.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, "x", False, 2, True)
                monkotas(6) = tokusu4.ToString
            Case 3
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len3.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, tokusu4.ToString, True, 2, True)
                Senatai(x(5), y(5), x(6), y(6), kwcc, 2, tokusu3.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, "x", False, 2, True)
                monkotas(6) = len2.ToString
            Case 4
                Senatai(x(1), y(1), x(2), y(2), kwcc, 1, len3.ToString, True, 2, True)
                Senatai(x(3), y(3), x(4), y(4), kwcc, 2, tokusu.ToString, True, 2, True)
                Senatai(x(1), y(1), x(5), y(5), kwcc, 2, tokusu4.ToString, True, 2, True)
                Senatai(x(5), y(5), x(3), y(3), kwcc, 2, len2.ToString, True, 2, True)
                Senatai(x(5), y(5), x(6), y(6), kwcc, 2, "x", False, 2, True)
                monkotas(6) = tokusu3.ToString
        End Select
        PictureBox1.Image = img
        Dim mo As String = "　下図でAD//BC//EFのとき，xの長さを求めなさい。"
        '問題を印刷 q
        gyou2(0, 0, "６．", 20)
        gyou2(25, 0, mo, 20)

    End Sub

    ''' <summary>
    ''' Shows the answer to the last generated problem in img3. The problem number goes at y 10,
    ''' then "x=", the stored answer and "cm" are written through gyou23, wrapping at 15 full-width
    ''' characters. gyou23's 12 px offset puts that line at y 49.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim hns As Integer = 10
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, hns)
                ' For example, monkotas(1) = "8" shows "x=8" followed by cm, and a fractional
                ' answer such as "#15/2#" is stacked by gyou23.
                gyou23(0, hns - 13 + 40, "x=" + monkotas(1) + "@cm@", 15)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, hns)
                gyou23(0, hns - 13 + 40, "x=" + monkotas(2) + "@cm@", 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, hns)
                gyou23(0, hns - 13 + 40, "x=" + monkotas(3) + "@cm@", 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, hns)
                gyou23(0, hns - 13 + 40, "x=" + monkotas(4) + "@cm@", 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, hns)
                gyou23(0, hns - 13 + 40, "x=" + monkotas(5) + "@cm@", 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, hns)
                gyou23(0, hns - 13 + 40, "x=" + monkotas(6) + "@cm@", 15)
        End Select
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' Builds the full sheet. It runs the generators in the order 1, 4, 2, 5, 3, 6 and copies img
    ''' into canvas after each, because the next generator clears img. Rows start at y 0, 645 and
    ''' 1290, columns at x 25 and 675, with a divider at x 650. Afterwards monnum is 6 and monkotas
    ''' holds all six answers.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        My.Forms.Form32.Close()
        My.Forms.Form33.Close()
        Dim siti As Integer = 0
        mon1()
        gc.DrawImage(img, 25, siti, 600, 600)
        mon4()
        gc.DrawImage(img, 675, siti, 600, 600)
        siti = 645
        mon2()
        gc.DrawImage(img, 25, siti, 600, 600)
        mon5()
        gc.DrawImage(img, 675, siti, 600, 600)

        siti = 1290
        mon3()
        gc.DrawImage(img, 25, siti, 600, 600)
        mon6()
        gc.DrawImage(img, 675, siti, 600, 600)
        gc.DrawLine(pen1b, 650, 0, 650, 1935)
        My.Forms.Form32.PictureBox1.Image = canvas '問題を表示
        My.Forms.Form32.Show() '問題用紙を表示
        My.Forms.Form33.Show() '答え用紙を表示
    End Sub

    ''' <summary>
    ''' Opens the explanation form for the last problem: Form34 for problems 1 to 5 and Form35 for
    ''' problem 6. Any other monnum, including 0 before the first problem, opens nothing.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim kwdlg As Integer
        Select Case monnum
            Case 1 To 5
                My.Forms.Form34.Close()
                My.Forms.Form34.Show()
            Case 6
                My.Forms.Form35.Close()
                My.Forms.Form35.Show()
        End Select
    End Sub


    ''' <summary>
    ''' On click, after a yes/no prompt, puts PictureBox1's image on the clipboard. The True
    ''' argument keeps the data available after the application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim x As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If x = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub


End Class
