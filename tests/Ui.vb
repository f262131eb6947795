''' <summary>
''' Drives the parts' windows as a user would: opens a part's form by its program's name, finds
''' its controls by name, and answers the message boxes that it opens.
''' </summary>
Public Module Ui
    ''' <summary>
    ''' Parts 001, 004 and 005 all name their form ValleRex.khSpellCheck, so it is found in the
    ''' program's own assembly. Showing it runs its Load handler; the boxes that Load opens are
    ''' answered and returned through boxes.
    ''' </summary>
    Public Function Open(ByVal program As String, Optional ByRef boxes As List(Of String) = Nothing, Optional ByVal typeName As String = "ValleRex.khSpellCheck") As Form
        Dim form As Form = CType(Activator.CreateInstance(Reflection.Assembly.Load(program).GetType(typeName)), Form)
        boxes = Answering(Sub() form.Show())
        Return form
    End Function

    Public Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Clicks the named button and returns the message boxes that the click opened.
    ''' </summary>
    Public Function Click(ByVal form As Form, ByVal name As String) As List(Of String)
        Return Answering(Sub() Find(Of Button)(form, name).PerformClick())
    End Function

    ''' <summary>
    ''' Runs the action while a timer closes each message box that opens, keeping its title and
    ''' text as "title: text".
    ''' </summary>
    Public Function Answering(ByVal action As Action) As List(Of String)
        Dim boxes As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If box.GetType().DeclaringType Is GetType(MessageBox) Then
                        Dim texts = box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                            Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box))).Where(Function(t) Not String.IsNullOrWhiteSpace(t))
                        boxes.Add(box.Text & ": " & String.Join(" ", texts))
                        box.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return boxes
    End Function
End Module
