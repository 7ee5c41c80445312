' Event handlers for a two-window quiz, where the counter Окно1.Память1 selects a row of
' Окно2.Таблица1 and columns 0 to 3 of that row supply the text for a document and three buttons.
' The start click copies the current row into window 1 and advances the counter. Two buttons step
' the counter up or down. A change of the counter refreshes the heading and which buttons are
' enabled. Window 2 loads the table from a file when it is created and saves it back on a button
' click. Every handler returns at once while RunProj.isINITIALIZATED is set, and otherwise runs
' its work between a PropertysSobyt built with the event's name and a closing Zavershit call.
Partial Module CodeAlg
    Sub Окно10Старт0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно10Старт0.Click
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно10Старт0.MyObj, e, Nothing, "Клик")
        ' All four reads use the counter before it is incremented below. With Память1 at 0, the
        ' window shows row 0 and the counter then becomes 1.
        RunProj.GetObjFromUniqName("Окно1.Текстовый документ1").Props.Text = RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value, 0)
        RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Text = RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value, 1)
        RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Text = RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value, 2)
        RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Text = RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value, 3)
        RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) + 1
        ' These three buttons are enabled again after each start click, because the counter
        ' handler disables them whenever the value reads 0.
        RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Enabled = "Да"
        RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Enabled = "Да"
        RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Enabled = "Да"
        ps.Zavershit()
    End Sub
End Module
Partial Module CodeAlg
    Sub Окно10Кнопка50_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно10Кнопка50.Click
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно10Кнопка50.MyObj, e, Nothing, "Клик")
        ' There is no bound check here. The limits come only from the Enabled states that the
        ' counter handler sets.
        RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) + 1
        ps.Zavershit()
    End Sub
    Sub Окно10Кнопка60_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно10Кнопка60.Click
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно10Кнопка60.MyObj, e, Nothing, "Клик")
        RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value = ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) - 1
        ps.Zavershit()
    End Sub
    Sub Окно10Память10_Changedvalue(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно10Память10.Changedvalue
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно10Память10.MyObj, e, Nothing, "Изменилось значение")
        ' The heading shows the raw stored value, so it reads "Вопрос№ 1" right after the first
        ' start click.
        RunProj.GetObjFromUniqName("Окно1.Надпись1").Props.Text = "Вопрос№ " & RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value

        ' Кнопка5 stays enabled only while the counter is below the table's row count. With 5 rows
        ' it is enabled for values 0 to 4 and disabled at 5.
        If returnBoolean(ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) < ToDouble(RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rowscount)) Then
            RunProj.GetObjFromUniqName("Окно1.Кнопка5").Props.Enabled = "Да"
        Else
            RunProj.GetObjFromUniqName("Окно1.Кнопка5").Props.Enabled = "Нет"
        End If


        ' This is a text comparison against "0", so it matches only when the stored value reads
        ' exactly 0. In that case all four buttons are disabled. Otherwise only Кнопка6 is
        ' enabled, and the other buttons keep their current state.
        If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) = UCase("0")) Then
            RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Enabled = "Нет"
            RunProj.GetObjFromUniqName("Окно1.Кнопка6").Props.Enabled = "Нет"
            RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Enabled = "Нет"
            RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Enabled = "Нет"
        Else
            RunProj.GetObjFromUniqName("Окно1.Кнопка6").Props.Enabled = "Да"
        End If

        ps.Zavershit()
    End Sub
End Module
Partial Module CodeAlg
    Sub Окно10Память20_Changedvalue(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно10Память20.Changedvalue
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно10Память20.MyObj, e, Nothing, "Изменилось значение")
        ' This handler updates only its own label from Память2 and leaves the buttons alone.
        RunProj.GetObjFromUniqName("Окно1.Надпись3").Props.Text = "Перейти к вопросу № " & RunProj.GetObjFromUniqName("Окно1.Память2").Props.Value
        ps.Zavershit()
    End Sub
End Module
Partial Module CodeAlg
    Sub Окно20Окно20_Created(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно20Окно20.Created
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно20Окно20.MyObj, e, Nothing, "Создание")
        ' The result of Openfile replaces all rows of the table. The save handler uses the same
        ' path and "по умолчанию" argument, so loading and saving work on one file.
        RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rows = RunProj.GetObjFromUniqName("_Полезные объекты._Файлы и папки").Props.Openfile("\Рисунки\1", "по умолчанию")

        ps.Zavershit()
    End Sub
End Module
Partial Module CodeAlg
    Sub Окно20Кнопка10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Окно20Кнопка10.Click
        If RunProj.isINITIALIZATED Then Exit Sub
        Dim ps As New PropertysSobyt(Окно20Кнопка10.MyObj, e, Nothing, "Клик")
        ' The whole current row set is written back, overwriting whatever the load on window
        ' creation read.
        RunProj.GetObjFromUniqName("_Полезные объекты._Файлы и папки").Props.Saveinfile("\Рисунки\1", RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Rows, "по умолчанию")
        ps.Zavershit()
    End Sub
End Module
