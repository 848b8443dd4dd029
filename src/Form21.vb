' Generates random problems on a triangle ABC cut by a segment DE parallel to BC. Each mon routine
' picks a pixels-per-cm scale, places the points, finds D and E with Kouten, and retries until the
' lengths in whole units make the unknown an integer. The figure, the curved length labels from
' Senatai or Senatailong and the question text from gyou2 all go into the shared bitmap img, and
' the answer goes into monkotas at the slot kept in monnum. Button7 writes that answer into img3
' through gyou23. Button8 runs all six generators and copies img into canvas after each one,
' because the next call clears it.
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D
Public Class Form21

    ''' <summary>
    ''' Sheet built by Button8: six 600×600 figures in two columns at x 25 and 675 and three rows
    ''' 645 px apart, so the height 1935 equals 3 × (600 + 45). It is drawn through gc and then
    ''' handed to Form22's PictureBox1.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1300, 1935) 'キャンバスを作成する
    Public gc As Graphics = Graphics.FromImage(canvas) ' 新しいキャンバスを Graphics クラスへ変換する

    ''' <summary>
    ''' Working figure bitmap. Each mon routine fills it white, draws the triangle, labels and
    ''' question text through g, and assigns it to PictureBox1. The next mon call wipes it again, so
    ''' Button8 copies it out straight after each call. Senatai, Kakudo and the other drawing
    ''' helpers also draw through g.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(600, 600) 'キャンバスを作成する
    Dim g As Graphics = Graphics.FromImage(img) ' 新しいキャンバスを Graphics クラスへ変換する
    Dim img2 As Bitmap = New Bitmap(440, 540) 'キャンバスを作成する
    Dim g2 As Graphics = Graphics.FromImage(img2) ' 新しいキャンバスを Graphics クラスへ変換する
    ''' <summary>
    ''' Answer picture shown in PictureBox3. The mon routines whiten it so an earlier answer does
    ''' not sit beside a new figure. Button7 writes into it through gyou23 and g3, and ruto1 pastes
    ''' its img4 strip onto it.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(245, 282) 'キャンバスを作成する
    Dim g3 As Graphics = Graphics.FromImage(img3)

    ''' <summary>
    ''' Scratch strip for ruto1. It is whitened at the start of every call, filled through g4, then
    ''' copied whole onto img3. The full 400×50 area at the target point of img3 is therefore
    ''' overwritten, white background included.
    ''' </summary>
    Dim img4 As Bitmap = New Bitmap(400, 50) 'キャンバスを作成する
    Dim g4 As Graphics = Graphics.FromImage(img4)


    Dim pic As Bitmap = New Bitmap(600, 600) 'キャンバスを作成する
    Dim pg As Graphics = Graphics.FromImage(pic)


    ''' <summary>
    ''' fntcc, italic, sets lowercase letters such as x in gyou2, gyou23 and the length labels. fnt
    ''' is the body font of gyou2, gyou23 and ruto1, and fntt holds the small superscript 2 and 3.
    ''' fnt1 carries the labels of Senatai, Senatailong and Kakudo, and fntc the vertex letters A to
    ''' E and Kakudo's hyouji 4 text.
    ''' </summary>
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16) 'フォントを設定する
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Plain black pens by width. Kakudo maps sen 1 to 4 onto pen1b to pen4b. The figure sides and
    ''' the root overlines of Senatai labels use pen2b. Fraction bars, the perpendicular marks of
    ''' twoone and the mark of rkaku3 use pen1b.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New System.Drawing.Pen(Color.Black, 1)
    ''' <summary>
    ''' Shared pen for the measurement curves. Senatai and Senatailong set its dash pattern on every
    ''' call before drawing, so the curve style does not depend on which function ran last.
    ''' </summary>
    Dim npen As Pen = New Pen(Color.Black, 1) 'ペンの作成
    Dim pen2bh As Pen = New Pen(Color.Black, 2)
    Dim pen1r As Pen = New Pen(Color.Red, 1)
    ''' <summary>
    ''' One generator for the whole form, reused so that successive problems differ. Next(a, b)
    ''' returns a value from a up to b − 1, so Next(0, 6) picks one of six scales and Next(0, 4) one
    ''' of four variants.
    ''' </summary>
    Dim rnd As Random = New Random()
    ''' <summary>
    ''' monnum is set to 1 to 6 by the matching mon routine and read by Button7 to choose which
    ''' stored answer to write. After Button8 it holds 6, because mon6 runs last.
    ''' </summary>
    Public monkota(30), monnum As Integer
    ''' <summary>
    ''' Answer strings by problem number. mon1 to mon6 each write only their own slot, 1 to 6, with
    ''' the value hidden behind the label x. Button7 reads the slot named by monnum.
    ''' </summary>
    Public monkotas(30) As String



    ''' <summary>
    ''' Counts the bytes of a string in Shift_JIS. gyou2 and gyou23 compare this with the character
    ''' count to tell half-width from full-width characters: a Latin letter is one byte for one
    ''' character, while a kana or kanji is two bytes.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        '変数宣言
        Dim iLength As Integer
        'Shift JISで、バイト数を数える
        iLength = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
        LenB = iLength
    End Function
    '関数名 ： Right（文字列右端から任意ビット数文字列を取得）
    '相当VBA：Right
    '機能   ：文字列右端から任意ビット数文字列を取得する
    '機能説明   ：文字列をＳｔｒｉｎｇ型で取得する
    '　　  　　：右端から任意のビット数を取得する数値です。
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Takes the last iLength characters, or the whole string when iLength exceeds its length.
        ' Example: sRight("abcde", 2) gives "de", and sRight("ab", 5) gives "ab".
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function

    '関数名 ： Left（文字列左端から任意ビット数文字列を取得）
    '相当VBA：Left
    '機能   ：文字列左端から任意ビット数文字列を取得する
    '機能説明   ：文字列をＳｔｒｉｎｇ型で取得する
    '　　  　　：左端から任意のビット数を取得する数値です。
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Takes the first iLength characters, or the whole string when iLength exceeds its length.
        ' Example: sLeft("abcde", 2) gives "ab".
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' Line spacing in pixels: each wrap moves yy down by 40.
        Dim sita = 40
        Dim syugi As Integer
        Dim totyu As Integer
        Dim syome As Integer
        Dim mae As String
        ' Text is drawn 12 px below the given yy. Lowercase letters are then raised 6 px and
        ' fraction numerators 12 px relative to this baseline.
        yy = 12 + yy
        totyu = 0
        syugi = 0
        Dim p As Integer
        ' The loop runs once per character of st as it was on entry, and every pass removes the
        ' first character at the bottom. A markup group such as &12& consumes several characters
        ' in one pass, so the branches that parse groups append spaces to st. The passes left over
        ' then draw those spaces instead of running out of string.
        For j As Integer = 1 To st.Length
            ' A lowercase Latin letter is drawn italic and 6 px higher. m and w take 22 px, every
            ' other letter 15 px, and each counts as one half-width unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + totyu, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    totyu = totyu + 22
                Else
                    totyu = totyu + 15
                End If
                syugi = syugi + 1
            Else
                ' ~ draws a small 3 just to the right as a cube exponent and advances 12 px; ^
                ' further down does the same with 2.
                If Strings.Left(st, 1) = "~" Then
                    g.DrawString("3", fntt, Brushes.Black, xx + totyu + 3, yy)
                    totyu = totyu + 12
                    syugi = syugi + 1
                Else
                    ' &text& draws a root sign, the text 19 px after it, and a line above the
                    ' text. Example: &12& draws √ and then 12, advances 2 × 16 + 24 = 56 px, and
                    ' draws the overline along the last 32 px, from 24 to 56 px past the start.
                    ' The group counts as its length + 1 half-width units.
                    If Strings.Left(st, 1) = "&" Then
                        Dim mozi As String
                        ' Once the opening mark is cut off, p is the index of the closing mark and
                        ' mae the text between. st is then cut so it starts at the closing mark,
                        ' which the removal at the bottom of the loop drops. The appended spaces,
                        ' three here plus length + 2 below, keep the fixed-count loop supplied.
                        st = st.Remove(0, 1) + "   "
                        ' A group without its closing mark gives p = −1, and Strings.Left raises
                        ' an exception for a negative length.
                        p = st.IndexOf("&")
                        mae = Strings.Left(st, p)
                        Dim hh = ""
                        For h = 1 To mae.Length + 2
                            hh = hh + " "
                        Next
                        st = st.Remove(0, p) + hh

                        g.DrawString("√", fnt, Brushes.Black, xx + totyu + 3, yy)
                        g.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3 + 19, yy)
                        totyu = totyu + mae.Length * 16 + 24
                        syugi = syugi + mae.Length + 1
                        g.DrawLine(pen1b, xx + totyu - mae.Length * 16, yy + 1, xx + totyu, yy + 1)
                    Else
                        ' @text@ draws the text upright in the body font as one unit, 16 px per
                        ' character, without the italic treatment a lowercase letter would get.
                        ' Button7's answer line passes the unit as @cm@, so it prints upright
                        ' instead of italic.
                        If Strings.Left(st, 1) = "@" Then
                            Dim mozi As String
                            st = st.Remove(0, 1) + "   "
                            p = st.IndexOf("@")
                            mae = Strings.Left(st, p)
                            Dim hh = ""
                            For h = 1 To mae.Length + 2
                                hh = hh + " "
                            Next
                            st = st.Remove(0, p) + hh
                            g.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3, yy)
                            totyu = totyu + mae.Length * 16
                            syugi = syugi + mae.Length
                        Else
                            ' §text§ draws the text and then a small arc above it, counting one
                            ' unit per character.
                            If Strings.Left(st, 1) = "§" Then
                                Dim mozi As String
                                st = st.Remove(0, 1) + "   "
                                p = st.IndexOf("§")
                                mae = Strings.Left(st, p)
                                Dim hh = ""
                                For h = 1 To mae.Length + 2
                                    hh = hh + " "
                                Next
                                st = st.Remove(0, p) + hh
                                g.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3, yy)
                                totyu = totyu + mae.Length * 16
                                syugi = syugi + mae.Length
                                ' After the advance, xx + totyu − length × 8 is the middle of the
                                ' text, and the 24×10 box starts 8 px left of it. The sweep from
                                ' 185° through 170° covers the top half of the ellipse, because
                                ' GDI+ angles run clockwise from the x axis with y pointing down.
                                g.DrawArc(pen1b, xx + totyu - mae.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                            Else
                                ' Æ stands for ±: a + with a - drawn 10 px below it. It counts as
                                ' one half-width unit and 17 px.
                                If Strings.Left(st, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, xx + totyu + 3, yy - 2)
                                    g.DrawString("-", fnt, Brushes.Black, xx + totyu + 3, yy + 8)
                                    totyu = totyu + 17
                                    syugi = syugi + 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, xx + totyu + 3, yy)
                                        totyu = totyu + 12
                                        syugi = syugi + 1
                                    Else
                                        ' #a/b# is a fraction with numerator a and denominator b.
                                        ' It is parsed like the groups above but split at the /.
                                        ' Example: #3/4# sets fni to 3 and fnb to 4, and leaves st
                                        ' starting at the closing #, which the bottom removal
                                        ' drops. Both appended pads keep the loop supplied.
                                        If Strings.Left(st, 1) = "#" Then
                                            Dim fni, fnb As String
                                            st = st.Remove(0, 1) + " "
                                            p = st.IndexOf("/")
                                            fni = Strings.Left(st, p)
                                            st = st.Remove(0, p + 1) + "   　  "
                                            p = st.IndexOf("#")
                                            fnb = Strings.Left(st, p)
                                            st = st.Remove(0, p) + "    　 "
                                            ' A zero numerator prints a single 0 and no bar,
                                            ' whatever the denominator.
                                            If fni = "0" Then
                                                g.DrawString("0", fnt, Brushes.Black, xx + totyu, yy)
                                                totyu = totyu + 15
                                                syugi = syugi + 1
                                            Else
                                                ' A denominator of 1 prints the numerator inline at
                                                ' 15 px per character, with no bar.
                                                If fnb = "1" Then
                                                    g.DrawString(fni, fnt, Brushes.Black, xx + totyu, yy)
                                                    totyu = totyu + fni.Length * 15
                                                    syugi = syugi + fni.Length
                                                Else
                                                    ' Shorter numerator: it is centred over the
                                                    ' denominator by 7 px per character of difference,
                                                    ' sits 12 px above the baseline, and the denominator
                                                    ' sits 11 px below. Example: #1/12# gives ido 7 and
                                                    ' syo = 2 × 13 + 5 = 31. The bar runs from 5 to 38
                                                    ' px at 13 px below the baseline, and the layout
                                                    ' advances 43 px and 3 half-width units.
                                                    If fni.Length < fnb.Length Then
                                                        Dim ido As Integer = (fnb.Length - fni.Length) * 7
                                                        g.DrawString(fni, fnt, Brushes.Black, xx + totyu + 5 + ido, yy - 12)
                                                        g.DrawString(fnb, fnt, Brushes.Black, xx + totyu + 5, 23 + yy - 12)
                                                        Dim syo As Integer = fnb.Length * 13 + 5
                                                        g.DrawLine(pen1b, xx + totyu + 5, 25 + yy - 12, xx + totyu + syo + 7, 25 + yy - 12)
                                                        totyu = totyu + syo + 7 + 5
                                                        syugi = syugi + fnb.Length + 1
                                                    Else
                                                        ' A numerator as long as or longer than the
                                                        ' denominator is drawn one character at a time at 14
                                                        ' px, so a root sign can start an overline and Æ can
                                                        ' become ±. ido centres the denominator under it.
                                                        ' tasu and plus widen the layout by 2 and 6 px when
                                                        ' a root is present.
                                                        Dim ido As Integer = (fni.Length - fnb.Length) * 7
                                                        Dim ido2 As Integer = xx + totyu + 5
                                                        Dim plus As Integer = 0
                                                        Dim plus2 As Integer = 0
                                                        Dim plus3 As Integer = 0
                                                        Dim tasu As Integer = 0
                                                        Dim minus As Integer = 0
                                                        ' Worked example for #√3+1/2#, with x0 the first
                                                        ' drawing position: √ sets the overline start to x0
                                                        ' + 20. The 3 goes at x0 + 17, the + at x0 + 31,
                                                        ' which records minus = x0 + 36, and the 1 at x0 +
                                                        ' 45. The overline then runs from x0 + 20 to x0 +
                                                        ' 36, over the 3 only. The 2 is drawn at x0 + 23,
                                                        ' and the bar runs from x0 to x0 + 65.
                                                        For k = 0 To fni.Length - 1
                                                            If fni.Substring(k, 1) = "√" Then
                                                                g.DrawString("√", fnt, Brushes.Black, ido2, yy - 12)
                                                                plus2 = ido2 + 15 + 5
                                                                ido2 = ido2 + 15 + 2
                                                                plus = 6
                                                                tasu = 2
                                                            Else
                                                                If fni.Substring(k, 1) = "Æ" Then
                                                                    g.DrawString("+", fnt, Brushes.Black, ido2, yy - 14)
                                                                    g.DrawString("-", fnt, Brushes.Black, ido2, yy - 4)
                                                                    ido2 = ido2 + 14
                                                                Else
                                                                    g.DrawString(fni.Substring(k, 1), fnt, Brushes.Black, ido2, yy - 12)
                                                                    ido2 = ido2 + 14
                                                                End If
                                                                ' After a root, each + or - moves minus to just
                                                                ' before that sign. The overline therefore stops at
                                                                ' the last sign after the root rather than running
                                                                ' to the end of the numerator.
                                                                If plus = 6 Then
                                                                    If fni.Substring(k, 1) = "+" Or fni.Substring(k, 1) = "-" Then
                                                                        minus = ido2 + 5 - 14
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        ' With a root present, the overline ends at the
                                                        ' recorded sign if there was one, otherwise 5 px
                                                        ' past the last character. It lies at yy − 11, at
                                                        ' the top of the numerator text drawn at yy − 12.
                                                        If plus = 6 Then
                                                            plus3 = ido2 + 5
                                                            If plus3 > minus And minus > 0 Then
                                                                g.DrawLine(pen1b, plus2, yy - 11, minus, yy - 11)
                                                            Else
                                                                g.DrawLine(pen1b, plus2, yy - 11, plus3, yy - 11)
                                                            End If
                                                        End If
                                                        g.DrawString(fnb, fnt, Brushes.Black, xx + totyu + 5 + ido + tasu, 23 + yy - 12)
                                                        ' The bar is 13 px per numerator character plus 5,
                                                        ' extended by plus when a root widened the
                                                        ' numerator. The advance adds 12 px of spacing after
                                                        ' it, and syugi grows by length + 1.
                                                        Dim syo As Integer = fni.Length * 13 + 5
                                                        g.DrawLine(pen1b, xx + totyu + 5, 25 + yy - 12, xx + totyu + syo + 7 + plus, 25 + yy - 12)
                                                        totyu = totyu + syo + 7 + 5 + plus
                                                        syugi = syugi + fni.Length + 1

                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Any other character is drawn in the body font, and
                                            ' its Shift_JIS byte count decides its width. One byte
                                            ' means half-width: 14 px and one unit. More bytes
                                            ' mean full-width: 28 px and two units.
                                            g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + totyu, yy)
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                totyu = totyu + 14
                                                syugi = syugi + 1
                                            Else
                                                ' ° falls in the full-width branch but is narrow, so
                                                ' it advances only 12 px while still counting two
                                                ' units.
                                                If Strings.Left(st, 1) = "°" Then
                                                    totyu = totyu + 12
                                                Else
                                                    totyu = totyu + 28
                                                End If
                                                syugi = syugi + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wrap test after each character: the line ends when it holds su full-width characters
            ' (su × 2 half-width units) or passes su × 27 px. With su 20 that is 40 units or 540
            ' px. Nineteen kanji and one half-width character use 39 units but 19 × 28 + 14 = 546
            ' px, so the pixel limit ends that line first.
            If syugi >= su * 2 Or totyu > 27 * su Then
                ' If the character after the current one is 。, ，, , or ｡, it is drawn at the end
                ' of the current line instead of opening the next. The current character is
                ' removed here and the punctuation by the removal below. The appended space makes
                ' up for the extra character consumed.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + totyu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                syome = totyu
                syugi = 0
                ' The next line starts at xx again, 40 px lower, and the half-width count starts
                ' over.
                yy = yy + sita
                totyu = 0
            End If
            ' Drops the character just handled. For a markup group, st now starts at the closing
            ' mark, so this removes that mark.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2 in every branch, but it draws on g3, the answer picture, instead
    ''' of g, so a change to the markup in one does not reach the other. Button7 calls it with su
    ''' 15, so answer lines wrap at 30 half-width units or past 405 px.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim sita = 40
        Dim syugi As Integer
        Dim totyu As Integer
        Dim syome As Integer
        Dim mae As String
        yy = 12 + yy
        totyu = 0
        syugi = 0
        Dim p As Integer
        ' Trace for Button7's "x=12@cm@". The italic x takes 15 px, and = and the digits 1 and 2
        ' take 14 px each, reaching 57. Then @cm@ draws cm at 57 + 3 px and advances 32, for 89 px
        ' in all. Those five passes leave three of the eight for the padding spaces.
        For j As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + totyu, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    totyu = totyu + 22
                Else
                    totyu = totyu + 15
                End If
                syugi = syugi + 1
            Else
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + totyu + 3, yy)
                    totyu = totyu + 12
                    syugi = syugi + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        Dim mozi As String
                        st = st.Remove(0, 1) + "   "
                        p = st.IndexOf("&")
                        mae = Strings.Left(st, p)
                        Dim hh = ""
                        For h = 1 To mae.Length + 2
                            hh = hh + " "
                        Next
                        st = st.Remove(0, p) + hh

                        g3.DrawString("√", fnt, Brushes.Black, xx + totyu + 3, yy)
                        g3.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3 + 19, yy)
                        totyu = totyu + mae.Length * 16 + 24
                        syugi = syugi + mae.Length + 1
                        g3.DrawLine(pen1b, xx + totyu - mae.Length * 16, yy + 1, xx + totyu, yy + 1)
                    Else
                        If Strings.Left(st, 1) = "@" Then
                            Dim mozi As String
                            st = st.Remove(0, 1) + "   "
                            p = st.IndexOf("@")
                            mae = Strings.Left(st, p)
                            Dim hh = ""
                            For h = 1 To mae.Length + 2
                                hh = hh + " "
                            Next
                            st = st.Remove(0, p) + hh
                            g3.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3, yy)
                            totyu = totyu + mae.Length * 16
                            syugi = syugi + mae.Length
                        Else
                            If Strings.Left(st, 1) = "§" Then
                                Dim mozi As String
                                st = st.Remove(0, 1) + "   "
                                p = st.IndexOf("§")
                                mae = Strings.Left(st, p)
                                Dim hh = ""
                                For h = 1 To mae.Length + 2
                                    hh = hh + " "
                                Next
                                st = st.Remove(0, p) + hh
                                g3.DrawString(mae, fnt, Brushes.Black, xx + totyu + 3, yy)
                                totyu = totyu + mae.Length * 16
                                syugi = syugi + mae.Length
                                g3.DrawArc(pen1b, xx + totyu - mae.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                            Else
                                If Strings.Left(st, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, xx + totyu + 3, yy - 2)
                                    g3.DrawString("-", fnt, Brushes.Black, xx + totyu + 3, yy + 8)
                                    totyu = totyu + 17
                                    syugi = syugi + 1
                                Else
                                    If Strings.Left(st, 1) = "^" Then
                                        g3.DrawString("2", fntt, Brushes.Black, xx + totyu + 3, yy)
                                        totyu = totyu + 12
                                        syugi = syugi + 1
                                    Else
                                        If Strings.Left(st, 1) = "#" Then
                                            Dim fni, fnb As String
                                            st = st.Remove(0, 1) + " "
                                            p = st.IndexOf("/")
                                            fni = Strings.Left(st, p)
                                            st = st.Remove(0, p + 1) + "   　  "
                                            p = st.IndexOf("#")
                                            fnb = Strings.Left(st, p)
                                            st = st.Remove(0, p) + "    　 "
                                            If fni = "0" Then
                                                g3.DrawString("0", fnt, Brushes.Black, xx + totyu, yy)
                                                totyu = totyu + 15
                                                syugi = syugi + 1
                                            Else
                                                If fnb = "1" Then
                                                    g3.DrawString(fni, fnt, Brushes.Black, xx + totyu, yy)
                                                    totyu = totyu + fni.Length * 15
                                                    syugi = syugi + fni.Length
                                                Else
                                                    If fni.Length < fnb.Length Then
                                                        Dim ido As Integer = (fnb.Length - fni.Length) * 7
                                                        g3.DrawString(fni, fnt, Brushes.Black, xx + totyu + 5 + ido, yy - 12)
                                                        g3.DrawString(fnb, fnt, Brushes.Black, xx + totyu + 5, 23 + yy - 12)
                                                        Dim syo As Integer = fnb.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + totyu + 5, 25 + yy - 12, xx + totyu + syo + 7, 25 + yy - 12)
                                                        totyu = totyu + syo + 7 + 5
                                                        syugi = syugi + fnb.Length + 1
                                                    Else
                                                        Dim ido As Integer = (fni.Length - fnb.Length) * 7
                                                        Dim ido2 As Integer = xx + totyu + 5
                                                        Dim plus As Integer = 0
                                                        Dim plus2 As Integer = 0
                                                        Dim plus3 As Integer = 0
                                                        Dim tasu As Integer = 0
                                                        Dim minus As Integer = 0
                                                        For k = 0 To fni.Length - 1
                                                            If fni.Substring(k, 1) = "√" Then
                                                                g3.DrawString("√", fnt, Brushes.Black, ido2, yy - 12)
                                                                plus2 = ido2 + 15 + 5
                                                                ido2 = ido2 + 15 + 2
                                                                plus = 6
                                                                tasu = 2
                                                            Else
                                                                If fni.Substring(k, 1) = "Æ" Then
                                                                    g3.DrawString("+", fnt, Brushes.Black, ido2, yy - 14)
                                                                    g3.DrawString("-", fnt, Brushes.Black, ido2, yy - 4)
                                                                    ido2 = ido2 + 14
                                                                Else
                                                                    g3.DrawString(fni.Substring(k, 1), fnt, Brushes.Black, ido2, yy - 12)
                                                                    ido2 = ido2 + 14
                                                                End If
                                                                If plus = 6 Then
                                                                    If fni.Substring(k, 1) = "+" Or fni.Substring(k, 1) = "-" Then
                                                                        minus = ido2 + 5 - 14
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        If plus = 6 Then
                                                            plus3 = ido2 + 5
                                                            If plus3 > minus And minus > 0 Then
                                                                g3.DrawLine(pen1b, plus2, yy - 11, minus, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, plus2, yy - 11, plus3, yy - 11)
                                                            End If
                                                        End If
                                                        g3.DrawString(fnb, fnt, Brushes.Black, xx + totyu + 5 + ido + tasu, 23 + yy - 12)
                                                        Dim syo As Integer = fni.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + totyu + 5, 25 + yy - 12, xx + totyu + syo + 7 + plus, 25 + yy - 12)
                                                        totyu = totyu + syo + 7 + 5 + plus
                                                        syugi = syugi + fni.Length + 1

                                                    End If
                                                End If
                                            End If
                                        Else
                                            g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + totyu, yy)
                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                totyu = totyu + 14
                                                syugi = syugi + 1
                                            Else
                                                If Strings.Left(st, 1) = "°" Then
                                                    totyu = totyu + 12
                                                Else
                                                    totyu = totyu + 28
                                                End If
                                                syugi = syugi + 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Here the limits are 30 units or 405 px, so a short answer line such as the 89 px
            ' example stays on one line.
            If syugi >= su * 2 Or totyu > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + totyu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                syome = totyu
                syugi = 0
                yy = yy + sita
                totyu = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    'ばつ円
    Function twoone(ax As Integer, ay As Integer, bx As Integer, by As Integer, cx As Integer, cy As Integer, kaku As Integer) As Integer()
        Dim bunbo As Integer
        Dim bunsi As Integer
        Dim kou(2) As Integer

        ' Foot of the perpendicular from C to line AB. With L² = |AB|², x = bx + t(ax − bx), where
        ' t = ((cx − bx)(ax − bx) + (cy − by)(ay − by)) / L², multiplied out over L². y then
        ' follows from the slope of AB through B. Example: A(0,0), B(100,100) and C(100,0) give
        ' bunbo 20000, bunsi 1,000,000 and the foot (50, 50).
        bunbo = (ay - by) ^ 2 + (ax - bx) ^ 2
        bunsi = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        kou(1) = bunsi / bunbo
        ' The y step divides by ax − bx, so AB must not be vertical. Both coordinates are rounded
        ' to whole pixels, and the result sits in indices 1 and 2.
        kou(2) = (ay - by) * (kou(1) - bx) / (ax - bx) + by

        ' kaku 0 only computes. kaku 1 also draws the segment from C to the foot with the 2 px
        ' pen, and 2 and 3 add a right-angle mark at the foot on one side or the other. Any other
        ' value returns the foot without drawing.
        Select Case kaku
            Case 0
                Return kou
            Case 1
                g.DrawLine(pen2b, cx, cy, kou(1), kou(2))
                Return kou
            Case 2
                g.DrawLine(pen2b, cx, cy, kou(1), kou(2))
                ' Direction from the foot toward C, in degrees. The mark has two 20 px arms, one
                ' along this direction and one turned 90°, meeting at a corner 20 × 1.41 px out at
                ' 45°, about the diagonal of a 20 px square.
                Dim Kautidouzi As Single = Math.Atan2(cy - kou(2), cx - kou(1)) / Math.PI * 180

                Dim atamaR As Integer = 20
                Dim atamaX As Integer = kou(1) + atamaR * Math.Cos(Kautidouzi / 180 * Math.PI)
                Dim atamaY As Integer = kou(2) + atamaR * Math.Sin(Kautidouzi / 180 * Math.PI)
                Dim senX As Integer = atamaR * Math.Cos((90 + Kautidouzi) / 180 * Math.PI)
                Dim senY As Integer = atamaR * Math.Sin((90 + Kautidouzi) / 180 * Math.PI)
                senX = kou(1) + senX
                senY = kou(2) + senY
                Dim ten3X As Integer = atamaR * 1.41 * Math.Cos((Kautidouzi + 45) / 180 * Math.PI)
                Dim ten3Y As Integer = atamaR * 1.41 * Math.Sin((Kautidouzi + 45) / 180 * Math.PI)
                ten3X = kou(1) + ten3X
                ten3Y = kou(2) + ten3Y
                g.DrawLine(pen1b, atamaX, atamaY, ten3X, ten3Y)
                g.DrawLine(pen1b, senX, senY, ten3X, ten3Y)
                Return kou

            ' Mirror image of case 2: the arm is turned −90° and the corner sits at −45°, which
            ' puts the square on the other side of the perpendicular.
            Case 3
                g.DrawLine(pen2b, cx, cy, kou(1), kou(2))
                Dim Kautidouzi As Single = Math.Atan2(cy - kou(2), cx - kou(1)) / Math.PI * 180

                Dim atamaR As Integer = 20
                Dim atamaX As Integer = kou(1) + atamaR * Math.Cos(Kautidouzi / 180 * Math.PI)
                Dim atamaY As Integer = kou(2) + atamaR * Math.Sin(Kautidouzi / 180 * Math.PI)
                Dim senX As Integer = atamaR * Math.Cos((-90 + Kautidouzi) / 180 * Math.PI)
                Dim senY As Integer = atamaR * Math.Sin((-90 + Kautidouzi) / 180 * Math.PI)
                senX = kou(1) + senX
                senY = kou(2) + senY
                Dim ten3X As Integer = atamaR * 1.41 * Math.Cos((Kautidouzi - 45) / 180 * Math.PI)
                Dim ten3Y As Integer = atamaR * 1.41 * Math.Sin((Kautidouzi - 45) / 180 * Math.PI)
                ten3X = kou(1) + ten3X
                ten3Y = kou(2) + ten3Y
                g.DrawLine(pen1b, atamaX, atamaY, ten3X, ten3Y)
                g.DrawLine(pen1b, senX, senY, ten3X, ten3Y)
                Return kou
        End Select
        Return kou
    End Function
    ''' <summary>
    ''' Solid-pen form of Senatai's curve, with control angles of 1.3, 1.2 and 1 × kaku. The label
    ''' is Math.Round(kyori / bai) when bai is positive and sh otherwise, plus "cm" when sen is
    ''' True. It gets neither the √1000 stretch nor the 20 px shift.
    ''' </summary>
    Sub senho3(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean)
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim mozi As String
        Dim sty As String = ""
        ' Whole-pixel length of AB. The control-point distances of 1/7, 2/7 and 3/7 are also
        ' rounded: a length of 400 gives 57, 114 and 171.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' At 400 px, kaku = 11.3°, so the three points lean 14.7°, 13.6° and 11.3° off the line at
        ' each end. The multipliers 1.3, 1.2 and 1 make the curve leave the endpoints steeply and
        ' flatten toward the middle.
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim aax, bbx, ccx, ddx, eex, ffx, aay, bby, ccy, ddy, eey, ffy As Integer
        Dim hx, hy As Integer
        ' syurui 1 turns the points from A by +kaku and those from B by −kaku about the reverse
        ' direction 180 + bb, so both sets land on the same side. With screen y pointing down,
        ' that is the right-hand side of travel from A to B. Any other syurui mirrors them.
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

            ' Label anchor: the two points 3/7 in from each end, turned by kaku2, average to a
            ' point on the perpendicular through the midpoint. Example: A(0,0) to B(400,0) with
            ' syurui 1 gives (165,45) and (235,45), so hx, hy = (200, 45).
            Dim ggx As Integer = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            Dim ggy As Integer = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)

            Dim hhx As Integer = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            Dim hhy As Integer = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)


            hx = (ggx + hhx) / 2
            hy = (ggy + hhy) / 2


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


            Dim ggx As Integer = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            Dim ggy As Integer = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)

            Dim hhx As Integer = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            Dim hhy As Integer = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)


            hx = (ggx + hhx) / 2
            hy = (ggy + hhy) / 2

        End If


        If bai > 0 Then
            ' Example: kyori 250 with bai 8 gives Math.Round(31.25) = 31, drawn as 31 or 31cm.
            Dim stm As String = Math.Round(kyori / bai).ToString
            sty = ""
            If sen = True Then sty = "cm"
            stm = stm & sty
            ' mo2 is half the label width at 15 px per character, so the label is centred on the
            ' anchor. Example: 15cm has four characters, so mo2 = 30 and the text starts 30 px
            ' left of hx.
            Dim mo2 As Integer = stm.Length / 2 * 15
            ' The range from "a" up to but not including "{", the character after z, selects text
            ' that starts with a lowercase Latin letter, such as x. That text is set italic and 8
            ' px higher; anything else uses fnt1.
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If

        Else
            Dim stm As String = sh
            sty = ""
            If sen = True Then sty = "cm"
            stm = stm & sty
            Dim mo2 As Integer = stm.Length / 2 * 15
            If stm >= "a" And stm < "{" Then

                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If

        End If

        ' Eight points define the curve: A, three points bowed out from A, three mirrored from B,
        ' and B.
        Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ccx, ccy),
                             New Point(ddx, ddy), New Point(eex, eey), New Point(ffx, ffy), New Point(bx, by)}
        ' A tension of 0.2 keeps the cardinal spline close to straight segments between the
        ' points, so the bow comes from the point positions rather than from the spline.
        g.DrawCurve(pen1b, pt, 0.2F)

    End Sub
    ''' <summary>
    ''' Measures A to B and can draw a dashed eight-point curve between them with a label. bai is
    ''' pixels per unit. syurui 1 bows the curve to one side and any other value to the other side.
    ''' sen appends "cm". With write False nothing is drawn, but the value is still returned. modori
    ''' 0 and 1 return kyori / bai; modori 2 and 3 return the rounded pixel length. modori 1 and
    ''' 3 label the measured length, while 0 and 2 label sh (modori 2 also lays out #a/b#
    ''' fractions). bai must not be zero for modori 0 and 1, because the infinite quotient cannot
    ''' convert to Integer.
    ''' </summary>
    Function Senatai(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        ' Midpoint of AB, used only to measure how far the label anchor lies from the segment
        ' before the stretch below.
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        ' npen is shared with Senatailong. Setting the dash pattern here (4 px dash, 4 px gap) on
        ' every call keeps the curve dashed whichever function ran before.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        ' Direction of A→B in degrees on screen, where y grows downward: B straight below A gives
        ' 90, and B to the left gives 180.
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        ' kyori is an Integer, so the length is rounded to whole pixels before any division by
        ' bai. Example: A(300,150) to B(100,480) is 385.9 px, stored as 386. With bai 25, modori 1
        ' returns 386 / 25 = 15.44, stored as 15.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' Distances of the three control points from each end: 1/7, 2/7 and 3/7 of the length,
        ' each rounded. A 400 px segment gives 57, 114 and 171.
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' kaku falls as the segment grows, so the bow keeps about the same height. At 400 px, kaku =
        ' atan(80/400) = 11.3°, and the middle control points sit 171 × sin 11.3° ≈ 34 px off the
        ' line.
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        ' kaku2 places the label. The mean of the two points 3/7 of the way in from each end, each
        ' turned by kaku2, lies on the perpendicular through the midpoint. For a 400 px segment that
        ' is about 45 px out.
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)
        Dim aax, bbx, ddx, eex, ffx, ggx, aay, bby, ddy, eey, ffy, ggy As Integer
        Dim ccx, ccy As Integer
        ' syurui 1 places the bow and the label on the right of travel from A to B as seen on
        ' screen, which is below the line for a left-to-right segment. Any other value places them
        ' on the left.
        If syurui = 1 Then
            ' Control points from A: the three distances turned by 1.5, 1.2 and 1 × kaku. Those
            ' from B use the reverse direction 180 + bb with the opposite turn, giving a curve
            ' symmetric about the perpendicular bisector.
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

            ' Anchor points for the label: 3/7 in from each end, turned by kaku2. Their mean (ccx,
            ' ccy) lies on the perpendicular through the midpoint. For A(0,0), B(400,0) and syurui
            ' 1, the points (165,45) and (235,45) give (200,45).
            Dim eex2 As Integer = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            Dim eey2 As Integer = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)

            Dim ffx2 As Integer = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            Dim ffy2 As Integer = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)

            ccx = (eex2 + ffx2) / 2
            ccy = (eey2 + ffy2) / 2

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

            Dim eex2 As Integer = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            Dim eey2 As Integer = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)

            Dim ffx2 As Integer = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            Dim ffy2 As Integer = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)

            ccx = (eex2 + ffx2) / 2
            ccy = (eey2 + ffy2) / 2
        End If

        ' Short segments put the anchor close to the line. At 60 px, kaku2 = 61.4° and the anchor
        ' is about 23 px out; 23² < 1000, so its x offset from the midpoint is multiplied by 1.8.
        ' Only x is scaled, so for a horizontal segment the offset lies entirely in y and the
        ' anchor does not move.
        If (ccx - hei) ^ 2 + (ccy - tate) ^ 2 < 1000 Then
            ccx = (ccx - hei) * 1.8 + hei
        End If
        ' Moves the anchor 20 px sideways: left for syurui 1, right otherwise. Mode 1, and modes 0
        ' and 2 for labels starting with a lowercase letter, move it back before drawing, so only
        ' the other labels keep the shift. Example: the anchor (200,45) becomes (180,45).
        If syurui = 1 Then
            ccx = ccx - 20
        Else
            ccx = ccx + 20
        End If
        Dim hh As String = ""
        Dim hyouzi As Integer
        Dim japanX As Integer = 0
        Select Case modori
            Case 0
                Dim hh2 As String = sh
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                ' ww is half the label width at 15 px per character, cm included. Example: 15cm
                ' gives ww = 30, so the label starts 30 px left of the anchor.
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    ' sh is compared with "a" and hh2 with "{", and both hold sh here, so this
                    ' picks labels that start with a lowercase letter. Those are drawn italic at
                    ' the unshifted anchor, with cm placed 2 px after 15 px per letter.
                    If sh >= "a" And hh2 < "{" Then
                        If syurui = 1 Then
                            ccx = ccx + 20
                        Else
                            ccx = ccx - 20
                        End If
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        hh2 = sh
                        Dim mozi As Integer = 0
                        japanX = ccx - ww
                        Dim kurosenX As Integer = 0
                        Dim ewasi As Integer = 0
                        ' Other labels are drawn one character at a time in fnt1, 14 px each. A √
                        ' takes 19 px and marks where an overline starts. After the loop, the
                        ' overline runs from there to 7 px past the last character. Example: 2√3
                        ' draws 2, √ and 3, and puts the overline over the 3.
                        For j = 1 To hh2.Length
                            If Strings.Left(hh2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, japanX, ccy - 12)
                                japanX = japanX + 14 + 5
                                kurosenX = japanX
                            Else
                                g.DrawString(Strings.Left(hh2, 1), fnt1, Brushes.Black, japanX, ccy - 12)
                                japanX = japanX + 14
                            End If
                            hh2 = hh2.Substring(1)
                        Next
                        ewasi = japanX + 7
                        If kurosenX <> 0 Then
                            g.DrawLine(pen2b, kurosenX, ccy - 12 + 2, ewasi, ccy - 12 + 1)
                        End If
                        g.DrawString(hh, fnt1, Brushes.Black, japanX + 5, ccy - 12)
                    End If
                End If

                ' The Double quotient is rounded half to even when converted to Integer: 12.5
                ' becomes 12 and 13.5 becomes 14.
                Senatai = kyori / bai

            Case 1
                Dim hh2 As String = Math.Round(kyori / bai).ToString
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    ' Mode 1 always undoes the 20 px shift, so the numeric label sits on the
                    ' anchor itself.
                    If syurui = 1 Then
                        ccx = ccx + 20
                    Else
                        ccx = ccx - 20
                    End If
                    ' Example: kyori 305 with bai 10 gives a label of Math.Round(30.5) = 30, since
                    ' Math.Round rounds half to even. The return value is also 30, because the
                    ' Integer conversion rounds the same way.
                    If hh2 >= "a" And hh2 < "{" Then
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(hh2, fnt1, Brushes.Black, ccx - ww, ccy - 12)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15, ccy - 12)
                    End If
                End If
                Senatai = kyori / bai

            Case 2
                Dim hh2 As String = sh
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    ' In mode 2, a label starting with # is laid out as a fraction #a/b#,
                    ' following gyou2's fraction branch but in fnt1 with the 2 px pen. A root in
                    ' the numerator gets an overline to its end, with no stop at a sign and no ±
                    ' handling.
                    If Strings.Left(hh2, 1) = "#" Then
                        hh2 = sh
                        ' The fraction starts at the left edge of the centred label, 9 px above
                        ' the anchor.
                        Dim x1 = ccx - ww
                        Dim y1 = ccy - 20 + 11
                        hh2 = hh2.Remove(0, 1) + " "
                        Dim p = hh2.IndexOf("/")
                        Dim fni = Strings.Left(hh2, p)
                        hh2 = hh2.Remove(0, p + 1) + "   　  "
                        p = hh2.IndexOf("#")
                        Dim fnb = Strings.Left(hh2, p)
                        hh2 = hh2.Remove(0, p) + "    　 "
                        Dim totyu = 0
                        Dim syugi = 0
                        Dim syome = 0
                        Dim syo As Integer = 0
                        Dim plus As Integer = 0
                        If fni = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x1 + totyu, y1)
                            totyu = totyu + 15
                            syugi = syugi + 1
                        Else
                            If fnb = "1" Then
                                g.DrawString(fni, fnt1, Brushes.Black, x1 + totyu, y1)
                                totyu = totyu + fni.Length * 15
                                syugi = syugi + fni.ToString.Length
                            Else
                                If fni.ToString.Length < fnb.ToString.Length Then
                                    Dim ido As Integer = (fnb.ToString.Length - fni.ToString.Length) * 7
                                    g.DrawString(fni.ToString, fnt1, Brushes.Black, x1 + totyu + 5 + ido, y1 - 13)
                                    g.DrawString(fnb.ToString, fnt1, Brushes.Black, x1 + totyu + 5, 23 + y1 - 12)
                                    syo = fnb.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x1 + totyu + 5, 25 + y1 - 12, x1 + totyu + syo + 7, 25 + y1 - 12)
                                    totyu = totyu + syo + 7 + 5
                                    syugi = syugi + fnb.ToString.Length + 1
                                Else
                                    Dim ido As Integer = (fni.ToString.Length - fnb.ToString.Length) * 7
                                    Dim ido2 As Integer = x1 + totyu + 5
                                    plus = 0
                                    Dim plus2 As Integer = 0
                                    Dim plus3 As Integer = 0
                                    Dim tasu As Integer = 0
                                    Dim minus As Integer = 0
                                    For k = 0 To fni.Length - 1
                                        If fni.Substring(k, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, ido2, y1 - 12)
                                            plus2 = ido2 + 15 + 5
                                            ido2 = ido2 + 15 + 2
                                            plus = 6
                                            tasu = 2
                                        Else
                                            g.DrawString(fni.Substring(k, 1), fnt1, Brushes.Black, ido2, y1 - 13)
                                            ido2 = ido2 + 14
                                        End If
                                    Next
                                    If plus = 6 Then
                                        plus3 = ido2 + 5
                                        g.DrawLine(pen2b, plus2, y1 - 10, plus3, y1 - 10)
                                    End If
                                    g.DrawString(fnb.ToString, fnt1, Brushes.Black, x1 + totyu + 5 + ido + tasu, 23 + y1 - 12)
                                    syo = fni.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x1 + totyu + 5, 25 + y1 - 12, x1 + totyu + syo + 7 + plus, 25 + y1 - 12)
                                End If
                            End If
                        End If
                        ' The cm suffix follows the fraction, placed from syo and plus of the
                        ' branch that ran, at the anchor's text height ccy − 12.
                        If sen = True Then
                            g.DrawString(hh, fnt1, Brushes.Black, x1 + totyu + syo + 7 + plus + 5, ccy - 12)
                        End If
                    Else
                        ' Non-fraction text in mode 2: labels starting with a lowercase letter,
                        ' such as x, go italic on the unshifted anchor. Everything else is laid
                        ' out character by character as in mode 0, with cm only when sen is True.
                        If sh >= "a" And hh2 < "{" Then
                            If syurui = 1 Then
                                ccx = ccx + 20
                            Else
                                ccx = ccx - 20
                            End If
                            g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                            g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                        Else
                            hh2 = sh
                            Dim mozi As Integer = 0
                            japanX = ccx - ww
                            Dim kurosenX As Integer = 0
                            Dim ewasi As Integer = 0
                            For j = 1 To hh2.Length
                                If Strings.Left(hh2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, japanX, ccy - 12)
                                    japanX = japanX + 14 + 5
                                    kurosenX = japanX
                                Else
                                    g.DrawString(Strings.Left(hh2, 1), fnt1, Brushes.Black, japanX, ccy - 12)
                                    japanX = japanX + 14
                                End If
                                hh2 = hh2.Substring(1)
                            Next
                            ewasi = japanX + 7
                            If kurosenX <> 0 Then
                                g.DrawLine(pen2b, kurosenX, ccy - 12 + 2, ewasi, ccy - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(hh, fnt1, Brushes.Black, japanX + 5, ccy - 12)
                            End If
                        End If
                    End If
                End If
                ' Mode 2 returns the whole-pixel length, so a caller can pass bai 1 and write
                ' False to measure a side without drawing. mon3 does this to decide which way a
                ' label bows.
                Senatai = Math.Round(kyori)

            Case 3
                Dim hh2 As String = Math.Round(kyori / bai).ToString
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    ' Mode 3 keeps the 20 px shift for the numeric label, unlike mode 1.
                    If hh2 >= "a" And hh2 < "{" Then
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(hh2, fnt1, Brushes.Black, ccx - ww, ccy - 12)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15, ccy - 12)
                    End If
                End If
                Senatai = Math.Round(kyori)
        End Select

        ' The curve is drawn after the label and only when write is True. No returned value
        ' depends on it, and calls with write False draw nothing on img.
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            ' Same eight-point layout and 0.2 tension as senho3, but with the dashed shared pen.
            g.DrawCurve(npen, pt, 0.2F)
        End If
    End Function

    ''' <summary>
    ''' Same as Senatai, except that kaku and kaku2 come from 150 and 170 instead of 80 and 110.
    ''' This bows the curve wider and sets the label further out for long sides. Keep the two
    ''' functions in step.
    ''' </summary>
    Function Senatailong(ax As Integer, ay As Integer, bx As Integer, by As Integer, bai As Integer, syurui As Integer, sh As String, sen As Boolean, modori As Integer, write As Boolean) As Integer
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        ' Shares npen with Senatai and sets the same 4-on, 4-off pattern.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' At 400 px, kaku = atan(150/400) = 20.6°, so the middle control points sit about 171 × sin
        ' 20.6° ≈ 60 px off the line, against 34 px in Senatai.
        Dim kaku As Single = Math.Abs(Math.Atan2(150, kyori) * 180 / Math.PI)
        ' kaku2 from 170 sets the label further out. At 400 px, atan(170/400) = 23.0°, so the
        ' anchor is about 171 × sin 23.0° ≈ 67 px from the line, against 45 px in Senatai.
        Dim kaku2 As Single = Math.Abs(Math.Atan2(170, kyori) * 180 / Math.PI)
        Dim aax, bbx, ddx, eex, ffx, ggx, aay, bby, ddy, eey, ffy, ggy As Integer
        Dim ccx, ccy As Integer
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

            Dim eex2 As Integer = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            Dim eey2 As Integer = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)

            Dim ffx2 As Integer = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            Dim ffy2 As Integer = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)

            ccx = (eex2 + ffx2) / 2
            ccy = (eey2 + ffy2) / 2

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

            Dim eex2 As Integer = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            Dim eey2 As Integer = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)

            Dim ffx2 As Integer = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            Dim ffy2 As Integer = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)

            ccx = (eex2 + ffx2) / 2
            ccy = (eey2 + ffy2) / 2
        End If

        ' Same 1000 px² test as Senatai, but the wider angles mean a segment must be shorter to
        ' trigger it. At 100 px the anchor is about 43 × sin 59.5° ≈ 37 px out, and 37² = 1369, so
        ' nothing is stretched.
        If (ccx - hei) ^ 2 + (ccy - tate) ^ 2 < 1000 Then
            ccx = (ccx - hei) * 1.8 + hei
        End If
        If syurui = 1 Then
            ccx = ccx - 20
        Else
            ccx = ccx + 20
        End If
        Dim hh As String = ""
        Dim hyouzi As Integer
        Dim japanX As Integer = 0
        ' Modes 0 to 3 pick the label and the return value exactly as in Senatai; only the bow and
        ' the anchor differ.
        Select Case modori
            Case 0
                Dim hh2 As String = sh
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    If sh >= "a" And hh2 < "{" Then
                        If syurui = 1 Then
                            ccx = ccx + 20
                        Else
                            ccx = ccx - 20
                        End If
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        hh2 = sh
                        Dim mozi As Integer = 0
                        japanX = ccx - ww
                        Dim kurosenX As Integer = 0
                        Dim ewasi As Integer = 0
                        For j = 1 To hh2.Length
                            If Strings.Left(hh2, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, japanX, ccy - 12)
                                japanX = japanX + 14 + 5
                                kurosenX = japanX
                            Else
                                g.DrawString(Strings.Left(hh2, 1), fnt1, Brushes.Black, japanX, ccy - 12)
                                japanX = japanX + 14
                            End If
                            hh2 = hh2.Substring(1)
                        Next
                        ewasi = japanX + 7
                        If kurosenX <> 0 Then
                            g.DrawLine(pen2b, kurosenX, ccy - 12 + 2, ewasi, ccy - 12 + 1)
                        End If
                        g.DrawString(hh, fnt1, Brushes.Black, japanX + 5, ccy - 12)
                    End If
                End If

                Senatailong = kyori / bai

            Case 1
                Dim hh2 As String = Math.Round(kyori / bai).ToString
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    If syurui = 1 Then
                        ccx = ccx + 20
                    Else
                        ccx = ccx - 20
                    End If
                    If hh2 >= "a" And hh2 < "{" Then
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(hh2, fnt1, Brushes.Black, ccx - ww, ccy - 12)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15, ccy - 12)
                    End If
                End If
                Senatailong = kyori / bai

            Case 2
                Dim hh2 As String = sh
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    If Strings.Left(hh2, 1) = "#" Then
                        hh2 = sh
                        Dim x1 = ccx - ww
                        Dim y1 = ccy - 20 + 11
                        hh2 = hh2.Remove(0, 1) + " "
                        Dim p = hh2.IndexOf("/")
                        Dim fni = Strings.Left(hh2, p)
                        hh2 = hh2.Remove(0, p + 1) + "   　  "
                        p = hh2.IndexOf("#")
                        Dim fnb = Strings.Left(hh2, p)
                        hh2 = hh2.Remove(0, p) + "    　 "
                        Dim totyu = 0
                        Dim syugi = 0
                        Dim syome = 0
                        Dim syo As Integer = 0
                        Dim plus As Integer = 0
                        If fni = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, x1 + totyu, y1)
                            totyu = totyu + 15
                            syugi = syugi + 1
                        Else
                            If fnb = "1" Then
                                g.DrawString(fni, fnt1, Brushes.Black, x1 + totyu, y1)
                                totyu = totyu + fni.Length * 15
                                syugi = syugi + fni.ToString.Length
                            Else
                                If fni.ToString.Length < fnb.ToString.Length Then
                                    Dim ido As Integer = (fnb.ToString.Length - fni.ToString.Length) * 7
                                    g.DrawString(fni.ToString, fnt1, Brushes.Black, x1 + totyu + 5 + ido, y1 - 13)
                                    g.DrawString(fnb.ToString, fnt1, Brushes.Black, x1 + totyu + 5, 23 + y1 - 12)
                                    syo = fnb.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x1 + totyu + 5, 25 + y1 - 12, x1 + totyu + syo + 7, 25 + y1 - 12)
                                    totyu = totyu + syo + 7 + 5
                                    syugi = syugi + fnb.ToString.Length + 1
                                Else
                                    Dim ido As Integer = (fni.ToString.Length - fnb.ToString.Length) * 7
                                    Dim ido2 As Integer = x1 + totyu + 5
                                    plus = 0
                                    Dim plus2 As Integer = 0
                                    Dim plus3 As Integer = 0
                                    Dim tasu As Integer = 0
                                    Dim minus As Integer = 0
                                    For k = 0 To fni.Length - 1
                                        If fni.Substring(k, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, ido2, y1 - 12)
                                            plus2 = ido2 + 15 + 5
                                            ido2 = ido2 + 15 + 2
                                            plus = 6
                                            tasu = 2
                                        Else
                                            g.DrawString(fni.Substring(k, 1), fnt1, Brushes.Black, ido2, y1 - 13)
                                            ido2 = ido2 + 14
                                        End If
                                    Next
                                    If plus = 6 Then
                                        plus3 = ido2 + 5
                                        g.DrawLine(pen2b, plus2, y1 - 10, plus3, y1 - 10)
                                    End If
                                    g.DrawString(fnb.ToString, fnt1, Brushes.Black, x1 + totyu + 5 + ido + tasu, 23 + y1 - 12)
                                    syo = fni.ToString.Length * 13 + 5
                                    g.DrawLine(pen2b, x1 + totyu + 5, 25 + y1 - 12, x1 + totyu + syo + 7 + plus, 25 + y1 - 12)
                                End If
                            End If
                        End If
                        If sen = True Then
                            g.DrawString(hh, fnt1, Brushes.Black, x1 + totyu + syo + 7 + plus + 5, ccy - 12)
                        End If
                    Else
                        If sh >= "a" And hh2 < "{" Then
                            If syurui = 1 Then
                                ccx = ccx + 20
                            Else
                                ccx = ccx - 20
                            End If
                            g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                            g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                        Else
                            hh2 = sh
                            Dim mozi As Integer = 0
                            japanX = ccx - ww
                            Dim kurosenX As Integer = 0
                            Dim ewasi As Integer = 0
                            For j = 1 To hh2.Length
                                If Strings.Left(hh2, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, japanX, ccy - 12)
                                    japanX = japanX + 14 + 5
                                    kurosenX = japanX
                                Else
                                    g.DrawString(Strings.Left(hh2, 1), fnt1, Brushes.Black, japanX, ccy - 12)
                                    japanX = japanX + 14
                                End If
                                hh2 = hh2.Substring(1)
                            Next
                            ewasi = japanX + 7
                            If kurosenX <> 0 Then
                                g.DrawLine(pen2b, kurosenX, ccy - 12 + 2, ewasi, ccy - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(hh, fnt1, Brushes.Black, japanX + 5, ccy - 12)
                            End If
                        End If
                    End If
                End If
                ' mon1 calls this in mode 2 for the long sides AB and AC, with numeric text or x
                ' as the label, and ignores the returned pixel length.
                Senatailong = Math.Round(kyori)

            Case 3
                Dim hh2 As String = Math.Round(kyori / bai).ToString
                hh = ""
                If sen = True Then hh = "cm"
                Dim hh3 As String = hh2 & hh
                Dim ww As Integer = hh3.Length / 2 * 15
                If write = True Then
                    If hh2 >= "a" And hh2 < "{" Then
                        g.DrawString(hh2, fntcc, Brushes.Black, ccx - ww, ccy - 18)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(hh2, fnt1, Brushes.Black, ccx - ww, ccy - 12)
                        g.DrawString(hh, fnt1, Brushes.Black, ccx - ww + hh2.Length * 15, ccy - 12)
                    End If
                End If
                Senatailong = Math.Round(kyori)
        End Select

        ' Drawn only when write is True, after the label, with the shared dashed pen.
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2F)
        End If
    End Function
    ''' <summary>
    ''' Returns the label anchor that Senatailong starts from for A to B, in kou(1) and kou(2). It
    ''' uses kaku2 from 170 and the same syurui sides, but not the short-segment stretch or the 20
    ''' px shift. Example: A(0,0), B(400,0) and syurui 1 give the points (157,67) and (243,67) and
    ''' return (200, 67).
    ''' </summary>
    Function Senlonghyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim mozi As String
        Dim hh As String = ""
        Dim hyouziX, hyouziY, c1x, c2x, c3x, dc1x, dc2x, dc3x, c1y, c2y, c3y, dc1y, dc2y, dc3y, ccx, ccy As Integer
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        Dim kaku As Single = Math.Abs(Math.Atan2(150, kyori) * 180 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(170, kyori) * 180 / Math.PI)

        If syurui = 1 Then
            Dim aax As Integer = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            Dim aay As Integer = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)

            Dim bbx As Integer = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            Dim bby As Integer = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)


            ccx = (aax + bbx) / 2
            ccy = (aay + bby) / 2


        Else
            Dim aax As Integer = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            Dim aay As Integer = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)

            Dim bbx As Integer = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            Dim bby As Integer = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)


            ccx = (aax + bbx) / 2
            ccy = (aay + bby) / 2


        End If

        Dim kou(2) As Integer
        kou(1) = ccx
        kou(2) = ccy
        Return kou
    End Function
    ''' <summary>
    ''' Label anchor for Senatai's curve, computed with kaku2 from 110. As in Senlonghyouji, the
    ''' stretch and the 20 px shift are not applied.
    ''' </summary>
    Function Senhyouji(ax As Integer, ay As Integer, bx As Integer, by As Integer, syurui As Integer) As Integer()
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        Dim bb As Single = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
        Dim mozi As String
        Dim hh As String = ""
        Dim hyouziX, hyouziY, c1x, c2x, c3x, dc1x, dc2x, dc3x, c1y, c2y, c3y, dc1y, dc2y, dc3y, ccx, ccy As Integer
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180 / Math.PI)

        ' Example: A(0,0), B(400,0) with syurui 1 gives the points (165,45) and (235,45) and
        ' returns (200,45); any other syurui returns (200,−45).
        If syurui = 1 Then
            Dim aax As Integer = ax + kyori3 * Math.Cos((bb + kaku2 * 1) / 180 * Math.PI)
            Dim aay As Integer = ay + kyori3 * Math.Sin((bb + kaku2 * 1) / 180 * Math.PI)

            Dim bbx As Integer = bx + kyori3 * Math.Cos((180 + bb - kaku2 * 1) / 180 * Math.PI)
            Dim bby As Integer = by + kyori3 * Math.Sin((180 + bb - kaku2 * 1) / 180 * Math.PI)


            ccx = (aax + bbx) / 2
            ccy = (aay + bby) / 2


        Else
            Dim aax As Integer = ax + kyori3 * Math.Cos((bb - kaku2 * 1) / 180 * Math.PI)
            Dim aay As Integer = ay + kyori3 * Math.Sin((bb - kaku2 * 1) / 180 * Math.PI)

            Dim bbx As Integer = bx + kyori3 * Math.Cos((180 + bb + kaku2 * 1) / 180 * Math.PI)
            Dim bby As Integer = by + kyori3 * Math.Sin((180 + bb + kaku2 * 1) / 180 * Math.PI)


            ccx = (aax + bbx) / 2
            ccy = (aay + bby) / 2


        End If

        Dim kou(2) As Integer
        kou(1) = ccx
        kou(2) = ccy
        Return kou
    End Function


    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees and returns the rounded result in tenkai(1)
    ''' and tenkai(2). With screen y pointing down, a positive angle turns clockwise on screen:
    ''' (110,100) about (100,100) by 90 gives (100,110), straight below the centre.
    ''' </summary>
    Function Tenkaiten(cx As Integer, cy As Integer, xx As Integer, yy As Integer, an As Single) As Integer()
        Dim xw As Integer
        Dim yw As Integer
        Dim ra As Single
        Dim xz As Integer
        Dim yz As Integer
        Dim tenkai(2) As Integer

        ra = an / 180 * Math.PI

        xz = xx - cx
        yz = yy - cy

        xw = cx + xz * Math.Cos(ra) - yz * Math.Sin(ra)
        yw = cy + xz * Math.Sin(ra) + yz * Math.Cos(ra)

        tenkai(1) = xw
        tenkai(2) = yw

        Return tenkai
    End Function
    ''' <summary>
    ''' Intersection of the line through (x1,y1) and (x2,y2) with the line through (x3,y3) and
    ''' (x4,y4), returned rounded in kouten2(1) and kouten2(2). The mon routines pass AB or AC as
    ''' the first line and the horizontal cut line as the second to find D and E.
    ''' </summary>
    Function Kouten(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, x4 As Integer, y4 As Integer) As Integer()
        Dim kouten2(2) As Integer
        Dim bunbo As Integer
        Dim bunsi As Integer
        Dim gakkyoku As Boolean = False
        If gakkyoku = True Then
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            bunsi = (x2 - x1) * (x4 - x3) * (y3 - y1) + (y2 - y1) * (x4 - x3) * x1 _
            - (y4 - y3) * (x2 - x1) * x3
            kouten2(1) = bunsi / bunbo
            If x1 <> x2 Then
                kouten2(2) = (y2 - y1) * (kouten2(1) - x1) / (x2 - x1) + y1
            Else
                kouten2(2) = (y4 - y3) * (kouten2(1) - x3) / (x4 - x3) + y3
            End If
        Else
            '解答の筋
            bunbo = (y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1)
            ' x comes from solving the two line equations together. For figures within 600 px the
            ' Integer products stay well inside range. Example: B(100,480), A(200,150) and the
            ' line y = 300 from x 100 to 500 give bunbo −132000 and bunsi −20,400,000, so x =
            ' 154.55, stored as 155.
            bunsi = (y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1)
            kouten2(1) = bunsi / bunbo

            ' y uses the same method with the roles of x and y swapped; for the example, bunbo
            ' 132000 and bunsi 39,600,000 give 300. Parallel lines make both denominators 0. The
            ' Double quotient is then infinite or NaN, and converting it to Integer throws.
            bunbo = (x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1)
            bunsi = (x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1)
            kouten2(2) = bunsi / bunbo
        End If

        Return kouten2
    End Function

    ''' <summary>
    ''' Draws the double tick that marks equal segments, at the midpoint of (x1,y1)–(x2,y2): two 16
    ''' px strokes 6 px apart, crossing the segment at right angles.
    ''' </summary>
    Sub SenEkigo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim muke1(4) As Integer '下向き1
        Dim muke2(4) As Integer
        Dim ten1x(4) As Integer
        Dim ten1y(4) As Integer
        Dim ten2x, ten2y As Integer
        Dim kou(2) As Integer

        ten2x = (x1 + x2) / 2
        ten2y = (y1 + y2) / 2

        Dim katamuki As Single = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI

        ' The strokes are built horizontal around the midpoint, from −8 to +8 at −3 and at +3.
        ' Tenkaiten then turns them by the segment's angle + 90, which stands them across the
        ' segment. For a horizontal segment the angle is 0 or 180, so the turn is 90 or 270 and
        ' both strokes become vertical.
        muke1(1) = -8 + ten2x
        muke1(2) = 8 + ten2x
        muke1(3) = -8 + ten2x
        muke1(4) = 8 + ten2x

        muke2(1) = -3 + ten2y
        muke2(2) = -3 + ten2y
        muke2(3) = 3 + ten2y
        muke2(4) = 3 + ten2y

        For k = 1 To 4
            kou = Tenkaiten(ten2x, ten2y, muke1(k), muke2(k), katamuki + 90)
            ten1x(k) = kou(1)
            ten1y(k) = kou(2)
        Next
        g.DrawLine(pen2b, ten1x(1), ten1y(1), ten1x(2), ten1y(2))
        g.DrawLine(pen2b, ten1x(3), ten1y(3), ten1x(4), ten1y(4))
    End Sub

    ''' <summary>
    ''' Double tick on an arc of radius rr about (cx, cy): two 16 px strokes along the radius, 6 px
    ''' apart, placed at the mean of an1 and an2 so they sit in the middle of the arc.
    ''' </summary>
    Sub KoEkigo(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim muke1(4) As Integer '上向き1
        Dim muke2(4) As Integer
        Dim ten1x(4) As Integer
        Dim ten1y(4) As Integer
        Dim kou(2) As Integer

        muke1(1) = cx + rr - 8
        muke1(2) = cx + rr + 8
        muke1(3) = cx + rr - 8
        muke1(4) = cx + rr + 8

        muke2(1) = cy - 3
        muke2(2) = cy - 3
        muke2(3) = cy + 3
        muke2(4) = cy + 3

        For k = 1 To 4
            ' The strokes start on the positive x axis at radius rr and are turned to the
            ' mid-angle. Example: an1 0 and an2 90 put them at 45°, which is clockwise from +x on
            ' screen.
            kou = Tenkaiten(cx, cy, muke1(k), muke2(k), (an1 + an2) / 2)
            ten1x(k) = kou(1)
            ten1y(k) = kou(2)
        Next
        g.DrawLine(pen2b, ten1x(1), ten1y(1), ten1x(2), ten1y(2))
        g.DrawLine(pen2b, ten1x(3), ten1y(3), ten1x(4), ten1y(4))
    End Sub
    ''' <summary>
    ''' Single-stroke form of KoEkigo: one 16 px radial stroke across the arc at the mean of an1 and
    ''' an2.
    ''' </summary>
    Sub KoEkigo1(cx As Integer, cy As Integer, rr As Integer, an1 As Single, an2 As Single)
        Dim muke1(2) As Integer '上向き1
        Dim muke2(2) As Integer
        Dim ten1x(2) As Integer
        Dim ten1y(2) As Integer
        Dim kou(2) As Integer

        muke1(1) = cx + rr - 8
        muke1(2) = cx + rr + 8

        muke2(1) = cy
        muke2(2) = cy


        For k = 1 To 2
            kou = Tenkaiten(cx, cy, muke1(k), muke2(k), (an1 + an2) / 2)
            ten1x(k) = kou(1)
            ten1y(k) = kou(2)
        Next
        g.DrawLine(pen2b, ten1x(1), ten1y(1), ten1x(2), ten1y(2))
    End Sub
    ''' <summary>
    ''' Measures and marks the angle at (x2,y2) between the rays to (x1,y1) and (x3,y3). touroku(1)
    ''' to (4) return the two ray directions after wrapping, their signed difference and the rounded
    ''' size in degrees. ka draws the rays. kei enables the mark, whose style comes from sen (pen
    ''' width, single or double arc) and hyouji (arc only, measured degrees, italic text, given
    ''' text, or text in fntc). siti is the arc radius and hiti the label's distance from the
    ''' vertex.
    ''' </summary>
    Function Kakudo(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, x3 As Integer, y3 As Integer, sen As Integer, siti As Integer, hyouji As Integer, st As String, hiti As Integer, ka As Boolean, kei As Boolean) As Single()
        Dim kakudo1, kakudo2, sai, siso, sasa, goukei As Single
        Dim touroku(4) As Single
        kakudo1 = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
        kakudo2 = Math.Atan2(y3 - y2, x3 - x2) * 180 / Math.PI
        Dim Ni, Ri, Ti, Nx, Ny, Ry, Riy, Ty As Integer
        Dim kaku, table2, table As Single
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Atan2 gives directions from −180 to 180, so the raw difference can exceed 180 across the
        ' negative x axis. Shifting the first direction by 360 brings the pair within 180°.
        ' Example: 170 and −170 differ by 340; 170 is not negative, so it becomes −190, and the
        ' angle is the 20° between −190 and −170.
        If Math.Abs(kakudo2 - kakudo1) > 180 Then
            If kakudo1 + 360 < 360 Then
                kakudo1 = 360 + kakudo1
            Else
                kakudo1 = -360 + kakudo1
            End If
        End If
        ' table is the smaller direction and the start of the arc, table2 the sweep, and kaku the
        ' larger direction. GDI+ sweeps clockwise on screen, so the arc runs from table to kaku.
        ' Example: rays along +x and +y (downward) give table 0 and table2 90.
        If kakudo1 > kakudo2 Then
            kaku = kakudo1
            table = kakudo2
            table2 = kakudo1 - kakudo2
        Else
            kaku = kakudo2
            table = kakudo1
            table2 = kakudo2 - kakudo1
        End If
        Dim st2 As String
        Dim ojim As Pen = pen1b
        Dim ojim2 As Pen = pen1b
        ' sen 1 to 4 draw one arc with pen width 1 to 4. sen 5 to 7 draw a second arc 3 px further
        ' out, with pen pairs (1,1), (2,2) and (1,3). sen 0, and any value outside 0 to 7, draws
        ' no arc.
        If kei = True Then
            Select Case sen
                Case 1
                    ojim = pen1b
                Case 2
                    ojim = pen2b
                Case 3
                    ojim = pen3b
                Case 4
                    ojim = pen4b
                Case 5
                    ojim = pen1b
                    ojim2 = pen1b
                Case 6
                    ojim = pen2b
                    ojim2 = pen2b
                Case 7
                    ojim = pen1b
                    ojim2 = pen3b
            End Select

            st2 = st
            ' hyouji below 0 draws nothing beyond the rays.
            Select Case hyouji
                Case Is < 0
                Case 0
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                        Case 5 To 7
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                            g.DrawArc(ojim2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, table, table2)
                    End Select
                Case 1
                    ' hyouji 1 labels the measured size. When it rounds to 90, a right-angle
                    ' square of side siti replaces both label and arc; its outer corner lies siti
                    ' × 1.42 out on the bisector, about √2 × siti.
                    st2 = Math.Round(Math.Abs(kakudo2 - kakudo1)).ToString
                    If st2 = "90" Then
                        Ni = x2 + siti * Math.Cos(table / 180 * Math.PI)
                        Ny = y2 + siti * Math.Sin(table / 180 * Math.PI)
                        Ri = x2 + siti * 1.42 * Math.Cos((table + 45) / 180 * Math.PI)
                        Ry = y2 + siti * 1.42 * Math.Sin((table + 45) / 180 * Math.PI)
                        Ti = x2 + siti * Math.Cos(kaku / 180 * Math.PI)
                        Ty = y2 + siti * Math.Sin(kaku / 180 * Math.PI)
                        g.DrawLine(pen2b, Ni, Ny, Ri, Ry)
                        g.DrawLine(pen2b, Ti, Ty, Ri, Ry)
                    Else
                        ' Label point: hiti along the bisector (table + kaku) / 2, moved left by
                        ' half the text width at 15 px per character and up 15 px.
                        Nx = x2 + hiti * Math.Cos((table + kaku) / 2 / 180 * Math.PI)
                        Ny = y2 + hiti * Math.Sin((table + kaku) / 2 / 180 * Math.PI)
                        g.DrawString(st2 & "°", fnt1, Brushes.Black, Nx - st2.Length / 2 * 15, Ny - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                            Case 5 To 7
                                g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                                g.DrawArc(ojim2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, table, table2)
                        End Select

                    End If

                ' hyouji 2 writes st in italic at the bisector point, 5 px further left and 20 px
                ' up, and draws the arc.
                Case 2
                    Nx = x2 + hiti * Math.Cos((table + kaku) / 2 / 180 * Math.PI)
                    Ny = y2 + hiti * Math.Sin((table + kaku) / 2 / 180 * Math.PI)
                    g.DrawString(st2, fntcc, Brushes.Black, Nx - st2.Length / 2 * 15 - 5, Ny - 20)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                        Case 5 To 7
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                            g.DrawArc(ojim2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, table, table2)
                    End Select

                Case 3
                    ' hyouji 3 works like 1 but uses the caller's text st, so an st of "90" gives
                    ' the square whatever the measured angle.
                    st2 = st
                    If st2 = "90" Then
                        Ni = x2 + siti * Math.Cos(table / 180 * Math.PI)
                        Ny = y2 + siti * Math.Sin(table / 180 * Math.PI)
                        Ri = x2 + siti * 1.42 * Math.Cos((table + 45) / 180 * Math.PI)
                        Ry = y2 + siti * 1.42 * Math.Sin((table + 45) / 180 * Math.PI)
                        Ti = x2 + siti * Math.Cos(kaku / 180 * Math.PI)
                        Ty = y2 + siti * Math.Sin(kaku / 180 * Math.PI)
                        g.DrawLine(pen2b, Ni, Ny, Ri, Ry)
                        g.DrawLine(pen2b, Ti, Ty, Ri, Ry)
                    Else
                        Nx = x2 + hiti * Math.Cos((table + kaku) / 2 / 180 * Math.PI)
                        Ny = y2 + hiti * Math.Sin((table + kaku) / 2 / 180 * Math.PI)
                        g.DrawString(st2 & "°", fnt1, Brushes.Black, Nx - st2.Length / 2 * 15, Ny - 15)
                        Select Case sen
                            Case 0
                            Case 1 To 4
                                g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                            Case 5 To 7
                                g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                                g.DrawArc(ojim2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, table, table2)
                        End Select
                    End If
                ' hyouji 4 writes st in fntc, 10 px further left and level with the bisector
                ' point, and draws the arc.
                Case 4
                    st2 = st

                    Nx = x2 + hiti * Math.Cos((table + kaku) / 2 / 180 * Math.PI)
                    Ny = y2 + hiti * Math.Sin((table + kaku) / 2 / 180 * Math.PI)
                    g.DrawString(st2, fntc, Brushes.Black, Nx - st2.Length / 2 * 15 - 10, Ny)
                    Select Case sen
                        Case 0
                        Case 1 To 4
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                        Case 5 To 7
                            g.DrawArc(ojim, x2 - siti, y2 - siti, siti * 2, siti * 2, table, table2)
                            g.DrawArc(ojim2, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, table, table2)
                    End Select
            End Select
        End If

        ' touroku(1) may lie outside −180 to 180 after wrapping, touroku(3) is signed, and
        ' touroku(4) is rounded half to even. Example: rays along +x and +y give 0, 90, 90, 90.
        touroku(1) = kakudo1
        touroku(2) = kakudo2
        touroku(3) = kakudo2 - kakudo1
        touroku(4) = Math.Round(Math.Abs(kakudo2 - kakudo1))


        Return touroku
    End Function


    ''' <summary>
    ''' Returns the point dd pixels beyond (x2,y2) on the line from (x1,y1) through (x2,y2),
    ''' rounded, in entenn(1) and entenn(2).
    ''' </summary>
    Function Entyou(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, dd As Integer) As Integer()
        Dim kakudo1 As Single
        Dim entenx As Integer
        Dim enteny As Integer

        Dim entenn(2) As Integer

        kakudo1 = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI

        ' kakudo1 points from the second point back to the first. Since cos(180 − k) = −cos k and
        ' −sin(180 − k) = −sin k, the step goes the opposite way. Example: (0,0), (10,0) and dd 5
        ' give (15,0).
        entenx = x2 + dd * Math.Cos((180 - kakudo1) / 180 * Math.PI)
        enteny = y2 - dd * Math.Sin((180 - kakudo1) / 180 * Math.PI)

        entenn(1) = entenx
        entenn(2) = enteny

        Return entenn
    End Function
    ''' <summary>
    ''' Draws the expression (bb sign soto√naka) / sita into the img4 strip, pastes the strip onto
    ''' img3 at (xx, yy), and returns its width in pixels. fugo picks the sign: 0 none, 1 +, 2 −, 3
    ''' ±. A coefficient soto of 1 is not printed, bb 0 prints nothing before the sign, and sita 1
    ''' gives no fraction.
    ''' </summary>
    Function ruto1(ByVal xx As Integer, ByVal yy As Integer, ByVal bb As Integer, ByVal fugo As Integer, soto As Integer, naka As Integer, sita As Integer) As Integer

        ' Whitens the strip first so the previous expression cannot show through.
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        Dim hh As String
        Dim mae = soto.ToString
        Dim naka1, sita1 As String
        Dim totyu = 0
        ' √1 is 1, so with naka 1 the root term is added to or subtracted from bb for fugo 1 or 2.
        ' The result is reduced against sita, and soto becomes 0 so no root is drawn. fugo 0 and 3
        ' leave bb unchanged.
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case 2
                    bb = bb - soto
            End Select
            ' Greatest common divisor by trial: the last k from 1 to 100 that divides both
            ' numbers, so common factors above 100 are not found. Example: bb 2, soto 4, fugo 1
            ' and sita 6 give bb 6 and gcd 6, so the result is 1 with sita 1, drawn as 1 and 14 px
            ' wide. With bb 0, every k divides it, and the denominator becomes sita / gcd.
            Dim gcd As Integer = 1
            For k = 1 To 100
                If bb Mod k = 0 And sita Mod k = 0 Then
                    gcd = k
                End If
            Next

            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then
                hh = ""
            Else
                hh = bb.ToString
            End If
            soto = 0
        End If
        If bb = 0 Then
            hh = ""
        Else
            hh = bb.ToString
        End If
        naka1 = naka.ToString
        sita1 = sita.ToString
        Dim mozi As Integer

        ' Denominator 1: a single row at y 13, mid-height in the 50 px strip. It holds bb, then
        ' the sign, the coefficient, √ and naka, at 14 px per digit, with an overline from 5 px
        ' into naka to 5 px past its digits.
        If sita = 1 Then
            g4.DrawString(hh, fnt, Brushes.Black, 0, 13)
            totyu = hh.Length * 14
            If soto = 0 Then
                Select Case fugo
                    Case 0
                    Case 1
                        totyu = hh.Length * 14
                    Case 2
                        totyu = hh.Length * 14
                    Case 3
                End Select
            Else
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, totyu, 13)
                        totyu = totyu + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, totyu, 13)
                        totyu = totyu + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, totyu, 13 - 3)
                        g4.DrawString("-", fnt, Brushes.Black, totyu, 13 + 6)
                        totyu = totyu + 14
                End Select
                If soto = 1 Then
                    mae = ""
                Else
                    mae = soto.ToString
                    g4.DrawString(mae, fnt, Brushes.Black, totyu, 13)
                    totyu = totyu + mae.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, totyu, 13)
                totyu = totyu + 17
                g4.DrawString(naka1, fnt, Brushes.Black, totyu, 13)
                g4.DrawLine(pen1b, totyu + 5, 14, totyu + naka1.Length * 14 + 5, 14)
                totyu = totyu + naka1.Length * 14 + 5
            End If
        Else
            ' Denominator above 1, no root: a stacked fraction with the bar at y 26, the numerator
            ' at y 0 and the denominator at y 25; the shorter part is centred by 7 px per
            ' character of difference. Example: 3/12 draws 12 at 0 and 3 at 7, with a bar from 3
            ' to 31, and returns 29.
            If soto = 0 Then
                If hh.Length <= sita1.Length Then
                    g4.DrawString(sita1, fnt, Brushes.Black, 0, 25)
                    mozi = (sita1.Length - hh.Length) * 7
                    g4.DrawString(hh, fnt, Brushes.Black, mozi, 0)
                    g4.DrawLine(pen1b, 3, 26, sita1.Length * 14 + 3, 26)
                    totyu = sita1.Length * 14 + 1

                Else
                    mozi = (hh.Length - sita1.Length) * 7
                    g4.DrawString(hh, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(sita1, fnt, Brushes.Black, mozi, 25)
                    g4.DrawLine(pen1b, 3, 26, hh.Length * 14 + 3, 26)
                    totyu = hh.Length * 14 + 1


                End If
            Else
                ' Denominator above 1 with a root: the whole numerator sits at y 0 and the
                ' denominator is centred under a bar that spans it. Example: bb 3, fugo 1, soto 2,
                ' naka 5 and sita 4 give 3+2√5 over 4. The bar runs from 3 to 80, the 4 sits at x
                ' 32 (31.5 rounded to even), and the return is 80.
                g4.DrawString(hh, fnt, Brushes.Black, 0, 0)
                totyu = hh.Length * 14
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, totyu, 0)
                        totyu = totyu + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, totyu, 0)
                        totyu = totyu + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, totyu, 0 - 3)
                        g4.DrawString("-", fnt, Brushes.Black, totyu, 0 + 6)
                        totyu = totyu + 14
                End Select
                If soto = 1 Then
                    mae = ""
                Else
                    mae = soto.ToString
                    g4.DrawString(mae, fnt, Brushes.Black, totyu, 0)
                    totyu = totyu + mae.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, totyu, 0)
                totyu = totyu + 17
                g4.DrawString(naka1, fnt, Brushes.Black, totyu, 0)
                g4.DrawLine(pen1b, totyu + 5, 1, totyu + naka1.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 3, 26, totyu + naka1.Length * 14 + 5 + 2, 26)
                Dim ikutu As Integer = (totyu + naka1.Length * 14 + 5 + 2 - 3 - sita1.Length * 14) / 2
                g4.DrawString(sita1, fnt, Brushes.Black, ikutu, 25)
                totyu = totyu + naka1.Length * 14 + 7


            End If
        End If
        ' bb 0, no sign, naka 1 and sita 1 together leave the strip empty, so the soto passed in,
        ' kept in mae before the reduction, is printed alone. Example: ruto1(x, y, 0, 0, 5, 1, 1)
        ' prints 5 and returns 14.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(mae, fnt, Brushes.Black, 0, 13)
            totyu = mae.Length * 14
        End If
        ' The strip is pasted whole, white included, so it covers 400×50 pixels of img3 at (xx,
        ' yy).
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return totyu
    End Function

    ''' <summary>
    ''' Right-angle mark at (fx2, fy2): two points 20 px along each ray, plus the fourth corner of
    ''' the parallelogram they span, joined by two strokes. The directions are held in Integer, so
    ''' they are rounded to whole degrees. Example: vertex (100,100) with rays toward (200,100) and
    ''' (100,0) gives (120,100), (100,80) and the corner (120,80).
    ''' </summary>
    Sub rkaku3(fx1 As Integer, fy1 As Integer, fx2 As Integer, fy2 As Integer, fx3 As Integer, fy3 As Integer)

        Dim rr = 20
        Dim ke1, ke2, rx1, ry1, rx2, ry2, rx3, ry3 As Integer
        ke1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180 / Math.PI
        ke2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180 / Math.PI
        rx1 = fx2 + rr * Math.Cos(ke1 / 180 * Math.PI)
        ry1 = fy2 + rr * Math.Sin(ke1 / 180 * Math.PI)
        rx2 = fx2 + rr * Math.Cos(ke2 / 180 * Math.PI)
        ry2 = fy2 + rr * Math.Sin(ke2 / 180 * Math.PI)
        rx3 = rx1 + rx2 - fx2
        ry3 = ry1 + ry2 - fy2
        g.DrawLine(pen1b, rx1, ry1, rx3, ry3)
        g.DrawLine(pen1b, rx2, ry2, rx3, ry3)
    End Sub
    'z軸中心 
    'x,yが回転する
    ' x0,y0を中心に角
    Function zturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim xxx As Integer
        Dim yyy As Integer
        Dim zzz As Integer
        Dim turns(3) As Integer
        ' Rotation about the axis through (xx0, yy0) parallel to z: x and y turn by an degrees and
        ' z is copied, with results rounded to whole units. Example: centre (0,0,0), point
        ' (10,0,5) and an 90 give (0,10,5).
        xxx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        yyy = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        zzz = zz
        turns(1) = xxx
        turns(2) = yyy
        turns(3) = zzz
        Return turns
    End Function
    ' x軸中心
    Function xturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim xxx As Integer
        Dim yyy As Integer
        Dim zzz As Integer
        Dim turns(3) As Integer
        ' Rotation about the axis parallel to x: y and z turn and x is copied. Example: centre at
        ' the origin, point (0,10,0) and an 90 give (0,0,10).
        yyy = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        zzz = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        xxx = xx
        turns(1) = xxx
        turns(2) = yyy
        turns(3) = zzz
        Return turns
    End Function

    'y軸中心
    Function yturn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, an As Integer) As Integer()
        Dim xxx As Integer
        Dim yyy As Integer
        Dim zzz As Integer
        Dim turns(3) As Integer
        ' Rotation about the axis parallel to y, with x′ = x cos + z sin and z′ = −x sin + z cos.
        ' Example: point (10,0,0) about the origin by 90 gives (0,0,−10).
        xxx = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        zzz = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        yyy = yy
        turns(1) = xxx
        turns(2) = yyy
        turns(3) = zzz
        Return turns
    End Function
    ''' <summary>
    ''' Applies the three turns in a fixed order: z by a3, then x by a1, then y by a2. Changing the
    ''' order changes the result, since rotations do not commute. Each step rounds to whole units,
    ''' so up to half a unit of error can build up per step.
    ''' </summary>
    Function Turn(xx0 As Integer, yy0 As Integer, zz0 As Integer, xx As Integer, yy As Integer, zz As Integer, a1 As Integer, a2 As Integer, a3 As Integer) As Integer()
        Dim turns(3) As Integer
        Dim turns1(3) As Integer
        Dim turns2(3) As Integer
        turns = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        turns1 = xturn(xx0, yy0, zz0, turns(1), turns(2), turns(3), a1)
        turns2 = yturn(xx0, yy0, zz0, turns1(1), turns1(2), turns1(3), a2)
        Return turns2
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        mon1()
    End Sub
    ''' <summary>
    ''' Problem 1, triangle ADE similar to ABC, with D on AB and E on AC: three of AB, AC, AD and AE
    ''' are labelled and one is x. AB, AC and AD are measured in whole units, and AE is computed as
    ''' AC × AD / AB. The loop accepts only layouts where that division is exact, so the given
    ''' numbers obey AD : AB = AE : AC even where the drawing is off by rounding.
    ''' </summary>
    Sub mon1()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RC, namae, syoume, bai, kou(2) As Integer
        ' Recorded before drawing, so Button7 later shows answer slot 1.
        monnum = 1

        hpen.DashPattern = New Single() {5, 5, 5, 5}
        ' Clears the answer picture so the previous problem's answer is not shown with this
        ' figure.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' Scale in pixels per cm: one of 5, 8, 10, 16, 20 or 25, each equally likely.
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

        ' k counts attempts with the current scale. After 50 misses a new scale is drawn and
        ' counting restarts, and the loop repeats until a layout passes.
        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            ' The base is fixed at B(100,480) and C(500,480). Apex A is at y 150 with x from 120
            ' to 424. The horizontal cut line runs from (100,y) to (500,y) with y from 200 to 399,
            ' so DE is parallel to BC. Points 4 and 5 only define the line and are not drawn.
            xxx(1) = 100
            yyy(1) = 480
            xxx(2) = 500
            yyy(2) = 480
            xxx(3) = rnd.Next(120, 425)
            yyy(3) = 150
            xxx(4) = 100
            yyy(4) = rnd.Next(200, 400)
            xxx(5) = 500
            yyy(5) = yyy(4)

            ' D is where AB meets the cut line, E where AC meets it.
            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            ' Lengths in whole units from Senatai mode 1, without drawing: namae = AB, RB = AC,
            ' syoume = AD. AB is at least 331 px and the largest scale is 25, so namae is at least
            ' 13 and the Mod test never divides by 0. The label argument plays no part, since
            ' write is False.
            namae = Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)
            syoume = Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, False, 1, False)
            ' The layout is accepted once AC × AD is a multiple of AB, so that AE is whole, and AB
            ' differs from AC.
            k = k + 1
        Loop Until (RB * syoume) Mod namae = 0 And namae <> RB

        ' AE follows from the similarity and is exact because of the loop condition. Example: AB
        ' 12, AC 15 and AD 8 give AE = 15 × 8 / 12 = 10.
        RC = RB * syoume / namae

        ' Vertex letters are offset from their points: A above, B and C below the base, D and E
        ' below the cut line.
        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 5, yyy(6) + 3)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) - 25, yyy(7) + 3)

        ' Draws BC, CA, AB and the segment DE, all with the 2 px pen.
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し

        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        ' Picks the unknown: case 0 hides AB, 1 AC, 2 AD and 3 AE, and the hidden value goes into
        ' monkotas(1). Given sides get their number plus cm, the unknown gets x with no unit. Long
        ' sides use Senatailong and short ones Senatai. syurui 1 on A→B and A→D and syurui 2 on
        ' A→C and A→E bow every curve away from the inside of the triangle.
        Select Case rnd.Next(0, 4)
            Case 0
                Senatailong(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatailong(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, "x", False, 2, True)
                monkotas(1) = namae.ToString
            Case 1
                Senatailong(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatailong(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, "x", False, 2, True)
                monkotas(1) = RB.ToString
            Case 2
                Senatailong(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatailong(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, "x", False, 2, True)
                monkotas(1) = syoume.ToString
            Case 3
                Senatailong(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatailong(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, "x", False, 2, True)
                monkotas(1) = RC.ToString
        End Select

        ' Shows the finished figure; the question text drawn next goes into the same bitmap.
        PictureBox1.Image = img

        Dim I As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "１．", 20)
        gyou2(25, 0, I, 20)

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Problem 2, with the sides split at D and E: AD, DB and AE are measured and EC is computed,
    ''' so the given numbers satisfy AD : DB = AE : EC. Unlike problem 1, the triangle's shape is
    ''' random, and the finished figure is moved to the middle of the bitmap.
    ''' </summary>
    Sub mon2()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RC, namae, syoume, bai, kou(2) As Integer
        monnum = 2
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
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

        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            xxx(1) = 100
            yyy(1) = 480
            ' C lies between x 300 and 399 on the base through B(100,480), and A anywhere from x 0
            ' to 499 at y 150 to 249. The cut line is at least 80 px below A and above y 450, so
            ' AD is at least 80 px and namae at least 3.
            xxx(2) = rnd.Next(300, 400)
            yyy(2) = 480
            xxx(3) = rnd.Next(0, 500)
            yyy(3) = rnd.Next(150, 250)
            xxx(4) = 100
            yyy(4) = rnd.Next(yyy(3) + 80, 450)
            xxx(5) = 500
            yyy(5) = yyy(4)


            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            ' namae = AD, RB = DB and RC = AE, in whole units.
            namae = Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, namae.ToString, False, 1, False)
            RC = Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 1, namae.ToString, False, 1, False)
            ' The layout is accepted when DB × AE is a multiple of AD, which makes EC whole, and
            ' AD differs from AE.
            k = k + 1
        Loop Until (RB * RC) Mod namae = 0 And namae <> RC

        ' Bounding box of A, B and C: leftx ends as the largest x and rightx as the smallest,
        ' higasi the largest y and nisi the smallest. The mean of each pair gives the box centre.
        Dim leftx As Integer = xxx(1)
        Dim rightx As Integer = xxx(1)


        For i As Integer = 2 To 3
            If xxx(i) > leftx Then leftx = xxx(i)
            If xxx(i) < rightx Then rightx = xxx(i)
        Next i
        Dim higasi = yyy(1)
        Dim nisi = yyy(1)

        For i As Integer = 2 To 3
            If yyy(i) > higasi Then higasi = yyy(i)
            If yyy(i) < nisi Then nisi = yyy(i)
        Next i

        Dim ueno As Integer = (leftx + rightx) / 2
        Dim hidano As Integer = (higasi + nisi) / 2


        Dim cpt3x As Integer = 300
        Dim cpt3y As Integer = 325


        ' Moves all seven points so the box centre lands on (300, 325). Example: A(0,200),
        ' B(100,480) and C(350,480) have centre (175, 340), so every point shifts by (+125, −15).
        ' Lengths were measured before the move and do not change.
        For h As Integer = 1 To 7
            xxx(h) = xxx(h) - (ueno - cpt3x)
            yyy(h) = yyy(h) - (hidano - cpt3y)
        Next h


        ' EC = DB × AE / AD, exact by the loop condition.
        syoume = RB * RC / namae

        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 40, yyy(6) - 20)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) + 10, yyy(7) - 20)
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し
        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        ' Case 0 hides AD, 1 DB, 2 AE and 3 EC, and the hidden length goes into monkotas(2).
        Select Case rnd.Next(0, 4)
            Case 0
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, "x", False, 2, True)
                monkotas(2) = namae.ToString
            Case 1
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, syoume.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, "x", False, 2, True)
                monkotas(2) = RB.ToString
            Case 2
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, "x", False, 2, True)
                monkotas(2) = RC.ToString
            Case 3
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, RC.ToString, True, 2, True)
                Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, "x", False, 2, True)
                monkotas(2) = syoume.ToString
        End Select

        PictureBox1.Image = img

        Dim mondai As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "２．", 20)
        gyou2(25, 0, mondai, 20)

    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Problem 3 on the same fixed base as problem 1: AD, DB and AC are given, and the unknown is
    ''' EC in case 0 or AE in case 1.
    ''' </summary>
    Sub mon3()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RC, RAD, RAE, namae, syoume, bai, kou(2) As Integer
        monnum = 3
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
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

        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            xxx(1) = 100
            yyy(1) = 480
            xxx(2) = 500
            yyy(2) = 480
            xxx(3) = rnd.Next(120, 425)
            yyy(3) = 150
            xxx(4) = 100
            ' The cut line's y runs from 180 to 449, so D and E may sit anywhere from 30 px below
            ' A to just above BC.
            yyy(4) = rnd.Next(180, 450)
            xxx(5) = 500
            yyy(5) = yyy(4)


            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            ' namae = AB, RB = AC and syoume = AD. An accepted layout makes AE = AC × AD / AB
            ' whole.
            namae = Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)
            syoume = Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, False, 1, False)
            k = k + 1
        Loop Until (RB * syoume) Mod namae = 0 And namae <> RB

        RC = RB * syoume / namae
        ' DB = AB − AD and EC = AC − AE, both whole because AE is. Example: AB 12, AC 15 and AD 8
        ' give AE 10, DB 4 and EC 5.
        RAD = namae - syoume
        RAE = RB - RC

        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 5, yyy(6) + 3)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) - 25, yyy(7) + 3)
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し
        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        Select Case rnd.Next(0, 2)
            Case 0
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RAD.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 1, "x", False, 2, True)
                monkotas(3) = RAE.ToString
            Case 1
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RAD.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, RB.ToString, True, 2, True)
                ' Measures AE in pixels (bai 1, mode 2, nothing drawn). Under 150 px the x label
                ' bows with syurui 2, otherwise with syurui 1.
                If Senatai(xxx(3), yyy(3), xxx(7), yyy(7), 1, 1, "x", False, 2, False) < 150 Then
                    Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 2, "x", False, 2, True)
                Else
                    Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 1, "x", False, 2, True)
                End If
                monkotas(3) = RC.ToString
        End Select

        PictureBox1.Image = img

        Dim I As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "３．", 20)
        gyou2(25, 0, I, 20)

    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Problem 4 on the relation between the parallel bases, AD : AB = DE : BC. AB, AD and BC are
    ''' measured and DE is computed. The triangle's shape is random, and the figure is recentred as
    ''' in problem 2.
    ''' </summary>
    Sub mon4()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RA, namae, syoume, bai, kou(2) As Integer
        monnum = 4
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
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

        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            xxx(1) = 100
            yyy(1) = 480
            xxx(2) = rnd.Next(300, 400)
            yyy(2) = 480
            xxx(3) = rnd.Next(0, 500)
            yyy(3) = rnd.Next(150, 250)
            xxx(4) = 100
            yyy(4) = rnd.Next(yyy(3) + 80, 450)
            xxx(5) = 500
            yyy(5) = yyy(4)


            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            ' namae = AB, RB = AD and RA = BC, in whole units.
            namae = Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, False, 1, False)
            RA = Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)

            ' DE = AD × BC / AB. Before the loop accepts, this may be a rounded value; on exit the
            ' product is a multiple of AB, so it is exact. The loop also requires AD to differ
            ' from DE.
            syoume = RB * RA / namae
            k = k + 1
        Loop Until (RB * RA) Mod namae = 0 And RB <> syoume


        ' Same bounding-box recentring onto (300, 325) as in problem 2.
        Dim leftx As Integer = xxx(1)
        Dim rightx As Integer = xxx(1)


        For i As Integer = 2 To 3
            If xxx(i) > leftx Then leftx = xxx(i)
            If xxx(i) < rightx Then rightx = xxx(i)
        Next i
        Dim higasi = yyy(1)
        Dim nisi = yyy(1)

        For i As Integer = 2 To 3
            If yyy(i) > higasi Then higasi = yyy(i)
            If yyy(i) < nisi Then nisi = yyy(i)
        Next i

        Dim ueno As Integer = (leftx + rightx) / 2
        Dim hidano As Integer = (higasi + nisi) / 2


        Dim cpt3x As Integer = 300
        Dim cpt3y As Integer = 325


        For h As Integer = 1 To 7
            xxx(h) = xxx(h) - (ueno - cpt3x)
            yyy(h) = yyy(h) - (hidano - cpt3y)
        Next h

        ' Same value as inside the loop, since the move does not change lengths.
        syoume = RB * RA / namae

        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 40, yyy(6) - 20)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) + 10, yyy(7) - 20)
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し
        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        ' Case 0 hides DE, 1 BC, 2 AD and 3 AB, and the hidden value goes into monkotas(4).
        Select Case rnd.Next(0, 4)
            Case 0
                Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RA.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, "x", False, 2, True)
                monkotas(4) = syoume.ToString
            Case 1
                Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, "x", False, 2, True)
                monkotas(4) = RA.ToString
            Case 2
                Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RA.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 2, "x", False, 2, True)
                monkotas(4) = RB.ToString
            Case 3
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 2, RB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RA.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, "x", False, 2, True)
                monkotas(4) = namae.ToString
        End Select

        PictureBox1.Image = img

        Dim mondai As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "４．", 20)
        gyou2(25, 0, mondai, 20)

    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Problem 5 on the fixed base, again using AD : AB = DE : BC, with DB = AB − AD available as a
    ''' given length or as the unknown.
    ''' </summary>
    Sub mon5()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RC, RDB, namae, syoume, bai, kou(2) As Integer
        monnum = 5
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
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

        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            xxx(1) = 100
            yyy(1) = 480
            xxx(2) = 500
            yyy(2) = 480
            xxx(3) = rnd.Next(120, 425)
            yyy(3) = 150
            xxx(4) = 100
            yyy(4) = rnd.Next(180, 450)
            xxx(5) = 500
            yyy(5) = yyy(4)

            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            ' namae = AB, RB = AD and RC = BC. syoume = DE and RDB = DB follow inside the loop so
            ' the exit test can compare them.
            namae = Senatai(xxx(3), yyy(3), xxx(1), yyy(1), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, namae.ToString, False, 1, False)
            RC = Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)
            k = k + 1
            syoume = RB * RC / namae

            ' The layout is accepted when AD × BC is a multiple of AB and AD equals neither DB nor
            ' DE.
            RDB = namae - RB

        Loop Until (RB * RC) Mod namae = 0 And RB <> RDB And RB <> syoume

        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 40, yyy(6) - 20)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) + 5, yyy(7) - 20)
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し
        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        ' rnd.Next(0, 2) gives 0 or 1. Case 0 hides AD and labels DB, BC and DE; case 1 hides DB
        ' and labels AD, BC and DE.
        Select Case rnd.Next(0, 2)
            Case 0
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RDB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                ' DE's length in pixels (bai 1, mode 1, nothing drawn) picks its bow: syurui 2
                ' above 150 px, syurui 1 otherwise.
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, "x", False, 2, True)
                monkotas(5) = RB.ToString
            Case 1
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, "x", False, 2, True)
                monkotas(5) = RDB.ToString
            Case 2
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RDB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, "x", False, 2, True)
                monkotas(5) = RC.ToString
            Case 3
                Senatai(xxx(3), yyy(3), xxx(6), yyy(6), bai, 1, RB.ToString, True, 2, True)
                Senatai(xxx(6), yyy(6), xxx(1), yyy(1), bai, 1, RDB.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, "x", False, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, "x", False, 2, True)
                End If
                monkotas(5) = syoume.ToString
        End Select

        PictureBox1.Image = img

        Dim I As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "５．", 20)
        gyou2(25, 0, I, 20)

    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Problem 6, the mirror of problem 5 on side AC: namae = AC, RB = AE, RC = BC, DE = AE × BC /
    ''' AC, and RAD = AC − AE, the length from E to C.
    ''' </summary>
    Sub mon6()
        Dim xxx(5 * 4), yyy(5 * 4) As Integer
        Dim RB, RC, RAD, namae, syoume, bai, kou(2) As Integer
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3

        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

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

        Dim k As Integer = 1
        Do

            If k > 50 Then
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
                k = 1

            End If
            xxx(1) = 100
            yyy(1) = 480
            xxx(2) = 500
            yyy(2) = 480
            xxx(3) = rnd.Next(120, 425)
            yyy(3) = 150
            xxx(4) = 100
            yyy(4) = rnd.Next(180, 450)
            xxx(5) = 500
            yyy(5) = yyy(4)

            kou = Kouten(xxx(1), yyy(1), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(6) = kou(1)
            yyy(6) = kou(2)
            kou = Kouten(xxx(2), yyy(2), xxx(3), yyy(3), xxx(4), yyy(4), xxx(5), yyy(5))
            xxx(7) = kou(1)
            yyy(7) = kou(2)
            namae = Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)
            RB = Senatai(xxx(3), yyy(3), xxx(7), yyy(7), bai, 1, namae.ToString, False, 1, False)
            RC = Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, namae.ToString, False, 1, False)
            k = k + 1
            syoume = RB * RC / namae

            ' The layout is accepted when AE × BC is a multiple of AC and AE equals neither EC nor
            ' DE.
            RAD = namae - RB

        Loop Until (RB * RC) Mod namae = 0 And RB <> RAD And RB <> syoume

        g.DrawString("A", fntc, Brushes.Black, xxx(3) - 15, yyy(3) - 40)
        g.DrawString("B", fntc, Brushes.Black, xxx(1) - 15, yyy(1) + 3)
        g.DrawString("C", fntc, Brushes.Black, xxx(2) - 15, yyy(2) + 3)
        g.DrawString("D", fntc, Brushes.Black, xxx(6) - 40, yyy(6) - 20)
        g.DrawString("E", fntc, Brushes.Black, xxx(7) + 5, yyy(7) - 20)
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(3), yyy(3), xxx(2), yyy(2)) '上下
        g.DrawLine(pen2b, xxx(1), yyy(1), xxx(3), yyy(3)) '上下し
        g.DrawLine(pen2b, xxx(6), yyy(6), xxx(7), yyy(7)) '上下

        ' Case 0 hides AC and case 1 hides BC; EC and DE are labelled in both. EC bows with syurui
        ' 1 when longer than 150 px and with 2 otherwise; DE does the reverse.
        Select Case rnd.Next(0, 2)
            Case 0
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                ' Measuring call: bai 1 and mode 1 return the pixel length, and the empty label
                ' plays no part.
                If Senatai(xxx(7), yyy(7), xxx(2), yyy(2), 1, 2, "", False, 1, False) > 150 Then
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 1, RAD.ToString, True, 2, True)
                Else
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, RAD.ToString, True, 2, True)
                End If
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, "x", False, 2, True)
                monkotas(6) = namae.ToString
            Case 1
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, namae.ToString, True, 2, True)
                If Senatai(xxx(7), yyy(7), xxx(2), yyy(2), 1, 2, "", False, 1, False) > 150 Then
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 1, RAD.ToString, True, 2, True)
                Else
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, RAD.ToString, True, 2, True)
                End If
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, "x", False, 2, True)
                monkotas(6) = RC.ToString
            Case 2
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, namae.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                If Senatai(xxx(7), yyy(7), xxx(2), yyy(2), 1, 2, "", False, 1, False) > 150 Then
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 1, "x", True, 2, True)
                Else
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, "x", True, 2, True)
                End If
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, syoume.ToString, True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, syoume.ToString, True, 2, True)
                End If
                monkotas(6) = RAD.ToString
            Case 3
                Senatai(xxx(3), yyy(3), xxx(2), yyy(2), bai, 2, namae.ToString, True, 2, True)
                Senatai(xxx(1), yyy(1), xxx(2), yyy(2), bai, 1, RC.ToString, True, 2, True)
                If Senatai(xxx(7), yyy(7), xxx(2), yyy(2), 1, 2, "", False, 1, False) > 150 Then
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 1, RAD.ToString, True, 2, True)
                Else
                    Senatai(xxx(7), yyy(7), xxx(2), yyy(2), bai, 2, RAD.ToString, True, 2, True)
                End If
                If Senatai(xxx(6), yyy(6), xxx(7), yyy(7), 1, 2, syoume.ToString, False, 1, False) > 150 Then
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 2, "x", True, 2, True)
                Else
                    Senatai(xxx(6), yyy(6), xxx(7), yyy(7), bai, 1, "x", True, 2, True)
                End If
                monkotas(6) = syoume.ToString
        End Select

        PictureBox1.Image = img

        Dim I As String = "　下図でDE//BCのとき，xの長さを求めなさい。"
        gyou2(0, 0, "６．", 20)
        gyou2(25, 0, I, 20)

    End Sub

    ''' <summary>
    ''' Shows the answer for the problem named by monnum in img3: the problem number, then x =
    ''' answer cm on the next line. When monnum is not 1 to 6, only the clearing happens.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        Dim yuu As Integer = 10
        Select Case monnum
            Case 1
                g3.DrawString("１．", fnt, Brushes.Black, 0, yuu)
                ' gyou23 adds 12 to y, so the answer's baseline is at 49 px, 39 px below the
                ' number. The @cm@ group keeps the unit upright.
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(1) & "@cm@", 15)

            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, yuu)
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(2) & "@cm@", 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, yuu)
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(3) & "@cm@", 15)

            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, yuu)
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(4) & "@cm@", 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, yuu)
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(5) & "@cm@", 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, yuu)
                gyou23(0, yuu - 13 + 40, "x=" & monkotas(6) & "@cm@", 15)

        End Select

        ' Assigns the bitmap to the picture box again after drawing into it.
        PictureBox3.Image = img3
    End Sub

    ''' <summary>
    ''' Builds the full sheet. Each generator runs in turn, and img is copied into canvas at its
    ''' cell: left column x 25, right column x 675, rows at y 0, 645 and 1290. Each copy must follow
    ''' its call directly, since the next generator clears img. Afterwards slots 1 to 6 of monkotas
    ''' hold fresh answers and monnum is 6.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Closes Form22 and Form23 first, then shows them again at the end once canvas is
        ' complete.
        Form22.Close()
        Form23.Close()

        Dim totyu As Integer = 0

        mon1()
        gc.DrawImage(img, 25, totyu, 600, 600)
        mon4()
        gc.DrawImage(img, 675, totyu, 600, 600)

        totyu = 600 + 45
        mon2()
        gc.DrawImage(img, 25, totyu, 600, 600)
        mon5()
        gc.DrawImage(img, 675, totyu, 600, 600)

        totyu = (600 + 45) * 2
        mon3()
        gc.DrawImage(img, 25, totyu, 600, 600)
        mon6()
        gc.DrawImage(img, 675, totyu, 600, 600)

        ' Divider between the columns at x 650, over the full height 3 × (600 + 45) = 1935.
        gc.DrawLine(pen1b, 650, 0, 650, 600 * 3 + 45 * 3)
        Form22.PictureBox1.Image = canvas
        Form22.Show()
        Form23.Show()

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form14.Close()
        Form14.Show()
    End Sub


    Private Sub Form21_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Form22.Close()
        Form23.Close()
        Form14.Close()
    End Sub

    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick

        ' Clicking the figure asks for confirmation. On Yes, the picture box's current image goes
        ' to the clipboard, and SetDataObject's second argument True keeps it there after the
        ' program exits.
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ret = Windows.Forms.DialogResult.Yes Then

            With Me.PictureBox1
                If .Image IsNot Nothing Then

                    '描画されたBitmapをクリップボードに設定
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            '「はい」の時の処理
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
