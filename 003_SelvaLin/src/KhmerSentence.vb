''' <summary>
''' Typed list of text pieces with their document positions, kept in the base class's InnerList.
''' </summary>
Public Class KhmerSentence
    Inherits CollectionBase


    Structure StRange
        Public Sentence As String
        Public Start As Integer
        Public [Stop] As Integer
    End Structure
    ''' <summary>
    ''' Stores the filled structure in the list; the default property hands it back as Object, so
    ''' callers cast it back to StRange.
    ''' </summary>
    Public Sub Add(ByVal KhmerSentence As String, ByVal StartRange As Integer, ByVal StopRange As Integer)
        Dim sentenceRange As StRange
        sentenceRange.Sentence = KhmerSentence
        sentenceRange.Start = StartRange
        sentenceRange.Stop = StopRange
        InnerList.Add(sentenceRange)
    End Sub

    Default Public ReadOnly Property Range(ByVal index As Integer) As Object
        Get
            Return InnerList(index)
        End Get
    End Property
End Class
