''' <summary>
''' Holds one word together with the address string of the cell it came from.
''' </summary>
Public Class WordAdd
    Private word As String
    Private add As String
    ''' <summary>
    ''' Stores both arguments as given, with no checks for Nothing or empty text.
    ''' </summary>
    Public Sub New(ByVal Word As String, ByVal address As String)
        Me.word = Word
        Me.add = address
    End Sub
    Property pWord() As String
        Get
            Return word
        End Get
        Set(ByVal Value As String)
            word = Value
        End Set
    End Property
    Property pAdd() As String
        Get
            Return add
        End Get
        Set(ByVal Value As String)
            add = Value
        End Set
    End Property
End Class
