' Lays out a numbered set of math problems as a picture. On load it copies problem strings from
' Form61, renders them onto a 1000x800 canvas with gyou23, shrinks that canvas into an 800x800
' image and shows it in PictureBox1. gyou2 and gyou23 read the same small markup and differ only
' in the canvas they draw on. In that markup, lowercase letters become italic, ~ and ^ become
' superscript 3 and 2, and Æ becomes ±. Paired &, @, § and # markers enclose a radical, upright
' text, an arc-topped group and a fraction. ruto1 draws one term into a 400x50 scratch strip and
' stamps it onto the same canvas; clicking the picture copies it to the clipboard, and Button1
' prints a screen capture of the form.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices


Public Class Form63
    ''' <summary>
    ''' Holds the screen capture between PrintForm and the PrintPage handler, and is disposed once
    ''' printing returns.
    ''' </summary>
    Dim memoryImage As System.Drawing.Bitmap
    ''' <summary>
    ''' Final display image shown in PictureBox1; gyou2 draws here through g, and Form63_Load copies
    ''' the scaled canvas into it.
    ''' </summary>
    Dim img As New Bitmap(800, 800)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Full-size layout canvas; gyou23 and ruto1 draw through g3, and the whole canvas is later
    ''' shrunk into img.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Scratch strip that ruto1 clears and redraws for each term before copying it onto img3.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic font used only for single lowercase letters, so variables stand apart from upright
    ''' digits.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Small font for the superscript digits produced by ~ and ^.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim monkota(25) As Integer
    ''' <summary>
    ''' Problem strings copied from Form61 in Form63_Load; only indices 1 to 10 are filled there.
    ''' </summary>
    Dim monkotas(25) As String

    '文字数カウントの関数
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Counts bytes under Shift_JIS, so a half-width character gives 1 and a full-width one
        ' gives 2; gyou2 and gyou23 compare this with Length to pick the advance width, e.g. "A"
        ' gives 1 while "あ" gives 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    '指定文字列の右端から文字を指定数分取り出すことをする関数(右から所定の値を返す)
    Public Overloads Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length beyond the string returns the string whole, e.g. sRight("abc", 5) is "abc"; a
        ' negative length reaches Substring and throws.
        If iLength > stTarget.Length Then Return stTarget
        ' The start index is Length minus the count, e.g. sRight("abcde", 2) starts at 3 and gives
        ' "de".
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    '指定文字列の左端から文字を指定数分取り出すことをする関数(左から所定の値を返す)
    Public Overloads Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Clamps the same way as sRight; sLeft("abcde", 2) gives "ab", and a count of 0 gives an
        ' empty string.
        If iLength > stTarget.Length Then Return stTarget
        Return stTarget.Substring(0, iLength)
    End Function

    '印刷関連-------------------------------------------------------------------------------

    'フォームを印刷するメソッド
    Public Sub PrintForm(ByVal frm As Form)
        'フォームのイメージを取得する
        memoryImage = CaptureControl(frm)

        'PrintDocumentオブジェクトの作成
        Dim pd As New System.Drawing.Printing.PrintDocument
        '印刷のときに呼び出されるイベントハンドラを指定
        AddHandler pd.PrintPage, AddressOf PrintDocument1_PrintPage

        'PrintDialogオブジェクトの作成
        Dim dlg As New PrintDialog()
        ' Attaching pd lets the dialog's printer choice apply to it. Print blocks while the
        ' PrintPage handler runs, which is why memoryImage can be disposed right after it returns.
        dlg.Document = pd
        '印刷ダイアログを表示する
        If dlg.ShowDialog() = DialogResult.OK Then
            '印刷を開始する
            pd.Print()
        End If

        'リソースを解放する
        memoryImage.Dispose()
    End Sub

    ''' <summary>
    ''' Copies what the control currently shows in its client area, so the form must already be
    ''' painted as wanted; the caller owns the returned bitmap.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        'Controlの表示されている部分のスクリーンイメージを取得する
        Dim g As Graphics = ctrl.CreateGraphics()
        ' These locals g and img shadow the fields of the same names, so the shared canvases are
        ' untouched; passing g gives the bitmap the screen's resolution.
        Dim img As Bitmap = New Bitmap(ctrl.ClientRectangle.Width, _
           ctrl.ClientRectangle.Height, g)
        Dim mg As Graphics = Graphics.FromImage(img)
        'Controlの表示されている部分をコピーする
        Dim hdc As IntPtr = g.GetHdc()
        ' Both device contexts stay locked until ReleaseHdc, so no GDI+ drawing on g or mg may
        ' happen before the releases below.
        Dim mhdc As IntPtr = mg.GetHdc()
        ' Copies pixels unchanged from the control's top-left corner to the bitmap's top-left
        ' corner, taking the width and height from the bitmap.
        BitBlt(mhdc, 0, 0, img.Width, img.Height, hdc, 0, 0, SRCCOPY)
        g.ReleaseHdc(hdc)
        mg.ReleaseHdc(mhdc)
        ' Disposed only after the handles are released; the bitmap itself stays alive and is
        ' returned.
        mg.Dispose()
        g.Dispose()

        Return img
    End Function

    ''' <summary>
    ''' Attached by AddHandler in PrintForm instead of a Handles clause; it leaves HasMorePages
    ''' False, so the document ends after this one page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'イメージを指定位置に印刷する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub

    ''' <summary>
    ''' Raster operation code for a plain source copy, passed to BitBlt as dwRop.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Win32 BitBlt from gdi32, returning a Boolean success flag.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" _
      (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, _
      ByVal nYDest As Integer, ByVal nWidth As Integer, _
      ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, _
      ByVal nXSrc As Integer, ByVal nYSrc As Integer, _
      ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Changes the form's look only for the capture: the button is hidden and the background
    ''' whitened, then both are restored after PrintForm returns.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Button1.Hide() '<-----印刷指示ボタンを消す
        Me.BackColor = Color.White
        ' Forces an immediate repaint, so the capture in PrintForm sees the hidden button and the
        ' white background instead of a repaint still pending.
        Me.Refresh()
        PrintForm(Me)
        Me.BackColor = SystemColors.Control
        Me.Button1.Show()
    End Sub

    ''' <summary>
    ''' Draws st on img starting at (xx, yy) and wraps it by su; each loop pass consumes one
    ''' character or one whole marker group.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, j As Integer
        Dim yyy As Integer
        Dim rr As Integer
        Dim ll As Integer
        ' Line pitch: each wrap moves yy down 40 pixels.
        yyy = 40
        ' Shifts the text 12 pixels down, so callers lower their y to line the text up with
        ' labels.
        yy = 12 + yy

        i = 0
        j = 0
        ' The upper bound is read once, so later length changes don't alter the pass count; marker
        ' groups eat several characters in one pass, and the spaces they append keep st from
        ' running empty before the Remove at the bottom.
        For rr = 1 To st.Length
            ' i is the pen offset in pixels and j the line width used so far in half-width units;
            ' a letter adds 15 pixels (22 for m and w) and one unit.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '斜体
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i += 22
                Else
                    i += 15
                End If
                j += 1

            ElseIf Strings.Left(st, 1) = "~" Then '上つき文字
                ' Draws a small 3 in the smaller font at the same y, so it sits high against the
                ' main text; ^ below does the same with 2.
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                j += 1

            ElseIf Strings.Left(st, 1) = "&" Then '&で「√」&までの文字数×15＋24
                ' Drops the opening & and pads the end; the text up to the closing & becomes the
                ' radicand bc, and without a closing & IndexOf gives -1 and Strings.Left throws.
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("&")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                ' Leaves the closing & at the front for the Remove at the bottom of the loop, and
                ' appends bc.Length + 2 spaces to cover the characters consumed in this pass.
                st = st.Remove(0, aa) + ac
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                g.DrawString(bc, fnt, Brushes.Black, xx + i + 3 + 19, yy)
                ' Example: bc = "12" moves i by 2*16+24 = 56 and j by 3; the overline then spans
                ' the last 32 pixels, over the radicand but not over the √.
                i += bc.Length * 16 + 24
                j += bc.Length + 1
                g.DrawLine(pen1b, xx + i - bc.Length * 16, yy + 1, xx + i, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then '@で文字数×15
                ' Draws the enclosed text in a single upright call, so lowercase letters inside
                ' skip the italic rule; Form63_Load uses this for "cm".
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("@")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                st = st.Remove(0, aa) + ac
                g.DrawString(bc, fnt, Brushes.Black, xx + i + 3, yy)
                i += bc.Length * 16
                j += bc.Length

            ElseIf Strings.Left(st, 1) = "§" Then '§で文字数×15
                ' Parses like @, then draws an arc over the group.
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("§")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                st = st.Remove(0, aa) + ac
                g.DrawString(bc, fnt, Brushes.Black, xx + i + 3, yy)
                i += bc.Length * 16
                j += bc.Length
                ' The 24-wide ellipse box starts 8 pixels left of the group's midpoint, and the
                ' 185 to 355 degree sweep keeps only its upper half; for bc = "AB" (32 pixels) it
                ' spans offsets 8 to 32 from the pen position before the group.
                g.DrawArc(pen1b, xx + i - bc.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Stacks a + over a − 10 pixels lower to form ±, taking 17 pixels and one unit.
                g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i += 17
                j += 1
            ElseIf Strings.Left(st, 1) = "^" Then '上つき文字2文字目
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                j += 1
            ElseIf Strings.Left(st, 1) = "#" Then '#は分数
                ' For #numerator/denominator#, bc is taken up to the slash and cd up to the
                ' closing #; both markers must be present or IndexOf gives -1 and Strings.Left
                ' throws.
                st = st.Remove(0, 1) + " "
                Dim aa As Integer
                Dim bc, cd As String
                aa = st.IndexOf("/")
                bc = Strings.Left(st, aa)
                ' The padding mixes half-width spaces with a full-width one, which LenB counts as
                ' two units when its pass reaches it.
                st = st.Remove(0, aa + 1) + "   　  "
                aa = st.IndexOf("#")
                cd = Strings.Left(st, aa)
                st = st.Remove(0, aa) + "    　 " '+3(分数の次にくる文字と間を開ける)
                ' A zero numerator prints only 0, and a denominator of 1 prints the numerator
                ' inline, so neither draws a bar; both tests compare text, not values.
                If bc = "0" Then '分子が0の場合
                    g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i += 15
                    j += 1
                Else
                    If cd = "1" Then '分母が1の場合
                        g.DrawString(bc, fnt, Brushes.Black, xx + i, yy)
                        i += bc.Length * 15
                        j += bc.Length
                    Else
                        Dim bc2, kyori, kyori2, kyori3, kyori4, kyori5, kyori6, kyori7 As Integer
                        ' Example: bc = "1", cd = "12" shifts the numerator 7 pixels right; kyori
                        ' = 31, the bar runs from xx+i+5 to xx+i+38 at yy+13, and i grows by 43
                        ' and j by 3.
                        If bc.Length < cd.Length Then '分子の文字数（半角）が分母より短い場合
                            bc2 = (cd.Length - bc.Length) * 7 '（分母の文字数-分子の文字数）*7を求める
                            g.DrawString(bc, fnt, Brushes.Black, xx + i + 5 + bc2, yy - 12)
                            g.DrawString(cd, fnt, Brushes.Black, xx + i + 5, 23 + yy - 12)
                            kyori = cd.Length * 13 + 5
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kyori + 7, 25 + yy - 12)
                            i += kyori + 7 + 5
                            j += cd.Length + 1
                        Else '分子の文字数（半角）が分母以上の場合
                            bc2 = (bc.Length - cd.Length) * 7 '（分子の文字数-分母の文字数）*7を求める
                            ' kyori2 is the absolute x of the next numerator character; characters
                            ' are drawn one at a time so √ and Æ can appear inside the numerator.
                            kyori2 = xx + i + 5
                            kyori3 = 0
                            kyori4 = 0
                            kyori5 = 0
                            kyori6 = 0
                            kyori7 = 0
                            For k = 0 To bc.Length - 1 '繰り返しが必要な場合（√が2個あるとか）
                                If bc.Substring(k, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, kyori2, yy - 12)
                                    ' kyori4 marks where the radical's overline starts, 20 pixels
                                    ' after the √'s left edge; once any √ appears, kyori3 adds 6
                                    ' pixels of fraction width and kyori6 shifts the denominator 2
                                    ' pixels right.
                                    kyori4 = kyori2 + 15 + 5
                                    kyori2 += 15 + 2
                                    kyori3 = 6
                                    kyori6 = 2
                                ElseIf bc.Substring(k, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, kyori2, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, kyori2, yy - 4)

                                    kyori2 += 14
                                Else
                                    g.DrawString(bc.Substring(k, 1), fnt, Brushes.Black, kyori2, yy - 12)

                                    kyori2 += 14
                                End If
                                ' After a √, each + or − sets kyori7 to 5 pixels right of that
                                ' sign's left edge, so the overline stops there instead of
                                ' covering the rest; a later sign overwrites an earlier one.
                                If kyori3 = 6 Then
                                    If bc.Substring(k, 1) = "+" Or bc.Substring(k, 1) = "-" Then
                                        kyori7 = kyori2 + 5 - 14
                                    End If
                                End If
                            Next

                            ' Example: bc = "√3+1" with x0 = xx+i+5 gives kyori4 = x0+20, kyori7 =
                            ' x0+36 and kyori5 = x0+64, so the overline runs from x0+20 to x0+36,
                            ' over the 3 only.
                            If kyori3 = 6 Then
                                kyori5 = kyori2 + 5
                                If kyori5 > kyori7 And kyori7 > 0 Then
                                    g.DrawLine(pen1b, kyori4, yy - 11, kyori7, yy - 11)
                                Else
                                    g.DrawLine(pen1b, kyori4, yy - 11, kyori5, yy - 11)
                                End If
                            End If

                            ' bc2 centres the denominator, e.g. 21 pixels for "√3+1" over "2",
                            ' plus kyori6; there kyori = 57, the bar reaches xx+i+70, and i grows
                            ' by 75 and j by 5.
                            g.DrawString(cd, fnt, Brushes.Black, xx + i + 5 + bc2 + kyori6, 23 + yy - 12)
                            kyori = bc.Length * 13 + 5
                            g.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kyori + 7 + kyori3, 25 + yy - 12)
                            i += kyori + 7 + 5 + kyori3
                            j += bc.Length + 1
                        End If
                    End If
                End If

            Else
                ' Any other character is drawn upright: single-byte under Shift_JIS moves 14
                ' pixels and one unit, double-byte 28 pixels and two units, except that a °
                ' reaching that branch moves only 12.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i += 14
                    j += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i += 12
                    Else
                        i += 28
                    End If
                    j += 2
                End If
            End If
            ' Wraps when the line reaches su full-width characters (su*2 units) or its pixel width
            ' passes 27*su; with su = 15 that is 30 units or more than 405 pixels.
            If j >= su * 2 Or i > 27 * su Then
                ' A full stop or comma that would open the next line is drawn at the end of this
                ' one; the pad and Remove drop the current character, so the Remove below drops
                ' the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                ll = i
                j = 0
                yy += yyy
                i = 0
            End If
            ' Consumes the character handled in this pass; the marker branches have already
            ' removed everything but their closing marker.
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same markup, measuring and wrapping as gyou2 but draws onto img3 through g3, so
    ''' layout changes made in one must be copied to the other for both to render alike.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i, j As Integer
        Dim yyy As Integer
        Dim rr As Integer
        Dim ll As Integer
        yyy = 40
        yy = 12 + yy

        i = 0
        j = 0
        ' As in gyou2, the pass count is fixed at the starting length, and the padding appended by
        ' marker groups keeps st non-empty until the last pass.
        For rr = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '斜体
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i += 22
                Else
                    i += 15
                End If
                j += 1

            ElseIf Strings.Left(st, 1) = "~" Then '上つき文字
                g3.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                j += 1

            ElseIf Strings.Left(st, 1) = "&" Then '&で「√」&までの文字数×15＋24
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("&")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                st = st.Remove(0, aa) + ac
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                g3.DrawString(bc, fnt, Brushes.Black, xx + i + 3 + 19, yy)
                i += bc.Length * 16 + 24
                j += bc.Length + 1
                g3.DrawLine(pen1b, xx + i - bc.Length * 16, yy + 1, xx + i, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then '@で文字数×15
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("@")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                st = st.Remove(0, aa) + ac
                g3.DrawString(bc, fnt, Brushes.Black, xx + i + 3, yy)
                i += bc.Length * 16
                j += bc.Length

            ElseIf Strings.Left(st, 1) = "§" Then '§で文字数×15
                st = st.Remove(0, 1) + "   "
                Dim aa As Integer
                Dim bc, ac As String
                aa = st.IndexOf("§")
                bc = Strings.Left(st, aa)
                ac = ""
                For a = 1 To bc.Length + 2
                    ac += " "
                Next
                st = st.Remove(0, aa) + ac
                g3.DrawString(bc, fnt, Brushes.Black, xx + i + 3, yy)
                i += bc.Length * 16
                j += bc.Length
                g3.DrawArc(pen1b, xx + i - bc.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i += 17
                j += 1
            ElseIf Strings.Left(st, 1) = "^" Then '上つき文字2文字目
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i += 12
                j += 1
            ElseIf Strings.Left(st, 1) = "#" Then '#は分数
                st = st.Remove(0, 1) + " "
                Dim aa As Integer
                Dim bc, cd As String
                aa = st.IndexOf("/")
                bc = Strings.Left(st, aa)
                st = st.Remove(0, aa + 1) + "   　  "
                aa = st.IndexOf("#")
                cd = Strings.Left(st, aa)
                ' The fraction branch here needs the same slash and closing # as in gyou2.
                st = st.Remove(0, aa) + "    　 " '+3(分数の次にくる文字と間を開ける)
                If bc = "0" Then '分子が0の場合
                    g3.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i += 15
                    j += 1
                Else
                    If cd = "1" Then '分母が1の場合
                        g3.DrawString(bc, fnt, Brushes.Black, xx + i, yy)
                        i += bc.Length * 15
                        j += bc.Length
                    Else
                        Dim bc2, kyori, kyori2, kyori3, kyori4, kyori5, kyori6, kyori7 As Integer
                        If bc.Length < cd.Length Then '分子の文字数（半角）が分母より短い場合
                            bc2 = (cd.Length - bc.Length) * 7 '（分母の文字数-分子の文字数）*7を求める
                            g3.DrawString(bc, fnt, Brushes.Black, xx + i + 5 + bc2, yy - 12)
                            g3.DrawString(cd, fnt, Brushes.Black, xx + i + 5, 23 + yy - 12)
                            kyori = cd.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kyori + 7, 25 + yy - 12)
                            i += kyori + 7 + 5
                            j += cd.Length + 1
                        Else '分子の文字数（半角）が分母以上の場合
                            bc2 = (bc.Length - cd.Length) * 7 '（分子の文字数-分母の文字数）*7を求める
                            kyori2 = xx + i + 5
                            kyori3 = 0
                            kyori4 = 0
                            kyori5 = 0
                            kyori6 = 0
                            kyori7 = 0
                            For k = 0 To bc.Length - 1 '繰り返しが必要な場合（√が2個あるとか）
                                If bc.Substring(k, 1) = "√" Then
                                    g3.DrawString("√", fnt, Brushes.Black, kyori2, yy - 12)
                                    kyori4 = kyori2 + 15 + 5
                                    kyori2 += 15 + 2
                                    kyori3 = 6
                                    kyori6 = 2
                                ElseIf bc.Substring(k, 1) = "Æ" Then
                                    g3.DrawString("+", fnt, Brushes.Black, kyori2, yy - 14)
                                    g3.DrawString("-", fnt, Brushes.Black, kyori2, yy - 4)

                                    kyori2 += 14
                                Else
                                    g3.DrawString(bc.Substring(k, 1), fnt, Brushes.Black, kyori2, yy - 12)

                                    kyori2 += 14
                                End If
                                If kyori3 = 6 Then
                                    If bc.Substring(k, 1) = "+" Or bc.Substring(k, 1) = "-" Then
                                        kyori7 = kyori2 + 5 - 14
                                    End If
                                End If
                            Next

                            If kyori3 = 6 Then
                                kyori5 = kyori2 + 5
                                If kyori5 > kyori7 And kyori7 > 0 Then
                                    g3.DrawLine(pen1b, kyori4, yy - 11, kyori7, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, kyori4, yy - 11, kyori5, yy - 11)
                                End If
                            End If

                            g3.DrawString(cd, fnt, Brushes.Black, xx + i + 5 + bc2 + kyori6, 23 + yy - 12)
                            kyori = bc.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + kyori + 7 + kyori3, 25 + yy - 12)
                            i += kyori + 7 + 5 + kyori3
                            j += bc.Length + 1
                        End If
                    End If
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i += 14
                    j += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i += 12
                    Else
                        i += 28
                    End If
                    j += 2
                End If
            End If
            ' Wraps on the same thresholds as gyou2: su*2 half-width units or more than 27*su
            ' pixels.
            If j >= su * 2 Or i > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st += " "
                    st = st.Remove(0, 1)
                End If
                ll = i
                j = 0
                yy += yyy
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Draws one term into img4 and copies the whole 400x50 strip onto img3 at (xx, yy), returning
    ''' the pixel width the term used; the white strip covers whatever lay under it on img3.
    ''' </summary>
    Function ruto1(xx As Integer, yy As Integer, bb As Integer, fugo As Integer, soto As Integer, naka As Integer, sita As Integer) As Integer
        'bb：物を書く変数
        'fugo：0→何も書かない
        '     1→bb+sotoをする   m=bb+soto （三乗のときfugo=1とし,sotoに3を,nakaに1を,sitaに3を入れる）   
        '     2→bb-sotoをする
        '     3→bb±soto
        'soto：さらう計算(ここで掛け算(3を3乗するとき)や足し算(2＋3の2を二乗するとき)を行う)
        '     0なら何もしない
        'naka：bb+(soto)
        '　　1なら何もしない
        '     2なら（naka)の根号を書く
        'sita：分母
        'kekka：結果を返す変数
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        ' sotor is taken from soto before soto may be zeroed, and the final special case depends
        ' on that.
        Dim bb1, nakar, sitar, sotor As String
        sotor = soto.ToString
        Dim kekka As Integer = 0
        Dim a As Integer
        ' With no radical (naka = 1), soto is an ordinary number: fugo 1 or 2 folds it into bb,
        ' bb/sita is reduced, and soto is then zeroed so only the fraction is drawn.
        If naka = 1 Then
            Select Case fugo
                Case 1 'bb+soto（足し算のとき）
                    bb = bb + soto
                Case 2 'bb-soto（引き算のとき）
                    bb = bb - soto
                Case 3
                    'とりあえず、何もしない
            End Select

            '約分する
            Dim gcd As Integer = 1
            ' Keeps the largest a up to 100 that divides both, e.g. bb = 4, sita = 6 gives 2 and
            ' draws 2/3; with bb = 0 every a divides bb, so sita shrinks by its own largest
            ' divisor up to 100, e.g. 6 becomes 1.
            For a = 1 To 100
                If bb Mod a = 0 And sita Mod a = 0 Then
                    gcd = a
                End If
            Next
            ' / yields a Double that is stored back into the Integer; the result is exact because
            ' gcd divides both values.
            bb /= gcd
            sita /= gcd

            '答えを書く
            If bb = 0 Then
                bb1 = ""
            Else
                bb1 = bb.ToString
            End If
            soto = 0
        End If
        ' A zero bb leaves the leading number blank; this repeat also covers the path where naka
        ' is not 1.
        If bb = 0 Then
            bb1 = ""
        Else
            bb1 = bb.ToString
        End If
        nakar = naka.ToString
        sitar = sita.ToString
        ' With denominator 1, everything goes on one line at y 13, the middle of the strip.
        If sita = 1 Then
            g4.DrawString(bb1, fnt, Brushes.Black, 0, 13)
            kekka = bb1.Length * 14
            ' With no soto, the width is just the leading number's, 14 pixels per character.
            If soto = 0 Then
                Select Case fugo
                    Case 0
                        '何もしない
                    Case 1
                        kekka = bb1.Length * 14
                    Case 2
                        kekka = bb1.Length * 14
                    Case 3
                End Select
            Else
                ' Example: bb = 2, fugo = 1, soto = 3, naka = 5 draws 2+3√5, with widths 14, then
                ' 28 after +, 42 after 3 and 59 after √, and the overline from 64 to 78, returning
                ' 78.
                Select Case fugo
                    Case 0
                        '何もしない
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, kekka, 13)
                        kekka += 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, kekka, 13)
                        kekka += 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, kekka, 10)
                        g4.DrawString("-", fnt, Brushes.Black, kekka, 19)
                        kekka += 14
                End Select
                ' A coefficient of 1 is left out, so a soto of 1 with naka 5 draws as √5.
                If soto = 1 Then
                    sotor = ""
                Else
                    sotor = soto.ToString
                    g4.DrawString(sotor, fnt, Brushes.Black, kekka, 13)
                    kekka += sotor.Length * 14
                End If

                g4.DrawString("√", fnt, Brushes.Black, kekka, 13)
                kekka += 17
                g4.DrawString(nakar, fnt, Brushes.Black, kekka, 13)
                g4.DrawLine(pen1b, kekka + 5, 14, kekka + nakar.Length * 14 + 5, 14)
                kekka += nakar.Length * 14 + 5
            End If
        Else
            '国際　分数における母が1ではなく、分子が0ではない　のとき
            If soto = 0 Then
                ' For a plain fraction, the shorter part shifts right 7 pixels per missing
                ' character; 1 over 12 puts 1 at x 7, draws the bar from 3 to 31 and returns 29.
                If bb1.Length <= sitar.Length Then
                    g4.DrawString(sitar, fnt, Brushes.Black, 0, 25)
                    a = (sitar.Length - bb1.Length) * 7
                    g4.DrawString(bb1, fnt, Brushes.Black, a, 0)
                    g4.DrawLine(pen1b, 3, 26, sitar.Length * 14 + 3, 26)
                    kekka = sitar.Length * 14 + 1
                Else
                    a = (bb1.Length - sitar.Length) * 7
                    g4.DrawString(bb1, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(sitar, fnt, Brushes.Black, a, 25)
                    g4.DrawLine(pen1b, 3, 26, bb1.Length * 14 + 3, 26)
                    kekka = bb1.Length * 14 + 1
                End If
            Else
                ' For a radical over a denominator, the numerator line goes at y 0, and the
                ' denominator is centred below a bar at y 26.
                g4.DrawString(bb1, fnt, Brushes.Black, 0, 0)
                    kekka = bb1.Length * 14
                    Select Case fugo
                        Case 0
                            '何もしない
                        Case 1
                            g4.DrawString("+", fnt, Brushes.Black, kekka, 0)
                            kekka += 14
                        Case 2
                            g4.DrawString("-", fnt, Brushes.Black, kekka, 0)
                            kekka += 14
                        Case 3
                            g4.DrawString("+", fnt, Brushes.Black, kekka, -3)
                            g4.DrawString("-", fnt, Brushes.Black, kekka, 6)
                            kekka += 14
                    End Select
                    If soto = 1 Then
                        sotor = ""
                    Else
                        sotor = soto.ToString
                        g4.DrawString(sotor, fnt, Brushes.Black, kekka, 0)
                        kekka += sotor.Length * 14
                    End If
                g4.DrawString("√", fnt, Brushes.Black, kekka, 0)
                    kekka += 17
                g4.DrawString(nakar, fnt, Brushes.Black, kekka, 0)
                g4.DrawLine(pen1b, kekka + 5, 1, kekka + nakar.Length * 14 + 5, 1)

                g4.DrawLine(pen1b, 3, 26, kekka + nakar.Length * 14 + 5 + 2, 26)
                ' Example: bb = 1, fugo = 1, soto = 1, naka = 3, sita = 2 leaves kekka at 45 after
                ' the √; the bar runs from 3 to 66, and a = 49/2 = 24.5 is stored as 24 by
                ' rounding to even, so 66 is returned.
                a = (kekka + nakar.Length * 14 + 5 + 2 - 3 - sitar.Length * 14) / 2
                g4.DrawString(sitar, fnt, Brushes.Black, a, 25)
                kekka += nakar.Length * 14 + 5 + 2
            End If
        End If
        ' Here the strip would otherwise stay blank, so the original soto is drawn alone from
        ' sotor, e.g. soto = 5 draws 5 and returns 14.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(sotor, fnt, Brushes.Black, 0, 13)
            kekka = sotor.Length * 14
        End If
        ' The strip is copied at its full 400x50 size, white background included.
        g3.DrawImage(img4, xx, yy, 400, 50)


        Return kekka
    End Function

    ''' <summary>
    ''' Copies only when an image is set; passing True keeps the data on the clipboard after the
    ''' application exits.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim msg As DialogResult
        msg = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If msg = DialogResult.Yes Then
            'クリックボードにコピー
            With PictureBox1
                If .Image Is Nothing = False Then
                    'クリックボードにコピーする
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            'メッセージ表示
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub

    ''' <summary>
    ''' Form61 is read through its default instance, so the values are whatever that form holds when
    ''' this one loads.
    ''' </summary>
    Private Sub Form63_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim rr As Integer

        '配列
        For rr = 1 To 10
            monkota(rr) = Form61.monkota(rr)
            monkotas(rr) = Form61.monkotas(rr)
        Next
        ' Both canvases are whitened using img3's size; on the 800x800 img the fill is clipped to
        ' its bounds.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        g.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)

        Dim yy As Integer
        '１
        yy = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, yy)
        ' Each call passes yy - 13 because gyou23 adds 12, which puts the problem text one pixel
        ' above its label's y; su = 15 wraps after 15 full-width characters.
        gyou23(50, yy - 13, monkotas(1), 15)
        g3.DrawString("２．", fnt, Brushes.Black, 250, yy)
        gyou23(300, yy - 13, monkotas(2), 15)
        g3.DrawString("３．", fnt, Brushes.Black, 550, yy)
        ' Entries 3 and 4 are joined into one problem string.
        gyou23(600, yy - 13, monkotas(3) + monkotas(4), 15)

        '２
        yy = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, yy)
        gyou23(50, yy - 13, monkotas(5), 15)
        g3.DrawString("５．", fnt, Brushes.Black, 350, yy)
        ' Wrapping cm in @ markers keeps it upright; bare lowercase letters would be drawn as
        ' italic variables.
        gyou23(400, yy - 13, monkotas(6) + "@cm@", 15)
        g3.DrawString("６．", fnt, Brushes.Black, 550, yy)
        ' Entries 7 and 8 both sit under label ６, 150 pixels apart, with a wider wrap of su = 20.
        gyou23(600, yy - 13, monkotas(7), 20)
        gyou23(750, yy - 13, monkotas(8), 20)

        ' Shrinks the 1000x800 canvas into 600x600, scaling x by 0.6 and y by 0.75, so text is
        ' narrowed more than it is shortened.
        g.DrawImage(img3, 0, 0, 600, 600)
        ' PictureBox1 shows img, so the clipboard copy gets this scaled picture, not img3.
        PictureBox1.Image = img

    End Sub

End Class
