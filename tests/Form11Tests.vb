''' <summary>
''' The Form11 drill as the menu opens it, with its sheets and hint windows, then the rules its
''' problems rest on.
''' </summary>
Public Class Form11Tests
    <Fact>
    Sub MenuOpensForm11()
        Run(Sub()
                My.Forms.Form1.Show()
                My.Forms.Form1.Button1.PerformClick()
                Assert.True(My.Forms.Form11.Visible)
            End Sub)
    End Sub

    ''' <summary>
    ''' Problems 1–4 answer in slots 1–4, problem 5 in 5 and 6, problem 6 in 7 and 8.
    ''' </summary>
    <Theory>
    <InlineData(1, 1, 1), InlineData(2, 2, 2), InlineData(3, 3, 3), InlineData(4, 4, 4), InlineData(5, 5, 6), InlineData(6, 7, 8)>
    Sub EachProblemFillsItsAnswerSlotsAndMonnum(problem As Integer, first As Integer, last As Integer)
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                CType(f.Controls("Button" & problem), Button).PerformClick()
                Assert.Equal(problem, f.monnum)
                For s = 1 To 8
                    If s >= first And s <= last Then
                        Assert.True(Integer.Parse(f.monkotas(s)) > 0)
                    Else
                        Assert.Null(f.monkotas(s))
                    End If
                Next
                Assert.True(Dark(f.PictureBox1.Image, New Rectangle(0, 0, 600, 600)) > 0)
            End Sub)
    End Sub

    ''' <summary>
    ''' Before any problem monnum is 0 and nothing is drawn; problem 5 has a second line, y=, that
    ''' problem 1 has not.
    ''' </summary>
    <Fact>
    Sub AnswerDrawsTheAnswerLinesOfTheProblemShown()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                Dim firstLine As New Rectangle(0, 45, 245, 35)
                Dim secondLine As New Rectangle(0, 85, 245, 35)
                f.Button7.PerformClick()
                Assert.Equal(0, Dark(f.PictureBox3.Image, New Rectangle(0, 0, 245, 246)))
                f.Button1.PerformClick()
                f.Button7.PerformClick()
                Assert.True(Dark(f.PictureBox3.Image, firstLine) > 0)
                Assert.Equal(0, Dark(f.PictureBox3.Image, secondLine))
                f.Button5.PerformClick()
                f.Button7.PerformClick()
                Assert.True(Dark(f.PictureBox3.Image, secondLine) > 0)
            End Sub)
    End Sub

    <Fact>
    Sub HintOpensForm15AndForm16WithTheirPictures()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                f.Button9.PerformClick()
                Assert.True(My.Forms.Form15.Visible)
                Assert.NotNull(My.Forms.Form15.PictureBox1.Image)
                Assert.True(My.Forms.Form16.Visible)
                Assert.NotNull(My.Forms.Form16.PictureBox1.Image)
            End Sub)
    End Sub

    <Fact>
    Sub SixProblemSheetShowsTheCanvasAndTheAnswerSheetForm11sAnswers()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                f.Button8.PerformClick()
                Assert.Equal(6, f.monnum)
                Assert.True(My.Forms.Form12.Visible)
                Assert.Same(f.canvas, My.Forms.Form12.PictureBox1.Image)
                For Each x In {25, 675}
                    For Each y In {0, 645, 1290}
                        Assert.True(Dark(f.canvas, New Rectangle(x, y, 600, 80)) > 0)
                    Next
                Next
                Dim sheet = My.Forms.Form13
                Assert.True(sheet.Visible)
                Dim copied = Field(Of String())(sheet, "monkotas")
                For s = 1 To 8
                    Assert.Equal(f.monkotas(s), copied(s))
                Next
                ' Row 1 holds answers 1–3 and row 2 answers 4–6, each cell 0.6 × its place on img3.
                For Each cell In {0, 180, 360}
                    Assert.True(Dark(sheet.PictureBox1.Image, New Rectangle(cell, 10, 150, 30)) > 0)
                    Assert.True(Dark(sheet.PictureBox1.Image, New Rectangle(cell, 48, 150, 30)) > 0)
                Next
            End Sub)
    End Sub

    <Fact>
    Sub ClosingForm11ClosesItsSheetsAndHints()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                f.Button8.PerformClick()
                f.Button9.PerformClick()
                Dim opened As Form() = {My.Forms.Form12, My.Forms.Form13, My.Forms.Form15, My.Forms.Form16}
                f.Close()
                Assert.All(opened, Sub(w) Assert.True(w.IsDisposed))
            End Sub)
    End Sub

    <Fact>
    Sub SheetsCaptureTheirPictureAndReachThePrintDialog()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                f.Button8.PerformClick()
                Dim sheet = My.Forms.Form13
                sheet.Refresh()
                Application.DoEvents()
                Using shot = sheet.CaptureControl(sheet.PictureBox1)
                    Assert.Equal(sheet.PictureBox1.ClientSize, shot.Size)
                    Assert.True(Dark(shot, New Rectangle(0, 0, 600, 93)) > 0)
                End Using
                Assert.Contains("Print", Assert.Single(Answering(Sub() sheet.Button1.PerformClick(), DialogResult.Cancel)))
                Assert.True(sheet.Button1.Visible)
                Assert.Contains("Print", Assert.Single(Answering(Sub() My.Forms.Form12.Button1.PerformClick(), DialogResult.Cancel)))
            End Sub)
    End Sub

    ''' <summary>
    ''' Yes copies the figure and says so in a second message; No stops after the question. (Mono's
    ''' clipboard keeps no object that SetDataObject is handed, so the copy itself is not read back.)
    ''' </summary>
    <Fact>
    Sub ClickOnTheFigureCopiesItOnlyWhenAskedTo()
        Run(Sub()
                Dim f = My.Forms.Form11
                f.Show()
                f.Button1.PerformClick()
                Dim click = Sub() GetType(Form11).GetMethod("PictureBox1_MouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(f, {f.PictureBox1, New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
                Assert.Single(Answering(click, DialogResult.No, DialogResult.OK))
                Assert.Equal(2, Answering(click, DialogResult.Yes, DialogResult.OK).Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' Kouten: the crossing of two lines, rounded to whole pixels; parallel lines have none.
    ''' </summary>
    <Fact>
    Sub KoutenFindsWhereTwoLinesCross()
        Run(Sub()
                Dim f As New Form11()
                Assert.Equal({0, 113, 130}, f.Kouten(100, 100, 300, 560, 80, 130, 550, 130))
                Assert.Equal({0, 50, 50}, f.Kouten(0, 0, 100, 100, 0, 100, 100, 0))
                Assert.Throws(Of OverflowException)(Function() f.Kouten(0, 0, 100, 0, 0, 50, 100, 50))
            End Sub)
    End Sub

    ''' <summary>
    ''' Entyou goes on past the second point, or back toward the first for a negative distance;
    ''' Tenkaiten turns clockwise on screen; twoone drops a perpendicular from C onto AB.
    ''' </summary>
    <Fact>
    Sub PointsAlongTurnedAndDroppedOntoLines()
        Run(Sub()
                Dim f As New Form11()
                Assert.Equal({0, 15, 0}, f.Entyou(0, 0, 10, 0, 5))
                Assert.Equal({0, 5, 0}, f.Entyou(0, 0, 10, 0, -5))
                Assert.Equal({0, 0, 15}, f.Entyou(0, 0, 0, 10, 5))
                Assert.Equal({0, 100, 110}, f.Tenkaiten(100, 100, 110, 100, 90))
                Assert.Equal({0, 90, 100}, f.Tenkaiten(100, 100, 110, 100, 180))
                Assert.Equal({0, 4, 0}, f.twoone(0, 0, 10, 0, 4, 7, 0))
                Assert.Equal({0, 5, 5}, f.twoone(0, 0, 10, 10, 0, 10, 0))
            End Sub)
    End Sub

    ''' <summary>
    ''' gyou2's markup: "#a/b#" stacks a fraction over a bar, a denominator of 1 leaves the plain
    ''' number, and "&amp;n&amp;" draws a root with its overline.
    ''' </summary>
    <Fact>
    Sub Gyou2DrawsFractionBarsAndRootOverlines()
        Run(Sub()
                Dim f As New Form11()
                Dim img = Field(Of Bitmap)(f, "img")
                ' Drawn at y 100: the fraction bar lies at y 125 from x 105 to 125.
                f.gyou2(100, 100, "#3/4#", 20)
                Assert.Equal(21, Dark(img, New Rectangle(105, 125, 21, 1)))
                f.gyou2(300, 100, "#3/1#", 20)
                Assert.True(Dark(img, New Rectangle(305, 125, 21, 1)) < 10)
                ' The root of one digit ends 40 px on, its overline over the last 16 at y 113.
                f.gyou2(100, 300, "&5&", 20)
                Assert.Equal(17, Dark(img, New Rectangle(124, 313, 17, 1)))
            End Sub)
    End Sub
End Class
