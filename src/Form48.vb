''' <summary>
''' Hint window that Form41's ヒント opens for problem 4, with Form49; PictureBox1 shows the hint picture from Form48.resx.
''' </summary>
Public Class Form48
End Class
