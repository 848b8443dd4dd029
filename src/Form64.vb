''' <summary>
''' Hint window that Form61's ヒント opens for problem 2; PictureBox1 shows the hint picture from Form64.resx.
''' </summary>
Public Class Form64
End Class
