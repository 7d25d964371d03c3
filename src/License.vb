''' <summary>
''' Holds a name and a code as two plain read-write string properties, with no checking or logic of
''' its own.
''' </summary>
Public Class License
    Private _Name As String
    Private _Code As String


    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal value As String)
            _Code = value
        End Set
    End Property

End Class
