''' <summary>
''' Hint window that Form61's ヒント opens for problem 4; PictureBox1 shows the hint picture from Form65.resx.
''' </summary>
Public Class Form65
End Class
