' Two-member data contract: the integer s and the string r are serialized under those names by a
' DataContract serializer, each backed by a private field.
Imports System.Runtime.Serialization

<DataContract()>
Public Class JsonData
    Private _s As Integer
    Private _r As String

    <DataMember()>
    Public Property s() As Integer
        Get
            Return _s
        End Get
        Set(ByVal value As Integer)
            _s = value
        End Set
    End Property

    <DataMember()>
    Public Property r() As String
        Get
            Return _r
        End Get
        Set(ByVal value As String)
            _r = value
        End Set
    End Property
End Class
