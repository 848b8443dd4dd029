''' <summary>
''' Hint window that Form51's ヒント opens for problem 6, and Form61's too; PictureBox1 shows the hint picture from Form54.resx.
''' </summary>
Public Class Form54
End Class
