Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' The program keeps its default instances (My.Forms) per thread, so every test runs its forms on
''' this one STA thread, in turn.
''' </summary>
Friend Module Ui
    Private ReadOnly work As New BlockingCollection(Of Action)()
    Private ReadOnly worker As Thread = StartWorker()

    Private Function StartWorker() As Thread
        Dim t As New Thread(Sub()
                                For Each job In work.GetConsumingEnumerable()
                                    job()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Runs body on the forms thread, closing every window it left open, and rethrows what it threw.
    ''' </summary>
    Sub Run(body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                             f.Close()
                         Next
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>
    ''' Clicks while a timer answers each modal window that opens, in turn, with the given results;
    ''' returns the type and title of each window answered.
    ''' </summary>
    Function Answering(click As Action, ParamArray answers() As DialogResult) As List(Of String)
        Dim seen As New List(Of String)
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                       If f.Modal AndAlso seen.Count < answers.Length Then
                                           f.DialogResult = answers(seen.Count)
                                           seen.Add(f.GetType().Name & " " & f.Text)
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            click()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' A private field of a form, such as the monkotas an answer sheet copied.
    ''' </summary>
    Function Field(Of T)(owner As Object, name As String) As T
        Return CType(owner.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' Counts the pixels darker than mid grey in a rectangle of a picture.
    ''' </summary>
    Function Dark(picture As Image, area As Rectangle) As Integer
        Dim bmp As Bitmap = CType(picture, Bitmap)
        Dim n As Integer = 0
        For x = area.Left To area.Right - 1
            For y = area.Top To area.Bottom - 1
                Dim c = bmp.GetPixel(x, y)
                If c.A > 128 AndAlso c.GetBrightness() < 0.5 Then n += 1
            Next
        Next
        Return n
    End Function
End Module
