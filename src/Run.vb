' The run-time layer: the kinds of objects that the handlers in CodeAlg use, with their Props
' (values are text, "Да"/"Нет" for yes and no), and the helpers that the handlers call.

Public Class RunProj
    ''' <summary>
    ''' While True, every CodeAlg handler exits at its first line, so property changes made during
    ''' start-up raise events that do nothing.
    ''' </summary>
    Public Shared isINITIALIZATED As Boolean
    ''' <summary>
    ''' Keys are "Окно.Объект". Forms, controls and plain objects such as runMem share this
    ''' dictionary, so callers use late binding on the returned Object.
    ''' </summary>
    Public Shared Obekty As New Dictionary(Of String, Object)
    Public isCLOSING As Boolean

    ''' <summary>
    ''' The indexer throws KeyNotFoundException for an unregistered name.
    ''' </summary>
    Public Shared Function GetObjFromUniqName(uniqName As String) As Object
        Return Obekty(uniqName)
    End Function
End Class

Public Module RunFunkcii
    Public proj As New RunProj

    'Программа только на русском: текст остается как есть
    Public Function trans(text As String) As String
        Return text
    End Function

    ''' <summary>
    ''' The comparison ignores case: "да" gives True, while "Нет", "" and any other text give False.
    ''' </summary>
    Public Function DaOrNet(text As String) As Boolean
        Return UCase(text) = UCase("Да")
    End Function

    Public Function returnBoolean(value As Object) As Boolean
        Return CBool(value)
    End Function

    ''' <summary>
    ''' CDbl uses the current culture, so "3" gives 3 and non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function ToDouble(value As Object) As Double
        Return CDbl(value)
    End Function
End Module

'Событие, пока выполняется его обработчик
Public Class PropertysSobyt
    Public Obj As Object, Args As EventArgs, Dop As Object, Imya As String

    Public Sub New(obj As Object, e As EventArgs, dop As Object, imya As String)
        Me.Obj = obj
        Args = e
        Me.Dop = dop
        Me.Imya = imya
    End Sub

    ''' <summary>
    ''' Each handler calls this last, after its property changes are done.
    ''' </summary>
    Public Sub Zavershit()
        Obj = Nothing
        Args = Nothing
        Dop = Nothing
        Imya = Nothing
    End Sub
End Class

Public Class runF
    Inherits Form
    Public ReadOnly Props As New PropsF(Me)
    Public ReadOnly Property MyObj As Object = Me
    Public Shadows Event Created As EventHandler
    Public Event FormClosingNado As FormClosingEventHandler
    Public Event DisposedEnd As EventHandler

    ''' <summary>
    ''' Zapusk calls this only after clearing isINITIALIZATED, so Created handlers actually run.
    ''' </summary>
    Public Sub OnCreated()
        RaiseEvent Created(Me, EventArgs.Empty)
    End Sub

    'Application.Exit из обработчика закрытия снова закрывает это же окно: второй раз событие не поднимается
    Private zakryvaetsya As Boolean

    ''' <summary>
    ''' FormClosingNado is raised before the base call, so its handlers can set e.Cancel before
    ''' FormClosing subscribers run. Finally resets the flag even if a handler throws.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If zakryvaetsya Then Return
        zakryvaetsya = True
        Try
            RaiseEvent FormClosingNado(Me, e)
            MyBase.OnFormClosing(e)
        Finally
            zakryvaetsya = False
        End Try
    End Sub

    Private Sub Unichtozheno(sender As Object, e As EventArgs) Handles Me.Disposed
        RaiseEvent DisposedEnd(Me, e)
    End Sub
End Class

Public Class PropsF
    Private o As Form
    Public MainForm As String = "Нет", ForbidClose As String = "Нет"

    Public Sub New(o As Form)
        Me.o = o
    End Sub

    Public WriteOnly Property Visible As String
        Set(value As String)
            o.Visible = DaOrNet(value)
        End Set
    End Property
End Class

Public Class runB
    Inherits Button
    Public ReadOnly Props As New PropsC(Me)
    Public ReadOnly Property MyObj As Object = Me
End Class

Public Class runL
    Inherits Label
    Public ReadOnly Props As New PropsC(Me)
End Class

Public Class PropsC
    Protected o As Control

    Public Sub New(o As Control)
        Me.o = o
    End Sub

    Public WriteOnly Property Text As String
        Set(value As String)
            o.Text = value
        End Set
    End Property

    Public WriteOnly Property Enabled As String
        Set(value As String)
            ' Only "Да", in any case, enables the control; "Нет", "" or any other text disables
            ' it. PropsF.Visible uses the same rule.
            o.Enabled = DaOrNet(value)
        End Set
    End Property
End Class

Public Class runRT
    Inherits RichTextBox
    Public ReadOnly Props As New PropsRT(Me)
    Public ReadOnly Property MyObj As Object = Me
    Public Event LinkClickedNado As LinkClickedEventHandler

    Protected Overrides Sub OnLinkClicked(e As LinkClickedEventArgs)
        ' The standard LinkClicked event is raised first, then LinkClickedNado with the same
        ' arguments.
        MyBase.OnLinkClicked(e)
        RaiseEvent LinkClickedNado(Me, e)
    End Sub
End Class

Public Class PropsRT
    Inherits PropsC
    Public InternetLink As String = "Нет"

    Public Sub New(o As Control)
        MyBase.New(o)
    End Sub

    'Открывает ссылку в браузере системы
    Public Sub GoInternetLink(link As String)
        ' On Unix the link is passed as an argument to xdg-open; elsewhere it is given to
        ' Process.Start as the thing to start. Neither call waits for the started process.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", link)
        Else
            Process.Start(link)
        End If
    End Sub
End Class

Public Class runMem
    Public ReadOnly Props As New PropsMem(Me)
    Public ReadOnly Property MyObj As Object = Me
    Public Event Changedvalue As EventHandler

    Friend Sub Izmenilos()
        RaiseEvent Changedvalue(Me, EventArgs.Empty)
    End Sub
End Class

Public Class PropsMem
    Private o As runMem, znachenie As String

    Public Sub New(o As runMem)
        Me.o = o
    End Sub

    Public Property Value As String
        Get
            Return znachenie
        End Get
        Set(value As String)
            ' Only a changed text raises Changedvalue. VB compares Nothing as equal to "", so a
            ' fresh object's first "" raises nothing, while its first "0" does. Double results
            ' from handlers become text, e.g. "4", before this test.
            If value <> znachenie Then
                znachenie = value
                o.Izmenilos()
            End If
        End Set
    End Property
End Class

'Таблица: строка на строку текста, ячейки через табуляцию
Public Class runT
    Inherits DataGridView
    Public ReadOnly Props As New PropsT(Me)
End Class

Public Class PropsT
    Private o As DataGridView

    Public Sub New(o As DataGridView)
        Me.o = o
    End Sub

    'Ячейка вне таблицы - пустой текст
    Public ReadOnly Property Itemvalue(row As Integer, column As Integer) As String
        Get
            ' Out-of-range indexes give "" rather than throwing: with 3 rows, Start reading row 3
            ' shows empty text. The row arrives as Память1's text and is converted to Integer at
            ' the call.
            If row < 0 OrElse row >= Rowscount OrElse column < 0 OrElse column >= o.ColumnCount Then Return ""
            Return CStr(o.Rows(row).Cells(column).Value)
        End Get
    End Property

    Public ReadOnly Property Rowscount As Integer
        Get
            ' The placeholder row for adding new rows is not counted.
            Return o.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
        End Get
    End Property

    Public Property Rows As String
        Get
            ' With no rows the array is empty and the result is "". Otherwise, 3 rows of 5 columns
            ' give 3 CRLF-separated lines of 4 tabs each, with no trailing line break.
            Dim stroki(Rowscount - 1) As String
            For r = 0 To Rowscount - 1
                Dim yacheyki(o.ColumnCount - 1) As String
                For c = 0 To o.ColumnCount - 1
                    yacheyki(c) = Itemvalue(r, c)
                Next
                stroki(r) = Join(yacheyki, vbTab)
            Next
            Return Join(stroki, vbCrLf)
        End Get
        Set(value As String)
            ' Clearing first makes the text replace the table. CRLF and LF both end a line and
            ' blank lines are dropped, so a trailing newline adds no row; empty cells inside a
            ' line survive the tab split.
            o.Rows.Clear()
            For Each stroka In value.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                o.Rows.Add(stroka.Split(CChar(vbTab)))
            Next
        End Set
    End Property
End Class

Public Class runSys
    Public ReadOnly Props As New PropsSys
End Class

Public Class PropsSys
    'Да, пока нажата клавиша Ctrl
    Public ReadOnly Property Keyboardcontrol As String
        Get
            Return If((Control.ModifierKeys And Keys.Control) = Keys.Control, "Да", "Нет")
        End Get
    End Property
End Class

Public Class runFiles
    Public ReadOnly Props As New PropsFiles
End Class

'Путь, начинающийся с "\", лежит в папке программы
Public Class PropsFiles
    Public Function Openfile(path As String, kodirovka As String) As String
        Return IO.File.ReadAllText(PolnyiPut(path), Kod(kodirovka))
    End Function

    Public Sub Saveinfile(path As String, text As String, kodirovka As String)
        IO.File.WriteAllText(PolnyiPut(path), text, Kod(kodirovka))
    End Sub

    Private Function PolnyiPut(path As String) As String
        ' A base directory of "C:\app\" and "\Рисунки\1" give "C:\app\Рисунки\1"; trimming the end
        ' avoids a doubled separator. Other paths are used as given.
        If path.StartsWith("\") Then Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c) & path
        Return path
    End Function

    Private Function Kod(kodirovka As String) As System.Text.Encoding
        ' "по умолчанию" selects Encoding.Default; any other text is an encoding name, and
        ' GetEncoding throws for an unknown one. Open and save use the same choice so the table
        ' round-trips.
        If kodirovka = "по умолчанию" Then Return System.Text.Encoding.Default
        Return System.Text.Encoding.GetEncoding(kodirovka)
    End Function
End Class
