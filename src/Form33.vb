Imports System.Drawing.Printing
''' <summary>
''' The answer sheet for Form31's six problems: the answers are drawn on img3 as Form31's 答え draws
''' them, and img3 is scaled into img, shown in PictureBox1.
''' </summary>
Public Class Form33

    ''' <summary>
    ''' Holds the screen capture only from the start of PrintForm until its Dispose call;
    ''' PrintDocument1_PrintPage reads it in between.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' img is the 600 x 600 picture shown in PictureBox1; g draws into it once, in Form33_Load, by
    ''' scaling img3 down.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img3 is the 1000 x 800 canvas that Form33_Load and gyou23 draw the answers on, through the
    ''' shared g3.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' fntcc draws single letters a to z as italic variables, fnt draws all other text, and fntt
    ''' draws the small exponent digits for ^ and ~.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Declared with upper bound 6, so indexes 0 to 6 exist; only 1 to 6 are filled, from Form31,
    ''' in Form33_Load.
    ''' </summary>
    Dim monkota(6) As Integer
    Dim monkotas(6) As String

    ''' <summary>
    ''' Counts Shift_JIS bytes; gyou23 compares this with a one-character string's Length to tell a
    ''' one-byte (half-width) character from a two-byte (full-width) one.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Captures first, then asks for a printer; the capture is disposed on Cancel as well as after
    ''' printing, so every call starts from a fresh capture.
    ''' </summary>
    Public Sub PrintForm(ByVal frm As Form)
        ' フォームが占めている領域に等しい大きさのBitmapオブジェクトを作成
        ' このBitmapは、描画先のフォームとは無関係である
        memoryImage = CaptureControl(frm)

        ' PrintDocumentを生成する
        Dim pdoc As New PrintDocument()
        ' 印刷ボタンがクリックされたときに印刷するためのイベントハンドラを追加
        AddHandler pdoc.PrintPage, AddressOf PrintDocument1_PrintPage
        ' PrintDialogを生成する
        Dim pd As New PrintDialog()
        ' PrintDocumentをPrintDialogに等しくする
        pd.Document = pdoc

        ' PrintDialogを表示する
        If pd.ShowDialog() = DialogResult.OK Then
            ' ダイアログボックスでOKボタンがクリックされたのなら、印刷する
            pdoc.Print()
        End If

        ' memoryImageのリソースを解放する
        memoryImage.Dispose()
    End Sub 'PrintForm

    ' コントロールをキャプチャする
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        ' Graphics オブジェクトを作成する
        Dim g2 As Graphics = ctrl.CreateGraphics()

        ' コントロールが占めている領域に等しい大きさのBitmapオブジェクトを作成
        ' このBitmapは、描画先のコントロールとは無関係である
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g2)
        Dim memoryGraphics As Graphics = Graphics.FromImage(bmp)

        ' デバイスコンテキストを取得する
        Dim dc1 As IntPtr = g2.GetHdc()
        Dim dc2 As IntPtr = memoryGraphics.GetHdc()

        ' Bitmapに描画する
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)

        ' デバイスコンテキストを解放する
        g2.ReleaseHdc(dc1)
        ' Both device contexts are released before either Graphics is disposed. A Graphics cannot
        ' be used while its HDC is held.
        memoryGraphics.ReleaseHdc(dc2)

        ' リソースを解放する
        memoryGraphics.Dispose()
        g2.Dispose()

        ' The caller owns the returned bitmap and must dispose it; PrintForm does so after
        ' printing.
        Return bmp
    End Function 'CaptureControl

    'デバイスコンテキストをコピーする
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, _
        ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Raster operation that makes BitBlt copy the source pixels unchanged into the bitmap.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Draws the captured form once at 75, 75. HasMorePages is never set, so exactly one page
    ''' prints. memoryImage is still alive here because Print returns before PrintForm disposes it.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Bitmapをページ上に描画する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub 'PrintDocument1_PrintPage

    ''' <summary>
    ''' The button is hidden so it is left out of the capture. Afterwards the back colour is set to
    ''' SystemColors.Control, not to the designer's White.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button1.Hide()
        BackColor = Color.White
        ' Forces the white background and hidden button to be painted now, because CaptureControl
        ' copies the on-screen pixels and would otherwise pick up the old look.
        Refresh()
        PrintForm(Me)
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
    ''' <summary>
    ''' Draws the markup string st on g3 from (xx, yy + 12), one token per pass, wrapping 40 pixels
    ''' lower once su * 2 half-width units or 27 * su pixels are used. The pass count is fixed from
    ''' st's starting length, so each branch that swallows extra characters appends spaces to keep
    ''' Remove(0, 1) from running out; those spaces are drawn as blanks at the end.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim str1, str2, str3, bbb, sss As String
        Dim c, d, k1, ii, jj, kk, ll, mm, nn, ory, ry, ry1 As Integer
        Dim asx As Integer
        Dim ct As Integer
        Dim dx As Integer = 40
        Dim nokori As Integer

        ' c is the x offset in pixels on the current line and d the width used in half-width
        ' units; both restart at 0 on every wrap.
        yy = 12 + yy
        c = 0 'ドットサイズ
        d = 0 'ドットサイズ

        ' Each pass reads the token at st(0) and ends by removing one character. Example, su = 15,
        ' st = "x=5@cm@": x gives c = 15, = gives 29, 5 gives 43, the @ branch draws cm in fnt at
        ' c + 3 and sets c = 75, d = 5; the last three passes eat padding, ending at c = 117, d =
        ' 8, so no wrap.
        For i = 1 To st.Length
            ' A single letter a to z is drawn italic 6 pixels higher; m and w take 22 pixels,
            ' every other letter 15.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '数式
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + c, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then c += 22 Else c += 15
                d += 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ draws a small 3 and ^ a small 2 in fntt at the line's top, each advancing 12
                ' pixels and one unit.
                g3.DrawString("3", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1
            ElseIf Strings.Left(st, 1) = "&" Then '四角
                ' &text& draws a root sign, the text and an overbar. The closing & must exist,
                ' since IndexOf would give -1 and Strings.Left would throw; after the cut it sits
                ' at index 0 and the end-of-pass removal drops it.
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
                ' For bbb = "12": text at c + 22, c grows by 56 and d by 3, and the overbar covers
                ' the last 32 pixels, from old c + 24 to the new c.
                c = c + bbb.Length * 16 + 24
                d += bbb.Length + 1
                g3.DrawLine(pen1b, xx + c - bbb.Length * 16, yy + 1, xx + c, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' @text@ draws its text in fnt, so letters inside it, such as a unit, avoid the
                ' italic variable style; 16 pixels and one unit per character.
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
                ' Upper half arc from 185 to 355 degrees, 24 by 10, 2 pixels above the text top;
                ' for bbb = "AB", c grows by 32 and the arc spans old c + 8 to old c + 32.
                g3.DrawArc(pen1b, xx + c - bbb.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ is a plus stacked above a minus, 17 pixels wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + c + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + c + 3, yy + 8)
                c += 17
                d += 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + c + 3, yy)
                c = c + 12
                d += 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' #numerator/denominator# draws a fraction: str1 gets the text before /, str2 the
                ' text up to the closing #, which is left at index 0; both cuts append spaces, one
                ' full-width, for the extra passes. Both / and the closing # must be present.
                st = st.Remove(0, 1) + " " '約分
                k1 = st.IndexOf("/")
                str1 = Strings.Left(st, k1)
                st = st.Remove(0, k1 + 1) + "   　  "
                k1 = st.IndexOf("#")
                str2 = Strings.Left(st, k1)
                st = st.Remove(0, k1) + "    　 "
                ' A numerator of 0 is drawn as a plain 0, and a denominator of 1 as the numerator
                ' alone, 15 pixels per character.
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
                            ' Shorter numerator: it is shifted right 7 pixels per missing
                            ' character to sit over the denominator; numerator top at yy - 12,
                            ' denominator at yy + 11, bar at yy + 13. For "#1/12#": kk = 7, ll =
                            ' 31, bar from c + 5 to c + 38, c grows by 43 and d by 3.
                            kk = (str2.Length - str1.Length) * 7
                            g3.DrawString(str1, fnt, Brushes.Black, xx + c + 5 + kk, yy - 12)
                            g3.DrawString(str2, fnt, Brushes.Black, xx + c + 5, 23 + yy - 12)
                            ll = str2.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7, 25 + yy - 12)
                            c = c + ll + 7 + 5
                            d += str2.Length + 1
                        Else
                            ' Numerator at least as long: it is drawn character by character so a
                            ' √ or Æ inside gets its own glyph. mm is the running x, nn the
                            ' overbar start, ry the left edge plus 5 of a + or - after the root,
                            ' asx the 6 pixels a root adds, ory the denominator's 2-pixel shift.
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
                                ' Only a + or - met after a √ is recorded, and a later one
                                ' replaces an earlier one; a sign before the root leaves the
                                ' overbar running to the numerator's end.
                                If asx = 6 Then
                                    If str1.Substring(j, 1) = "+" Or str1.Substring(j, 1) = "-" Then
                                        ry = mm + 5 - 14
                                    End If
                                End If
                            Next
                            ' Example numerator "√3+1" from m0 = xx + c + 5: the root sets nn = m0
                            ' + 20, the + sets ry = m0 + 36, the loop ends at mm = m0 + 59, so the
                            ' overbar covers only the 3, from m0 + 20 to m0 + 36; without the sign
                            ' it would end at mm + 5.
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
                            ' The bar is 13 pixels per numerator character plus 5, widened by asx;
                            ' for "√3+1" over "2", ll = 57, the bar ends at xx + c + 70 and c
                            ' grows by 75.
                            ll = str1.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + c + 5, 25 + yy - 12, xx + c + ll + 7 + asx, 25 + yy - 12)
                            c = c + ll + 7 + 5 + asx
                            d += str1.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any other character: one Shift_JIS byte means 14 pixels and one unit, otherwise
                ' 28 pixels and two units, except ° which advances only 12 pixels but still counts
                ' two units.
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

            ' Wrap test after each token. st(0) is still the current character, so the next is
            ' Mid(st, 2, 1); a following 。 ， , or ｡ is drawn at the end of this line, then st(0)
            ' is removed here with a space appended so the end-of-pass removal drops the
            ' punctuation.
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
    ''' Copies the answers from Form31, so Form31 must have filled monkota and monkotas before this
    ''' form loads.
    ''' </summary>
    Private Sub Form33_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim y As Integer
        For a = 1 To 6
            monkota(a) = Form31.monkota(a)
            monkotas(a) = Form31.monkotas(a)
        Next
        ' A new Bitmap starts transparent, so img3 is painted white before anything is drawn on
        ' it.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        y = 20
        ' Three answers per row, labels at x = 0, 300 and 600 on rows y = 20 and 70, each answer
        ' 50 pixels to the right; passing y - 13 offsets the 12 that gyou23 adds, so answer text
        ' starts at y - 1.
        g3.DrawString("１．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" + monkotas(1) + "@cm@", 15)
        g3.DrawString("２．", fnt, Brushes.Black, 300, y)
        gyou23(350, y - 13, "x=" + monkotas(2) + "@cm@", 15)
        g3.DrawString("３．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" + monkotas(3) + "@cm@", 15)
        y = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" + monkotas(4) + "@cm@", 15)
        g3.DrawString("５．", fnt, Brushes.Black, 300, y)
        gyou23(350, y - 13, "x=" + monkotas(5) + "@cm@", 15)
        g3.DrawString("６．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" + monkotas(6) + "@cm@", 15)
        ' img3 (1000 x 800) is scaled into 600 x 600, as on Form53.
        g.DrawImage(img3, 0, 0, 600, 600)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Offers to copy the displayed img, the scaled 600 x 600 picture rather than img3, to the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseClick
        Dim answer As DialogResult
        answer = MessageBox.Show( _
            "クリックボードにコピーしますか？", _
            "", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information)

        If answer = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)

                End If

            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
