''' <summary>
''' Hint window that Form41's ヒント opens for problem 4, with Form48; PictureBox1 shows the hint picture from Form49.resx.
''' </summary>
Public Class Form49
End Class
