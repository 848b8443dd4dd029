''' <summary>
''' Hint window that Form41's ヒント opens for problem 3, with Form47, and Form51's too; PictureBox1 shows the hint picture from Form46.resx.
''' </summary>
Public Class Form46
End Class
