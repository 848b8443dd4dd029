''' <summary>
''' Hint window that Form31's ヒント opens for problems 1–5; PictureBox1 shows the hint picture from Form34.resx.
''' </summary>
Public Class Form34
End Class
