'Each test starts the program anew with its own start-up code, without the message loop.
Public Class QuizTests
    ''' <summary>
    ''' The test framework makes a new instance for each test, so every test runs against freshly
    ''' created windows and objects.
    ''' </summary>
    Public Sub New()
        Zapusk()
    End Sub

    Private Function Tekst(imya As String) As String
        Return RunProj.GetObjFromUniqName(imya).Text
    End Function

    Private Function OtvetyVkliucheny() As Boolean
        Return Окно10Кнопка10.Enabled OrElse Окно10Кнопка20.Enabled OrElse Окно10Кнопка30.Enabled
    End Function

    'Raises a control's own event as a mouse click on it would, e.g. OnClick or OnLinkClicked
    Private Sub Podnyat(control As Control, metod As String, e As EventArgs)
        ' This calls the protected On... method through reflection, the same method a real click
        ' or link click goes through, so subscribers run as they would.
        control.GetType().GetMethod(metod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub StartUpShowsQuizWindowAndFillsTableFromQuestionFile()
        Assert.True(Окно10Окно10.Visible)
        Assert.False(Окно20Окно20.Visible)
        Dim fail = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Рисунки", "1"))
        ' Equality requires the question file to hold exactly the text the Rows getter builds:
        ' tab-separated cells, CRLF between rows and no trailing newline.
        Assert.Equal(fail, RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rows)
        Assert.Equal(3, RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rowscount)
    End Sub

    <Fact>
    Public Sub StartShowsQuestionAndAnswersTellRightFromWrong()
        Окно10Старт0.PerformClick()
        Assert.Equal("Столица Франции?", Окно10Текстовый_документ10.Text)
        Assert.Equal({"Лондон", "Париж", "Берлин"}, {Окно10Кнопка10.Text, Окно10Кнопка20.Text, Окно10Кнопка30.Text})
        Assert.Equal("Вопрос№ 1", Tekst("Окно1.Надпись1"))
        Окно10Кнопка20.PerformClick()
        Assert.Equal("Верю", Tekst("Окно1.Надпись2"))
        ' The test expects answering to disable all three answer buttons until Start is clicked
        ' again.
        Assert.False(OtvetyVkliucheny())

        Окно10Старт0.PerformClick()
        Assert.True(OtvetyVkliucheny())
        Окно10Кнопка30.PerformClick()
        Assert.Equal("Не верю", Tekst("Окно1.Надпись2"))
        Assert.False(OtvetyVkliucheny())
    End Sub

    <Fact>
    Public Sub NextAndPreviousStopAtRowCountAndAtZero()
        Assert.False(Окно10Кнопка60.Enabled)
        ' Three clicks take Память1 from 0 to 3. There 3 < 3 fails and Кнопка5 is disabled, so the
        ' fourth PerformClick does nothing and the label stays at 3.
        For i = 1 To 4
            Окно10Кнопка50.PerformClick()
        Next
        Assert.Equal("Вопрос№ 3", Tekst("Окно1.Надпись1"))
        Assert.False(Окно10Кнопка50.Enabled)
        Assert.True(Окно10Кнопка60.Enabled)

        'Past the last question the cells read as empty text
        Окно10Старт0.PerformClick()
        Окно10Старт0.PerformClick()
        Assert.Equal("", Окно10Текстовый_документ10.Text)
        ' Start is never disabled, so it reads rows 3 and 4, both past the table and empty, and
        ' moves the counter to 5.
        Assert.Equal("Вопрос№ 5", Tekst("Окно1.Надпись1"))

        ' Back goes from 5 to 0 in five clicks; at 0 Кнопка6 is disabled, so the sixth click does
        ' nothing.
        For i = 1 To 6
            Окно10Кнопка60.PerformClick()
        Next
        Assert.Equal("Вопрос№ 0", Tekst("Окно1.Надпись1"))
        Assert.False(Окно10Кнопка60.Enabled)
        Assert.False(OtvetyVkliucheny())
        Assert.True(Окно10Кнопка50.Enabled)
    End Sub

    <Fact>
    Public Sub ChangeOfMemory2ShowsQuestionToGoTo()
        RunProj.GetObjFromUniqName("Окно1.Память2").Props.Value = "2"
        Assert.Equal("Перейти к вопросу № 2", Tekst("Окно1.Надпись3"))
    End Sub

    <Fact>
    Public Sub SavedTableIsLoadedOnNextStart()
        Dim put = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Рисунки", "1")
        Dim bylo = IO.File.ReadAllBytes(put)
        ' The original bytes are written back in Finally, so the question file is unchanged for
        ' other tests even if an assert fails.
        Try
            Dim tablica As runT = RunProj.GetObjFromUniqName("Окно2.Таблица1")
            tablica.Rows(0).Cells(0).Value = "Столица Италии?"
            tablica.Rows.Add("Два плюс два?", "3", "4", "5", "2")
            Окно20Окно20.Show()
            Окно20Кнопка10.PerformClick()
            Assert.Equal(tablica.Props.Rows, RunProj.GetObjFromUniqName("_Полезные объекты._Файлы и папки").Props.Openfile("\Рисунки\1", "по умолчанию"))

            ' A second Zapusk rebuilds every object and reloads the table from the saved file: the
            ' three rows plus the added one.
            Zapusk()
            Assert.Equal(4, RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rowscount)
            Окно10Старт0.PerformClick()
            Assert.Equal("Столица Италии?", Окно10Текстовый_документ10.Text)
        Finally
            IO.File.WriteAllBytes(put, bylo)
        End Try
    End Sub

    <Fact>
    Public Sub ClickOnQuestionWithoutCtrlHidesEditor()
        Окно20Окно20.Show()
        ' With no key held, the test expects a click on the question text to hide Окно2.
        Podnyat(Окно10Текстовый_документ10, "OnClick", EventArgs.Empty)
        Assert.False(Окно20Окно20.Visible)
    End Sub

    <Fact>
    Public Sub ClosingEditorHidesItUnlessForbidClose()
        Окно20Окно20.Show()
        Окно20Окно20.Close()
        Assert.False(Окно20Окно20.Visible)
        ' The test expects Close to hide Окно2 without disposing it, and ForbidClose "Да" to keep
        ' it shown.
        Assert.False(Окно20Окно20.IsDisposed)

        Окно20Окно20.Show()
        Окно20Окно20.Props.ForbidClose = "Да"
        Окно20Окно20.Close()
        Assert.True(Окно20Окно20.Visible)
    End Sub

    <Fact>
    Public Sub ClosingQuizWindowEndsProgramWithEditorShown()
        Окно20Окно20.Show()
        Окно10Окно10.Close()
        Assert.True(Окно10Окно10.IsDisposed)
        ' Closing Окно1 is expected to dispose it, set proj.isCLOSING and hide the editor too.
        Assert.True(proj.isCLOSING)
        Assert.False(Окно20Окно20.Visible)
    End Sub

    <Fact>
    Public Sub LinkClickHandsLinkToBrowserOnlyWithInternetLink()
        ' The temporary file's path is passed in XDG_OPEN_LOG. The test expects the file to end up
        ' holding only the second link and a line feed.
        Dim zapis = IO.Path.GetTempFileName()
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", zapis)
        Окно10Текстовый_документ10.Props.InternetLink = "Нет"
        Podnyat(Окно10Текстовый_документ10, "OnLinkClicked", New LinkClickedEventArgs("http://example.org/"))
        Окно10Текстовый_документ10.Props.InternetLink = "Да"
        Podnyat(Окно10Текстовый_документ10, "OnLinkClicked", New LinkClickedEventArgs("http://example.com/"))
        ' The link is handed to a separately started process, so the file is polled for up to 100
        ' × 100 ms = 10 s.
        For i = 1 To 100
            If IO.File.ReadAllText(zapis) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("http://example.com/" & vbLf, IO.File.ReadAllText(zapis))
    End Sub
End Class
