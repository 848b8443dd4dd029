Imports System.Drawing.Printing
''' <summary>
''' The answer sheet for Form11's six problems: the answers are drawn on img3 as Form11's 答え draws
''' them, and img3 is scaled into img, shown in PictureBox1.
''' </summary>
Public Class Form13

    ''' <summary>
    ''' Holds the window capture between CaptureControl and the PrintPage handler; PrintForm
    ''' disposes it at its end, and the next PrintForm call replaces it.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' The bitmap shown in PictureBox1: it receives the scaled copy of img3, and the clipboard copy
    ''' takes it.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' The full-size canvas for the answers; the problem numbers and every gyou23 call draw here
    ''' through g3, and img only receives the finished result.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Italic Times New Roman is used only for single lowercase letters a to z; fnt draws all other
    ''' text and markup content, and fntt the small superscript digits.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Form13_Load fills indices 1 to 8 from Form11; index 0 stays unused.
    ''' </summary>
    Dim monkota(8) As Integer
    Dim monkotas(8) As String

    ''' <summary>
    ''' Counts the bytes a string takes in Shift_JIS: one for ASCII and half-width katakana, two for
    ''' full-width characters. gyou23 compares this with Length to tell a narrow character from a
    ''' wide one.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ' フォームを印刷します。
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
        ' Both handles are held together because BitBlt copies straight from the form's device
        ' context into the bitmap's.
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
    ''' SRCCOPY is the GDI raster operation that copies source pixels to the destination unchanged.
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
        ' Refresh repaints at once, so the hidden button and the white background are on screen
        ' when BitBlt copies the form's pixels. Without it, the old image could be captured.
        Refresh()
        PrintForm(Me)
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
    ''' <summary>
    ''' Draws markup text onto img3 from xx, yy+12, handling one character per pass and removing it
    ''' from the front of st. Lowercase letters are italic, ~ and ^ become superscript 3 and 2, Æ a
    ''' plus over a minus, &amp;…&amp; a radical with a bar, @…@ upright text, §…§ text under an
    ''' arc, and #num/den# a fraction; su sets the wrap width.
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
        ' The upper bound is fixed at the starting length of st, so branches that consume several
        ' characters append spaces to st; the leftover passes draw those spaces, advancing i by 14
        ' each.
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
                ' & branch: the opening mark is dropped and three spaces are added before
                ' searching for the closing mark; ko is the radicand, and st is then cut to start
                ' at the closing mark, which the Remove at the loop end discards.
                st = st.Remove(0, 1) + "   "
                mo = st.IndexOf("&")
                ko = Microsoft.VisualBasic.Left(st, mo)
                ko2 = ""
                For sm = 1 To ko.Length + 2
                    ko2 = ko2 + " "
                Next
                st = st.Remove(0, mo) + ko2
                ' The radical sign goes at i+3 and the radicand 19 px further; the overbar spans
                ' the last ko.Length*16 px of the advance, over the radicand only. Example: ko "2"
                ' from i=0 gives i=40 and a bar from 24 to 40.
                g3.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                g3.DrawString(ko, fnt, Brushes.Black, xx + i + 3 + 19, yy)
                i = i + ko.Length * 16 + 24
                j = j + ko.Length + 1
                g3.DrawLine(pen1b, xx + i - ko.Length * 16, yy + 1, xx + i, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                ' @ branch draws the enclosed text in the upright Mincho font at 16 px a
                ' character. Example "x=3@cm@": x gives i=15, = gives 29, 3 gives 43, then cm is
                ' drawn at 46, and i becomes 75 with j=5.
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
                ' Starting at 185 degrees and sweeping 170 draws about the upper half of a 24 × 10
                ' ellipse whose left edge is ko.Length*8+8 px back from the new i, which places it
                ' over the middle of the text.
                g3.DrawArc(pen1b, xx + i - ko.Length * 8 - 8, yy - 2, 24, 10, 185, 170)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' Æ is drawn as a + with a - 10 px below it, making a plus-minus sign in one 17 px
                ' step.
                g3.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                ' # branch: ko is the numerator up to '/', and ko2 is the denominator up to the
                ' closing '#'; padding follows each cut so the Remove calls have text left. A
                ' numerator of "0" draws just 0, a denominator of "1" draws the numerator inline,
                ' and other values draw a stacked fraction.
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
                            ' For a shorter numerator, it shifts right 7 px per extra denominator
                            ' character to centre it, the denominator sits 23 px lower, and the
                            ' bar is ko2.Length*13+5 px wide.
                            kg = (ko2.Length - ko.Length) * 7
                            g3.DrawString(ko, fnt, Brushes.Black, xx + i + 5 + kg, yy - 12)
                            g3.DrawString(ko2, fnt, Brushes.Black, xx + i + 5, 23 + yy - 12)
                            gradx = ko2.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7, 25 + yy - 12)
                            i = i + gradx + 7 + 5
                            j = j + ko2.Length + 1
                        Else
                            ' A numerator at least as long is drawn one character at a time, 14 px
                            ' apart (√ takes 17), so a radical inside it can get its own bar; sm
                            ' widens the fraction bar by 6, and sss moves the denominator 2 px
                            ' when a √ appears.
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
                                ' mo4 records the spot just before the last + or - met after a √,
                                ' so the radical's bar stops there. Example √3+1 over 2 from x0:
                                ' the bar starts at x0+20, + is drawn at x0+31, mo4 is x0+36 and
                                ' mo5 x0+64, so the bar spans x0+20 to x0+36, over the 3 only.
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
                            ' For that example, gradx is 4*13+5 = 57, the fraction bar runs from
                            ' i+5 to i+70, and i grows by 57+7+5+6 = 75.
                            gradx = ko.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + i + 5, 25 + yy - 12, xx + i + gradx + 7 + sm, 25 + yy - 12)
                            i = i + gradx + 7 + 5 + sm
                            j = j + ko.Length + 1
                        End If
                    End If
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fnt, Brushes.Black, xx + i, yy)
                ' A character whose Shift_JIS byte count equals its length is half-width and
                ' advances 14 px and one column. Wider ones advance 28 px and two columns, except
                ' °, which is two bytes yet narrow, so it advances 12.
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
            ' Wrap test: with su 15, a line ends at 30 column units or past 405 px, so 15
            ' full-width characters fill a line.
            If j >= su * 2 Or i > 27 * su Then
                ' A following 。 or comma is drawn at the end of this line rather than starting the
                ' next. Appending a space and removing the current character makes it the front of
                ' st, and the loop-end Remove then drops it so it is not drawn twice.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                mo = i
                j = 0
                ' The next line starts 40 px lower, back at the left edge xx.
                yy = yy + gyoux
                i = 0
            End If
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Reads the answer texts from Form11's default instance, so Form11 must already hold them.
    ''' Each answer is drawn by gyou23 as "x=" or "y=" plus the text and an upright cm.
    ''' </summary>
    Private Sub Form13_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim y As Integer
        ' Slots 1–4 are problems 1–4, 5 and 6 are x and y of problem 5, 7 and 8 those of problem 6.
        For a = 1 To 8
            monkota(a) = Form11.monkota(a)
            monkotas(a) = Form11.monkotas(a)
        Next
        ' A new bitmap starts transparent, so it is filled white before drawing.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        y = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, y)
        ' Passing y-13, plus gyou23's own +12, starts each answer at y-1, with lowercase letters a
        ' further 6 px higher.
        gyou23(50, y - 13, "x=" & monkotas(1) & "@cm@", 15)
        g3.DrawString("２．", fnt, Brushes.Black, 300, y)
        gyou23(350, y - 13, "x=" & monkotas(2) & "@cm@", 15)
        g3.DrawString("３．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" & monkotas(3) & "@cm@", 15)
        y = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" & monkotas(4) & "@cm@", 15)
        g3.DrawString("５．", fnt, Brushes.Black, 250, y)
        gyou23(300, y - 13, "x=" & monkotas(5) & "@cm@", 15)
        gyou23(450, y - 13, "y=" & monkotas(6) & "@cm@", 15)
        g3.DrawString("６．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" & monkotas(7) & "@cm@", 15)
        gyou23(800, y - 13, "y=" & monkotas(8) & "@cm@", 15)
        ' img3 (1000 x 800) is scaled into 600 x 600, as on Form53.
        g.DrawImage(img3, 0, 0, 600, 600)
        ' The scale factors are 0.6 across and 0.75 down, so the answers are compressed more
        ' horizontally. PictureBox1 shows img itself, so the clipboard copy takes this scaled
        ' image.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks first, and copies the displayed image to the clipboard only on Yes.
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
