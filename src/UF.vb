''' <summary>
''' Pairs an integer code with a name; the constructor routes both arguments through the properties,
''' which store them unchecked, and there is no parameterless constructor.
''' </summary>
Public Class UF
    Private _cod As Integer
    Private _nome As String

    Public Property cod As Integer
        Get
            Return _cod
        End Get
        Set(value As Integer)
            _cod = value
        End Set
    End Property

    Public Property nome As String
        Get
            Return _nome
        End Get
        Set(value As String)
            _nome = value
        End Set
    End Property

    Public Sub New(cod As Integer, nome As String)
        Me.cod = cod
        Me.nome = nome
    End Sub
End Class
