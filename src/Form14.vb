''' <summary>
''' Hint window that Form21's, Form51's and Form61's ヒント opens; PictureBox1 shows the hint picture from Form14.resx.
''' </summary>
Public Class Form14
End Class
