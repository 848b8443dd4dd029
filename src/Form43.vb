Imports System.Drawing.Printing
''' <summary>
''' The answer sheet for Form41's six problems: the answers are drawn on img3 as Form41's 答え draws
''' them, and img3 is scaled into img, shown in PictureBox1.
''' </summary>
Public Class Form43

    ''' <summary>
    ''' Holds the screen capture only while PrintForm runs; PrintDocument1_PrintPage draws it before
    ''' PrintForm disposes it.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' img is the 600 x 600 picture shown in PictureBox1; g scales img3 into it once, in
    ''' Form43_Load.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img3 is the 1000 x 800 canvas gyou23 and Form43_Load draw on, through the shared g3.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' fntcc is the italic face for single letters a to z, fnt the face for everything else, and
    ''' fntt the small face for the exponents drawn by ^ and ~.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Upper bound 7 gives indexes 0 to 7; 1 to 7 hold seven answers for six problems, since
    ''' problem 5 has two.
    ''' </summary>
    Dim monkota(7) As Integer
    Dim monkotas(7) As String

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Byte count in Shift_JIS: 1 for a half-width character and 2 for a full-width one. A
        ' one-character string whose Length equals its LenB is therefore half-width.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' The capture is taken before the dialog and disposed whether or not the user prints.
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
    ''' Raster operation telling BitBlt to copy source pixels straight into the bitmap.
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
        ' Paints the white background and hidden button before CaptureControl copies the on-screen
        ' pixels.
        Refresh()
        PrintForm(Me)
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
    ''' <summary>
    ''' Draws markup st on g3 from (xx, yy + 12), one token per pass, wrapping len = 40 pixels lower
    ''' when nx reaches su * 2 or mx passes 27 * su. The pass count is fixed from st's first length,
    ''' so branches that consume several characters append spaces to keep Remove(0, 1) from running
    ''' out; those passes draw blanks.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim mx As Integer
        Dim nx As Integer
        Dim len As Integer = 40
        yy = 12 + yy
        mx = 0 '１行の文字長さ
        nx = 0 '１行の文字数
        ' nx counts half-width units, two per full-width character. Example, su = 15, st =
        ' "y=40°": y makes mx = 15, = 29, 4 and 0 make 43 and 57, ° adds 12 and two units, ending
        ' at mx = 69, nx = 6.
        For k = 1 To st.Length
            ' One letter a to z is drawn italic and 6 pixels higher, 22 pixels for m and w and 15
            ' for the rest.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + mx, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    mx = mx + 22
                Else
                    mx = mx + 15
                End If
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ adds a small 3 and ^ a small 2 in fntt, 12 pixels and one unit each.
                g3.DrawString("3", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' &s& draws a root, s and an overbar; the closing & must be present or IndexOf
                ' returns -1 and Strings.Left throws. It is left at index 0 for the end-of-pass
                ' removal.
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
                ' For s = "12": text at mx + 22, mx grows by 56, and the overbar spans old mx + 24
                ' to the new mx.
                mx = mx + s.Length * 16 + 24
                nx = nx + s.Length + 1
                g3.DrawLine(pen1b, xx + mx - s.Length * 16, yy + 1, xx + mx, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                ' @s@ draws s in the upright fnt, so a unit such as cm is not italicised; 16
                ' pixels and one unit per character.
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
                ' ¢s¢ draws s with an upper half arc, 185 to 355 degrees, 24 by 10, above it; for
                ' s = "AB", mx grows by 32 and the arc spans old mx + 8 to old mx + 32.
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
                ' Æ stacks a plus over a minus, 17 pixels wide.
                g3.DrawString("+", fnt, Brushes.Black, xx + mx + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + mx + 3, yy + 8)
                mx = mx + 17
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + mx + 3, yy)
                mx = mx + 12
                nx = nx + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' #m1/m2# is a fraction: m1 is the text before /, m2 the text up to the closing #,
                ' which stays at index 0; both / and # must be present. The appended spaces, one
                ' full-width, cover the extra passes.
                st = st.Remove(0, 1) + " "
                Dim w As Integer = st.IndexOf("/")
                Dim m1 As String = Strings.Left(st, w)
                st = st.Remove(0, w + 1) + "   　  "
                w = st.IndexOf("#")
                Dim m2 As String = Strings.Left(st, w)
                st = st.Remove(0, w) + "    　 "
                ' A 0 numerator is drawn as 0 alone; a denominator of 1 leaves just m1, 15 pixels
                ' per character.
                If m1 = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + 15
                    nx = nx + 1
                ElseIf m2 = "1" Then
                    g3.DrawString(m1, fnt, Brushes.Black, xx + mx, yy)
                    mx = mx + m1.Length * 15
                    nx = nx + m1.Length
                Else
                    ' Shorter numerator: shifted 7 pixels per missing character to centre it;
                    ' numerator at yy - 12, denominator at yy + 11, bar at yy + 13. For "#1/12#":
                    ' sa = 7, l = 31, bar from mx + 5 to mx + 38, mx grows by 43.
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
                        ' Numerator at least as long: drawn per character so √ and Æ inside get
                        ' their own glyphs. l1 is the running x, l2 the overbar start, l5 the left
                        ' edge plus 5 of a sign after the root, n the 6 pixels a root adds, l4 the
                        ' denominator shift.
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
                            ' Only + or - after a √ counts, and the last one wins; signs before
                            ' the root leave the overbar running to the end.
                            If n = 6 Then
                                If m1.Substring(p, 1) = "+" Or m1.Substring(p, 1) = "-" Then
                                    l5 = l1 + 5 - 14
                                End If
                            End If
                        Next
                        ' For "√3+1" from l0 = xx + mx + 5: l2 = l0 + 20, l5 = l0 + 36, l1 ends at
                        ' l0 + 59, so the overbar covers only the 3; with no sign it would reach
                        ' l1 + 5.
                        If n = 6 Then
                            l3 = l1 + 5
                            If l3 > l5 And l5 > 0 Then
                                g3.DrawLine(pen1b, l2, yy - 11, l5, yy - 11)
                            Else
                                g3.DrawLine(pen1b, l2, yy - 11, l3, yy - 11)

                            End If

                        End If
                        g3.DrawString(m2, fnt, Brushes.Black, xx + mx + 5 + sa + l4, 23 + yy - 12)
                        ' Bar is 13 pixels per numerator character plus 5, plus n; for "√3+1" over
                        ' "2", l = 57, the bar ends at xx + mx + 70 and mx grows by 75.
                        l = m1.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + mx + 5, 25 + yy - 12, xx + mx + l + 7 + n, 25 + yy - 12)
                        mx = mx + l + 7 + 5 + n
                        nx = nx + m1.Length + 1
                    End If
                End If
            Else
                ' Other characters: one Shift_JIS byte means 14 pixels and one unit, else 28
                ' pixels and two units, except ° at 12 pixels and two units.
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
            ' st(0) is still the current character, so Mid(st, 2, 1) is the next; trailing 。 ， ,
            ' or ｡ stays on this line, and removing st(0) here with a space appended lets the
            ' end-of-pass removal drop it.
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
    ''' Needs Form41's monkota and monkotas filled before this form loads.
    ''' </summary>
    Private Sub Form43_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim y As Integer
        For a = 1 To 7
            monkota(a) = Form41.monkota(a)
            monkotas(a) = Form41.monkotas(a)
        Next
        ' A new Bitmap is transparent, so img3 is first painted white.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        y = 20
        ' Row 1 labels at x = 0, 250, 500, row 2 at 0, 350, 650, answers 50 pixels right; y - 13
        ' offsets gyou23's added 12.
        g3.DrawString("１．", fnt, Brushes.Black, 0, y)
        Call gyou23(50, y - 13, "x=" + monkotas(1) + "@cm@", 15)
        g3.DrawString("２．", fnt, Brushes.Black, 250, y)
        Call gyou23(300, y - 13, "x=" + monkotas(2) + "@cm@", 15)
        ' Answers 3 and 4 carry their own markup: a ratio, a length or an area ratio.
        g3.DrawString("３．", fnt, Brushes.Black, 500, y)
        Call gyou23(550, y - 13, monkotas(3), 15)
        y = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, y)
        Call gyou23(50, y - 13, monkotas(4), 15)
        g3.DrawString("５．", fnt, Brushes.Black, 350, y)
        Call gyou23(400, y - 13, "x=" + monkotas(5) + "@cm@", 15)
        ' Problem 5's second answer sits 120 pixels right of the first, ending in a degree sign
        ' instead of a unit.
        Call gyou23(520, y - 13, "y=" + monkotas(6) + "°", 15)
        g3.DrawString("６．", fnt, Brushes.Black, 650, y)
        ' Answer 6 gets the upright cm unit but no x= prefix.
        Call gyou23(700, y - 13, monkotas(7) + "@cm@", 15)
        ' img3 (1000 x 800) is scaled into 600 x 600, as on Form53.
        g.DrawImage(img3, 0, 0, 600, 600)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies the scaled 600 x 600 img, not img3, when the user agrees.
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
