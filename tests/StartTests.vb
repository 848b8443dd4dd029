Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' The program starts on the menu Form1, and closing it ends the program.
''' </summary>
Public Class StartTests
    <Fact>
    Sub TheMenuIsTheMainFormAndClosingItEndsTheProgram()
        Run(Sub()
                Dim app = My.Application
                Dim hidden = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                ' OnCreateMainForm is protected, so it is invoked by reflection; it assigns
                ' MainForm the way startup does, without calling Run or starting a message loop.
                GetType(WindowsFormsApplicationBase).GetMethod("OnCreateMainForm", hidden).Invoke(app, Nothing)
                ' Both reads happen on the Run thread, so My.Forms.Form1 here is the same
                ' per-thread default instance that OnCreateMainForm assigned.
                Assert.Same(My.Forms.Form1, GetType(WindowsFormsApplicationBase).GetProperty("MainForm", hidden).GetValue(app))
                Assert.Equal(ShutdownMode.AfterMainFormCloses, GetType(WindowsFormsApplicationBase).GetProperty("ShutdownStyle", hidden).GetValue(app))
            End Sub)
    End Sub
End Class
