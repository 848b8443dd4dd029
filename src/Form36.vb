''' <summary>
''' Hint window that Form41's ヒント opens for problems 5 and 6, and Form51's and Form61's too; PictureBox1 shows the hint picture from Form36.resx.
''' </summary>
Public Class Form36
End Class
