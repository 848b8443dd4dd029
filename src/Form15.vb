''' <summary>
''' Hint window that Form11's ヒント opens; PictureBox1 shows the hint picture from Form15.resx.
''' </summary>
Public Class Form15
End Class
