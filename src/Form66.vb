''' <summary>
''' Hint window that Form61's ヒント opens for problem 6; PictureBox1 shows the hint picture from Form66.resx.
''' </summary>
Public Class Form66
End Class
