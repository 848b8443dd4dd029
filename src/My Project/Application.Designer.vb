Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The menu Form1 is the main form; closing it ends the program.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.平行線比.Form1
        End Sub
    End Class
End Namespace
