' Builds an answer sheet for six items. On load it copies answer strings from Form51 and renders
' each one through a small inline markup (italic variables, superscripts, radicals, fractions,
' unit text) onto the 1000×800 img3 bitmap. It then scales that into the 800×800 img shown in
' PictureBox1, and a click lets the user copy the image to the clipboard. gyou2 and gyou23 share
' one markup grammar and differ only in target: gyou2 draws on img through g, gyou23 on img3
' through g3. ruto1 composes a single surd expression on the scratch img4 and stamps it onto img3.
' Printing captures the form's client area into memoryImage through BitBlt and the PrintPage
' handler draws that bitmap, so memoryImage is set before Print and disposed afterwards.
Imports System.Drawing.Printing
Public Class Form53

    ''' <summary>
    ''' Holds the form capture between PrintForm and the PrintPage handler; it is only valid during
    ''' a PrintForm call, which disposes it once printing or cancelling is done.
    ''' </summary>
    Private memoryImage As Bitmap
    ''' <summary>
    ''' img is the 800×800 bitmap shown in PictureBox1; each bitmap below keeps its Graphics for the
    ''' form's lifetime, so drawing through g changes img directly.
    ''' </summary>
    Dim img As New Bitmap(800, 800)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(100, 100)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the working canvas for the answer layout and is drawn scaled into img at the end of
    ''' loading.
    ''' </summary>
    Dim img3 As New Bitmap(1000, 800)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    ''' <summary>
    ''' img4 is scratch space for one ruto1 expression; ruto1 clears it at the start of each call,
    ''' so nothing carries over between expressions.
    ''' </summary>
    Dim img4 As New Bitmap(400, 50)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' Italic serif font for lowercase variable letters in the markup; fnt is the Mincho body font
    ''' and fntt the small Gothic font for the superscripts 2 and 3.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 23, FontStyle.Italic)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    ''' <summary>
    ''' Index 0 stays unused: the load handler fills indexes 1 to 20 from Form51 and reads 1 to 7.
    ''' </summary>
    Dim monkota(25) As Integer
    Dim monkotas(25) As String

    ''' <summary>
    ''' Counts bytes under Shift_JIS; the renderers use it to tell half-width characters (one byte,
    ''' so LenB equals Length) from full-width ones (two bytes).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' sRight("abcde", 2) gives "de". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Counterpart of sRight taking characters from the start: sLeft("abcde", 2) gives "ab", and a
    ''' request longer than the string returns it unchanged.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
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
        ' The local g2 declared above shadows the field g2, so the capture never touches img2;
        ' memoryGraphics gives the compatible bitmap a device context so BitBlt can copy into it.
        Dim memoryGraphics As Graphics = Graphics.FromImage(bmp)

        ' デバイスコンテキストを取得する
        Dim dc1 As IntPtr = g2.GetHdc()
        ' GetHdc locks each Graphics object until ReleaseHdc, so both releases come before the
        ' Dispose calls.
        Dim dc2 As IntPtr = memoryGraphics.GetHdc()

        ' Bitmapに描画する
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)

        ' デバイスコンテキストを解放する
        g2.ReleaseHdc(dc1)
        memoryGraphics.ReleaseHdc(dc2)

        ' リソースを解放する
        memoryGraphics.Dispose()
        g2.Dispose()

        ' The caller owns the returned bitmap; PrintForm disposes it after printing.
        Return bmp
    End Function 'CaptureControl

    'デバイスコンテキストをコピーする
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, _
        ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Standard GDI raster-operation code telling BitBlt to copy source pixels to the destination
    ''' unchanged.
    ''' </summary>
    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Draws the capture once, offset 75 units from the page's top-left corner; HasMorePages is
    ''' left false, so a single page prints.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Bitmapをページ上に描画する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub 'PrintDocument1_PrintPage

    ''' <summary>
    ''' Hides the button and paints the form white before capturing, and Refresh forces that repaint
    ''' to finish first, so the printout shows neither the button nor the grey background.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button1.Hide()
        BackColor = Color.White
        Refresh()
        PrintForm(Me)
        ' The normal look is restored only after PrintForm returns, because the capture has
        ' already been taken by then.
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
    ''' <summary>
    ''' Lays out the markup string st on img from (xx, yy), wrapping every su full-width characters.
    ''' moji is the pen offset in pixels on the current line and ato the width used so far in
    ''' half-width units. Each pass of the loop consumes the head of st with the closing Remove(0,
    ''' 1). Tokens spanning several characters cut out their body themselves and pad st with spaces,
    ''' so later passes of the fixed stleng-count loop still find characters and only draw blanks.
    ''' </summary>
    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim moji As Integer
        Dim ato As Integer
        Dim hen As Integer = 40
        yy = 12 + yy
        moji = 0
        ato = 0
        Dim x As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim x4 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim y3 As Integer
        Dim ue As String
        Dim sita As String
        Dim shita As String
        Dim ueue As Integer
        Dim stleng As Integer = st.Length
        For i As Integer = 1 To stleng
            ' Lowercase ASCII letters are variables: italic serif raised 6 pixels, with m and w
            ' given 22 pixels instead of 15 because they are wider.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + moji, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    moji = moji + 22
                Else
                    moji = moji + 15
                End If

                ato = ato + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fntt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 12
                ato = ato + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("&")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g.DrawString("√", fnt, Brushes.Black, xx + moji + 3, yy)
                g.DrawString(sita, fnt, Brushes.Black, xx + moji + 3 + 19, yy)
                moji = moji + sita.Length * 16 + 24
                ato = ato + sita.Length + 1
                g.DrawLine(pen1b, xx + moji - sita.Length * 16, yy + 1, xx + moji, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("@")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g.DrawString(sita, fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + sita.Length * 16
                ato = ato + sita.Length
            ElseIf Strings.Left(st, 1) = "§" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("§")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g.DrawString(sita, fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + sita.Length * 16
                ato = ato + sita.Length
                g.DrawArc(pen1b, xx + moji - sita.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fnt, Brushes.Black, xx + moji + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + moji + 3, yy + 8)
                moji = moji + 17
                ato = ato + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 12
                ato = ato + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) & " "
                x = st.IndexOf("/")
                ue = Strings.Left(st, x)
                st = st.Remove(0, x + 1) & "   　  "
                x = st.IndexOf("#")
                sita = Strings.Left(st, x)
                st = st.Remove(0, x) & "    　 "
                ' A zero numerator prints just 0, and a denominator of 1 prints the numerator
                ' inline, so neither case draws a bar.
                If ue = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + moji, yy)
                    moji = moji + 15
                    ato = ato + 1
                ElseIf sita = "1" Then
                    g.DrawString(ue, fnt, Brushes.Black, xx + moji, yy)
                    moji = moji + ue.Length * 15
                    ato = ato + ue.Length
                ElseIf ue.Length < sita.Length Then
                    y1 = (sita.Length - ue.Length) * 7
                    g.DrawString(ue, fnt, Brushes.Black, xx + moji + 5 + y1, yy - 12)
                    g.DrawString(sita, fnt, Brushes.Black, xx + moji + 5, 23 + yy - 12)
                    y2 = sita.Length * 13 + 5
                    g.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + y2 + 7, 25 + yy - 12)
                    moji = moji + y2 + 7 + 5
                    ato = ato + sita.Length + 1
                Else
                    y1 = (ue.Length - sita.Length) * 7
                    x3 = xx + moji + 5
                    x1 = 0
                    x4 = 0
                    y3 = 0
                    ueue = 0
                    x2 = 0
                    For a = 0 To ue.Length - 1
                        If ue.Substring(a, 1) = "√" Then
                            g.DrawString("√", fnt, Brushes.Black, x3, yy - 12)
                            x4 = x3 + 15 + 5
                            x3 = x3 + 15 + 2
                            x1 = 6
                            ueue = 2
                        Else
                            If ue.Substring(a, 1) = "Æ" Then
                                g.DrawString("+", fnt, Brushes.Black, x3, yy - 14)
                                g.DrawString("-", fnt, Brushes.Black, x3, yy - 4)
                                x3 = x3 + 14
                            Else
                                g.DrawString(ue.Substring(a, 1), fnt, Brushes.Black, x3, yy - 12)
                                x3 = x3 + 14
                            End If
                            ' After a √, each + or - records x2 just left of that sign, so the
                            ' overbar stops at the last such sign; signs before the √ are ignored.
                            If x1 = 6 Then
                                If ue.Substring(a, 1) = "+" Or ue.Substring(a, 1) = "-" Then
                                    x2 = x3 + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    ' Trace for ue "√3+1" starting at S: √ sets x4 to S+20 and x3 to S+17, 3 moves
                    ' x3 to S+31, and + moves it to S+45 while setting x2 to S+36. 1 ends at S+59,
                    ' so y3 is S+64 and the bar spans S+20 to S+36, covering only the 3.
                    If x1 = 6 Then
                        y3 = x3 + 5
                        If y3 > x2 And x2 > 0 Then
                            g.DrawLine(pen1b, x4, yy - 11, x2, yy - 11)
                        Else
                            g.DrawLine(pen1b, x4, yy - 11, y3, yy - 11)
                        End If
                    End If
                    g.DrawString(sita, fnt, Brushes.Black, xx + moji + 5 + y1 + ueue, 23 + yy - 12)
                    y2 = ue.Length * 13 + 5
                    g.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + y2 + 7 + x1, 25 + yy - 12)
                    moji = moji + y2 + 7 + 5 + x1
                    ato = ato + ue.Length + 1
                End If

            Else
                ' Anything else is one character in the body font. One Shift_JIS byte means
                ' half-width (14 pixels, one unit); otherwise it is full-width (28 pixels, two
                ' units), with ° narrowed to 12 pixels.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + moji, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    moji = moji + 14
                    ato = ato + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        moji = moji + 12
                    Else
                        moji = moji + 28
                    End If
                    ato = ato + 2
                End If
            End If

            ' Wrap once su full-width characters' worth of units is used or the offset passes
            ' 27*su pixels; with su 15 that is 30 units or more than 405 pixels.
            If ato >= su * 2 Or moji > 27 * su Then
                ' Mid(st, 2, 1) is the next character, since the current one is still at the head.
                ' A following period or comma is drawn at the end of this line instead of starting
                ' the next. Appending a space and removing the head, with the loop's own Remove
                ' then taking the punctuation, consumes both without shortening st.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + moji, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x = moji
                ato = 0
                yy = yy + hen
                moji = 0
            End If
            ' Consume the character just handled; each token branch above has left its closing
            ' marker here.
            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Same markup and layout rules as gyou2, but drawing onto img3 through g3; the loader renders
    ''' with this one, so a grammar change has to be made in both.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim moji As Integer
        Dim ato As Integer
        Dim hen As Integer = 40
        yy = 12 + yy
        moji = 0
        ato = 0
        Dim x As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim x4 As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim y3 As Integer
        Dim ue As String
        Dim sita As String
        Dim shita As String
        Dim ueue As Integer
        Dim stleng As Integer = st.Length
        For i As Integer = 1 To stleng

            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + moji, yy - 6)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    moji = moji + 22
                Else
                    moji = moji + 15
                End If

                ato = ato + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fntt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 12
                ato = ato + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                ' The radical body is cut out and padded exactly as in gyou2, which keeps the
                ' loop's pass count valid.
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("&")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g3.DrawString("√", fnt, Brushes.Black, xx + moji + 3, yy)
                g3.DrawString(sita, fnt, Brushes.Black, xx + moji + 3 + 19, yy)
                moji = moji + sita.Length * 16 + 24
                ato = ato + sita.Length + 1
                g3.DrawLine(pen1b, xx + moji - sita.Length * 16, yy + 1, xx + moji, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("@")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g3.DrawString(sita, fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + sita.Length * 16
                ato = ato + sita.Length
            ElseIf Strings.Left(st, 1) = "§" Then
                st = st.Remove(0, 1) & "   "
                x = st.IndexOf("§")
                sita = Strings.Left(st, x)
                shita = ""
                For j = 1 To sita.Length + 2
                    shita = shita & " "
                Next
                st = st.Remove(0, x) & shita
                g3.DrawString(sita, fnt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + sita.Length * 16
                ato = ato + sita.Length
                g3.DrawArc(pen1b, xx + moji - sita.Length * 8 - 8, yy - 2, 24, 10, 185, 170)

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fnt, Brushes.Black, xx + moji + 3, yy - 2)
                g3.DrawString("-", fnt, Brushes.Black, xx + moji + 3, yy + 8)
                moji = moji + 17
                ato = ato + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fntt, Brushes.Black, xx + moji + 3, yy)
                moji = moji + 12
                ato = ato + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' Numerator runs up to / and denominator up to the next #; both markers have to be
                ' present, or IndexOf returns -1 and Strings.Left throws.
                st = st.Remove(0, 1) & " "
                x = st.IndexOf("/")
                ue = Strings.Left(st, x)
                st = st.Remove(0, x + 1) & "   　  "
                x = st.IndexOf("#")
                sita = Strings.Left(st, x)
                st = st.Remove(0, x) & "    　 "
                If ue = "0" Then
                    g3.DrawString("0", fnt, Brushes.Black, xx + moji, yy)
                    moji = moji + 15
                    ato = ato + 1
                ElseIf sita = "1" Then
                    g3.DrawString(ue, fnt, Brushes.Black, xx + moji, yy)
                    moji = moji + ue.Length * 15
                    ato = ato + ue.Length
                ElseIf ue.Length < sita.Length Then
                    y1 = (sita.Length - ue.Length) * 7
                    g3.DrawString(ue, fnt, Brushes.Black, xx + moji + 5 + y1, yy - 12)
                    g3.DrawString(sita, fnt, Brushes.Black, xx + moji + 5, 23 + yy - 12)
                    y2 = sita.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + y2 + 7, 25 + yy - 12)
                    moji = moji + y2 + 7 + 5
                    ato = ato + sita.Length + 1
                Else
                    y1 = (ue.Length - sita.Length) * 7
                    x3 = xx + moji + 5
                    x1 = 0
                    x4 = 0
                    y3 = 0
                    ueue = 0
                    x2 = 0
                    For a = 0 To ue.Length - 1
                        If ue.Substring(a, 1) = "√" Then
                            g3.DrawString("√", fnt, Brushes.Black, x3, yy - 12)
                            x4 = x3 + 15 + 5
                            x3 = x3 + 15 + 2
                            x1 = 6
                            ueue = 2
                        Else
                            If ue.Substring(a, 1) = "Æ" Then
                                g3.DrawString("+", fnt, Brushes.Black, x3, yy - 14)
                                g3.DrawString("-", fnt, Brushes.Black, x3, yy - 4)
                                x3 = x3 + 14
                            Else
                                g3.DrawString(ue.Substring(a, 1), fnt, Brushes.Black, x3, yy - 12)
                                x3 = x3 + 14
                            End If
                            If x1 = 6 Then
                                If ue.Substring(a, 1) = "+" Or ue.Substring(a, 1) = "-" Then
                                    x2 = x3 + 5 - 14
                                End If
                            End If
                        End If
                    Next
                    ' With a √ in the numerator, the overbar stops at the last sign recorded in x2
                    ' when one follows the radical; otherwise it runs 5 pixels past the numerator.
                    If x1 = 6 Then
                        y3 = x3 + 5
                        If y3 > x2 And x2 > 0 Then
                            g3.DrawLine(pen1b, x4, yy - 11, x2, yy - 11)
                        Else
                            g3.DrawLine(pen1b, x4, yy - 11, y3, yy - 11)
                        End If
                    End If
                    g3.DrawString(sita, fnt, Brushes.Black, xx + moji + 5 + y1 + ueue, 23 + yy - 12)
                    y2 = ue.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + moji + 5, 25 + yy - 12, xx + moji + y2 + 7 + x1, 25 + yy - 12)
                    moji = moji + y2 + 7 + 5 + x1
                    ato = ato + ue.Length + 1
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + moji, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    moji = moji + 14
                    ato = ato + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        moji = moji + 12
                    Else
                        moji = moji + 28
                    End If
                    ato = ato + 2
                End If
            End If
            ' Same wrap test as gyou2; the loader passes su 15 for items 1 to 5 and 20 for item 6.
            If ato >= su * 2 Or moji > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + moji, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                x = moji
                ato = 0
                yy = yy + hen
                moji = 0
            End If

            st = st.Remove(0, 1)
        Next
    End Sub
    ''' <summary>
    ''' Renders one expression, bb fugo soto√naka over sita, into img4 and stamps it onto img3 at
    ''' (xx, yy), returning its width in pixels. fugo picks the joining sign (1 +, 2 -, 3
    ''' plus-over-minus, 0 none), and a coefficient soto of 1 is not written.
    ''' </summary>
    Function ruto1(ByVal xx As Integer, ByVal yy As Integer, ByVal bb As Integer, ByVal fugo As Integer, ByVal soto As Integer, ByVal naka As Integer, ByVal sita As Integer) As Integer
        ' img4 is reused by every call, so it is cleared first.
        g4.FillRectangle(Brushes.White, 0, 0, 400, 50)
        Dim bbs As String
        Dim asoto As String = soto.ToString
        Dim bans As String
        Dim shita As String
        Dim moji As Integer = 0
        Dim y As Integer
        ' A radicand of 1 makes the surd just soto: it is folded into bb with the sign, bb/sita is
        ' reduced, and soto is set to 0 so only a number or plain fraction is drawn. For example,
        ' bb 4, fugo 2, soto 1, sita 6 gives bb 3, then gcd 3, then 1 over 2.
        If naka = 1 Then
            Select Case fugo
                Case 1
                    bb = bb + soto
                Case 2
                    bb = bb - soto
            End Select
            Dim gcd As Integer = 1
            ' Takes the largest common divisor from 1 to 100; when bb is 0 every A divides it, so
            ' sita is divided by its own largest divisor up to 100.
            For A = 1 To 100
                If bb Mod A = 0 And sita Mod A = 0 Then
                    gcd = A
                End If
            Next
            ' gcd divides both values, so the division is exact.
            bb = bb / gcd
            sita = sita / gcd
            If bb = 0 Then
                bbs = ""
            Else
                bbs = bb.ToString
            End If
            soto = 0
        End If
        ' A zero bb is written as nothing, so the drawn expression begins directly with the sign
        ' or the surd.
        If bb = 0 Then
            bbs = ""
        Else
            bbs = bb.ToString
        End If
        bans = naka.ToString
        shita = sita.ToString
        ' Denominator 1 puts everything on one line at y 13. Trace for bb 2, fugo 1, soto 3, naka
        ' 5: 2 ends at 14, + at 28 and 3 at 42, √ takes 17 to reach 59, and 5 gets an overbar from
        ' 64 to 78, which is returned.
        If sita = 1 Then
            g4.DrawString(bbs, fnt, Brushes.Black, 0, 13)
            moji = bbs.Length * 14
            ' With soto 0 only the integer is drawn and no sign follows it.
            If soto = 0 Then
                Select Case fugo
                    Case 0
                    Case 1
                        moji = bbs.Length * 14
                    Case 2
                        moji = bbs.Length * 14
                    Case 3
                End Select
            Else
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, moji, 13)
                        moji = moji + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, moji, 13)
                        moji = moji + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, moji, 10)
                        g4.DrawString("-", fnt, Brushes.Black, moji, 19)
                        moji = moji + 14
                End Select
                If soto = 1 Then
                    asoto = ""
                Else
                    asoto = soto.ToString
                    g4.DrawString(asoto, fnt, Brushes.Black, moji, 13)
                    moji = moji + asoto.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, moji, 13)
                moji = moji + 17
                g4.DrawString(bans, fnt, Brushes.Black, moji, 13)
                g4.DrawLine(pen1b, moji + 5, 14, moji + bans.Length * 14 + 5, 14)
                moji = moji + bans.Length * 14 + 5
            End If
        Else
            ' A fraction with no surd: the shorter of numerator and denominator is centred by 7
            ' pixels per missing character, and the bar sits at y 26.
            If soto = 0 Then
                If bbs.Length <= shita.Length Then
                    g4.DrawString(shita, fnt, Brushes.Black, 0, 25)
                    y = (shita.Length - bbs.Length) * 7
                    g4.DrawString(bbs, fnt, Brushes.Black, y, 0)
                    g4.DrawLine(pen1b, 3, 26, shita.Length * 14 + 3, 26)
                    moji = shita.Length * 14 + 1
                Else
                    y = (bbs.Length - shita.Length) * 7
                    g4.DrawString(bbs, fnt, Brushes.Black, 0, 0)
                    g4.DrawString(shita, fnt, Brushes.Black, y, 25)
                    g4.DrawLine(pen1b, 3, 26, bbs.Length * 14 + 3, 26)
                    moji = bbs.Length * 14 + 1
                End If


            Else

                ' A fraction with a surd numerator: the numerator row sits at y 0, its bar spans
                ' from 3 to the end of the radicand plus 2, and the denominator is centred under
                ' that span; the / yields a Double that is rounded back into y.
                g4.DrawString(bbs, fnt, Brushes.Black, 0, 0)
                moji = bbs.Length * 14
                Select Case fugo
                    Case 0
                    Case 1
                        g4.DrawString("+", fnt, Brushes.Black, moji, 0)
                        moji = moji + 14
                    Case 2
                        g4.DrawString("-", fnt, Brushes.Black, moji, 0)
                        moji = moji + 14
                    Case 3
                        g4.DrawString("+", fnt, Brushes.Black, moji, -3)
                        g4.DrawString("-", fnt, Brushes.Black, moji, 6)
                        moji = moji + 14
                End Select
                If soto = 1 Then
                    asoto = ""
                Else
                    asoto = soto.ToString
                    g4.DrawString(asoto, fnt, Brushes.Black, moji, 0)
                    moji = moji + asoto.Length * 14
                End If
                g4.DrawString("√", fnt, Brushes.Black, moji, 0)
                moji = moji + 17
                g4.DrawString(bans, fnt, Brushes.Black, moji, 0)
                g4.DrawLine(pen1b, moji + 5, 1, moji + bans.Length * 14 + 5, 1)
                g4.DrawLine(pen1b, 3, 26, moji + bans.Length * 14 + 5 + 2, 26)
                y = (moji + bans.Length * 14 + 5 + 2 - 3 - shita.Length * 14) / 2
                g4.DrawString(shita, fnt, Brushes.Black, y, 25)
                moji = moji + bans.Length * 14 + 7
            End If
        End If
        ' With bb 0, fugo 0, naka 1 and sita 1 nothing has been drawn yet, so asoto, still the
        ' original soto text from the start, is drawn; soto 5 draws 5 and returns 14.
        If bb = 0 And fugo = 0 And naka = 1 And sita = 1 Then
            g4.DrawString(asoto, fnt, Brushes.Black, 0, 13)
            moji = asoto.Length * 14
        End If
        ' img4 is copied at its own 400×50 size, so its white background covers whatever lies
        ' beneath on img3.
        g3.DrawImage(img4, xx, yy, 400, 50)
        Return moji
    End Function

    ''' <summary>
    ''' Each item gets a full-width number label with its string laid out 50 pixels to the right, on
    ''' rows at y 20 and y 70.
    ''' </summary>
    Private Sub Form53_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim y As Integer
        ' Copies answers 1 to 20 from Form51; the items below read them by fixed index.
        For a = 1 To 20
            monkota(a) = Form51.monkota(a)
            monkotas(a) = Form51.monkotas(a)
        Next
        ' A new Bitmap starts transparent, so img3 is filled white before drawing.
        g3.FillRectangle(Brushes.White, 0, 0, img3.Width, img3.Height)
        y = 20
        g3.DrawString("１．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, monkotas(1), 15)

        g3.DrawString("２．", fnt, Brushes.Black, 400, y)
        gyou23(450, y - 13, monkotas(2), 15)

        g3.DrawString("３．", fnt, Brushes.Black, 700, y)
        ' Items 3 to 5 are lengths: @cm@ prints the unit verbatim in the body font, and items 3
        ' and 4 are prefixed with x=.
        gyou23(750, y - 13, "x=" & monkotas(3) & "@cm@", 15)
        y = 70
        g3.DrawString("４．", fnt, Brushes.Black, 0, y)
        gyou23(50, y - 13, "x=" & monkotas(4) & "@cm@", 15)

        g3.DrawString("５．", fnt, Brushes.Black, 200, y)
        gyou23(250, y - 13, monkotas(5) & "@cm@", 15)

        g3.DrawString("６．", fnt, Brushes.Black, 450, y)
        ' Item 6 joins answers 6 and 7 into one string and allows 20 full-width characters per
        ' line.
        gyou23(500, y - 13, monkotas(6) & monkotas(7), 20)

        ' Scales the 1000×800 layout into 600×600 on img, squeezing it more horizontally than
        ' vertically; the rest of img stays as created.
        g.DrawImage(img3, 0, 0, 600, 600)
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Offers to copy the displayed image; the True argument keeps the data on the clipboard after
    ''' the application exits.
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
                    Clipboard.SetDataObject(.Image, True)

                End If

            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
