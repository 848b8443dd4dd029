''' <summary>
''' Hint window that Form11's ヒント opens; PictureBox1 shows the hint picture from Form16.resx.
''' </summary>
Public Class Form16
End Class
