''' <summary>
''' Hint window that Form41's ヒント opens for problem 1; PictureBox1 shows the hint picture from Form44.resx.
''' </summary>
Public Class Form44
End Class
