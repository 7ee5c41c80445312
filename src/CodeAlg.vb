' Wires handlers to the controls of two windows and a utility form, and runs a small answer check.
' Each of three buttons on the first window compares its own number ("1", "2" or "3") with column
' 4 of a table row chosen by Память1. It then writes "Верю" or "Не верю" into Надпись2 and
' disables all three buttons. The closing rules are the same for every form: a form marked as main
' ends the application, and other forms only hide. proj.isCLOSING is the shared flag that tells
' the closing handlers that shutdown has already begun.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports System.Windows.Forms

Module CodeAlg
    ''' <summary>
    ''' A Handles clause below fires only for the object that is assigned to its WithEvents field.
    ''' </summary>
    Public WithEvents Окно10Окно10 As runF
    Public WithEvents Окно10Текстовый_документ10 As runRT
    Public WithEvents Окно10Кнопка10 As runB
    Public WithEvents Окно10Кнопка20 As runB
    Public WithEvents Окно10Кнопка30 As runB
    Public WithEvents Окно20Окно20 As runF
    Public WithEvents _Полезные_объекты0_Полезные_объекты0 As runF
    Public WithEvents Окно10Старт0 As runB
    Public WithEvents Окно10Кнопка50 As runB
    Public WithEvents Окно10Кнопка60 As runB
    Public WithEvents Окно10Память10 As runMem
    Public WithEvents Окно10Память20 As runMem
    Public WithEvents Окно20Кнопка10 As runB

    'Здесь программируем на vb:
    'Код доступен из любого места внутри модуля

    'Соответствующие процедуры показываются в списке методов объекта "Код"

    'Когда форма, на которой размещен объект закрывается
    Public Sub Окно10Окно10_DisposedEnd(sender As Object, e As EventArgs) Handles Окно10Окно10.DisposedEnd
        ' isCLOSING is set before Application.Exit. If the exit triggers the FormClosingNado
        ' handlers below, they then take the exit branch instead of cancelling and hiding.
        If DaOrNet(Окно10Окно10.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    'Когда форма, на которой размещен объект закрывается
    Public Sub Окно10Окно10_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles Окно10Окно10.FormClosingNado
        ' ForbidClose is checked first, so a form that has it set cannot be closed even when it is
        ' the main form.
        If DaOrNet(Окно10Окно10.Props.ForbidClose) Then
            e.Cancel = True
        Else
            ' MainForm is compared with the translated "Да" after uppercasing both sides, so any
            ' letter case of the value matches.
            If UCase(Окно10Окно10.Props.MainForm) = UCase(trans("Да")) Or proj.isCLOSING Then
                Окно10Окно10.Hide()
                Application.Exit()
            Else
                ' The close is cancelled and the form is hidden, so the object stays alive and can
                ' be shown again, for example through the Visible toggle in the text document
                ' click handler.
                e.Cancel = True
                Окно10Окно10.Hide()
            End If
        End If
    End Sub

    'При клике на ссылку
    Public Sub Окно10Текстовый_документ10_LinkClickedNado(sender As Object, e As LinkClickedEventArgs) Handles Окно10Текстовый_документ10.LinkClickedNado
        ' A link opens only when InternetLink is set; otherwise the click does nothing.
        If DaOrNet(Окно10Текстовый_документ10.Props.InternetLink) Then
            Окно10Текстовый_документ10.Props.GoInternetLink(e.LinkText)
        End If
    End Sub

    'Когда форма, на которой размещен объект закрывается
    Public Sub Окно20Окно20_DisposedEnd(sender As Object, e As EventArgs) Handles Окно20Окно20.DisposedEnd
        ' Same shutdown path as for the first window: mark closing, then exit.
        If DaOrNet(Окно20Окно20.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    'Когда форма, на которой размещен объект закрывается
    Public Sub Окно20Окно20_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles Окно20Окно20.FormClosingNado
        ' Same ForbidClose, MainForm and isCLOSING rules as the first window's closing handler.
        If DaOrNet(Окно20Окно20.Props.ForbidClose) Then
            e.Cancel = True
        Else
            If UCase(Окно20Окно20.Props.MainForm) = UCase(trans("Да")) Or proj.isCLOSING Then
                Окно20Окно20.Hide()
                Application.Exit()
            Else
                e.Cancel = True
                Окно20Окно20.Hide()
            End If
        End If
    End Sub

    'Когда форма, на которой размещен объект закрывается
    Public Sub _Полезные_объекты0_Полезные_объекты0_DisposedEnd(sender As Object, e As EventArgs) Handles _Полезные_объекты0_Полезные_объекты0.DisposedEnd
        If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.MainForm) Then
            proj.isCLOSING = True
            Application.Exit()
        End If
    End Sub

    'Когда форма, на которой размещен объект закрывается
    Public Sub _Полезные_объекты0_Полезные_объекты0_FormClosingNado(sender As Object, e As FormClosingEventArgs) Handles _Полезные_объекты0_Полезные_объекты0.FormClosingNado
        ' The utility form follows the same closing rules as the two windows.
        If DaOrNet(_Полезные_объекты0_Полезные_объекты0.Props.ForbidClose) Then
            e.Cancel = True
        Else
            If UCase(_Полезные_объекты0_Полезные_объекты0.Props.MainForm) = UCase(trans("Да")) Or proj.isCLOSING Then
                _Полезные_объекты0_Полезные_объекты0.Hide()
                Application.Exit()
            Else
                e.Cancel = True
                _Полезные_объекты0_Полезные_объекты0.Hide()
            End If
        End If
    End Sub

    Public Sub Окно10Текстовый_документ10_Click(sender As Object, e As EventArgs) Handles Окно10Текстовый_документ10.Click
        If RunProj.isINITIALIZATED Then Exit Sub 'если проект в процессе загрузки, то не выполняем событие.
        ' sob is created before any work, and Zavershit is called as the last step. The load-time
        ' early exit returns before sob exists, so nothing needs finishing on that path.
        Dim sob As PropertysSobyt = New PropertysSobyt(Окно10Текстовый_документ10.MyObj, e, Nothing, "Клик")

        ' Окно2 is shown only when the system object's Keyboardcontrol equals "Да" in any letter
        ' case. Any other value, including an empty one, hides it.
        If returnBoolean(UCase(RunProj.GetObjFromUniqName("_Полезные объекты._Система").Props.Keyboardcontrol) = UCase("Да")) Then
            RunProj.GetObjFromUniqName("Окно2.Окно2").Props.Visible = "Да"
        Else
            RunProj.GetObjFromUniqName("Окно2.Окно2").Props.Visible = "Нет"
        End If

        sob.Zavershit()
    End Sub

    Public Sub Окно10Кнопка10_Click(sender As Object, e As EventArgs) Handles Окно10Кнопка10.Click
        If RunProj.isINITIALIZATED Then Exit Sub 'если проект в процессе загрузки, то не выполняем событие.
        Dim sob As PropertysSobyt = New PropertysSobyt(Окно10Кнопка10.MyObj, e, Nothing, "Клик")

        ' Память1.Value is read as a 1-based row number, hence the -1. If it holds 3, row index 2
        ' is read, and its column 4 must equal "1" for this button to count as right. Both sides
        ' are compared as uppercased strings.
        If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) - 1, 4)) = UCase("1")) Then
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Верю"
        Else
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Не верю"
        End If
        ' Any choice disables all three answer buttons, so the same row cannot be answered a
        ' second time.
        RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Enabled = "Нет"
        sob.Zavershit()
    End Sub

    Public Sub Окно10Кнопка20_Click(sender As Object, e As EventArgs) Handles Окно10Кнопка20.Click
        If RunProj.isINITIALIZATED Then Exit Sub 'если проект в процессе загрузки, то не выполняем событие.
        Dim sob As PropertysSobyt = New PropertysSobyt(Окно10Кнопка20.MyObj, e, Nothing, "Клик")

        ' Same check as the first button, but against "2".
        If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) - 1, 4)) = UCase("2")) Then
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Верю"
        Else
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Не верю"
        End If
        RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Enabled = "Нет"
        sob.Zavershit()
    End Sub

    Public Sub Окно10Кнопка30_Click(sender As Object, e As EventArgs) Handles Окно10Кнопка30.Click
        If RunProj.isINITIALIZATED Then Exit Sub 'если проект в процессе загрузки, то не выполняем событие.
        Dim sob As PropertysSobyt = New PropertysSobyt(Окно10Кнопка30.MyObj, e, Nothing, "Клик")

        ' Same check against "3". For example, if the row at index Память1-1 holds "3" in column
        ' 4, only this button shows "Верю".
        If returnBoolean(UCase(RunProj.GetObjFromUniqName("Окно2.Таблица1").Props.Itemvalue(ToDouble(RunProj.GetObjFromUniqName("Окно1.Память1").Props.Value) - 1, 4)) = UCase("3")) Then
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Верю"
        Else
            RunProj.GetObjFromUniqName("Окно1.Надпись2").Props.Text = "Не верю"
        End If
        ' The buttons are disabled in reverse order here, but the end state is the same as in the
        ' other two handlers.
        RunProj.GetObjFromUniqName("Окно1.Кнопка3").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка2").Props.Enabled = "Нет"
        RunProj.GetObjFromUniqName("Окно1.Кнопка1").Props.Enabled = "Нет"
        sob.Zavershit()
    End Sub

End Module
