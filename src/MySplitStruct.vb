''' <summary>
''' Holds three arrays, of split strings, texts and indices, filled by constructor overloads. Any
''' field that a constructor does not assign stays Nothing.
''' </summary>
Public Structure MySplitStruct
    Public splity() As String
    Public texty() As String
    Public indexy() As Integer

    Public Sub New(ByVal splits() As String, ByVal texts() As String)
        splity = splits
        texty = texts
    End Sub

    ''' <summary>
    ''' The Boolean is ignored and only selects this ParamArray overload, which leaves splity unset.
    ''' </summary>
    Public Sub New(ByVal nennuzhnaya_peremennaya As Boolean, ByVal ParamArray texts() As String)
        texty = texts
        indexy = New Integer(0) {}
        indexy(0) = 0
    End Sub

    Public Sub New(ByVal splits() As String, ByVal texts() As String, ByVal indexs() As Integer)
        splity = splits
        texty = texts
        indexy = indexs
    End Sub

    Public Sub New(ByVal texts As String)
        splity = New String(0) {}
        splity(0) = "0"
        texty = New String(0) {}
        texty(0) = texts
        indexy = New Integer(0) {}
        indexy(0) = 0
    End Sub
End Structure
