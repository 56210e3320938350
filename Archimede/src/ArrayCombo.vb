''' <summary>
''' Pairs a description with a code, both fixed at construction and exposed read-only; ToString
''' returns the code, so a list showing these objects displays codes rather than descriptions.
''' </summary>
Public Class ArrayCombo
    Private myDes As String
    Private myCod As String

    Public Sub New(ByVal strDes As String, ByVal strCod As String)
        myCod = strCod
        myDes = strDes
    End Sub

    Public ReadOnly Property Cod() As String
        Get
            Return myCod
        End Get
    End Property

    Public ReadOnly Property Des() As String
        Get
            Return myDes
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Cod
    End Function

End Class
