''' <summary>
''' What the tests of the Office checkers share: a temporary document that the stand-in application
''' opens through its environment variable, and the part's window on it.
''' </summary>
Public MustInherit Class DocumentTests
    Implements IDisposable

    Protected ReadOnly path As String = IO.Path.GetTempFileName()
    Private ReadOnly variable, program, typeName As String
    Protected form As Form

    Protected Sub New(ByVal variable As String, ByVal content As String, ByVal program As String, Optional ByVal typeName As String = "ValleRex.khSpellCheck")
        Me.variable = variable
        Me.program = program
        Me.typeName = typeName
        ' The checkers read their settings from "Config file" in the current directory.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        IO.File.WriteAllText(path, content)
        Environment.SetEnvironmentVariable(variable, path)
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Environment.SetEnvironmentVariable(variable, Nothing)
        IO.File.Delete(path)
    End Sub

    ''' <summary>
    ''' Opens the part's window; returns the message boxes that its start opened.
    ''' </summary>
    Protected Function Start() As List(Of String)
        Dim boxes As List(Of String) = Nothing
        form = Ui.Open(program, boxes, typeName)
        Return boxes
    End Function

    Protected ReadOnly Property Sentence As RichTextBox
        Get
            Return Ui.Find(Of RichTextBox)(form, "rtbSentence")
        End Get
    End Property
End Class
