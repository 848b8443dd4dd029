''' <summary>
''' Hint window that Form41's ヒント opens for problem 3, with Form46; PictureBox1 shows the hint picture from Form47.resx.
''' </summary>
Public Class Form47
End Class
