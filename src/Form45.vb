''' <summary>
''' Hint window that Form41's ヒント opens for problem 2; PictureBox1 shows the hint picture from Form45.resx.
''' </summary>
Public Class Form45
End Class
