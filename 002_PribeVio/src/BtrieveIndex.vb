''' <summary>
''' Names an index and the fields it covers, and upper-cases both in the constructor. The caller's
''' array is upper-cased element by element and then stored as Fields, so both refer to the same
''' array. KeyNumber is -1 when none is given.
''' </summary>
Public Class BtrieveIndex
    Private Name As String
    Private _KeyNumber As Integer
    Public Property KeyNumber() As Integer
        Get
            Return _KeyNumber
        End Get
        Set(ByVal value As Integer)
            _KeyNumber = value
        End Set
    End Property

    Friend Fields() As String

    Public Sub New(ByVal IndexName As String, ByRef ListFields() As String, Optional ByVal KeyNumber As Short = -1)
        Name = IndexName.ToUpper
        _KeyNumber = KeyNumber
        For I As Integer = 0 To ListFields.Length - 1
            ListFields(I) = ListFields(I).ToUpper
        Next
        Fields = ListFields
    End Sub
End Class
