''' <summary>
''' Hint window that Form31's ヒント opens for problem 6, and Form51's too; PictureBox1 shows the hint picture from Form35.resx.
''' </summary>
Public Class Form35
End Class
