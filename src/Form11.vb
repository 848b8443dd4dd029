''' <summary>
''' Each mon sub builds one problem type on img, shown in PictureBox1, and stores its answers in
''' monkotas. Button7 draws the answers of the last problem on img3, shown in PictureBox3.
''' </summary>
Public Class Form11
    ''' <summary>
    ''' Print sheet: two 600 px columns at x = 25 and 675, and three rows at y = 0, 645 and 1290.
    ''' 1290 + 600 = 1890 fits within 1935.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Every problem clears and redraws this one bitmap, so a figure must be copied before the next
    ''' mon call.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(440, 540)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img3 As New Bitmap(245, 282)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Scratch strip for ruto1, copied onto g3.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt is the body font of gyou2, gyou23 and ruto1. Their advances are fixed numbers (14 px
    ''' half-width, 28 px full-width, 16 px per upright run character) and do not measure the text,
    ''' so a change of size here leaves those widths as they are.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc is the italic font for lower-case letters in gyou2 and gyou23, for labels that start
    ''' with a lower-case letter in Senatai, Senatailong and senho3, for Kakudo's hyouji 2 text, and
    ''' for the parallel names m, n and o.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fntcm As New Font("Times New Roman", 23)
    ''' <summary>
    ''' fnt1 draws the bracket labels in senho3, Senatai and Senatailong, including their "cm"
    ''' suffix and stacked fractions, and the degree labels in Kakudo.
    ''' </summary>
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is the small font for the raised "3" and "2" that "~" and "^" produce in gyou2 and
    ''' gyou23.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' pen2b draws the parallels and transversals in every mon sub, the arms and right-angle
    ''' squares in Kakudo, the ticks in SenEkigo and KoEkigo, and the 2 px fraction bars and
    ''' overlines inside Senatai labels.
    ''' </summary>
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' Every mon sub sets a 5-on, 5-off dash pattern on hpen before it draws.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1) 'ドット点線
    ''' <summary>
    ''' npen draws the dashed bracket curves of Senatai and Senatailong.
    ''' </summary>
    Dim npen As New Pen(Color.Black, 1) 'ドット点線
    Dim pen2bh As New Pen(Color.Black, 2)
    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random serves every problem. On .NET Framework, instances created in quick succession
    ''' share a time-based seed and repeat each other's numbers.
    ''' </summary>
    Dim rnd As New Random
    Public monkota(30) As Integer
    ''' <summary>
    ''' Answer slots: 1–4 for problems 1–4, 5 and 6 for x and y of problem 5, and 7 and 8 for x and
    ''' y of problem 6.
    ''' </summary>
    Public monkotas(30) As String
    ''' <summary>
    ''' Set by each mon sub and read by Button7. Its starting value of 0 matches no case, so no
    ''' answer is drawn.
    ''' </summary>
    Public monnum As Integer
    ''' <summary>
    ''' Byte count in Shift_JIS: 1 for a half-width character and 2 for a full-width one. gyou2 uses
    ''' it to pick the character width.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer

        ' GetByteCount is called with one character at a time by gyou2 and gyou23. For any
        ' character that Shift_JIS can encode, the result is therefore 1 or 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String

        ' An iLength equal to the length takes the first branch, and Substring(0) then returns the
        ' whole string.
        If iLength <= stTarget.Length Then
            ' For "12345" and iLength 2 this is Substring(3), which gives "45".
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. A negative
    ''' iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String

        If iLength <= stTarget.Length Then
            ' For "12345" and iLength 2 this gives "12". An iLength of 0 gives an empty string.
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Draws markup text st onto g at (xx, yy), wrapping every 40 px down. Lower-case letters are
    ''' set in italic. "~" and "^" draw a small 3 and 2. "&amp;…&amp;" is a square root with an
    ''' overline. "@…@" is an upright run. "§…§" is a run with an arc. "Æ" is ±. "#a/b#" is a
    ''' stacked fraction.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        ' i is the pen's x offset from xx in pixels, and j is the current line's width in
        ' half-width units. Both go back to 0 at each wrap, while yy moves down.
        Dim i, j As Integer
        ' gradx is a fraction bar's width. kg shifts the shorter part of a fraction so it is
        ' centred. sm and sss are the extra bar width and the denominator shift added when a root
        ' appears. mo through mo5 hold character positions and x coordinates for the markup
        ' branches.
        Dim gradx, grady, mo, mo2, mo3, mo4, mo5, sm, kyori, kg, sss As Integer
        Dim ko, ko2 As String
        Dim gyoux As Integer = 40 '行間隔
        Dim zure As Integer = 0 '上下ずらし
        ' Moving the text line down 12 px makes a fraction's numerator, which is drawn at yy − 12,
        ' start exactly at the y the caller passed.
        yy += 12
        i = 0
        j = 0
        gradx = 0
        grady = 0
        kg = 0
        kyori = 0
        ' kaisu only counts passes. Each pass reads st's first character, and the Remove at the
        ' end of the body drops it, so st is used up from the front. The number of passes comes
        ' from st's length on entry.
        For kaisu = 1 To st.Length
            ' Left(st, 1) is st's first character. Under Option Compare Binary, the Visual Basic
            ' default, only the ASCII letters a to z pass this test. Capital letters and
            ' full-width letters fall through to the plain-text branch.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                ' Letters are drawn in italic fntcc, 6 px above the position used for body text.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6)
                ' "m" and "w" advance 22 px and every other letter 15 px. Each letter counts as
                ' one width unit.
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                ' The small fntt digit has the same top as body text but is smaller, so it reads
                ' as a superscript. The "^" branch below does the same with "2".
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' The loop count was fixed from st's starting length, but this branch uses up the
                ' whole "&…&" run in a single pass. The three spaces added here and the ko.Length
                ' + 2 spaces in ko2 keep st longer than the passes still to come. String.Remove(0,
                ' 1) on an empty string would throw. The surplus spaces are drawn as blanks after
                ' the text.
                st = st.Remove(0, 1) + "   "
                ' mo is the position of the closing "&". Without one, IndexOf returns −1 and Left
                ' with a negative length throws ArgumentException, so every "&" must be paired.
                mo = st.IndexOf("&")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                ' Removing mo characters leaves the closing "&" at the front, and the Remove at
                ' the end of the pass drops it. For "&3&cm", st becomes "&cm" plus padding here
                ' and "cm" plus padding after the pass.
                st = st.Remove(0, mo) + ko2
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                g.DrawString(ko, fnt, Brushes.Black, xx + i + 3 + 19, yy)
                ' A root takes 24 px plus 16 px per radicand character: "√" is drawn at i + 3 and
                ' the radicand at i + 22. The radicand counts as its length plus one width unit.
                i = i + ko.Length * 16 + 24
                j = j + ko.Length + 1
                ' The overline covers the last ko.Length × 16 px of the advance, 1 px below the
                ' text top. For "3" starting at i = 0, the pen ends at 40 and the line runs from
                ' 24 to 40.
                g.DrawLine(pen1b, xx + i - ko.Length * 16, yy + 1, xx + i, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' "@…@" draws its contents upright in fnt at 16 px per character, whatever they
                ' are. Each character counts as one width unit, even a full-width one. The closing
                ' marker is handled as in the "&" branch.
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("@")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                g.DrawString(ko, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + ko.Length * 16
                j = j + ko.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "§" Then
                ' "§…§" draws its run the same way as "@…@", then adds an arc above it.
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("§")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                g.DrawString(ko, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + ko.Length * 16
                j = j + ko.Length
                ' The arc's 24 × 10 px box sits about 1 px right of the run's middle and starts 2
                ' px above the text top. GDI+ measures angles clockwise from the +x axis with y
                ' pointing down, so sweeping 170° from 185° traces the upper half.
                g.DrawArc(pen1b, xx + i - ko.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' "±" is built from a "+" raised 2 px and a "-" lowered 8 px in the same 17 px
                ' cell.
                g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' Fraction markup is "#numerator/denominator#". The first "/" ends the numerator,
                ' so a numerator cannot contain one. A missing "/" or closing "#" makes Left
                ' throw, as in the "&" branch.
                st = st.Remove(0, 1) + " "
                mo = st.IndexOf("/")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ' The padding mixes half-width spaces with one full-width space. When the plain
                ' branch draws them later, the full-width space advances 28 px and counts as 2
                ' width units.
                st = st.Remove(0, mo + 1) + "   　  "
                mo = st.IndexOf("#")
                ko2 = Microsoft.VisualBasic.Left(st, mo)
                st = st.Remove(0, mo) + "    　 "
                ' A numerator of "0" prints only "0" and drops the denominator.
                If ko = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                Else
                    ' A denominator of "1" prints the numerator alone, as a whole number at 15 px
                    ' per character.
                    If ko2 = "1" Then
                        g.DrawString(ko, fnt, Brushes.Black, xx + i, yy)
                        i = i + ko.Length * 15
                        j = j + ko.Length
                    Else
                        ' A shorter numerator is moved right 7 px per missing digit so it sits
                        ' over the middle of the bar. For "#3/16#", kg = 7 and the bar is 2 × 13 +
                        ' 5 = 31 px long. The numerator is drawn 12 px above the text line, the
                        ' denominator 11 px below it, and the bar 13 px below it.
                        If ko.Length < ko2.Length Then
                            kg = (ko2.Length - ko.Length) * 7
                            g.DrawString(ko, fnt, Brushes.Black, xx + i + 5 + kg, yy - 12)
                            g.DrawString(ko2, fnt, Brushes.Black, xx + i + 5, 23 + yy - 12)
                            gradx = ko2.Length * 13 + 5
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7, 25 + yy - 12)
                            ' After the bar the pen moves 12 px past its end. For "#3/16#", gradx
                            ' = 31 and i grows by 43. j grows by the denominator's length plus
                            ' one.
                            i = i + gradx + 7 + 5
                            j = j + ko2.Length + 1
                        Else
                            ' Here the numerator is at least as long as the denominator, so kg
                            ' shifts the denominator right to centre it. For "#12/5#", kg = 7.
                            kg = (ko.Length - ko2.Length) * 7
                            mo2 = xx + i + 5
                            mo3 = 0
                            mo4 = 0
                            mo5 = 0
                            sm = 0
                            sss = 0
                            ' The numerator is drawn one character at a time so that a "√" can
                            ' start an overline at mo3. The overline stops at the first "+" or "-"
                            ' after the root (mo4), or otherwise runs to the end (mo5). In "√3+1"
                            ' only the "3" is covered. sm widens the bar by 6 px and sss moves the
                            ' denominator 2 px right to make room for the root sign.
                            For ss = 0 To ko.Length - 1
                                If ko.Substring(ss, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, mo2, yy - 12)
                                    ' The overline starts 20 px after the root sign, while the
                                    ' next character is drawn 17 px after it. The line therefore
                                    ' begins 3 px inside the first radicand character.
                                    mo3 = mo2 + 15 + 5
                                    mo2 = mo2 + 15 + 2
                                    sm = 6
                                    sss = 2
                                Else
                                    If ko.Substring(ss, 1) = "Æ" Then
                                        g.DrawString("+", fnt, Brushes.Black, mo2, yy - 14)
                                        g.DrawString("-", fnt, Brushes.Black, mo2, yy - 4)
                                        mo2 = mo2 + 14
                                    Else
                                        g.DrawString(ko.Substring(ss, 1), fnt, Brushes.Black, mo2, yy - 12)
                                        mo2 = mo2 + 14
                                    End If
                                End If
                                If sm = 6 Then
                                    If ko.Substring(ss, 1) = "+" Or ko.Substring(ss, 1) = "-" Then
                                        ' mo4 lands 5 px into the sign's 14 px cell, because mo2
                                        ' has already moved past it. Only signs after the root
                                        ' count, since sm is still 0 before it. Each later sign
                                        ' overwrites mo4, so with several signs the last one sets
                                        ' the end.
                                        mo4 = mo2 + 5 - 14
                                    End If
                                End If
                            Next
                            If sm = 6 Then
                                mo5 = mo2 + 5
                                If mo5 > mo4 And mo4 > 0 Then
                                    g.DrawLine(pen1b, mo3, yy - 11, mo4, yy - 11)
                                Else
                                    g.DrawLine(pen1b, mo3, yy - 11, mo5, yy - 11)
                                End If
                            End If
                            ' The denominator is centred with kg and moved sss px further right
                            ' when the numerator holds a root.
                            g.DrawString(ko2, fnt, Brushes.Black, xx + i + 5 + kg + sss, 23 + yy - 12)
                            gradx = ko.Length * 13 + 5
                            ' The bar spans 13 px per numerator character plus 12, widened by sm
                            ' when there is a root. For "#√3/2#", ko has two characters and gradx
                            ' = 31, so the bar is 44 px long and i advances 49.
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7 + sm, 25 + yy - 12)
                            i = i + gradx + 7 + 5 + sm
                            j = j + ko.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character is drawn in fnt at the pen position, with no vertical shift.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                ' LenB equals Length only for a character that Shift_JIS stores in one byte. This
                ' splits half-width characters (14 px, one unit) from full-width ones (28 px, two
                ' units). "°" falls in the two-byte branch but is narrow, so it advances only 12
                ' px.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    j = j + 2
                End If
            End If
            ' su is the line width in full-width characters. j counts one per half-width and two
            ' per full-width character. With su = 20 the line wraps after 40 half-width units, or
            ' once the pen has moved past 27 × 20 = 540 px.
            If j >= su * 2 Or i > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just drawn. When that is a closing
                ' punctuation mark, it is drawn at the end of this line instead of starting the
                ' next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    ' Adding a space and removing the current character leaves the punctuation at
                    ' the front. The Remove at the end of the pass then drops it as already drawn,
                    ' and st keeps its length for the remaining passes.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                mo = i
                j = 0
                ' Each wrap moves the text line down 40 px (gyoux) and back to the left edge xx.
                yy = yy + gyoux
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Uses the same markup and wrapping as gyou2 but draws on g3, the answer panel. A markup
    ''' change has to be made in both.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim i, j As Integer
        Dim gradx, grady, mo, mo2, mo3, mo4, mo5, sm, kyori, kg, sss As Integer
        Dim ko, ko2 As String
        Dim gyoux As Integer = 40 '行間隔
        Dim zure As Integer = 0 '上下ずらし
        yy += 12
        i = 0
        j = 0
        gradx = 0
        grady = 0
        kg = 0
        kyori = 0
        ' Worked through Button7's "x=6@cm@": "x" advances 15 px, "=" and "6" advance 14 px each,
        ' and "@cm@" draws "cm" upright and adds 32 px. The text ends 75 px from xx with j = 5.
        For kaisu = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Closing markers are required here as well. Button7's strings always contain both
                ' "@" markers.
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("&")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                g3.DrawString(ko, fnt, Brushes.Black, xx + i + 3 + 19, yy)
                i = i + ko.Length * 16 + 24
                j = j + ko.Length + 1
                g3.DrawLine(pen1b, xx + i - ko.Length * 16, yy + 1, xx + i, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("@")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                g3.DrawString(ko, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + ko.Length * 16
                j = j + ko.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "§" Then
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("§")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                g3.DrawString(ko, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + ko.Length * 16
                j = j + ko.Length
                g3.DrawArc(pen1b, xx + i - ko.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + " "
                mo = st.IndexOf("/")
                ko = Microsoft.VisualBasic.Left(st, mo)
                st = st.Remove(0, mo + 1) + "   　  "
                mo = st.IndexOf("#")
                ko2 = Microsoft.VisualBasic.Left(st, mo)
                st = st.Remove(0, mo) + "    　 "
                If ko = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                Else
                    If ko2 = "1" Then
                        g3.DrawString(ko, fnt, Brushes.Black, xx + i, yy)
                        i = i + ko.Length * 15
                        j = j + ko.Length
                    Else
                        If ko.Length < ko2.Length Then
                            kg = (ko2.Length - ko.Length) * 7
                            g3.DrawString(ko, fnt, Brushes.Black, xx + i + 5 + kg, yy - 12)
                            g3.DrawString(ko2, fnt, Brushes.Black, xx + i + 5, 23 + yy - 12)
                            gradx = ko2.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7, 25 + yy - 12)
                            i = i + gradx + 7 + 5
                            j = j + ko2.Length + 1
                        Else
                            kg = (ko.Length - ko2.Length) * 7
                            mo2 = xx + i + 5
                            mo3 = 0
                            mo4 = 0
                            mo5 = 0
                            sm = 0
                            sss = 0
                            For ss = 0 To ko.Length - 1
                                If ko.Substring(ss, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, mo2, yy - 12)
                                    mo3 = mo2 + 15 + 5
                                    mo2 = mo2 + 15 + 2
                                    sm = 6
                                    sss = 2
                                Else
                                    If ko.Substring(ss, 1) = "Æ" Then
                                        g3.DrawString("+", fnt, Brushes.Black, mo2, yy - 14)
                                        g3.DrawString("-", fnt, Brushes.Black, mo2, yy - 4)
                                        mo2 = mo2 + 14
                                    Else
                                        g3.DrawString(ko.Substring(ss, 1), fnt, Brushes.Black, mo2, yy - 12)
                                        mo2 = mo2 + 14
                                    End If
                                End If
                                If sm = 6 Then
                                    If ko.Substring(ss, 1) = "+" Or ko.Substring(ss, 1) = "-" Then
                                        mo4 = mo2 + 5 - 14
                                    End If
                                End If
                            Next
                            If sm = 6 Then
                                mo5 = mo2 + 5
                                If mo5 > mo4 And mo4 > 0 Then
                                    g3.DrawLine(pen1b, mo3, yy - 11, mo4, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, mo3, yy - 11, mo5, yy - 11)
                                End If
                            End If
                            g3.DrawString(ko2, fnt, Brushes.Black, xx + i + 5 + kg + sss, 23 + yy - 12)
                            gradx = ko.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7 + sm, 25 + yy - 12)
                            i = i + gradx + 7 + 5 + sm
                            j = j + ko.Length + 1
                        End If
                    End If
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        i = i + 12
                    Else
                        i = i + 28
                    End If
                    j = j + 2
                End If
            End If
            ' Button7 passes su = 15, so a line wraps after 30 half-width units or once the pen
            ' passes 405 px. img3 itself is 245 px wide.
            If j >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                mo = i
                j = 0
                yy = yy + gyoux
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Foot H of the perpendicular from C to line AB, returned in tyo(1), tyo(2). kaku 1 also draws
    ''' CH, and kaku 2 and 3 add a right-angle mark on one side or the other. For A(0,0), B(10,0),
    ''' C(4,7), a1 = 100 and b1 = 400, so H = (4, 0). A must differ from B, and AB must not be
    ''' vertical: ax = bx divides by zero, and the Integer conversion throws.
    ''' </summary>
    Function twoone(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal kaku As Integer) As Integer()
        Dim a1 As Integer
        Dim b1 As Integer
        ' Indices 1 and 2 hold the result, and index 0 stays 0. Every point-returning function in
        ' this class uses the same layout.
        Dim tyo(2) As Integer

        ' a1 is the squared length of AB. The ^ operator works in Double, and the sum is rounded
        ' when it is stored in the Integer.
        a1 = (ay - by) ^ 2 + (ax - bx) ^ 2
        ' b1 equals |AB|² times H's x. It expands bx + (ax − bx)·((C − B)·(A − B))/|AB|² over that
        ' common denominator.
        b1 = (cy - by) * (ay - by) * (ax - bx) + (ay - by) ^ 2 * bx + (ax - bx) ^ 2 * cx
        ' The Double quotient is rounded to the nearest pixel when it is stored.
        tyo(1) = b1 / a1
        ' H's y comes from the line through B with slope (ay − by)/(ax − bx), using the already
        ' rounded x.
        tyo(2) = (ay - by) * (tyo(1) - bx) / (ax - bx) + by
        ' kaku 0 only computes H. Values outside 1–3 also draw nothing.
        Select Case kaku
            Case 0
            Case 1
                g.DrawLine(pen2b, cx, cy, tyo(1), tyo(2))
            Case 2
                g.DrawLine(pen2b, cx, cy, tyo(1), tyo(2))
                ' ang is the direction from H toward C in degrees, measured with y pointing down.
                Dim ang As Single = Math.Atan2(cy - tyo(2), cx - tyo(1)) / Math.PI * 180
                Dim r As Integer = 20
                ' (stx, sty) is 20 px from H along HC. (stx2, sty2) is 20 px along the line,
                ' turned +90° from HC. Case 3 turns −90° to put the mark on the other side.
                Dim stx As Integer = tyo(1) + r * Math.Cos(ang / 180 * Math.PI)
                Dim sty As Integer = tyo(2) + r * Math.Sin(ang / 180 * Math.PI)
                Dim stx2 As Integer = r * Math.Cos((90 + ang) / 180 * Math.PI)
                Dim sty2 As Integer = r * Math.Sin((90 + ang) / 180 * Math.PI)
                stx2 = tyo(1) + stx2
                sty2 = tyo(2) + sty2
                ' 1.41 is about √2, so the corner of the mark lies on the diagonal of an r × r
                ' square.
                Dim stx3 As Integer = r * 1.41 * Math.Cos((ang + 45) / 180 * Math.PI)
                Dim sty3 As Integer = r * 1.41 * Math.Sin((ang + 45) / 180 * Math.PI)
                stx3 = tyo(1) + stx3
                sty3 = tyo(2) + sty3
                ' The two short strokes join those points to the corner (stx3, sty3) and close the
                ' square.
                g.DrawLine(pen1b, stx, sty, stx3, sty3)
                g.DrawLine(pen1b, stx2, sty2, stx3, sty3)
            Case 3
                g.DrawLine(pen2b, cx, cy, tyo(1), tyo(2))
                Dim ang As Single = Math.Atan2(cy - tyo(2), cx - tyo(1)) / Math.PI * 180
                Dim r As Integer = 20
                Dim stx As Integer = tyo(1) + r * Math.Cos(ang / 180 * Math.PI)
                Dim sty As Integer = tyo(2) + r * Math.Sin(ang / 180 * Math.PI)
                Dim stx2 As Integer = r * Math.Cos((-90 + ang) / 180 * Math.PI)
                Dim sty2 As Integer = r * Math.Sin((-90 + ang) / 180 * Math.PI)
                stx2 = tyo(1) + stx2
                sty2 = tyo(2) + sty2
                Dim stx3 As Integer = r * 1.41 * Math.Cos((ang - 45) / 180 * Math.PI)
                Dim sty3 As Integer = r * 1.41 * Math.Sin((ang - 45) / 180 * Math.PI)
                stx3 = tyo(1) + stx3
                sty3 = tyo(2) + sty3
                g.DrawLine(pen1b, stx, sty, stx3, sty3)
                g.DrawLine(pen1b, stx2, sty2, stx3, sty3)
        End Select
        Return tyo
    End Function
    ''' <summary>
    ''' Solid bracket version of Senatai. With bai ≤ 0 the label is sh. Otherwise the label is the
    ''' rounded kyori / bai. The seven points at 1/7, 2/7 and 3/7 from each end give the curve its
    ''' shape.
    ''' </summary>
    Sub senho3(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean)
        Dim aa, bb As Single
        Dim aax, bbx, ccx, ddx, eex, ffx, ggx, hhx, hx As Integer
        Dim aay, bby, ccy, ddy, eey, ffy, ggy, hhy, hy As Integer
        Dim sty, stm As String
        ' bb is the direction from A to B in degrees. Because y points down, adding to it turns
        ' clockwise on screen.
        bb = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        aa = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        ' kyori and its three fractions are each rounded to whole pixels. For kyori 300 the
        ' fractions are 43, 86 and 129.
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' kaku shrinks as AB gets longer: about 45° at 80 px and about 14.9° at 300 px.
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180.0 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180.0 / Math.PI)
        ' Side 1 puts the control points clockwise of AB as seen on screen, and any other value
        ' puts them counter-clockwise. For a segment drawn from its upper end downward, side 1 is
        ' its left.
        If syurui = 1 Then
            ' Near each end the points are turned by 1.3 and 1.2 times kaku, more than at the 3/7
            ' point. The curve therefore leaves A and B steeply and flattens in the middle.
            aax = ax + kyori5 * Math.Cos((bb + kaku * 1.3) / 180 * Math.PI)
            aay = ay + kyori5 * Math.Sin((bb + kaku * 1.3) / 180 * Math.PI)
            bbx = ax + kyori4 * Math.Cos((bb + kaku * 1.2) / 180 * Math.PI)
            bby = ay + kyori4 * Math.Sin((bb + kaku * 1.2) / 180 * Math.PI)
            ccx = ax + kyori3 * Math.Cos((bb + kaku * 1) / 180 * Math.PI)
            ccy = ay + kyori3 * Math.Sin((bb + kaku * 1) / 180 * Math.PI)
            ' Points measured from B use the reverse direction 180 + bb with the turn mirrored, so
            ' both halves bulge to the same side.
            ddx = bx + kyori3 * Math.Cos((180 + bb - kaku * 1) / 180 * Math.PI)
            ddy = by + kyori3 * Math.Sin((180 + bb - kaku * 1) / 180 * Math.PI)
            eex = bx + kyori4 * Math.Cos((180 + bb - kaku * 1.2) / 180 * Math.PI)
            eey = by + kyori4 * Math.Sin((180 + bb - kaku * 1.2) / 180 * Math.PI)
            ffx = bx + kyori5 * Math.Cos((180 + bb - kaku * 1.3) / 180 * Math.PI)
            ffy = by + kyori5 * Math.Sin((180 + bb - kaku * 1.3) / 180 * Math.PI)
            ggx = ax + kyori3 * Math.Cos((bb + kaku2) / 180 * Math.PI)
            ggy = ay + kyori3 * Math.Sin((bb + kaku2) / 180 * Math.PI)
            hhx = bx + kyori3 * Math.Cos((180 + bb - kaku2) / 180 * Math.PI)
            hhy = by + kyori3 * Math.Sin((180 + bb - kaku2) / 180 * Math.PI)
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
            ggx = ax + kyori3 * Math.Cos((bb - kaku2) / 180 * Math.PI)
            ggy = ay + kyori3 * Math.Sin((bb - kaku2) / 180 * Math.PI)
            hhx = bx + kyori3 * Math.Cos((180 + bb + kaku2) / 180 * Math.PI)
            hhy = by + kyori3 * Math.Sin((180 + bb + kaku2) / 180 * Math.PI)
        End If
        ' The label sits between the two points 3/7 along from each end at the wider kaku2 angle,
        ' so it lies outside the curve.
        hx = (ggx + hhx) / 2  '表示位置
        hy = (ggy + hhy) / 2
        sty = ""
        ' A bai of zero or less prints sh as given, so no division by bai happens on this path.
        If bai <= 0 Then
            stm = sh
            If sen = True Then
                sty = "cm"
            End If
            stm = stm & sty
            ' Half the label width at 15 px per character, used to center it.
            Dim mo2 As Integer = stm.Length / 2 * 15
            ' This is a string comparison. A label starting with a lower-case letter goes in
            ' italic fntcc and is drawn 8 px higher than the fnt1 form.
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        Else
            ' Math.Round rounds halves to the even number. kyori 100 at bai 8 is 12.5, which
            ' prints "12".
            stm = Math.Round(kyori / bai).ToString
            If sen = True Then
                sty = "cm"
            End If
            stm = stm & sty
            Dim mo2 As Integer = stm.Length / 2 * 15
            If stm >= "a" And stm < "{" Then
                g.DrawString(stm, fntcc, Brushes.Black, hx - mo2, hy - 20)
            Else
                g.DrawString(stm, fnt1, Brushes.Black, hx - mo2, hy - 12)
            End If
        End If
        ' The eight points are A, the three points stepping out from A, the three stepping in from
        ' B, and B.
        Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ccx, ccy),
                             New Point(ddx, ddy), New Point(eex, eey), New Point(ffx, ffy), New Point(bx, by)}
        ' Tension 0.2 keeps the cardinal spline close to the straight runs between these points.
        ' pen1b makes this bracket solid, where Senatai's npen is dashed.
        g.DrawCurve(pen1b, pt, 0.2)
    End Sub
    ''' <summary>
    ''' Draws a dashed curved bracket from A to B on side syurui (1 or any other value), labels it,
    ''' and returns a length as set by modori. With write False the bracket and label are not drawn,
    ''' so the call only measures.
    ''' </summary>
    Function Senatai(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim aa, bb, dd As Single
        Dim aax, bbx, ccx, ddx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ccy, ddy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim sty, stm, stn As String
        Dim ccxx, ccyy As Integer
        Dim hosenx, hoseny, moji2 As Integer
        Dim yomi1 As String
        ' hei and tate are the midpoint of AB and are used to keep the label off the segment.
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        ' npen is shared, and its dash pattern is set here before every bracket is drawn.
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        aa = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' The bulge angle shrinks as the segment gets longer. At kyori = 300 px it is atan(80/300)
        ' ≈ 14.9°, so the control point 3/7 of the way along (about 129 px) sits about 33 px off
        ' the segment. For long segments the bulge approaches 3/7 × 80 ≈ 34 px.
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180.0 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180.0 / Math.PI)
        ' For a transversal drawn from its upper end, bb is near 90°, so side 1 bulges left. The
        ' −20 shift applied later moves side-1 labels further left as well.
        If syurui = 1 Then
            ' Near the ends the turn multipliers are 1.5 and 1.2, steeper than senho3's 1.3 and
            ' 1.2.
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
            ' eex2 through ffy2 are the 3/7 points at the wider kaku2. Their midpoint is the label
            ' anchor, the same point that Senhyouji returns for these arguments.
            eex2 = ax + kyori3 * Math.Cos((bb + kaku2) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb + kaku2) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb - kaku2) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb - kaku2) / 180 * Math.PI)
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
            eex2 = ax + kyori3 * Math.Cos((bb - kaku2) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb - kaku2) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb + kaku2) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb + kaku2) / 180 * Math.PI)
        End If
        ' The anchor lies about 3/7 × kyori × sin(kaku2) from the segment, after rounding. At
        ' kyori 300 (kaku2 ≈ 20.1°) that is 44 px.
        ccx = (eex2 + ffx2) / 2  '表示位置
        ccy = (eey2 + ffy2) / 2
        ' A label point within √1000 ≈ 31.6 px of the segment midpoint has its x offset from the
        ' midpoint stretched 1.8 times to clear the segment. It is then moved 20 px further toward
        ' the bracket's side.
        If Math.Pow(ccx - hei, 2) + Math.Pow(ccy - tate, 2) < 1000 Then
            ccx = (ccx - hei) * 1.8 + hei
        End If
        If syurui = 1 Then
            ccx = ccx - 20
        Else
            ccx = ccx + 20
        End If
        sty = ""
        ' modori 0 labels sh and returns kyori / bai. modori 1 labels and returns the rounded
        ' length kyori / bai. modori 2 labels sh, which may hold "#a/b#" or "√" markup, and
        ' returns the pixel length. modori 3 labels the rounded length and returns the pixel
        ' length.
        Select Case modori
            Case 0
                ' Case 0 prints the caller's text sh, with "cm" added when sen is True.
                stm = sh
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                ' stn includes "cm" only for measuring the width. mo2 is half its length at 15 px
                ' per character, so "12cm" is centred by starting 30 px left of the anchor.
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    ' "{" is the character right after "z", so only labels that start with a
                    ' lower-case letter take the italic font. Those labels are moved back by the
                    ' 20 px shift applied above so they sit closer to the bracket.
                    If sh >= "a" And stm < "{" Then
                        If syurui = 1 Then
                            ccx = ccx + 20
                        Else
                            ccx = ccx - 20
                        End If
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        ' Labels that do not start with a lower-case letter are drawn one
                        ' character at a time, 14 px apart, so that a "√" can start an overline.
                        ' moji2 records the x just after the root sign.
                        stm = sh
                        ccxx = (ccx - mo2)
                        moji2 = 0
                        hosenx = 0
                        For nn = 1 To stm.Length
                            If Microsoft.VisualBasic.Left(stm, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, ccxx, ccy - 12)
                                ccxx = ccxx + 14 + 5
                                moji2 = ccxx
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(stm, 1), fnt1, Brushes.Black, ccxx, ccy - 12)
                                ccxx = ccxx + 14
                            End If
                            stm = stm.Substring(1)
                        Next
                        ' The overline ends 7 px past the last character. Without a "√", moji2
                        ' stays 0 and no overline is drawn.
                        hosenx = ccxx + 7
                        If moji2 <> 0 Then
                            g.DrawLine(pen2b, moji2, ccy - 12 + 2, hosenx, ccy - 12 + 1)
                        End If
                        ' The suffix, "cm" or an empty string, follows 5 px after the label.
                        g.DrawString(sty, fnt1, Brushes.Black, ccxx + 5, ccy - 12)
                    End If
                End If
                ' kyori / bai is converted to Integer by rounding to nearest, with ties going to
                ' the even number. 150 px at bai 8 gives 18.75, which becomes 19. kyori itself is
                ' already the rounded pixel length.
                Senatai = kyori / bai
            Case 1
                ' Case 1 ignores sh. It prints the rounded length and returns the same value.
                stm = Math.Round(kyori / bai).ToString
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    ' Case 1 always undoes the 20 px side shift. Its labels therefore sit at the
                    ' anchor, moved only by the near-midpoint push.
                    If syurui = 1 Then
                        ccx = ccx + 20
                    Else
                        ccx = ccx - 20
                    End If
                    If stm >= "a" And stm < "{" Then
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        ' The digits and "cm" are drawn as two strings, with the suffix placed 15
                        ' px per digit further right.
                        g.DrawString(stm, fnt1, Brushes.Black, ccx - mo2, ccy - 12)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15, ccy - 12)
                    End If
                End If
                Senatai = kyori / bai
            Case 2
                ' Case 2 prints sh and returns the pixel length. Callers can use it to label a
                ' piece with a value that is not its own measured length.
                stm = sh
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    ' A label starting with "#" is a stacked fraction. It is parsed as in gyou2
                    ' and drawn in fnt1 with 2 px bars. moji2 is 0 here, because non-static locals
                    ' start at 0 on every call.
                    If Microsoft.VisualBasic.Left(stm, 1) = "#" Then
                        stm = sh
                        hosenx = ccx - mo2
                        ' hoseny is 9 px above the anchor. The numerator is drawn 13 px above that
                        ' and the denominator 11 px below it.
                        hoseny = ccy - 20 + 11
                        Dim ii, jj, sm, gradx As Integer
                        Dim ko, ko2 As String
                        stm = stm.Remove(0, 1) + " "
                        ii = stm.IndexOf("/")
                        ko = Microsoft.VisualBasic.Left(stm, ii)
                        stm = stm.Remove(0, ii + 1) + "   　  "
                        ii = stm.IndexOf("#")
                        ko2 = Microsoft.VisualBasic.Left(stm, ii)
                        stm = stm.Remove(0, ii) + "    　 "
                        ' As in gyou2, a numerator of "0" prints alone, and a denominator of "1"
                        ' prints only the numerator.
                        If ko = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, hosenx + moji2, hoseny)
                            moji2 = moji2 + 15
                            jj = jj + 1
                        Else
                            If ko2 = "1" Then
                                g.DrawString(ko, fnt1, Brushes.Black, hosenx + moji2, hoseny)
                                moji2 = moji2 + ko.Length * 15
                                jj = jj + ko.Length
                            Else
                                If ko.Length < ko2.Length Then
                                    Dim kyori2 As Integer = (ko2.Length - ko.Length) * 7
                                    g.DrawString(ko, fnt1, Brushes.Black, hosenx + moji2 + 5 + kyori2, hoseny - 13)
                                    g.DrawString(ko2, fnt1, Brushes.Black, hosenx + moji2 + 5, 23 + hoseny - 12)
                                    gradx = ko2.Length * 13 + 5
                                    g.DrawLine(pen2b, hosenx + moji2 + 5, 25 + hoseny - 12, hosenx + moji2 + gradx + 7, 25 + hoseny - 12)
                                    moji2 = moji2 + gradx + 7 + 5
                                    jj = jj + ko2.Length + 1
                                Else
                                    Dim kyori2 As Integer = (ko.Length - ko2.Length) * 7
                                    Dim mo3 As Integer = hosenx + moji2 + 5
                                    Dim mo4 As Integer = 0
                                    sm = 0
                                    Dim sss As Integer = 0
                                    ' Numerator characters are 14 px apart, and after a "√" the
                                    ' next one starts 17 px on. The overline runs from 20 px after
                                    ' the root sign to 5 px past the last character's cell.
                                    For ss = 0 To ko.Length - 1
                                        If ko.Substring(ss, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, mo3, hoseny - 12)
                                            mo4 = mo3 + 15 + 5
                                            mo3 = mo3 + 15 + 2
                                            sm = 6
                                            sss = 2
                                        Else
                                            g.DrawString(ko.Substring(ss, 1), fnt1, Brushes.Black, mo3, hoseny - 13)
                                            mo3 = mo3 + 14
                                        End If
                                    Next
                                    If sm = 6 Then

                                        Dim mo5 As Integer = mo3 + 5

                                        g.DrawLine(pen2b, mo4, hoseny - 12 + 2, mo5, hoseny - 12 + +2)
                                    End If
                                    ' The denominator is moved right by kyori2 to centre it, and
                                    ' by sss more when there is a root.
                                    g.DrawString(ko2, fnt1, Brushes.Black, hosenx + moji2 + 5 + kyori2 + sss, 23 + hoseny - 12)
                                    gradx = ko.Length * 13 + 5
                                    g.DrawLine(pen2b, hosenx + moji2 + 5, 25 + hoseny - 12, hosenx + moji2 + gradx + 7 + sm, 25 + hoseny - 12)
                                End If
                            End If
                        End If
                        ' The "cm" suffix goes 5 px after the bar's end, which is computed from
                        ' moji2.
                        If sen = True Then
                            g.DrawString(sty, fnt1, Brushes.Black, hosenx + moji2 + gradx + 7 + sm + 5, ccy - 12)
                        End If
                    Else
                        ' A lower-case label such as "x" is drawn in italic and, as in case 0,
                        ' gets back its 20 px side shift.
                        If sh >= "a" And stm < "{" Then
                            If syurui = 1 Then
                                ccx = ccx + 20
                            Else
                                ccx = ccx - 20
                            End If
                            g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                            g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                        Else
                            stm = sh
                            ccxx = (ccx - mo2)
                            moji2 = 0
                            hosenx = 0
                            For nn = 1 To stm.Length
                                If Microsoft.VisualBasic.Left(stm, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, ccxx, ccy - 12)
                                    ccxx = ccxx + 14 + 5
                                    moji2 = ccxx
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(stm, 1), fnt1, Brushes.Black, ccxx, ccy - 12)
                                    ccxx = ccxx + 14
                                End If
                                stm = stm.Substring(1)
                            Next
                            hosenx = ccxx + 7
                            If moji2 <> 0 Then
                                g.DrawLine(pen2b, moji2, ccy - 12 + 2, hosenx, ccy - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(sty, fnt1, Brushes.Black, ccxx + 5, ccy - 12)
                            End If
                        End If
                    End If
                End If
                ' kyori is already a whole number, so Math.Round leaves it unchanged and the
                ' caller gets the pixel length.
                Senatai = Math.Round(kyori)
            Case 3
                ' Case 3 prints the rounded cm length but keeps the 20 px side shift, unlike case
                ' 1.
                stm = Math.Round(kyori / bai).ToString
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    If stm >= "a" And stm < "{" Then
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(stm, fnt1, Brushes.Black, ccx - mo2, ccy - 12)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15, ccy - 12)
                    End If
                End If
                Senatai = Math.Round(kyori)
        End Select
        ' With write False nothing reaches img, neither the label nor the curve.
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            ' The curve is drawn after the label, dashed through npen, using the same eight-point
            ' spline as senho3.
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' mon4 draws whole ℓ–n pieces with this function after Senlonghyouji has found where its label
    ''' would fall on each side. For the same modori it labels and returns exactly as Senatai does.
    ''' </summary>
    Function Senatailong(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal bai As Integer, ByVal syurui As Integer, ByVal sh As String, ByVal sen As Boolean, ByVal modori As Integer, ByVal write As Boolean) As Integer
        Dim aa, bb, dd As Single
        Dim aax, bbx, ccx, ddx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ccy, ddy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim sty, stm, stn As String
        Dim ccxx, ccyy As Integer
        Dim hosenx, hoseny, moji2 As Integer
        Dim yomi1 As String
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        npen.DashPattern = New Single() {4, 4, 4, 4}
        bb = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        aa = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        ' Same as Senatai except that the bulge (150) and label (170) offsets are larger. A
        ' bracket over a whole segment therefore clears the brackets of its parts: the bulge
        ' approaches 3/7 × 150 ≈ 64 px.
        Dim kyori As Integer = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        Dim kyori5 As Integer = kyori / 7
        Dim kyori4 As Integer = kyori * 2 / 7
        Dim kyori3 As Integer = kyori * 3 / 7
        ' At kyori 300, kaku ≈ 26.6°, so the 3/7 point (129 px along) sits about 58 px off the
        ' segment, against 33 px in Senatai.
        Dim kaku As Single = Math.Abs(Math.Atan2(150, kyori) * 180.0 / Math.PI)
        ' At kyori 300, kaku2 ≈ 29.5°, which puts the label anchor about 64 px off the segment
        ' before the side shift.
        Dim kaku2 As Single = Math.Abs(Math.Atan2(170, kyori) * 180.0 / Math.PI)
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
            eex2 = ax + kyori3 * Math.Cos((bb + kaku2) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb + kaku2) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb - kaku2) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb - kaku2) / 180 * Math.PI)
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
            eex2 = ax + kyori3 * Math.Cos((bb - kaku2) / 180 * Math.PI)
            eey2 = ay + kyori3 * Math.Sin((bb - kaku2) / 180 * Math.PI)
            ffx2 = bx + kyori3 * Math.Cos((180 + bb + kaku2) / 180 * Math.PI)
            ffy2 = by + kyori3 * Math.Sin((180 + bb + kaku2) / 180 * Math.PI)
        End If
        ccx = (eex2 + ffx2) / 2  '表示位置
        ccy = (eey2 + ffy2) / 2
        If Math.Pow(ccx - hei, 2) + Math.Pow(ccy - tate, 2) < 1000 Then
            ccx = (ccx - hei) * 1.8 + hei
        End If
        If syurui = 1 Then
            ccx = ccx - 20
        Else
            ccx = ccx + 20
        End If
        sty = ""
        Select Case modori
            Case 0
                stm = sh
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    If sh >= "a" And stm < "{" Then
                        If syurui = 1 Then
                            ccx = ccx + 20
                        Else
                            ccx = ccx - 20
                        End If
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        stm = sh
                        ccxx = (ccx - mo2)
                        moji2 = 0
                        hosenx = 0
                        For nn = 1 To stm.Length
                            If Microsoft.VisualBasic.Left(stm, 1) = "√" Then
                                g.DrawString("√", fnt1, Brushes.Black, ccxx, ccy - 12)
                                ccxx = ccxx + 14 + 5
                                moji2 = ccxx
                            Else
                                g.DrawString(Microsoft.VisualBasic.Left(stm, 1), fnt1, Brushes.Black, ccxx, ccy - 12)
                                ccxx = ccxx + 14
                            End If
                            stm = stm.Substring(1)
                        Next
                        hosenx = ccxx + 7
                        If moji2 <> 0 Then
                            g.DrawLine(pen2b, moji2, ccy - 12 + 2, hosenx, ccy - 12 + 1)
                        End If
                        g.DrawString(sty, fnt1, Brushes.Black, ccxx + 5, ccy - 12)
                    End If
                End If
                Senatailong = kyori / bai
            Case 1
                stm = Math.Round(kyori / bai).ToString
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    If syurui = 1 Then
                        ccx = ccx + 20
                    Else
                        ccx = ccx - 20
                    End If
                    If stm >= "a" And stm < "{" Then
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(stm, fnt1, Brushes.Black, ccx - mo2, ccy - 12)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15, ccy - 12)
                    End If
                End If
                Senatailong = kyori / bai
            Case 2
                stm = sh
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    If Microsoft.VisualBasic.Left(stm, 1) = "#" Then
                        stm = sh
                        hosenx = ccx - mo2
                        hoseny = ccy - 20 + 11
                        Dim ii, jj, sm, gradx As Integer
                        Dim ko, ko2 As String
                        stm = stm.Remove(0, 1) + " "
                        ii = stm.IndexOf("/")
                        ko = Microsoft.VisualBasic.Left(stm, ii)
                        stm = stm.Remove(0, ii + 1) + "   　  "
                        ii = stm.IndexOf("#")
                        ko2 = Microsoft.VisualBasic.Left(stm, ii)
                        stm = stm.Remove(0, ii) + "    　 "
                        If ko = "0" Then
                            g.DrawString("0", fnt1, Brushes.Black, hosenx + moji2, hoseny)
                            moji2 = moji2 + 15
                            jj = jj + 1
                        Else
                            If ko2 = "1" Then
                                g.DrawString(ko, fnt1, Brushes.Black, hosenx + moji2, hoseny)
                                moji2 = moji2 + ko.Length * 15
                                jj = jj + ko.Length
                            Else
                                If ko.Length < ko2.Length Then
                                    Dim kyori2 As Integer = (ko2.Length - ko.Length) * 7
                                    g.DrawString(ko, fnt1, Brushes.Black, hosenx + moji2 + 5 + kyori2, hoseny - 13)
                                    g.DrawString(ko2, fnt1, Brushes.Black, hosenx + moji2 + 5, 23 + hoseny - 12)
                                    gradx = ko2.Length * 13 + 5
                                    g.DrawLine(pen2b, hosenx + moji2 + 5, 25 + hoseny - 12, hosenx + moji2 + gradx + 7, 25 + hoseny - 12)
                                    moji2 = moji2 + gradx + 7 + 5
                                    jj = jj + ko2.Length + 1
                                Else
                                    Dim kyori2 As Integer = (ko.Length - ko2.Length) * 7
                                    Dim mo3 As Integer = hosenx + moji2 + 5
                                    Dim mo4 As Integer = 0
                                    sm = 0
                                    Dim sss As Integer = 0
                                    For ss = 0 To ko.Length - 1
                                        If ko.Substring(ss, 1) = "√" Then
                                            g.DrawString("√", fnt1, Brushes.Black, mo3, hoseny - 12)
                                            mo4 = mo3 + 15 + 5
                                            mo3 = mo3 + 15 + 2
                                            sm = 6
                                            sss = 2
                                        Else
                                            g.DrawString(ko.Substring(ss, 1), fnt1, Brushes.Black, mo3, hoseny - 13)
                                            mo3 = mo3 + 14
                                        End If
                                    Next
                                    If sm = 6 Then

                                        Dim mo5 As Integer = mo3 + 5

                                        g.DrawLine(pen2b, mo4, hoseny - 12 + 2, mo5, hoseny - 12 + +2)
                                    End If
                                    g.DrawString(ko2, fnt1, Brushes.Black, hosenx + moji2 + 5 + kyori2 + sss, 23 + hoseny - 12)
                                    gradx = ko.Length * 13 + 5
                                    g.DrawLine(pen2b, hosenx + moji2 + 5, 25 + hoseny - 12, hosenx + moji2 + gradx + 7 + sm, 25 + hoseny - 12)
                                End If
                            End If
                        End If
                        If sen = True Then
                            g.DrawString(sty, fnt1, Brushes.Black, hosenx + moji2 + gradx + 7 + sm + 5, ccy - 12)
                        End If
                    Else
                        If sh >= "a" And stm < "{" Then
                            If syurui = 1 Then
                                ccx = ccx + 20
                            Else
                                ccx = ccx - 20
                            End If
                            g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                            g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                        Else
                            stm = sh
                            ccxx = (ccx - mo2)
                            moji2 = 0
                            hosenx = 0
                            For nn = 1 To stm.Length
                                If Microsoft.VisualBasic.Left(stm, 1) = "√" Then
                                    g.DrawString("√", fnt1, Brushes.Black, ccxx, ccy - 12)
                                    ccxx = ccxx + 14 + 5
                                    moji2 = ccxx
                                Else
                                    g.DrawString(Microsoft.VisualBasic.Left(stm, 1), fnt1, Brushes.Black, ccxx, ccy - 12)
                                    ccxx = ccxx + 14
                                End If
                                stm = stm.Substring(1)
                            Next
                            hosenx = ccxx + 7
                            If moji2 <> 0 Then
                                g.DrawLine(pen2b, moji2, ccy - 12 + 2, hosenx, ccy - 12 + 1)
                            End If
                            If sen = True Then
                                g.DrawString(sty, fnt1, Brushes.Black, ccxx + 5, ccy - 12)
                            End If
                        End If
                    End If
                End If
                Senatailong = Math.Round(kyori)
            Case 3
                stm = Math.Round(kyori / bai).ToString
                If sen = True Then
                    sty = "cm"
                End If
                stn = stm & sty
                Dim mo2 As Integer = stn.Length / 2 * 15
                If write = True Then
                    If stm >= "a" And stm < "{" Then
                        g.DrawString(stm, fntcc, Brushes.Black, ccx - mo2, ccy - 18)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15 + 2, ccy - 12)
                    Else
                        g.DrawString(stm, fnt1, Brushes.Black, ccx - mo2, ccy - 12)
                        g.DrawString(sty, fnt1, Brushes.Black, ccx - mo2 + stm.Length * 15, ccy - 12)
                    End If
                End If
                Senatailong = Math.Round(kyori)
        End Select
        If write = True Then
            Dim pt As Point() = {New Point(ax, ay), New Point(aax, aay), New Point(bbx, bby), New Point(ddx, ddy),
                                 New Point(eex, eey), New Point(ffx, ffy), New Point(ggx, ggy), New Point(bx, by)}
            g.DrawCurve(npen, pt, 0.2)
        End If
    End Function
    ''' <summary>
    ''' Returns in tyo(1), tyo(2) the label point that Senatailong would start from for side syurui,
    ''' without drawing. The near-midpoint push and the 20 px side shift are not applied.
    ''' </summary>
    Function Senlonghyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim aa, bb, dd As Single
        Dim aax, bbx, ccx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ccy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim kyori5, kyori4, kyori3 As Integer
        Dim kyori As Integer
        Dim tyo(2) As Integer
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        ' kyori and its 3/7 fraction are rounded the same way Senatailong rounds them, so this
        ' point matches its label anchor.
        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        kyori5 = kyori / 7
        kyori4 = kyori * 2 / 7
        kyori3 = kyori * 3 / 7
        Dim kaku As Single = Math.Abs(Math.Atan2(150, kyori) * 180.0 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(170, kyori) * 180.0 / Math.PI)

        ' Worked through for A(300,100), B(300,400) on side 1: kyori3 = 129 and kaku2 ≈ 29.5°. The
        ' two points are (236, 212) and (236, 288), so the result is (236, 250).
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
        ccx = (aax + bbx) / 2  '表示位置
        ccy = (aay + bby) / 2
        tyo(1) = ccx
        tyo(2) = ccy
        Return tyo
    End Function
    ''' <summary>
    ''' Same as Senlonghyouji but with the 110 offset that Senatai uses. It lets callers compare
    ''' label positions before choosing sides.
    ''' </summary>
    Function Senhyouji(ByVal ax As Integer, ByVal ay As Integer, ByVal bx As Integer, ByVal by As Integer, ByVal syurui As Integer) As Integer()
        Dim aa, bb, dd As Single
        Dim aax, bbx, ccx, eex, ffx, ggx, eex2, ffx2 As Integer
        Dim aay, bby, ccy, eey, ffy, ggy, eey2, ffy2 As Integer
        Dim kyori5, kyori4, kyori3 As Integer
        Dim kyori As Integer
        Dim tyo(2) As Integer
        Dim hei As Integer = (ax + bx) / 2
        Dim tate As Integer = (ay + by) / 2
        bb = Math.Atan2(by - ay, bx - ax) * 180.0 / Math.PI
        kyori = Math.Sqrt((ax - bx) ^ 2 + (ay - by) ^ 2)
        kyori5 = kyori / 7
        kyori4 = kyori * 2 / 7
        kyori3 = kyori * 3 / 7
        Dim kaku As Single = Math.Abs(Math.Atan2(80, kyori) * 180.0 / Math.PI)
        Dim kaku2 As Single = Math.Abs(Math.Atan2(110, kyori) * 180.0 / Math.PI)

        ' Worked through for A(300,100), B(300,400) on side 1: the points are (256, 221) and (256,
        ' 279), giving (256, 250). Senatai then skips the near-midpoint push, since 44² = 1936 is
        ' at least 1000, and moves the label 20 px left to x = 236.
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
        ccx = (aax + bbx) / 2  '表示位置
        ccy = (aay + bby) / 2
        tyo(1) = ccx
        tyo(2) = ccy
        Return tyo
    End Function
    ''' <summary>
    ''' Rotates (xx, yy) about (cx, cy) by an degrees. With y pointing down on screen, a positive
    ''' angle turns clockwise: (cx + 10, cy) at 90 becomes (cx, cy + 10).
    ''' </summary>
    Function Tenkaiten(ByVal cx As Integer, ByVal cy As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal an As Single) As Integer()
        Dim tyo(2) As Integer
        Dim xz, yz, xw, yw As Double
        Dim ra As Single

        ' The angle is converted to radians once, and the standard rotation matrix is applied to
        ' the offset from the centre.
        ra = an / 180 * Math.PI
        xz = xx - cx
        yz = yy - cy
        xw = cx + xz * Math.Cos(ra) - yz * Math.Sin(ra)
        yw = cy + xz * Math.Sin(ra) + yz * Math.Cos(ra)
        ' The Double results are rounded to whole pixels when they are stored.
        tyo(1) = xw
        tyo(2) = yw
        Return tyo
    End Function
    Function Kouten(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal x4 As Integer, ByVal y4 As Integer) As Integer()
        Dim tyo(2) As Integer
        Dim ax, ay, bunbo, bunsi As Integer
        ' Intersection of line P1P2 with line P3P4. With P3P4 horizontal (y3 = y4) this reduces to
        ' x = x2 + (y3 − y2)(x2 − x1)/(y2 − y1). For P1(100,100), P2(300,560) and y = 130 that is
        ' 300 − 430 × 200 / 460 ≈ 113. The lines must not be parallel: a zero denominator gives a
        ' non-finite Double, and converting it to Integer throws OverflowException. For
        ' coordinates under 600 each term stays below 600³ ≈ 2.2e8, so the sums fit in an Integer.
        bunbo = ((y2 - y1) * (x4 - x3) - (y4 - y3) * (x2 - x1))
        bunsi = ((y3 - y2) * (x2 - x1) * (x4 - x3) + x2 * (y2 - y1) * (x4 - x3) - x3 * (y4 - y3) * (x2 - x1))
        ' The "/" here is floating-point division, and assigning the result to an Integer rounds
        ' it to the nearest whole pixel.
        ax = bunsi / bunbo
        ' ay uses the same expansion with the roles of x and y swapped. For a horizontal P3P4 it
        ' reduces to exactly y3.
        bunbo = ((x2 - x1) * (y4 - y3) - (x4 - x3) * (y2 - y1))
        bunsi = ((x3 - x2) * (y2 - y1) * (y4 - y3) + y2 * (x2 - x1) * (y4 - y3) - y3 * (x4 - x3) * (y2 - y1))
        ay = bunsi / bunbo
        tyo(1) = ax
        tyo(2) = ay
        Return tyo
    End Function
    ''' <summary>
    ''' Draws two 16 px ticks 6 px apart at the segment's midpoint. They are laid out horizontally,
    ''' then rotated by the segment angle + 90° so that they cross the segment. A horizontal segment
    ''' gets vertical ticks.
    ''' </summary>
    Sub SenEkigo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim xx(4), yy(4) As Integer
        Dim zx(4), zy(4) As Integer
        Dim tyo(2) As Integer
        Dim ax0, ay0 As Integer
        ' The midpoint is rounded to Integers and serves as the rotation centre.
        ax0 = (x1 + x2) / 2
        ay0 = (y1 + y2) / 2
        ' an is the direction from point 2 to point 1. The +90 in the rotation below makes the
        ' ticks cross the segment whichever way it runs.
        Dim an As Single = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        xx(1) = 0 - 8 + ax0
        xx(2) = 8 + ax0
        xx(3) = 0 - 8 + ax0
        xx(4) = 8 + ax0
        yy(1) = 0 - 3 + ay0
        yy(2) = 0 - 3 + ay0
        yy(3) = 3 + ay0
        yy(4) = 3 + ay0
        For jj = 1 To 4
            tyo = Tenkaiten(ax0, ay0, xx(jj), yy(jj), an + 90)
            zx(jj) = tyo(1)
            zy(jj) = tyo(2)
        Next
        g.DrawLine(pen2b, zx(1), zy(1), zx(2), zy(2))
        g.DrawLine(pen2b, zx(3), zy(3), zx(4), zy(4))
    End Sub
    ''' <summary>
    ''' Two ticks, 16 px long and 6 px apart, set at radius rr on the bisector of angles an1 and
    ''' an2. They lie along the radius, so they cross an arc of that radius.
    ''' </summary>
    Sub KoEkigo(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim xx(4), yy(4) As Integer
        Dim zx(4), zy(4) As Integer
        Dim tyo(2) As Integer
        ' Before rotation the strokes lie on the 0° ray, centred where it meets the circle of
        ' radius rr.
        xx(1) = cx + rr - 8
        xx(2) = cx + rr + 8
        xx(3) = cx + rr - 8
        xx(4) = cx + rr + 8
        yy(1) = cy - 3
        yy(2) = cy - 3
        yy(3) = cy + 3
        yy(4) = cy + 3
        For jj = 1 To 4
            ' The bisector is the plain mean of an1 and an2, so 170 and −170 give 0°, not 180°.
            tyo = Tenkaiten(cx, cy, xx(jj), yy(jj), (an1 + an2) / 2)
            zx(jj) = tyo(1)
            zy(jj) = tyo(2)
        Next
        g.DrawLine(pen2b, zx(1), zy(1), zx(2), zy(2))
        g.DrawLine(pen2b, zx(3), zy(3), zx(4), zy(4))
    End Sub
    ''' <summary>
    ''' Single-tick form of KoEkigo.
    ''' </summary>
    Sub KoEkigo1(ByVal cx As Integer, ByVal cy As Integer, ByVal rr As Integer, ByVal an1 As Single, ByVal an2 As Single)
        Dim xx(2), yy(2) As Integer
        Dim zx(2), zy(2) As Integer
        Dim tyo(2) As Integer
        ' A single 16 px stroke on the 0° ray at radius rr, before rotation.
        xx(1) = cx + rr - 8
        xx(2) = cx + rr + 8
        yy(1) = cy
        yy(2) = cy
        For jj = 1 To 2
            tyo = Tenkaiten(cx, cy, xx(jj), yy(jj), (an1 + an2) / 2)
            zx(jj) = tyo(1)
            zy(jj) = tyo(2)
        Next
        g.DrawLine(pen2b, zx(1), zy(1), zx(2), zy(2))
    End Sub
    ''' <summary>
    ''' Angle at (x2, y2) between the rays to points 1 and 3. ka draws both arms. kei False skips
    ''' all marking. sen 1–4 draws one arc with a pen of that width, and 5–7 draws a second arc 3 px
    ''' further out. hyouji below 0 draws nothing, 0 draws the arc only, 1 adds the measured
    ''' degrees, 2 adds st in italic, 3 adds st with degrees, and 4 adds st in fntc. siti is the arc
    ''' radius and hiti the label distance. The result holds kak1, kak2, their signed difference
    ''' after the 360° adjustment, and the rounded size.
    ''' </summary>
    Function Kakudo(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal x3 As Integer, ByVal y3 As Integer, ByVal sen As Integer, ByVal siti As Integer, ByVal hyouji As Integer, ByVal st As String, ByVal hiti As Integer, ByVal ka As Boolean, ByVal kei As Boolean) As Single()
        Dim tyo(4) As Single
        Dim kak1, kak2, arc As Single
        Dim stx, sty As Single
        ' Both pens default to pen1b, and the sen selection below replaces them.
        Dim mpen As Pen = pen1b
        Dim apen As Pen = pen1b
        Dim an As Integer
        Dim stn As String
        ' kak1 and kak2 are the directions from the vertex to points 1 and 3, in degrees with y
        ' pointing down.
        kak1 = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        kak2 = Math.Atan2(y3 - y2, x3 - x2) * 180.0 / Math.PI
        If ka = True Then
            g.DrawLine(pen2b, x2, y2, x1, y1)
            g.DrawLine(pen2b, x2, y2, x3, y3)
        End If
        ' Atan2 gives angles in (−180°, 180°]. When the two differ by more than 180°, kak1 is
        ' shifted by 360° so that the arc spans the smaller angle. For example, kak1 = −170 and
        ' kak2 = 170 becomes kak1 = 190, and the arc is 20°.
        If Math.Abs(kak2 - kak1) > 180 Then
            If kak1 + 360 < 360 Then
                kak1 = 360 + kak1
            Else
                kak1 = -360 + kak1
            End If
        End If
        ' stx ends as the larger angle and sty as the smaller. Every arc starts at sty and sweeps
        ' arc degrees clockwise on screen, ending at stx.
        If kak1 > kak2 Then
            stx = kak1
            sty = kak2
            arc = kak1 - kak2
        Else
            stx = kak2
            sty = kak1
            arc = kak2 - kak1
        End If
        If kei = True Then
            ' sen 5 gives two 1 px arcs, 6 gives two 2 px arcs, and 7 gives a 1 px inner arc with
            ' a 3 px outer one.
            Select Case sen
                Case = 1
                    mpen = pen1b
                Case = 2
                    mpen = pen2b
                Case = 3
                    mpen = pen3b
                Case = 4
                    mpen = pen4b
                Case = 5
                    mpen = pen1b
                    apen = pen1b
                Case = 6
                    mpen = pen2b
                    apen = pen2b
                Case = 7
                    mpen = pen1b
                    apen = pen3b
            End Select
            stn = st
            Select Case hyouji
                ' A negative hyouji skips the arc and the label. The arms may still have been
                ' drawn above when ka is True.
                Case Is < 0
                Case 0
                    Select Case sen
                        Case = 0
                        Case 1 To 4
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                        Case 5 To 7
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                            g.DrawArc(apen, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sty, arc)
                    End Select
                Case 1
                    ' The number is the rounded gap between the two adjusted directions. The "90"
                    ' test below compares this text.
                    stn = Math.Round(Math.Abs(kak2 - kak1)).ToString
                    ' A measured 90° is marked with a square, whose corner lies √2 × siti out
                    ' along the bisector, instead of an arc and a number.
                    If stn = "90" Then
                        Dim stx2 As Integer = x2 + siti * Math.Cos(sty / 180 * Math.PI)
                        Dim sty2 As Integer = y2 + siti * Math.Sin(sty / 180 * Math.PI)
                        Dim stx3 As Integer = x2 + siti * 1.42 * Math.Cos((sty + 45) / 180 * Math.PI)
                        Dim sty3 As Integer = y2 + siti * 1.42 * Math.Sin((sty + 45) / 180 * Math.PI)
                        Dim stx4 As Integer = x2 + siti * Math.Cos(stx / 180 * Math.PI)
                        Dim sty4 As Integer = y2 + siti * Math.Sin(stx / 180 * Math.PI)
                        g.DrawLine(pen2b, stx2, sty2, stx3, sty3)
                        g.DrawLine(pen2b, stx4, sty4, stx3, sty3)
                    Else
                        ' The label sits hiti px from the vertex, on the bisector of the two
                        ' directions.
                        Dim stx2 As Integer = x2 + hiti * Math.Cos((sty + stx) / 2 / 180 * Math.PI)
                        Dim sty2 As Integer = y2 + hiti * Math.Sin((sty + stx) / 2 / 180 * Math.PI)
                        ' The label is centered at 7.5 px per character.
                        g.DrawString(stn & "°", fnt1, Brushes.Black, stx2 - stn.Length / 2 * 15, sty2 - 15)
                        Select Case sen
                            Case = 0
                            Case 1 To 4
                                g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                            Case 5 To 7
                                g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                                g.DrawArc(apen, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sty, arc)
                        End Select
                    End If
                Case 2
                    Dim stx2 As Integer = x2 + hiti * Math.Cos((sty + stx) / 2 / 180 * Math.PI)
                    Dim sty2 As Integer = y2 + hiti * Math.Sin((sty + stx) / 2 / 180 * Math.PI)
                    ' The italic st is placed 5 px left of and 20 px above its centred position.
                    g.DrawString(stn, fntcc, Brushes.Black, stx2 - stn.Length / 2 * 15 - 5, sty2 - 20)
                    Select Case sen
                        Case = 0
                        Case 1 To 4
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                        Case 5 To 7
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                            g.DrawArc(apen, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sty, arc)
                    End Select
                Case 3
                    ' In case 3, st is the degree text. An st of "90" gets the square mark instead
                    ' of an arc, whatever the measured angle.
                    stn = st
                    If stn = "90" Then
                        Dim stx2 As Integer = x2 + siti * Math.Cos(sty / 180 * Math.PI)
                        Dim sty2 As Integer = y2 + siti * Math.Sin(sty / 180 * Math.PI)
                        Dim stx3 As Integer = x2 + siti * 1.42 * Math.Cos((sty + 45) / 180 * Math.PI)
                        Dim sty3 As Integer = y2 + siti * 1.42 * Math.Sin((sty + 45) / 180 * Math.PI)
                        Dim stx4 As Integer = x2 + siti * Math.Cos(stx / 180 * Math.PI)
                        Dim sty4 As Integer = y2 + siti * Math.Sin(stx / 180 * Math.PI)
                        g.DrawLine(pen2b, stx2, sty2, stx3, sty3)
                        g.DrawLine(pen2b, stx4, sty4, stx3, sty3)
                    Else
                        Dim stx2 As Integer = x2 + hiti * Math.Cos((sty + stx) / 2 / 180 * Math.PI)
                        Dim sty2 As Integer = y2 + hiti * Math.Sin((sty + stx) / 2 / 180 * Math.PI)
                        g.DrawString(stn & "°", fnt1, Brushes.Black, stx2 - stn.Length / 2 * 15, sty2 - 15)
                        Select Case sen
                            Case = 0
                            Case 1 To 4
                                g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                            Case 5 To 7
                                g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                                g.DrawArc(apen, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sty, arc)
                        End Select
                    End If
                Case 4
                    stn = st
                    Dim stx2 As Integer = x2 + hiti * Math.Cos((sty + stx) / 2 / 180 * Math.PI)
                    Dim sty2 As Integer = y2 + hiti * Math.Sin((sty + stx) / 2 / 180 * Math.PI)
                    ' The fntc text is centred at 7.5 px per character and moved 10 px further
                    ' left, with its top at the label point.
                    g.DrawString(stn, fntc, Brushes.Black, stx2 - stn.Length / 2 * 15 - 10, sty2)
                    Select Case sen
                        Case = 0
                        Case 1 To 4
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                        Case 5 To 7
                            g.DrawArc(mpen, x2 - siti, y2 - siti, siti * 2, siti * 2, sty, arc)
                            g.DrawArc(apen, x2 - siti - 3, y2 - siti - 3, siti * 2 + 6, siti * 2 + 6, sty, arc)
                    End Select
            End Select
        End If
        ' The results are filled whether or not kei allowed any drawing.
        tyo(1) = kak1
        tyo(2) = kak2
        tyo(3) = kak2 - kak1
        ' tyo(4) is the same rounded size that case 1 prints.
        tyo(4) = Math.Round(Math.Abs(kak2 - kak1))
        Return tyo
    End Function
    ''' <summary>
    ''' Returns the point dd pixels beyond (x2, y2) on the line from point 1 through point 2. For
    ''' (0,0), (10,0) and dd = 5 it is (15, 0).
    ''' </summary>
    Function Entyou(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal dd As Integer) As Integer()
        Dim tyo(2) As Integer
        Dim ax, ay As Integer
        Dim an As Single

        ' an is the direction from point 2 back toward point 1.
        an = Math.Atan2(y1 - y2, x1 - x2) * 180.0 / Math.PI
        ' cos(180 − an) = −cos an and sin(180 − an) = sin an. These two lines therefore step dd px
        ' from point 2 in the direction away from point 1.
        ax = x2 + dd * Math.Cos((180 - an) / 180 * Math.PI)
        ay = y2 - dd * Math.Sin((180 - an) / 180 * Math.PI)
        tyo(1) = ax
        tyo(2) = ay
        Return tyo
    End Function
    ''' <summary>
    ''' Draws bb ± soto√naka over sita into the img4 strip, stamps the strip onto g3 at (xx, yy),
    ''' and returns the drawn width in pixels. fugo 0 means no sign, 1 "+", 2 "-", and 3 "±". A bb
    ''' of 0 is left out.
    ''' </summary>
    Function ruto1(ByVal xx As Integer, ByVal yy As Integer, ByVal bb As Integer, ByVal fugo As Integer, ByVal soto As Integer, ByVal naka As Integer, ByVal sita As Integer) As Integer
        ' img4 is reused on every call, so it is cleared first.
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        Dim st, st2, st3 As String
        Dim bbn As String = soto.ToString
        ' bbk is the running x in the strip and becomes the return value.
        Dim bbk As Integer = 0
        Dim ssa As Integer
        ' √1 is folded into the whole part, then the result is reduced. For example, bb = 4, soto
        ' = 2, fugo = 1, sita = 4 gives 6/4, which becomes 3/2. soto is zeroed afterwards so that
        ' no root is drawn.
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case = 2
                    bb = bb - soto
            End Select
            Dim gcd = 1
            ' gcd ends as the largest common divisor up to 100, and never less than 1. When bb is
            ' 0, every kk divides it, so gcd comes from sita alone.
            For kk = 1 To 100
                If bb Mod kk = 0 And sita Mod kk = 0 Then
                    gcd = kk
                End If
            Next
            ' gcd divides both numbers exactly, so these divisions give whole numbers.
            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then
                st = ""
            Else
                st = bb.ToString
            End If
            soto = 0
        End If
        If bb = 0 Then
            st = ""
        Else
            st = bb.ToString
        End If
        st2 = naka.ToString
        st3 = sita.ToString
        ' A denominator of 1 puts everything on one line, at y 13 in the strip.
        If sita = 1 Then
            g4.DrawString(st, fnt, Brushes.Black, 0, 13)
            bbk = st.Length * 14
            ' With no root, only the whole part is drawn, and every fugo leaves bbk at its width.
            If soto = 0 Then
                Select Case fugo
                    Case = 0
                    Case = 1
                        bbk = st.Length * 14
                    Case = 2
                        bbk = st.Length * 14
                    Case = 3
                End Select
            Else
                ' The sign follows the whole part. "±" is built from a raised "+" and a lowered
                ' "-".
                Select Case fugo
                    Case = 0
                    Case = 1
                        g4.DrawString("+", fnt, Brushes.Black, bbk, 13)
                        bbk = bbk + 14
                    Case = 2
                        g4.DrawString("-", fnt, Brushes.Black, bbk, 13)
                        bbk = bbk + 14
                    Case = 3
                        g4.DrawString("+", fnt, Brushes.Black, bbk, 10)
                        g4.DrawString("-", fnt, Brushes.Black, bbk, 19)
                        bbk = bbk + 14
                End Select
                ' A coefficient of 1 is not printed, so it is left out in front of √3.
                If soto = 1 Then
                    bbn = ""
                Else
                    bbn = soto.ToString
                    g4.DrawString(bbn, fnt, Brushes.Black, bbk, 13)
                    bbk = bbk + bbn.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, bbk, 13)
                bbk = bbk + 17
                g4.DrawString(st2, fnt, Brushes.Black, bbk, 13)
                ' The overline runs from 5 px past the radicand's start to 5 px past its end, at y
                ' 14.
                g4.DrawLine(pen1b, bbk + 5, 14, bbk + st2.Length * 14 + 5, 14)
                ' Worked through for bb 4, fugo 1, soto 2, naka 3, sita 1: "4" ends at 14, "+" at
                ' 28, "2" at 42 and "√" at 59, and the result is 78.
                bbk = bbk + st2.Length * 14 + 5
            End If
        Else
            ' A plain fraction has its numerator at y 0, its bar at y 26 and its denominator at y
            ' 25.
            If soto = 0 Then
                ' The shorter of the two is moved right 7 px per missing digit. For 3/16 the
                ' numerator moves 7 px, the bar runs from x 3 to 31, and the width is 29.
                If st.Length <= st3.Length Then
                    g4.DrawString(st3, fnt, Brushes.Black, 0, 25)
                    ssa = (st3.Length - st.Length) * 7
                    g4.DrawString(st, fnt, Brushes.Black, ssa, 0)
                    g4.DrawLine(pen1b, 3, 26, st3.Length * 14 + 3, 26)
                    bbk = st3.Length * 14 + 1
                Else
                    ssa = (st.Length - st3.Length) * 7
                    g4.DrawString(st, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(st3, fnt, Brushes.Black, ssa, 25)
                    g4.DrawLine(pen1b, 3, 26, st.Length * 14 + 3, 26)
                    bbk = st.Length * 14 + 1
                End If
            Else
                ' The root numerator puts the whole part, sign, coefficient and root on the top
                ' row, with the bar under all of it.
                g4.DrawString(st, fnt, Brushes.Black, 0, 0)
                bbk = st.Length * 14
                Select Case fugo
                    Case = 0
                    Case = 1
                        g4.DrawString("+", fnt, Brushes.Black, bbk, 0)
                        bbk = bbk + 14
                    Case = 2
                        g4.DrawString("-", fnt, Brushes.Black, bbk, 0)
                        bbk = bbk + 14
                    Case = 3
                        g4.DrawString("+", fnt, Brushes.Black, bbk, -3)
                        g4.DrawString("-", fnt, Brushes.Black, bbk, 6)
                        bbk = bbk + 14
                End Select
                If soto = 1 Then
                    bbn = ""
                Else
                    bbn = soto.ToString
                    g4.DrawString(bbn, fnt, Brushes.Black, bbk, 0)
                    bbk = bbk + bbn.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, bbk, 0)
                bbk = bbk + 17
                g4.DrawString(st2, fnt, Brushes.Black, bbk, 0)
                ' This overline sits at y 1, the top edge of the strip.
                g4.DrawLine(pen1b, bbk + 5, 1, bbk + st2.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 3, 26, bbk + st2.Length * 14 + 5 + 2, 26)
                ' The denominator is centered under the whole numerator. ssa is half the space
                ' left after the denominator's width at 14 px per character.
                ssa = (bbk + st2.Length * 14 + 5 + 2 - 3 - st3.Length * 14) / 2
                g4.DrawString(st3, fnt, Brushes.Black, ssa, 25)
                ' The returned width equals the x where the fraction bar ends.
                bbk = bbk + st2.Length * 14 + 7
            End If
        End If
        ' bbn still holds soto's value from entry, because the naka = 1 branch zeroes soto but not
        ' bbn.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(bbn, fnt, Brushes.Black, 0, 13)
            bbk = bbn.Length * 14
        End If
        ' The whole 400 × 50 strip, white background included, is copied. It covers anything
        ' already drawn on g3 in that area.
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return bbk
    End Function
    ''' <summary>
    ''' Right-angle mark at (fx2, fy2). It takes the points 20 px along each arm and joins them to
    ''' the fourth corner of their parallelogram. The angles are rounded to whole degrees.
    ''' </summary>
    Sub rkaku3(ByVal fx1 As Integer, ByVal fy1 As Integer, ByVal fx2 As Integer, ByVal fy2 As Integer, ByVal fx3 As Integer, ByVal fy3 As Integer)
        Dim hosu As Integer = 20
        Dim an1, an2 As Integer
        Dim xx1, yy1, xx2, yy2, xx3, yy3 As Integer
        an1 = Math.Atan2(fy1 - fy2, fx1 - fx2) * 180.0 / Math.PI
        an2 = Math.Atan2(fy3 - fy2, fx3 - fx2) * 180.0 / Math.PI
        xx1 = fx2 + hosu * Math.Cos(an1 / 180 * Math.PI)
        yy1 = fy2 + hosu * Math.Sin(an1 / 180 * Math.PI)
        xx2 = fx2 + hosu * Math.Cos(an2 / 180 * Math.PI)
        yy2 = fy2 + hosu * Math.Sin(an2 / 180 * Math.PI)
        ' Adding both arm offsets to the vertex gives the far corner. With arms going right and
        ' down from (100, 100), the arm points are (120, 100) and (100, 120) and the corner is
        ' (120, 120).
        xx3 = xx1 + xx2 - fx2
        yy3 = yy1 + yy2 - fy2
        g.DrawLine(pen1b, xx1, yy1, xx3, yy3)
        g.DrawLine(pen1b, xx2, yy2, xx3, yy3)
    End Sub
    ''' <summary>
    ''' Rotates about the z axis through (xx0, yy0, zz0) and leaves z unchanged. xturn and yturn do
    ''' the same about the x and y axes.
    ''' </summary>
    Function zturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim tyo(3) As Integer
        ' This is a rotation in the x–y plane about (xx0, yy0), with an in whole degrees. (10, 0,
        ' 0) rotated about the origin by 90 gives (0, 10, 0).
        ax = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) - (yy - yy0) * Math.Sin(an * Math.PI / 180)
        ay = yy0 + (xx - xx0) * Math.Sin(an * Math.PI / 180) + (yy - yy0) * Math.Cos(an * Math.PI / 180)
        az = zz
        tyo(1) = ax
        tyo(2) = ay
        tyo(3) = az
        Return tyo
    End Function
    Function xturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim tyo(3) As Integer
        ' This is a rotation in the y–z plane about (yy0, zz0). (0, 10, 0) rotated by 90 gives (0,
        ' 0, 10).
        ay = yy0 + (yy - yy0) * Math.Cos(an * Math.PI / 180) - (zz - zz0) * Math.Sin(an * Math.PI / 180)
        az = zz0 + (yy - yy0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ax = xx
        tyo(1) = ax
        tyo(2) = ay
        tyo(3) = az
        Return tyo
    End Function
    Function yturn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal an As Integer) As Integer()
        Dim ax, ay, az As Integer
        Dim tyo(3) As Integer
        ' This is a rotation in the z–x plane with the opposite sign on the sine. (10, 0, 0)
        ' rotated by 90 gives (0, 0, −10).
        ax = xx0 + (xx - xx0) * Math.Cos(an * Math.PI / 180) + (zz - zz0) * Math.Sin(an * Math.PI / 180)
        az = zz0 - (xx - xx0) * Math.Sin(an * Math.PI / 180) + (zz - zz0) * Math.Cos(an * Math.PI / 180)
        ay = yy
        tyo(1) = ax
        tyo(2) = ay
        tyo(3) = az
        Return tyo
    End Function
    ''' <summary>
    ''' Applies the z rotation (a3), then the x rotation (a1), then the y rotation (a2). Rotations
    ''' do not commute, so changing the order changes the result. Every step rounds to Integer, so
    ''' errors of up to half a pixel can build up.
    ''' </summary>
    Function Turn(ByVal xx0 As Integer, ByVal yy0 As Integer, ByVal zz0 As Integer, ByVal xx As Integer, ByVal yy As Integer, ByVal zz As Integer, ByVal a1 As Integer, ByVal a2 As Integer, ByVal a3 As Integer) As Integer()
        Dim tyo(3) As Integer
        Dim tyo2(3) As Integer
        Dim tyo3(3) As Integer

        tyo = zturn(xx0, yy0, zz0, xx, yy, zz, a3)
        tyo2 = xturn(xx0, yy0, zz0, tyo(1), tyo(2), tyo(3), a1)
        tyo3 = yturn(xx0, yy0, zz0, tyo2(1), tyo2(2), tyo2(3), a2)
        Return tyo3
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Draws a new problem 1 into PictureBox1. mon1 also blanks the answer panel.
        mon1()
    End Sub
    ''' <summary>
    ''' Three horizontal parallels ℓ, m and n, crossed by two transversals. One of the four pieces
    ''' on the ℓ–m and m–n bands is hidden as x.
    ''' </summary>
    Sub mon1()
        ' Indices 1–16 are used: 1–6 are the parallels' ends, 7–10 the transversals' ends, and
        ' 11–16 the crossing points.
        Dim xx(20) As Integer
        Dim yy(20) As Integer
        Dim aa, bb, cc, sa, tyo As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        ' monnum tells Button7 which stored answer to show.
        monnum = 1
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        ' The answer panel is blanked so the previous problem's answer does not stay on screen.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' sa is pixels per cm. Larger values give shorter labelled lengths.
        Select Case rnd.Next(0, 5)
            Case 0
                sa = 5
            Case 1
                sa = 8
            Case 2
                sa = 10
            Case 3
                sa = 16
            Case 4
                sa = 20
        End Select
        Dim big As Integer
        Dim stx As String
        ' Each pass builds a new figure. The loop ends only when the three measured lengths yield
        ' a whole fourth length.
        Do
            xx(1) = 80 '上
            yy(1) = 130
            xx(2) = 550
            yy(2) = 130
            xx(5) = 80 '下
            yy(5) = 530
            xx(6) = 550
            yy(6) = 530
            xx(3) = 80
            ' rnd.Next excludes its upper bound, so m lies 50–349 px below ℓ and at least 51 px
            ' above n.
            yy(3) = rnd.Next(180, 480)
            xx(4) = 550
            yy(4) = yy(3)
            ' The first transversal runs from x 101–300 at the top to 120–369 at the bottom, and
            ' the second from 320–519 to 320–469. Their ends at y 100 and 560 lie beyond ℓ and n,
            ' so all crossings fall on the drawn lines.
            xx(7) = 300 - rnd.Next(0, 200)
            yy(7) = 100
            xx(8) = 120 + rnd.Next(0, 250)
            yy(8) = 560
            xx(9) = 320 + rnd.Next(0, 200)
            yy(9) = 100
            xx(10) = 320 + rnd.Next(0, 150)
            yy(10) = 560
            ' Points 11–13 are where the first transversal meets ℓ, m and n, and points 14–16 the
            ' same for the second. Parallel kk uses points 2kk+1 and 2kk+2.
            For kk = 0 To 2
                ' Kouten gives the point where the first transversal crosses parallel kk, rounded
                ' to whole pixels.
                tyo2 = Kouten(xx(7), yy(7), xx(8), yy(8), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 11) = tyo2(1)
                yy(kk + 11) = tyo2(2)
            Next
            For kk = 0 To 2
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 14) = tyo2(1)
                yy(kk + 14) = tyo2(2)
            Next
            ' With write False nothing is drawn, and with modori 1 the sh argument is not read.
            ' These calls only measure lengths in cm at scale sa.
            aa = Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, False, 1, False)
            ' bb is the m–n piece measured on the same transversal.
            bb = Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, aa.ToString, False, 1, False)
            ' cc is the ℓ–m piece of the second transversal.
            cc = Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, aa.ToString, False, 1, False)
            big = bb * cc
        Loop Until aa <> cc And big Mod aa = 0
        ' Each parallel's name goes 35 px left of its left end.
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        ' From aa : bb = cc : tyo. For example, aa = 6, bb = 9, cc = 4 gives tyo = 36 / 6 = 6.
        ' This value comes from the ratio and is not measured from segment 15–16, so the labelled
        ' numbers are exactly in proportion even where the rounded pixel lengths are not.
        tyo = big / aa
        ' Three pieces are labelled with "cm", and the fourth is drawn as "x" with its value saved
        ' as the answer.
        Select Case rnd.Next(0, 4)
            Case 0
                ' With modori 1, each label is recomputed from its own pixels and gives the same
                ' rounded value the loop measured. The string passed is not read.
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, cc.ToString, True, 1, True)
                ' The hidden piece shows only "x", since sen False adds no "cm".
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, "x", False, 2, True)
                monkotas(1) = tyo.ToString
            Case 1
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, cc.ToString, True, 1, True)
                ' tyo is labelled through modori 2, which prints sh, because the pixel length of
                ' piece 15–16 need not round to tyo.
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, tyo.ToString, True, 2, True)
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, "x", False, 2, True)
                monkotas(1) = aa.ToString
            Case 2
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, tyo.ToString, True, 2, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, "x", False, 2, True)
                monkotas(1) = bb.ToString
            Case 3
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, tyo.ToString, True, 2, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, "x", False, 2, True)
                monkotas(1) = cc.ToString
        End Select
        ' PictureBox1 is given the img Bitmap object itself. gyou2 then draws the text onto that
        ' same bitmap.
        PictureBox1.Image = img
        stx = "　下図はℓ//m//nである。xの長さを求めなさい。"
        ' The problem number and text are drawn over the top of the figure, 20 full-width
        ' characters per line.
        gyou2(0, 0, "１．", 20)
        ' The text starts 25 px right of the number and wraps at 20 full-width characters.
        gyou2(25, 0, stx, 20)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mon2()
    End Sub
    ''' <summary>
    ''' Same figure as mon1, but some labels give a whole segment (aa + bb or cc + tyo), so the
    ''' ratio to use is part to whole.
    ''' </summary>
    Sub mon2()
        Dim xx(20) As Integer
        Dim yy(20) As Integer
        Dim aa, bb, cc, sa, tyo As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        ' monnum 2 sends Button7 to monkotas(2).
        monnum = 2
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 5)
            Case 0
                sa = 5
            Case 1
                sa = 8
            Case 2
                sa = 10
            Case 3
                sa = 16
            Case 4
                sa = 20
        End Select
        Dim big As Integer
        Dim stx As String
        Do
            xx(1) = 80 '上
            yy(1) = 130
            xx(2) = 550
            yy(2) = 130
            xx(5) = 80 '下
            yy(5) = 530
            xx(6) = 550
            yy(6) = 530
            xx(3) = 80
            yy(3) = rnd.Next(180, 480)
            xx(4) = 550
            yy(4) = yy(3)
            xx(7) = 300 - rnd.Next(0, 200)
            yy(7) = 100
            xx(8) = 120 + rnd.Next(0, 250)
            yy(8) = 560
            xx(9) = 320 + rnd.Next(0, 200)
            yy(9) = 100
            xx(10) = 320 + rnd.Next(0, 150)
            yy(10) = 560
            For kk = 0 To 2
                tyo2 = Kouten(xx(7), yy(7), xx(8), yy(8), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 11) = tyo2(1)
                yy(kk + 11) = tyo2(2)
            Next
            For kk = 0 To 2
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 14) = tyo2(1)
                yy(kk + 14) = tyo2(2)
            Next
            aa = Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, False, 1, False)
            bb = Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, aa.ToString, False, 1, False)
            cc = Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, aa.ToString, False, 1, False)
            big = bb * cc
        Loop Until aa <> cc And big Mod aa = 0
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        ' For aa = 6, bb = 9, cc = 4, tyo = 6. Case 0 then labels 15, 9 and 4, and x = 6.
        tyo = big / aa
        Select Case rnd.Next(0, 4)
            Case 0
                ' The whole ℓ–n piece of the first transversal is labelled aa + bb through modori
                ' 2, on side 2, opposite the part brackets on side 1.
                Senatai(xx(11), yy(11), xx(13), yy(13), sa, 2, (aa + bb).ToString, True, 2, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, "x", False, 2, True)
                monkotas(2) = tyo.ToString
            Case 1
                ' Here the whole piece goes on side 1 and the hidden aa on side 2.
                Senatai(xx(11), yy(11), xx(13), yy(13), sa, 1, (aa + bb).ToString, True, 2, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, tyo.ToString, True, 2, True)
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 2, "x", False, 2, True)
                monkotas(2) = aa.ToString
            Case 2
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, True, 1, True)
                ' The whole ℓ–n piece of the second transversal is labelled cc + tyo on side 2,
                ' and its lower part tyo on side 1.
                Senatai(xx(14), yy(14), xx(16), yy(16), sa, 2, (cc + tyo).ToString, True, 2, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 1, tyo.ToString, True, 2, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, "x", False, 2, True)
                monkotas(2) = bb.ToString
            Case 3
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, 2, tyo.ToString, True, 2, True)
                ' The hidden piece is the whole of the second transversal, so the answer is cc +
                ' tyo.
                Senatai(xx(14), yy(14), xx(16), yy(16), sa, 1, "x", False, 2, True)
                monkotas(2) = (cc + tyo).ToString

        End Select
        PictureBox1.Image = img
        stx = "　下図はℓ//m//nである。xの長さを求めなさい。"
        gyou2(0, 0, "２．", 20)
        gyou2(25, 0, stx, 20)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mon3()
    End Sub
    ''' <summary>
    ''' Same bands as mon1, but the transversals cross, and the label sides are chosen so that
    ''' labels stay apart.
    ''' </summary>
    Sub mon3()
        Dim xx(20) As Integer
        Dim yy(20) As Integer
        Dim aa, bb, cc, sa, tyo, sy, tyom As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        Dim tyo3(2) As Integer
        Dim tyo4(2) As Integer
        Dim tyo5(2) As Integer
        Dim tyo6(2) As Integer
        ' monnum 3 sends Button7 to monkotas(3).
        monnum = 3
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 5)
            Case 0
                sa = 5
            Case 1
                sa = 8
            Case 2
                sa = 10
            Case 3
                sa = 16
            Case 4
                sa = 20
        End Select
        Dim big As Integer
        Dim stx As String
        Do
            xx(1) = 80 '上
            yy(1) = 130
            xx(2) = 550
            yy(2) = 130
            xx(5) = 80 '下
            yy(5) = 530
            xx(6) = 550
            yy(6) = 530
            xx(3) = 80
            yy(3) = rnd.Next(180, 480)
            xx(4) = 550
            yy(4) = yy(3)
            ' One transversal runs from top x 90–199 to bottom x 321–520, and the other the mirror
            ' way, so they always cross between y 100 and 560.
            xx(7) = rnd.Next(90, 200)
            yy(7) = 100
            xx(8) = 550 - rnd.Next(30, 230)
            yy(8) = 560
            xx(9) = 550 - rnd.Next(30, 230)
            yy(9) = 100
            xx(10) = rnd.Next(90, 200)
            yy(10) = 560
            For kk = 0 To 2
                tyo2 = Kouten(xx(7), yy(7), xx(8), yy(8), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 11) = tyo2(1)
                yy(kk + 11) = tyo2(2)
            Next
            For kk = 0 To 2
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 14) = tyo2(1)
                yy(kk + 14) = tyo2(2)
            Next
            ' The lengths are measured as in mon1: aa and bb on the first transversal and cc on
            ' the second.
            aa = Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, False, 1, False)
            bb = Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, aa.ToString, False, 1, False)
            cc = Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, aa.ToString, False, 1, False)
            big = bb * cc
        Loop Until aa <> cc And big Mod aa = 0
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        tyo = big / aa
        ' These are starting values. b1 and b3 are the sides for the ℓ–m pieces of the first and
        ' second transversal, and b2 and b4 for the m–n pieces.
        Dim b1, b2, b3, b4 As Integer
        b1 = 1
        b2 = 2
        b3 = 2
        b4 = 1
        ' tyo3 and tyo4 are the label points for one pairing of sides, and tyo5 and tyo6 for the
        ' reverse pairing.
        tyo3 = Senhyouji(xx(11), yy(11), xx(12), yy(12), 1)
        tyo4 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 2)
        tyo5 = Senhyouji(xx(11), yy(11), xx(12), yy(12), 2)
        tyo6 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 1)
        ' For each band, the labels of the two transversals go on opposite sides. Both pairings
        ' are tried, and the one whose label points are farther apart horizontally is kept, so
        ' that labels do not meet where the transversals cross. b1/b3 cover the band from ℓ to m,
        ' and b2/b4 the band from m to n.
        If Math.Abs(tyo3(1) - tyo4(1)) > Math.Abs(tyo5(1) - tyo6(1)) Then
            b1 = 1
            b3 = 2
        Else
            b1 = 2
            b3 = 1
        End If
        ' The same choice is made for the m–n band, with the points recomputed.
        tyo3 = Senhyouji(xx(12), yy(12), xx(13), yy(13), 1)
        tyo4 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 2)
        tyo5 = Senhyouji(xx(12), yy(12), xx(13), yy(13), 2)
        tyo6 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 1)
        If Math.Abs(tyo3(1) - tyo4(1)) > Math.Abs(tyo5(1) - tyo6(1)) Then
            b2 = 1
            b4 = 2
        Else
            b2 = 2
            b4 = 1
        End If
        ' The four cases each hide one piece, as in mon1, but use the sides chosen above.
        Select Case rnd.Next(0, 4)
            Case 0
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, "x", False, 2, True)
                monkotas(3) = tyo.ToString
            Case 1
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, tyo.ToString, True, 2, True)
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, "x", False, 2, True)
                monkotas(3) = aa.ToString
            Case 2
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, tyo.ToString, True, 2, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, "x", False, 2, True)
                monkotas(3) = bb.ToString
            Case 3
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, tyo.ToString, True, 2, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, "x", False, 2, True)
                monkotas(3) = cc.ToString

        End Select
        PictureBox1.Image = img
        stx = "　下図はℓ//m//nである。xの長さを求めなさい。"
        gyou2(0, 0, "３．", 20)
        gyou2(25, 0, stx, 20)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
    ''' <summary>
    ''' Crossing transversals with whole-segment brackets (Senatailong) whose sides are chosen to
    ''' avoid the short labels.
    ''' </summary>
    Sub mon4()
        Dim xx(20) As Integer
        Dim yy(20) As Integer
        Dim aa, bb, cc, sa, tyo, sy, tyom As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        Dim tyo3(2) As Integer
        Dim tyo4(2) As Integer
        Dim tyo5(2) As Integer
        Dim tyo6(2) As Integer
        Dim b1, b2, b3, b4 As Integer
        Dim c1 As Integer
        Dim tyo7(2) As Integer
        Dim tyo8(2) As Integer
        Dim tyo9(2) As Integer
        Dim tyo10(2) As Integer
        Dim tyo11(2) As Integer
        Dim tyo12(2) As Integer
        Dim tyo13(2) As Integer
        Dim tyo14(2) As Integer
        ' monnum 4 sends Button7 to monkotas(4).
        monnum = 4
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        Select Case rnd.Next(0, 5)
            Case 0
                sa = 5
            Case 1
                sa = 8
            Case 2
                sa = 10
            Case 3
                sa = 16
            Case 4
                sa = 20
        End Select
        Dim big As Integer
        Dim stx As String
        Do
            xx(1) = 80 '上
            yy(1) = 130
            xx(2) = 550
            yy(2) = 130
            xx(5) = 80 '下
            yy(5) = 530
            xx(6) = 550
            yy(6) = 530
            xx(3) = 80
            yy(3) = rnd.Next(180, 480)
            xx(4) = 550
            yy(4) = yy(3)
            xx(7) = rnd.Next(90, 200)
            yy(7) = 100
            xx(8) = 550 - rnd.Next(30, 230)
            yy(8) = 560
            xx(9) = 550 - rnd.Next(30, 230)
            yy(9) = 100
            xx(10) = rnd.Next(90, 200)
            yy(10) = 560
            For kk = 0 To 2
                tyo2 = Kouten(xx(7), yy(7), xx(8), yy(8), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 11) = tyo2(1)
                yy(kk + 11) = tyo2(2)
            Next
            For kk = 0 To 2
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 14) = tyo2(1)
                yy(kk + 14) = tyo2(2)
            Next
            aa = Senatai(xx(11), yy(11), xx(12), yy(12), sa, 1, aa.ToString, False, 1, False)
            bb = Senatai(xx(12), yy(12), xx(13), yy(13), sa, 1, aa.ToString, False, 1, False)
            cc = Senatai(xx(14), yy(14), xx(15), yy(15), sa, 2, aa.ToString, False, 1, False)
            big = bb * cc
        Loop Until aa <> cc And big Mod aa = 0
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        tyo = big / aa
        ' These are starting values; b1/b3 and b2/b4 are recomputed below.
        b1 = 1
        b3 = 2
        b2 = 2
        b4 = 1
        ' c1 is the side for the first whole-segment bracket. It starts at 1, and the collision
        ' tests below may change it.
        c1 = 1
        ' Label points for both sides of every short piece, used in the collision tests below.
        tyo5 = Senhyouji(xx(11), yy(11), xx(12), yy(12), 1)
        tyo6 = Senhyouji(xx(11), yy(11), xx(12), yy(12), 2)
        tyo3 = Senhyouji(xx(12), yy(12), xx(13), yy(13), 1)
        tyo4 = Senhyouji(xx(12), yy(12), xx(13), yy(13), 2)
        tyo7 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 1)
        tyo8 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 2)
        tyo9 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 1)
        tyo10 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 2)
        ' Two label points count as colliding when they are less than 20 px apart vertically and
        ' less than 100 px apart horizontally.
        Dim bk1 As Integer = 20
        Dim bk2 As Integer = 100
        ' Side 1 on the first transversal paired with side 2 on the second (tyo5 and tyo8) is
        ' compared with the reverse pairing (tyo6 and tyo7). The pairing whose label points are
        ' farther apart horizontally wins.
        If Math.Abs(tyo5(1) - tyo8(1)) > Math.Abs(tyo6(1) - tyo7(1)) Then
            b1 = 1
            b3 = 2
        Else
            b1 = 2
            b3 = 1
        End If
        ' The same test for the m–n band, comparing tyo3 with tyo10 against tyo4 with tyo9.
        If Math.Abs(tyo3(1) - tyo10(1)) > Math.Abs(tyo4(1) - tyo9(1)) Then
            b2 = 1
            b4 = 2
        Else
            b2 = 2
            b4 = 1
        End If
        ' Each case draws the short labels first and places the whole-segment bracket afterwards.
        Select Case rnd.Next(0, 4)
            Case 0
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                ' Case 0 hides the second transversal's whole ℓ–n piece. tyo11 and tyo12 are its
                ' label points on sides 1 and 2.
                tyo11 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 1)
                tyo12 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 2)
                ' For example, a side-1 whole-segment label at (250, 300) and a short label at
                ' (260, 310) differ by 10 px in both directions. That is under both 20 and 100, so
                ' c1 becomes 2.
                If Math.Abs(tyo5(2) - tyo11(2)) < bk1 And Math.Abs(tyo5(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo6(2) - tyo11(2)) < bk1 And Math.Abs(tyo6(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo5(2) - tyo12(2)) < bk1 And Math.Abs(tyo5(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo6(2) - tyo12(2)) < bk1 And Math.Abs(tyo6(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo3(2) - tyo11(2)) < bk1 And Math.Abs(tyo3(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo4(2) - tyo11(2)) < bk1 And Math.Abs(tyo4(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo3(2) - tyo12(2)) < bk1 And Math.Abs(tyo3(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo4(2) - tyo12(2)) < bk1 And Math.Abs(tyo4(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo7(2) - tyo11(2)) < bk1 And Math.Abs(tyo7(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo8(2) - tyo11(2)) < bk1 And Math.Abs(tyo8(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo7(2) - tyo12(2)) < bk1 And Math.Abs(tyo7(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo8(2) - tyo12(2)) < bk1 And Math.Abs(tyo8(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo9(2) - tyo11(2)) < bk1 And Math.Abs(tyo9(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo9(2) - tyo12(2)) < bk1 And Math.Abs(tyo9(1) - tyo12(1)) < bk2 Then
                    c1 = 2
                End If
                ' The hidden whole piece is drawn on side c1 and labelled "x" without "cm".
                Senatailong(xx(14), yy(14), xx(16), yy(16), sa, c1, "x", False, 2, True)
                monkotas(4) = (cc + tyo).ToString
            Case 1
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, bb.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, tyo.ToString, True, 2, True)
                ' Case 1 hides the first transversal's whole ℓ–n piece. Its label points are
                ' tested against the short labels that this case draws.
                tyo11 = Senlonghyouji(xx(11), yy(11), xx(13), yy(13), 1)
                tyo12 = Senlonghyouji(xx(11), yy(11), xx(13), yy(13), 2)
                If Math.Abs(tyo3(2) - tyo11(2)) < bk1 And Math.Abs(tyo3(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo4(2) - tyo11(2)) < bk1 And Math.Abs(tyo4(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo3(2) - tyo12(2)) < bk1 And Math.Abs(tyo3(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo4(2) - tyo12(2)) < bk1 And Math.Abs(tyo4(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo7(2) - tyo11(2)) < bk1 And Math.Abs(tyo7(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo8(2) - tyo11(2)) < bk1 And Math.Abs(tyo8(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo7(2) - tyo12(2)) < bk1 And Math.Abs(tyo7(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo8(2) - tyo12(2)) < bk1 And Math.Abs(tyo8(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo9(2) - tyo11(2)) < bk1 And Math.Abs(tyo9(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo10(2) - tyo11(2)) < bk1 And Math.Abs(tyo10(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo9(2) - tyo12(2)) < bk1 And Math.Abs(tyo9(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo10(2) - tyo12(2)) < bk1 And Math.Abs(tyo10(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                Senatailong(xx(11), yy(11), xx(13), yy(13), sa, c1, "x", False, 2, True)
                monkotas(4) = (aa + bb).ToString
            Case 2
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), sa, b3, cc.ToString, True, 1, True)
                ' Case 2 hides bb and gives the second transversal's whole piece as cc + tyo.
                Senatai(xx(12), yy(12), xx(13), yy(13), sa, b2, "x", False, 2, True)
                tyo11 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 1)
                tyo12 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 2)
                If Math.Abs(tyo5(2) - tyo11(2)) < bk1 And Math.Abs(tyo5(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo6(2) - tyo11(2)) < bk1 And Math.Abs(tyo6(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo5(2) - tyo12(2)) < bk1 And Math.Abs(tyo5(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo6(2) - tyo12(2)) < bk1 And Math.Abs(tyo6(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo3(2) - tyo11(2)) < bk1 And Math.Abs(tyo3(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo4(2) - tyo11(2)) < bk1 And Math.Abs(tyo4(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo3(2) - tyo12(2)) < bk1 And Math.Abs(tyo3(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo4(2) - tyo12(2)) < bk1 And Math.Abs(tyo4(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo7(2) - tyo11(2)) < bk1 And Math.Abs(tyo7(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo8(2) - tyo11(2)) < bk1 And Math.Abs(tyo8(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo7(2) - tyo12(2)) < bk1 And Math.Abs(tyo7(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo8(2) - tyo12(2)) < bk1 And Math.Abs(tyo8(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                ' The whole piece is labelled cc + tyo through modori 2, with "cm".
                Senatailong(xx(14), yy(14), xx(16), yy(16), sa, c1, (cc + tyo).ToString, True, 2, True)
                monkotas(4) = bb.ToString
            Case 3
                ' Both whole segments are given, so c1 places the ℓ–n bracket on the first
                ' transversal and sy places the one on the second, first on the sides that lie
                ' farther apart.
                tyo11 = Senlonghyouji(xx(11), yy(11), xx(13), yy(13), 1)
                tyo12 = Senlonghyouji(xx(11), yy(11), xx(13), yy(13), 2)
                tyo13 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 1)
                tyo14 = Senlonghyouji(xx(14), yy(14), xx(16), yy(16), 2)
                If Math.Abs(tyo11(1) - tyo14(1)) > Math.Abs(tyo12(1) - tyo13(1)) Then
                    c1 = 1
                    sy = 2
                Else
                    c1 = 2
                    sy = 1
                End If
                ' Each test moves the whole-segment label to side 2 when it lands near a side-1
                ' short label, and to side 1 in the opposite case. Later tests override earlier
                ' ones.
                If Math.Abs(tyo5(2) - tyo11(2)) < bk1 And Math.Abs(tyo5(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo6(2) - tyo11(2)) < bk1 And Math.Abs(tyo6(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo5(2) - tyo12(2)) < bk1 And Math.Abs(tyo5(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo6(2) - tyo12(2)) < bk1 And Math.Abs(tyo6(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo9(2) - tyo11(2)) < bk1 And Math.Abs(tyo9(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo10(2) - tyo11(2)) < bk1 And Math.Abs(tyo10(1) - tyo11(1)) < bk2 Then
                    c1 = 2
                End If
                If Math.Abs(tyo9(2) - tyo12(2)) < bk1 And Math.Abs(tyo9(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo10(2) - tyo12(2)) < bk1 And Math.Abs(tyo10(1) - tyo12(1)) < bk2 Then
                    c1 = 1
                End If
                If Math.Abs(tyo5(2) - tyo13(2)) < bk1 And Math.Abs(tyo5(1) - tyo13(1)) < bk2 Then
                    sy = 2
                End If
                If Math.Abs(tyo6(2) - tyo13(2)) < bk1 And Math.Abs(tyo6(1) - tyo13(1)) < bk2 Then
                    sy = 2
                End If
                If Math.Abs(tyo5(2) - tyo14(2)) < bk1 And Math.Abs(tyo5(1) - tyo14(1)) < bk2 Then
                    sy = 1
                End If
                If Math.Abs(tyo6(2) - tyo14(2)) < bk1 And Math.Abs(tyo6(1) - tyo14(1)) < bk2 Then
                    sy = 1
                End If
                If Math.Abs(tyo9(2) - tyo13(2)) < bk1 And Math.Abs(tyo9(1) - tyo13(1)) < bk2 Then
                    sy = 2
                End If
                If Math.Abs(tyo10(2) - tyo13(2)) < bk1 And Math.Abs(tyo10(1) - tyo13(1)) < bk2 Then
                    sy = 2
                End If
                If Math.Abs(tyo9(2) - tyo14(2)) < bk1 And Math.Abs(tyo9(1) - tyo14(1)) < bk2 Then
                    sy = 1
                End If
                If Math.Abs(tyo10(2) - tyo14(2)) < bk1 And Math.Abs(tyo10(1) - tyo14(1)) < bk2 Then
                    sy = 1
                End If
                Senatailong(xx(11), yy(11), xx(13), yy(13), sa, c1, (aa + bb).ToString, True, 2, True)
                Senatailong(xx(14), yy(14), xx(16), yy(16), sa, sy, (cc + tyo).ToString, True, 2, True)
                ' In case 3 the only short pieces drawn are aa and the hidden tyo, on sides b1 and
                ' b4.
                Senatai(xx(11), yy(11), xx(12), yy(12), sa, b1, aa.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), sa, b4, "x", False, 2, True)
                ' From aa : bb = cc : tyo, the answer is tyo.
                monkotas(4) = tyo.ToString
        End Select
        PictureBox1.Image = img
        stx = "　下図はℓ//m//nである。xの長さを求めなさい。"
        gyou2(0, 0, "４．", 20)
        gyou2(25, 0, stx, 20)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        mon5()
    End Sub
    ''' <summary>
    ''' Four parallels ℓ, m, n and o with two crossing transversals. Two of the six pieces are
    ''' hidden as x and y.
    ''' </summary>
    Sub mon5()
        Dim xx(20) As Integer
        Dim yy(20) As Integer
        Dim aa, bb, cc, dd, sa, tyo, sy, tyom, tyoc, tyod, npp As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        Dim tyo3(2) As Integer
        Dim tyo4(2) As Integer
        Dim tyo5(2) As Integer
        Dim tyo6(2) As Integer
        ' monnum 5 sends Button7 to monkotas(5) and monkotas(6).
        monnum = 5
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)
        ' npp is pixels per cm for this problem.
        Select Case rnd.Next(0, 7)
            Case 0
                npp = 2
            Case 1
                npp = 3
            Case 2
                npp = 5
            Case 3
                npp = 6
            Case 4
                npp = 10
            Case 5
                npp = 11
            Case 6
                npp = 15
        End Select
        ' np counts the passes since the scale was last chosen.
        Dim np As Integer = 1
        Dim big As Integer
        Dim stx As String
        Do
            ' After 50 rejected shapes a new scale is drawn and the count restarts, so no single
            ' scale is retried more than 50 times in a row.
            If np > 50 Then
                Select Case rnd.Next(0, 7)
                    Case 0
                        npp = 2
                    Case 1
                        npp = 3
                    Case 2
                        npp = 5
                    Case 3
                        npp = 6
                    Case 4
                        npp = 10
                    Case 5
                        npp = 11
                    Case 6
                        npp = 15
                End Select
                np = 1
            End If
            ' ℓ is at y 150, m at 240–289, n at 370–409 and o at 480. The transversal ends at y
            ' 140 and 490 lie just outside ℓ and o.
            xx(1) = 80 '上
            yy(1) = 150
            xx(2) = 550
            yy(2) = 150
            xx(7) = 80 '下
            yy(7) = 480
            xx(8) = 550
            yy(8) = 480
            xx(3) = 80
            yy(3) = rnd.Next(240, 290)
            xx(5) = 80
            yy(5) = rnd.Next(370, 410)
            xx(4) = 550
            yy(4) = yy(3)
            xx(6) = 550
            yy(6) = yy(5)
            ' The first transversal runs from top-left (x 80–99) to bottom-right (451–520), and
            ' the second from top-right (451–520) to bottom-left (80–149), so they always cross.
            xx(9) = rnd.Next(80, 100)
            yy(9) = 140
            xx(10) = 550 - rnd.Next(30, 100)
            yy(10) = 490
            xx(11) = 550 - rnd.Next(30, 100)
            yy(11) = 140
            xx(12) = rnd.Next(80, 150)
            yy(12) = 490
            ' Points 13–16 lie on the first transversal at ℓ, m, n and o, and points 17–20 on the
            ' second.
            For kk = 0 To 3
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 13) = tyo2(1)
                yy(kk + 13) = tyo2(2)
            Next
            For kk = 0 To 3
                tyo2 = Kouten(xx(11), yy(11), xx(12), yy(12), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 17) = tyo2(1)
                yy(kk + 17) = tyo2(2)
            Next
            ' aa, bb and cc are the three pieces of the first transversal at scale npp.
            aa = Senatai(xx(13), yy(13), xx(14), yy(14), npp, 1, aa.ToString, False, 1, False)
            bb = Senatai(xx(14), yy(14), xx(15), yy(15), npp, 1, aa.ToString, False, 1, False)
            cc = Senatai(xx(15), yy(15), xx(16), yy(16), npp, 2, aa.ToString, False, 1, False)
            ' dd is the ℓ–m piece of the second transversal. Its other two pieces are derived from
            ' the ratio, not measured.
            dd = Senatai(xx(17), yy(17), xx(18), yy(18), npp, 2, aa.ToString, False, 1, False)
            ' The parallels cut both transversals in the same ratio, so aa : bb : cc = dd : tyoc :
            ' tyod. For example, aa = 4, bb = 6, cc = 10, dd = 6 gives tyoc = 9 and tyod = 15.
            ' Both values are computed before the loop test but are used only after it passes,
            ' when the divisions are exact.
            tyoc = bb * dd / aa
            tyod = cc * dd / aa
            np = np + 1
        Loop Until bb * dd Mod aa = 0 And cc * dd Mod aa = 0 And aa <> dd And cc <> tyod And aa <> bb And aa <> cc And bb <> cc
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)
        g.DrawString("o", fntcc, Brushes.Black, xx(7) - 35, yy(7) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        g.DrawLine(pen2b, xx(11), yy(11), xx(12), yy(12))
        ' b1–b3 are the sides for the three pieces of the first transversal, and b4–b6 for the
        ' second.
        Dim b1, b2, b3, b4, b5, b6 As Integer
        b1 = 1
        b2 = 1
        b3 = 1
        b4 = 2
        b5 = 2
        b6 = 2
        ' Label points for both sides of all six pieces: tyo3–tyo8 belong to the first transversal
        ' and tyo9–tyo14 to the second.
        tyo3 = Senhyouji(xx(13), yy(13), xx(14), yy(14), 1)
        tyo4 = Senhyouji(xx(13), yy(13), xx(14), yy(14), 2)
        tyo5 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 1)
        tyo6 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 2)
        Dim tyo7(2), tyo8(2), tyo9(2), tyo10(2), tyo11(2), tyo12(2) As Integer
        tyo7 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 1)
        tyo8 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 2)
        tyo9 = Senhyouji(xx(17), yy(17), xx(18), yy(18), 1)
        tyo10 = Senhyouji(xx(17), yy(17), xx(18), yy(18), 2)
        tyo11 = Senhyouji(xx(18), yy(18), xx(19), yy(19), 1)
        tyo12 = Senhyouji(xx(18), yy(18), xx(19), yy(19), 2)
        Dim tyo13(2), tyo14(2), tyo15(2), tyo16(2), tyo17(2), tyo18(2) As Integer
        tyo13 = Senhyouji(xx(19), yy(19), xx(20), yy(20), 1)
        tyo14 = Senhyouji(xx(19), yy(19), xx(20), yy(20), 2)
        ' b1/b4, b2/b5 and b3/b6 put the labels of the same band on opposite sides, choosing the
        ' pairing whose labels are farther apart.
        If Math.Abs(tyo3(1) - tyo10(1)) > Math.Abs(tyo4(1) - tyo9(1)) Then
            b1 = 1
            b4 = 2
        Else
            b1 = 2
            b4 = 1
        End If
        If Math.Abs(tyo5(1) - tyo12(1)) > Math.Abs(tyo6(1) - tyo11(1)) Then
            b2 = 1
            b5 = 2
        Else
            b2 = 2
            b5 = 1
        End If
        If Math.Abs(tyo7(1) - tyo14(1)) > Math.Abs(tyo8(1) - tyo13(1)) Then
            b3 = 1
            b6 = 2
        Else
            b3 = 2
            b6 = 1
        End If
        ' Each case hides one piece from each of two different bands as x and y, and stores both
        ' answers.
        Select Case rnd.Next(0, 3)
            Case 0
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, dd.ToString, True, 1, True)
                ' The derived pieces tyoc and tyod are labelled through modori 2 with their
                ' computed values.
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, tyoc.ToString, True, 2, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                ' x and y are drawn through modori 2 without "cm", and their return values are not
                ' kept.
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, "x", False, 2, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, "y", False, 2, True)
                monkotas(5) = aa.ToString
                monkotas(6) = cc.ToString


            Case 1
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, tyoc.ToString, True, 2, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, "x", False, 2, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, "y", False, 2, True)
                monkotas(5) = dd.ToString
                monkotas(6) = cc.ToString

            Case 2
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, cc.ToString, True, 1, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, dd.ToString, True, 1, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, "x", False, 2, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, "y", False, 2, True)
                monkotas(5) = aa.ToString
                monkotas(6) = tyoc.ToString

        End Select
        PictureBox1.Image = img
        stx = "　下図はℓ//m//n//oである。xとyの長さを求めなさい。"
        gyou2(0, 0, "５．", 20)
        gyou2(25, 0, stx, 20)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        mon6()
    End Sub
    ''' <summary>
    ''' Same as mon5, but the transversals may or may not cross.
    ''' </summary>
    Sub mon6()
        Dim xx(25) As Integer
        Dim yy(25) As Integer
        Dim aa, bb, cc, dd, sa, tyo, sy, tyom, tyoc, tyod, npp As Integer
        Dim tyo2(2) As Integer
        Dim syurui As Integer
        Dim tyo3(2) As Integer
        Dim tyo4(2) As Integer
        Dim tyo5(2) As Integer
        Dim tyo6(2) As Integer
        ' monnum 6 sends Button7 to monkotas(7) and monkotas(8).
        monnum = 6
        hpen.DashPattern = New Single() {5, 5, 5, 5}
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        PictureBox3.Image = img3
        g.FillRectangle(Brushes.White, 0, 0, 600, 600)

        Dim big As Integer
        Dim stx As String
        Do
            ' The scale is chosen again on every pass of the loop.
            Select Case rnd.Next(0, 7)
                Case 0
                    npp = 2
                Case 1
                    npp = 3
                Case 2
                    npp = 5
                Case 3
                    npp = 6
                Case 4
                    npp = 10
                Case 5
                    npp = 11
                Case 6
                    npp = 15
            End Select
            xx(1) = 80 '上
            yy(1) = 150
            xx(2) = 550
            yy(2) = 150
            xx(7) = 80 '下
            yy(7) = 480
            xx(8) = 550
            yy(8) = 480
            xx(3) = 80
            ' m lies at y 240–279 and n at y 380–409.
            yy(3) = rnd.Next(240, 280)
            xx(4) = 550
            yy(4) = yy(3)
            xx(5) = 80
            yy(5) = rnd.Next(380, 410)
            xx(6) = 550
            yy(6) = yy(5)
            ' The first transversal's ends lie at x 120–309 (top) and 100–309 (bottom), and the
            ' second's at 241–470, so the ranges overlap.
            xx(9) = rnd.Next(120, 310)
            yy(9) = 140
            xx(10) = rnd.Next(100, 310)
            yy(10) = 490
            xx(11) = 550 - rnd.Next(80, 310)
            yy(11) = 140
            xx(12) = 550 - rnd.Next(80, 310)
            yy(12) = 490
            For kk = 0 To 3
                tyo2 = Kouten(xx(9), yy(9), xx(10), yy(10), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 13) = tyo2(1)
                yy(kk + 13) = tyo2(2)
            Next
            For kk = 0 To 3
                tyo2 = Kouten(xx(11), yy(11), xx(12), yy(12), xx(2 * kk + 1), yy(2 * kk + 1), xx(2 * kk + 2), yy(2 * kk + 2))
                xx(kk + 17) = tyo2(1)
                yy(kk + 17) = tyo2(2)
            Next
            ' aa is at least 90 / 15 = 6 here as well, so the Mod in the loop test never divides
            ' by zero.
            aa = Senatai(xx(13), yy(13), xx(14), yy(14), npp, 1, aa.ToString, False, 1, False)
            bb = Senatai(xx(14), yy(14), xx(15), yy(15), npp, 1, aa.ToString, False, 1, False)
            cc = Senatai(xx(15), yy(15), xx(16), yy(16), npp, 2, aa.ToString, False, 1, False)
            dd = Senatai(xx(17), yy(17), xx(18), yy(18), npp, 2, aa.ToString, False, 1, False)
            tyoc = bb * dd / aa
            tyod = cc * dd / aa
        Loop Until bb * dd Mod aa = 0 And cc * dd Mod aa = 0 And aa <> dd And cc <> tyod And aa <> bb And aa <> cc And bb <> cc
        g.DrawString("ℓ", fnt, Brushes.Black, xx(1) - 35, yy(1) - 20)
        g.DrawString("m", fntcc, Brushes.Black, xx(3) - 35, yy(3) - 20)
        g.DrawString("n", fntcc, Brushes.Black, xx(5) - 35, yy(5) - 20)
        g.DrawString("o", fntcc, Brushes.Black, xx(7) - 35, yy(7) - 20)

        g.DrawLine(pen2b, xx(1), yy(1), xx(2), yy(2))
        g.DrawLine(pen2b, xx(3), yy(3), xx(4), yy(4))
        g.DrawLine(pen2b, xx(5), yy(5), xx(6), yy(6))
        g.DrawLine(pen2b, xx(7), yy(7), xx(8), yy(8))
        g.DrawLine(pen2b, xx(9), yy(9), xx(10), yy(10))
        g.DrawLine(pen2b, xx(11), yy(11), xx(12), yy(12))
        Dim b1, b2, b3, b4, b5, b6 As Integer
        b1 = 1
        b2 = 1
        b3 = 1
        b4 = 2
        b5 = 2
        b6 = 2
        tyo3 = Senhyouji(xx(13), yy(13), xx(14), yy(14), 1)
        tyo4 = Senhyouji(xx(13), yy(13), xx(14), yy(14), 2)
        tyo5 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 1)
        tyo6 = Senhyouji(xx(14), yy(14), xx(15), yy(15), 2)
        Dim tyo7(2), tyo8(2), tyo9(2), tyo10(2), tyo11(2), tyo12(2) As Integer
        tyo7 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 1)
        tyo8 = Senhyouji(xx(15), yy(15), xx(16), yy(16), 2)
        tyo9 = Senhyouji(xx(17), yy(17), xx(18), yy(18), 1)
        tyo10 = Senhyouji(xx(17), yy(17), xx(18), yy(18), 2)
        tyo11 = Senhyouji(xx(18), yy(18), xx(19), yy(19), 1)
        tyo12 = Senhyouji(xx(18), yy(18), xx(19), yy(19), 2)
        Dim tyo13(2), tyo14(2), tyo15(2), tyo16(2), tyo17(2), tyo18(2) As Integer
        tyo13 = Senhyouji(xx(19), yy(19), xx(20), yy(20), 1)
        tyo14 = Senhyouji(xx(19), yy(19), xx(20), yy(20), 2)
        If Math.Abs(tyo3(1) - tyo10(1)) > Math.Abs(tyo4(1) - tyo9(1)) Then
            b1 = 1
            b4 = 2
        Else
            b1 = 2
            b4 = 1
        End If
        If Math.Abs(tyo5(1) - tyo12(1)) > Math.Abs(tyo6(1) - tyo11(1)) Then
            b2 = 1
            b5 = 2
        Else
            b2 = 2
            b5 = 1
        End If
        If Math.Abs(tyo7(1) - tyo14(1)) > Math.Abs(tyo8(1) - tyo13(1)) Then
            b3 = 1
            b6 = 2
        Else
            b3 = 2
            b6 = 1
        End If
        ' There are four cases here, one more than in mon5. Case 3 hides both derived pieces of
        ' the second transversal.
        Select Case rnd.Next(0, 4)
            Case 0
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, dd.ToString, True, 1, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, tyoc.ToString, True, 2, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, "x", False, 2, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, "y", False, 2, True)
                monkotas(7) = aa.ToString
                monkotas(8) = cc.ToString

            Case 1
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, tyoc.ToString, True, 2, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, "x", False, 2, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, "y", False, 2, True)
                monkotas(7) = dd.ToString
                monkotas(8) = cc.ToString

            Case 2
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, cc.ToString, True, 1, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, dd.ToString, True, 1, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, tyod.ToString, True, 2, True)
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, "x", False, 2, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, "y", False, 2, True)
                monkotas(7) = aa.ToString
                monkotas(8) = tyoc.ToString

            Case 3
                Senatai(xx(13), yy(13), xx(14), yy(14), npp, b1, aa.ToString, True, 1, True)
                Senatai(xx(14), yy(14), xx(15), yy(15), npp, b2, bb.ToString, True, 1, True)
                Senatai(xx(15), yy(15), xx(16), yy(16), npp, b3, cc.ToString, True, 1, True)
                Senatai(xx(17), yy(17), xx(18), yy(18), npp, b4, dd.ToString, True, 1, True)
                Senatai(xx(18), yy(18), xx(19), yy(19), npp, b5, "x", False, 2, True)
                Senatai(xx(19), yy(19), xx(20), yy(20), npp, b6, "y", False, 2, True)
                ' The answers are tyoc and tyod, both whole because the loop required it.
                monkotas(7) = tyoc.ToString
                monkotas(8) = tyod.ToString

        End Select
        PictureBox1.Image = img
        stx = "　下図はℓ//m//n//oである。xとyの長さを求めなさい。"
        gyou2(0, 0, "６．", 20)
        gyou2(25, 0, stx, 20)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' The panel is cleared each time, so only the last problem's answers show.
        g3.FillRectangle(Brushes.White, 0, 0, PictureBox3.Width, PictureBox3.Height)
        ' dd is the top margin for the problem number. The answer lines are passed y 37 and 77,
        ' and gyou23 adds 12 to each.
        Dim dd As Integer = 10
        Dim stx2 As String
        ' Problems 5 and 6 have two answers, x and y, drawn 40 px apart.
        Select Case monnum
            Case 1
                ' The problem number is drawn directly on g3 in fnt, outside gyou23.
                g3.DrawString("１．", fnt, Brushes.Black, 0, dd)
                ' "@cm@" keeps "cm" upright and together in gyou23.
                stx2 = "x=" & monkotas(1) & "@cm@"
                ' The first answer starts 37 px down, and the second 40 px below it, matching
                ' gyou23's line spacing.
                gyou23(0, dd - 13 + 40, stx2, 15)
            Case 2
                g3.DrawString("２．", fnt, Brushes.Black, 0, dd)
                stx2 = "x=" & monkotas(2) & "@cm@"
                gyou23(0, dd - 13 + 40, stx2, 15)
            Case 3
                g3.DrawString("３．", fnt, Brushes.Black, 0, dd)
                stx2 = "x=" & monkotas(3) & "@cm@"
                gyou23(0, dd - 13 + 40, stx2, 15)
            Case 4
                g3.DrawString("４．", fnt, Brushes.Black, 0, dd)
                stx2 = "x=" & monkotas(4) & "@cm@"
                gyou23(0, dd - 13 + 40, stx2, 15)
            Case 5
                g3.DrawString("５．", fnt, Brushes.Black, 0, dd)
                stx2 = "x=" & monkotas(5) & "@cm@"
                gyou23(0, dd - 13 + 40, stx2, 15)
                stx2 = "y=" & monkotas(6) & "@cm@"
                gyou23(0, dd - 13 + 80, stx2, 15)
            Case 6
                g3.DrawString("６．", fnt, Brushes.Black, 0, dd)
                stx2 = "x=" & monkotas(7) & "@cm@"
                gyou23(0, dd - 13 + 40, stx2, 15)
                stx2 = "y=" & monkotas(8) & "@cm@"
                gyou23(0, dd - 13 + 80, stx2, 15)
        End Select
        ' PictureBox3 is given img3 again after the drawing.
        PictureBox3.Image = img3

    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        ' Closing a default-instance form disposes it, and the next reference creates a new
        ' instance, so the Show calls below open fresh windows.
        Form12.Close()
        Form13.Close()
        ' yy is the top of the current row: 0, 645 and then 1290.
        Dim yy = 0
        ' Each mon call clears and redraws img, so it is copied to canvas before the next call.
        ' Problems 1–3 fill the left column and 4–6 the right.
        mon1()
        gc.DrawImage(img, 25, yy, 600, 600)
        mon4()
        gc.DrawImage(img, 675, yy, 600, 600)
        yy = 645
        mon2()
        gc.DrawImage(img, 25, yy, 600, 600)
        mon5()
        gc.DrawImage(img, 675, yy, 600, 600)
        yy = 1290
        mon3()
        gc.DrawImage(img, 25, yy, 600, 600)
        mon6()
        gc.DrawImage(img, 675, yy, 600, 600)
        ' The divider runs through the 50 px gap between the columns. canvas is never cleared, but
        ' each 600 × 600 copy covers its whole cell.
        gc.DrawLine(pen1b, 650, 0, 650, 1935)
        ' Afterwards monnum is 6 and PictureBox1 shows problem 6. monkotas holds the answers of
        ' all six problems, because each problem writes to its own slots.
        Form12.PictureBox1.Image = canvas
        ' Form12 is given the canvas Bitmap object itself.
        Form12.Show()
        Form13.Show()
    End Sub

    ''' <summary>
    ''' Closing and showing again gives fresh hint windows.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Form15.Close()
        Form15.Show()
        Form16.Close()
        Form16.Show()
    End Sub

    ''' <summary>
    ''' The child windows are closed together with this form.
    ''' </summary>
    Private Sub Form11_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Form12.Close()
        Form13.Close()
        Form15.Close()
        Form16.Close()
    End Sub


    ''' <summary>
    ''' Any click on the figure asks first, and only Yes leads to the copy.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim rt As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If rt = DialogResult.Yes Then
            ' Passing True to SetDataObject keeps the image on the clipboard after the program
            ' exits.
            With PictureBox1
                '画像をクリップボードにコピーする（取りこむ）
                If Not (.Image Is Nothing) Then
                    'クリップボードに画像をコピーする
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

End Class
