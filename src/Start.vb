''' <summary>
''' Builds the program in code: Zapusk creates three windows, places their controls, registers every
''' object under the name "Окно.Объект", then raises each window's Created event and shows Окно1.
''' Main runs it once and passes Окно1 to Application.Run, so the message loop ends when that window
''' closes. All objects are registered before any Created event, since handlers look objects up by
''' name. Zapusk can run again, as the tests do, because it clears the registry and replaces proj
''' first.
''' </summary>
Module Start
    Sub Main()
        Zapusk()
        Application.Run(Окно10Окно10)
    End Sub

    'Создает окна и их объекты с начальными значениями, затем показывает Окно1
    Public Sub Zapusk()
        ' This is set first so that property changes below, such as Память1 becoming "0", raise
        ' events whose handlers exit at once.
        RunProj.isINITIALIZATED = True
        RunProj.Obekty.Clear()
        proj = New RunProj

        Окно10Окно10 = Okno("Окно1", "Да", 440, 290)
        Окно10Текстовый_документ10 = Dobavit(Окно10Окно10, "Текстовый документ1", New runRT With {.Bounds = New Rectangle(10, 10, 420, 100)})
        Окно10Текстовый_документ10.Props.InternetLink = "Да"
        Окно10Кнопка10 = Dobavit(Окно10Окно10, "Кнопка1", New runB With {.Bounds = New Rectangle(10, 120, 135, 30), .Enabled = False})
        Окно10Кнопка20 = Dobavit(Окно10Окно10, "Кнопка2", New runB With {.Bounds = New Rectangle(152, 120, 135, 30), .Enabled = False})
        Окно10Кнопка30 = Dobavit(Окно10Окно10, "Кнопка3", New runB With {.Bounds = New Rectangle(295, 120, 135, 30), .Enabled = False})
        Dobavit(Окно10Окно10, "Надпись2", New runL With {.Bounds = New Rectangle(10, 160, 420, 20)})
        Окно10Старт0 = Dobavit(Окно10Окно10, "Старт", New runB With {.Bounds = New Rectangle(10, 185, 100, 30), .Text = "Старт"})
        Окно10Кнопка60 = Dobavit(Окно10Окно10, "Кнопка6", New runB With {.Bounds = New Rectangle(120, 185, 100, 30), .Text = "Назад", .Enabled = False})
        Окно10Кнопка50 = Dobavit(Окно10Окно10, "Кнопка5", New runB With {.Bounds = New Rectangle(230, 185, 100, 30), .Text = "Вперед"})
        ' The text is set here because the Память1 handler that writes this label does not run
        ' during start-up.
        Dobavit(Окно10Окно10, "Надпись1", New runL With {.Bounds = New Rectangle(10, 225, 420, 20), .Text = "Вопрос№ 0"})
        Dobavit(Окно10Окно10, "Надпись3", New runL With {.Bounds = New Rectangle(10, 255, 420, 20), .Text = "Перейти к вопросу № 0"})
        Окно10Память10 = Dobavit(Окно10Окно10, "Память1", New runMem)
        Окно10Память10.Props.Value = "0"
        Окно10Память20 = Dobavit(Окно10Окно10, "Память2", New runMem)
        Окно10Память20.Props.Value = "0"

        Окно20Окно20 = Okno("Окно2", "Нет", 600, 300)
        Dim tablica = Dobavit(Окно20Окно20, "Таблица1", New runT With {.Bounds = New Rectangle(10, 10, 580, 240)})
        ' Handlers read columns 0 to 3; the fifth column "Верный" is loaded and saved with the
        ' rest.
        For Each stolbec In {"Вопрос", "Ответ 1", "Ответ 2", "Ответ 3", "Верный"}
            tablica.Columns.Add(stolbec, stolbec)
        Next
        Окно20Кнопка10 = Dobavit(Окно20Окно20, "Кнопка1", New runB With {.Bounds = New Rectangle(10, 260, 100, 30), .Text = "Сохранить"})

        _Полезные_объекты0_Полезные_объекты0 = Okno("_Полезные объекты", "Нет", 200, 100)
        Dobavit(_Полезные_объекты0_Полезные_объекты0, "_Система", New runSys)
        Dobavit(_Полезные_объекты0_Полезные_объекты0, "_Файлы и папки", New runFiles)

        ' The flag is cleared before Created is raised, so Окно2's Created handler can load
        ' Таблица1 through "_Полезные объекты._Файлы и папки", registered just above.
        RunProj.isINITIALIZATED = False
        For Each o In {Окно10Окно10, Окно20Окно20, _Полезные_объекты0_Полезные_объекты0}
            o.OnCreated()
        Next
        Окно10Окно10.Show()
    End Sub

    Private Function Okno(imya As String, mainForm As String, shirina As Integer, vysota As Integer) As runF
        Dim o As New runF With {.Name = imya, .Text = imya, .ClientSize = New Size(shirina, vysota)}
        o.Props.MainForm = mainForm
        Return Dobavit(o, imya, o)
    End Function

    'Регистрирует объект окна по уникальному имени "Окно.Объект"; элемент управления кладет на окно
    Private Function Dobavit(Of T)(okno As runF, imya As String, obj As T) As T
        ' Dictionary.Add throws ArgumentException on a repeated name, which is why Zapusk clears
        ' Obekty first. Only controls other than the window itself are put onto the window.
        RunProj.Obekty.Add(okno.Name & "." & imya, obj)
        If TypeOf obj Is Control AndAlso CObj(obj) IsNot okno Then okno.Controls.Add(CObj(obj))
        Return obj
    End Function
End Module
