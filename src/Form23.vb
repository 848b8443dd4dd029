Imports System.Drawing.Printing
''' <summary>
''' The answer sheet for Form21's six problems: the answers are drawn on img3 as Form21's 答え draws
''' them, and img3 is scaled into img, shown in PictureBox1.
''' </summary>
Public Class Form23

    ''' <summary>
    ''' The capture made by CaptureControl, kept in a field so PrintDocument1_PrintPage can draw it
    ''' during Print.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' The displayed bitmap: Form23_Load draws img3 into it at 600 × 600 and assigns it to
    ''' PictureBox1.
    ''' </summary>
    Dim img As New Bitmap(600, 600)
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' The larger working canvas that gyou23 and the problem numbers draw on through g3.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' Italic Times New Roman serves the letters a to z, Mincho normal text and markup content, and
    ''' the small Gothic the superscripts.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    ''' <summary>
    ''' Indices 1 to 6 receive Form21's values; index 0 is not used.
    ''' </summary>
    Dim monkota(6) As Integer
    Dim monkotas(6) As String

    ''' <summary>
    ''' Returns the Shift_JIS byte count; gyou23 calls it on single characters, where 1 means
    ''' half-width and 2 means full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        '変数宣言
        Dim iLength As Integer
        'Shift JISで、バイト数を数える
        iLength = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
        LenB = iLength
    End Function
    ''' <summary>
    ''' Captures the form, shows the print dialog and prints one page on OK. The capture is disposed
    ''' whether the user prints or cancels, so memoryImage must not be used after this returns.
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
        ' The bitmap was created from g2, so it takes the screen's resolution; memoryGraphics
        ' gives it the device context that BitBlt writes into.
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
    ''' Raster operation code that tells BitBlt to copy the source straight to the destination.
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
        ' Forces an immediate repaint, since BitBlt reads what is on screen now; without it, the
        ' button or the old background could end up in the capture.
        Refresh()
        PrintForm(Me)
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
    ''' <summary>
    ''' Lays out one answer string on img3 from left to right, keeping a pixel cursor totyu and a
    ''' column count syugi. Special characters and paired marks (&amp; radical, @ upright text, §
    ''' arc, # fraction) change how the following text is drawn. A line wraps down by sita when
    ''' syugi reaches su*2 or totyu passes 27*su.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim sita = 40
        Dim syugi As Integer
        Dim totyu As Integer
        Dim syome As Integer
        Dim mae As String
        ' The callers pass y-13, so with this 12 the text row lands at y-1.
        yy = 12 + yy
        totyu = 0
        syugi = 0
        Dim p As Integer
        ' j only counts passes up to the starting length. st shrinks from the front each pass, and
        ' the multi-character branches pad it with spaces to make up for what they consume.
        For j As Integer = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                ' Lowercase letters are drawn 6 px higher in italic; m and w take 22 px, the
                ' others 15.
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + totyu, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    totyu = totyu + 22
                Else
                    totyu = totyu + 15
                End If
                syugi = syugi + 1
            Else
                ' ~ and ^ become superscript 3 and 2 in the small font, 12 px each.
                If Strings.Left(st, 1) = "~" Then
                    g3.DrawString("3", fntt, Brushes.Black, xx + totyu + 3, yy)
                    totyu = totyu + 12
                    syugi = syugi + 1
                Else
                    If Strings.Left(st, 1) = "&" Then
                        Dim mozi As String
                        ' & branch: mae is the text up to the closing &. For "&5&", the √ is drawn
                        ' at totyu+3 and the 5 at totyu+22, totyu grows by 40, and the overbar
                        ' covers the last 16 px of that advance, above the 5.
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
                            ' @ encloses text drawn upright in Mincho: "@cm@" draws cm 32 px wide
                            ' and counts two columns.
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
                                ' The arc's 24 × 10 box begins 8 px per character back from the
                                ' end, plus 8 more, which centres it over the text; sweeping from
                                ' 185 to 355 degrees draws its upper half.
                                g3.DrawArc(pen1b, xx + totyu - mae.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

                            Else
                                ' A + with a - 10 px below it forms a plus-minus sign, 17 px wide.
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
                                            ' # branch: one space is added before splitting at
                                            ' '/', and seven characters, including a full-width
                                            ' space, after each cut, so the later Remove calls
                                            ' have text to work on. fni is the numerator and fnb
                                            ' the denominator.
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
                                                        ' Example "#1/12#": ido is 7, so the 1 is drawn 12
                                                        ' px in and the 12 23 px lower. The bar runs from
                                                        ' totyu+5 to totyu+38, totyu grows by 43, and three
                                                        ' columns are counted.
                                                        Dim ido As Integer = (fnb.Length - fni.Length) * 7
                                                        g3.DrawString(fni, fnt, Brushes.Black, xx + totyu + 5 + ido, yy - 12)
                                                        g3.DrawString(fnb, fnt, Brushes.Black, xx + totyu + 5, 23 + yy - 12)
                                                        Dim syo As Integer = fnb.Length * 13 + 5
                                                        g3.DrawLine(pen1b, xx + totyu + 5, 25 + yy - 12, xx + totyu + syo + 7, 25 + yy - 12)
                                                        totyu = totyu + syo + 7 + 5
                                                        syugi = syugi + fnb.Length + 1
                                                    Else
                                                        ' A numerator as long or longer is placed character
                                                        ' by character, so a √ inside it gets its own bar;
                                                        ' plus adds 6 px to the fraction bar and the
                                                        ' advance, and tasu moves the denominator 2 px
                                                        ' right.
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
                                                                ' Only a + or - met after a √ sets minus, and the
                                                                ' last one wins, marking where the radical's bar
                                                                ' ends; the test sits in the non-√ path, so the √
                                                                ' itself does not set it.
                                                                If plus = 6 Then
                                                                    If fni.Substring(k, 1) = "+" Or fni.Substring(k, 1) = "-" Then
                                                                        minus = ido2 + 5 - 14
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                        If plus = 6 Then
                                                            plus3 = ido2 + 5
                                                            ' The radical bar ends at minus when such a sign was
                                                            ' found, otherwise 5 px past the numerator. Example
                                                            ' "#√2/2#": the √ is at ido2, the 2 at ido2+17, and
                                                            ' ido2 ends 31 px on with no sign, so the bar runs
                                                            ' from +20 to +36.
                                                            If plus3 > minus And minus > 0 Then
                                                                g3.DrawLine(pen1b, plus2, yy - 11, minus, yy - 11)
                                                            Else
                                                                g3.DrawLine(pen1b, plus2, yy - 11, plus3, yy - 11)
                                                            End If
                                                        End If
                                                        ' For that example, the denominator 2 is drawn at
                                                        ' totyu+14, the fraction bar runs to totyu+44, and
                                                        ' totyu grows by 49.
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
                                            ' Narrow characters (one Shift_JIS byte) take 14 px
                                            ' and one column, wide ones 28 px and two; ° is the
                                            ' exception at 12 px, while still counting two
                                            ' columns.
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
            ' With su 15, the wrap comes at 30 columns or past 405 px; a full-width character
            ' counts two columns, so 15 of them fill a line.
            If syugi >= su * 2 Or totyu > 27 * su Then
                ' If the next character is 。, ，, , or ｡, it is drawn at the end of this line.
                ' Shifting st by one, after appending a space to keep its length, makes it the
                ' character that the loop-end Remove drops.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + totyu, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                syome = totyu
                syugi = 0
                ' The next line goes 40 px down, back at xx.
                yy = yy + sita
                totyu = 0
            End If
            ' Each pass removes the character just handled; for the paired-mark branches that is
            ' the closing mark, since st was cut to start there.
            st = st.Remove(0, 1)
        Next
    End Sub

    ''' <summary>
    ''' Copies six answer texts from Form21's default instance. Each is drawn as "x=" plus the text
    ''' and an upright cm, three per row at x 50, 350 and 650, with rows 50 px apart.
    ''' </summary>
    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim y As Integer
        For a = 1 To 6
            monkota(a) = Form21.monkota(a)
            monkotas(a) = Form21.monkotas(a)
        Next
        ' Fills the new bitmap with white, since its background starts transparent.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        y = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" & monkotas(1) & "@cm@", 15)
        g3.DrawString("２．", fnt, Brushes.Black, 300, y)
        gyou23(350, y - 13, "x=" & monkotas(2) & "@cm@", 15)
        g3.DrawString("３．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" & monkotas(3) & "@cm@", 15)
        y = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" & monkotas(4) & "@cm@", 15)
        g3.DrawString("５．", fnt, Brushes.Black, 300, y)
        gyou23(350, y - 13, "x=" & monkotas(5) & "@cm@", 15)
        g3.DrawString("６．", fnt, Brushes.Black, 600, y)
        gyou23(650, y - 13, "x=" & monkotas(6) & "@cm@", 15)
        ' img3 (1000 x 800) is scaled into 600 x 600, as on Form53.
        g.DrawImage(img3, 0, 0, 600, 600)
        ' The sizes differ (1000 × 800 into 600 × 600), so the width shrinks to 0.6 and the height
        ' to 0.75; the box displays img itself.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Offers to copy the shown image; nothing is copied when the user answers No.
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
