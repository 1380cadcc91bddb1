''' <summary>
''' Read-only pair of a text Tipo and an integer Codigo; the constructor takes the code as Object
''' and converts it on assignment.
''' </summary>
Public Class ListItem

    Private myTipo As String
    Private myCodigo As Integer
    Sub New(ByVal vTipo As String, ByVal vCodigo As Object)
        myTipo = vTipo
        myCodigo = vCodigo
    End Sub
    ReadOnly Property Tipo() As String
        Get
            Return (myTipo)
        End Get
    End Property
    ReadOnly Property Codigo()
        Get
            Return (myCodigo)
        End Get
    End Property


End Class
