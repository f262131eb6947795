''' <summary>
''' Plain holder for one word's location: the constructor fills every field, and each property
''' reads or replaces one field with no checks, so nulls, empty strings and zero or negative
''' indexes are kept as given.
''' </summary>
Public Class WordAdd


    Private word As String
    Private add As String
    Private shape As Object
    Private slide As Object
    ''' <summary>
    ''' Position of the word in its text, read and written through pStart rather than a property
    ''' of its own name.
    ''' </summary>
    Private index As Integer
    ''' <summary>
    ''' Row and column default to 1, so a word outside a table still carries row 1 and column 1,
    ''' and only status marks whether it lies in a table.
    ''' </summary>
    Private indexrow As Integer
    Private indexcolumn As Integer
    Private status As Boolean

    'constructor
    Public Sub New(ByVal word As String, ByVal address As String, ByVal shapeobj As Object, ByVal slideobj As Object, Optional ByVal indexofsentence As Integer = 1, Optional ByVal indexofrow As Integer = 1, Optional ByVal indexofcolumn As Integer = 1, Optional ByVal hasTable As Boolean = False)
        ' Omitted optional arguments give index, row and column 1 and a false table flag, so
        ' New("x", a, s, sl) describes a non-table word at position 1.
        MyClass.word = word
        MyClass.add = address
        MyClass.shape = shapeobj
        MyClass.slide = slideobj
        MyClass.index = indexofsentence
        MyClass.indexrow = indexofrow
        MyClass.indexcolumn = indexofcolumn
        MyClass.status = hasTable
    End Sub

    Public Property pWord() As String
        Get
            Return MyClass.word
        End Get
        Set(ByVal Value As String)
            MyClass.word = Value
        End Set
    End Property

    Public Property pAdd() As String
        Get
            Return MyClass.add
        End Get
        Set(ByVal Value As String)
            MyClass.add = Value
        End Set
    End Property

    Public Property pStart() As Integer
        Get
            Return MyClass.index
        End Get
        Set(ByVal Value As Integer)
            MyClass.index = Value
        End Set
    End Property

    ''' <summary>
    ''' Shape and slide are held as late-bound Object references and handed back as stored; this
    ''' class calls nothing on them.
    ''' </summary>
    Public Property pShape() As Object
        Get
            Return MyClass.shape
        End Get
        Set(ByVal Value As Object)
            MyClass.shape = Value
        End Set
    End Property

    Public Property pSlide() As Object
        Get
            Return MyClass.slide
        End Get
        Set(ByVal Value As Object)
            MyClass.slide = Value
        End Set
    End Property


    Public Property pIndexofColumn() As Integer
        Get
            Return MyClass.indexcolumn
        End Get
        Set(ByVal Value As Integer)
            MyClass.indexcolumn = Value
        End Set
    End Property

    Public Property pIndexofRow() As Integer
        Get
            Return MyClass.indexrow
        End Get
        Set(ByVal Value As Integer)
            MyClass.indexrow = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter turns the Boolean status into an Integer, so True reads as -1 and False as 0;
    ''' the setter stores False for 0 and True for any other number, such as 1 or -1.
    ''' </summary>
    Public Property pHasTable() As Integer
        Get
            Return MyClass.status
        End Get
        Set(ByVal Value As Integer)
            MyClass.status = Value
        End Set
    End Property
End Class
