' Prints the sheet window exactly as it appears on screen. 印刷 hides itself, turns the background
' white and repaints. PrintForm then has CaptureControl copy the form's client-area pixels into
' memoryImage with BitBlt, shows a print dialog and, on OK, prints that bitmap on one page.
' memoryImage is the state that PrintForm and the PrintPage handler share, so it must be set
' before Print runs and is disposed only after Print returns.
Imports System.Drawing.Printing
''' <summary>
''' The problem sheet: Form41's 6題印刷 puts its 1300 × 1935 canvas into PictureBox1, which shows it
''' whole, scaled; 印刷 prints the window.
''' </summary>
Public Class Form42

    ''' <summary>
    ''' Holds the captured bitmap only during a PrintForm call; it is assigned before printing and
    ''' disposed at the end, whether or not the user printed.
    ''' </summary>
    Private memoryImage As Bitmap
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
        ' A Graphics on the new bitmap supplies BitBlt's destination device context, while the
        ' source context comes from the control's on-screen Graphics.
        Dim memoryGraphics As Graphics = Graphics.FromImage(bmp)

        ' デバイスコンテキストを取得する
        Dim dc1 As IntPtr = g2.GetHdc()
        Dim dc2 As IntPtr = memoryGraphics.GetHdc()

        ' Bitmapに描画する
        BitBlt(dc2, 0, 0, bmp.Width, bmp.Height, dc1, 0, 0, SRCCOPY)

        ' デバイスコンテキストを解放する
        g2.ReleaseHdc(dc1)
        memoryGraphics.ReleaseHdc(dc2)

        ' リソースを解放する
        memoryGraphics.Dispose()
        g2.Dispose()

        ' The caller owns and must dispose the returned bitmap; PrintForm does so after printing.
        Return bmp
    End Function 'CaptureControl

    'デバイスコンテキストをコピーする
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, _
        ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
        ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    Private Const SRCCOPY As Integer = &HCC0020

    ''' <summary>
    ''' Draws the single captured bitmap with its top-left corner at 75, 75 and never sets
    ''' HasMorePages, so each job is one page.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' Bitmapをページ上に描画する
        e.Graphics.DrawImage(memoryImage, 75, 75)
    End Sub 'PrintDocument1_PrintPage

    ''' <summary>
    ''' Order matters: Refresh repaints at once, so the hidden button and white background are on
    ''' screen before CaptureControl copies the screen pixels; without it the capture can still show
    ''' the button and grey background.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button1.Hide()
        BackColor = Color.White
        Refresh()
        PrintForm(Me)
        ' Restores the normal look after PrintForm returns, whether the dialog was accepted or
        ' cancelled.
        BackColor = SystemColors.Control
        Button1.Show()
    End Sub
End Class
