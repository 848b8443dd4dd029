''' <summary>
''' The jobs every drill window has, run through the program's own forms: the drills share their
''' buttons (問題1–6 are Button1–6, 答え Button7, 6題印刷 Button8, ヒント Button9), PictureBox1
''' for the figure and PictureBox3 for the answer.
''' </summary>
Friend Module Drills
    Sub Click(f As Form, name As String)
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    Function Picture(f As Form, name As String) As Image
        Return CType(f.Controls(name), PictureBox).Image
    End Function

    Sub MenuOpens(button As String, drill As Func(Of Form))
        Run(Sub()
                My.Forms.Form1.Show()
                Click(My.Forms.Form1, button)
                Assert.True(drill().Visible)
            End Sub)
    End Sub

    ''' <summary>
    ''' The problem sets monnum, draws its figure and fills its own answer slots, each in the form
    ''' that answer takes, and no others.
    ''' </summary>
    Sub ProblemFills(drill As Func(Of Form), problem As Integer, slots As Integer(), answer As Func(Of String, Boolean))
        Run(Sub()
                Dim f As Object = drill()
                f.Show()
                Click(f, "Button" & problem)
                Assert.Equal(problem, CInt(f.monnum))
                For s = 1 To 20
                    If slots.Contains(s) Then
                        Assert.True(answer(CStr(f.monkotas(s))), CStr(f.monkotas(s)))
                    Else
                        Assert.Null(f.monkotas(s))
                    End If
                Next
                Assert.True(Dark(Picture(f, "PictureBox1"), New Rectangle(0, 0, 600, 600)) > 0)
            End Sub)
    End Sub

    ''' <summary>
    ''' Before any problem nothing is drawn; after one, its answer fills lines lines at 40 px
    ''' spacing, and the line below stays empty.
    ''' </summary>
    Sub AnswerDraws(drill As Func(Of Form), problem As Integer, lines As Integer)
        Run(Sub()
                Dim f = drill()
                f.Show()
                Click(f, "Button7")
                Assert.Equal(0, Dark(Picture(f, "PictureBox3"), New Rectangle(0, 0, 245, 246)))
                Click(f, "Button" & problem)
                Click(f, "Button7")
                For k = 1 To lines
                    Assert.True(Dark(Picture(f, "PictureBox3"), New Rectangle(0, 5 + 40 * k, 245, 35)) > 0)
                Next
                Assert.Equal(0, Dark(Picture(f, "PictureBox3"), New Rectangle(0, 5 + 40 * (lines + 1), 245, 35)))
            End Sub)
    End Sub

    ''' <summary>
    ''' ヒント after the problem opens each of the hint windows, showing its picture.
    ''' </summary>
    Sub HintOpens(drill As Func(Of Form), problem As Integer, ParamArray hints() As Func(Of Form))
        Run(Sub()
                Dim f = drill()
                f.Show()
                Click(f, "Button" & problem)
                Click(f, "Button9")
                For Each hint In hints
                    Assert.True(hint().Visible)
                    Assert.NotNull(Picture(hint(), "PictureBox1"))
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' 6題印刷 draws the six problems on the canvas, shows it on the problem sheet, and the answer
    ''' sheet copies the drill's answers and draws one in each of its six places.
    ''' </summary>
    Sub SheetsShow(drill As Func(Of Form), problems As Func(Of Form), answers As Func(Of Form), slots As Integer, places As Point())
        Run(Sub()
                Dim f As Object = drill()
                f.Show()
                Click(f, "Button8")
                Assert.Equal(6, CInt(f.monnum))
                Assert.True(problems().Visible)
                Assert.Same(f.canvas, Picture(problems(), "PictureBox1"))
                For Each x In {25, 675}
                    For Each y In {0, 645, 1290}
                        Assert.True(Dark(f.canvas, New Rectangle(x, y, 600, 80)) > 0)
                    Next
                Next
                Dim sheet = answers()
                Assert.True(sheet.Visible)
                Dim copied = Field(Of String())(sheet, "monkotas")
                For s = 1 To slots
                    Assert.Equal(CStr(f.monkotas(s)), copied(s))
                Next
                For Each place In places
                    Assert.True(Dark(Picture(sheet, "PictureBox1"), New Rectangle(place, New Size(60, 30))) > 0)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Closing the drill closes the sheets and every hint window it opened, for each problem.
    ''' </summary>
    Sub ClosingCloses(drill As Func(Of Form), ParamArray windows() As Func(Of Form))
        Run(Sub()
                Dim f = drill()
                f.Show()
                Click(f, "Button8")
                For problem = 1 To 6
                    Click(f, "Button" & problem)
                    Click(f, "Button9")
                Next
                Dim opened = windows.Select(Function(w) w()).ToList()
                Assert.All(opened, Sub(w) Assert.True(w.Visible))
                f.Close()
                Assert.All(opened, Sub(w) Assert.True(w.IsDisposed))
            End Sub)
    End Sub

    ''' <summary>
    ''' The answer sheet captures its picture as shown, and 印刷 on either sheet reaches the print
    ''' dialog and shows the button again afterwards.
    ''' </summary>
    Sub SheetsPrint(drill As Func(Of Form), problems As Func(Of Form), answers As Func(Of Form))
        Run(Sub()
                Dim f = drill()
                f.Show()
                Click(f, "Button8")
                Dim sheet As Object = answers()
                sheet.Refresh()
                Application.DoEvents()
                Dim box = CType(sheet.Controls("PictureBox1"), PictureBox)
                Using shot As Bitmap = sheet.CaptureControl(box)
                    Assert.Equal(box.ClientSize, shot.Size)
                    Assert.True(Dark(shot, New Rectangle(0, 0, 600, 93)) > 0)
                End Using
                For Each s In {answers(), problems()}
                    Assert.Contains("Print", Assert.Single(Answering(Sub() Click(s, "Button1"), DialogResult.Cancel)))
                    Assert.True(s.Controls("Button1").Visible)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' ruto1 folds a root of 1 into the whole number, so 2 + √1 and 5 - √1 over 1 are each drawn
    ''' as one digit, 14 px wide.
    ''' </summary>
    Sub RootOfOneFoldsIntoOneDigit(form As Func(Of Form))
        Run(Sub()
                Dim f As Object = form()
                For Each whole In {2, 5}
                    Assert.Equal(14, CInt(f.ruto1(0, 0, whole, If(whole = 2, 1, 2), 1, 1, 1)))
                    Assert.Equal(0, Dark(Field(Of Bitmap)(f, "img4"), New Rectangle(20, 0, 380, 50)))
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' A click on the figure asks first: Yes copies it and says so in a second message, No stops.
    ''' (Mono's clipboard keeps no object that SetDataObject is handed, so the copy is not read back.)
    ''' </summary>
    Sub ClickCopies(drill As Func(Of Form))
        Run(Sub()
                Dim f = drill()
                f.Show()
                Click(f, "Button1")
                Dim box = f.Controls("PictureBox1")
                Dim handler = f.GetType().GetMethod("PictureBox1_MouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim clickFigure = Sub() handler.Invoke(f, {box, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
                Assert.Single(Answering(clickFigure, DialogResult.No, DialogResult.OK))
                Assert.Equal(2, Answering(clickFigure, DialogResult.Yes, DialogResult.OK).Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' The whole numbers of a ratio or fraction answer share no factor.
    ''' </summary>
    Sub AssertLowestTerms(answer As String)
        Dim terms = Text.RegularExpressions.Regex.Matches(answer, "\d+").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) Integer.Parse(m.Value)).ToList()
        For p = 2 To If(terms.Count > 1, terms.Min(), 1)
            Assert.False(terms.All(Function(t) t Mod p = 0), answer)
        Next
    End Sub
End Module
