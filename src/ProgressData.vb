''' <summary>
''' Holds either a message or a count, chosen by the constructor; the count stays at -1 when built
''' from a message, which isLog uses to tell the two apart.
''' </summary>
Public Class ProgressData
    Dim aMessage As String = Nothing
    Dim aCount As Integer = -1
    Public Sub New(ByVal message As String)
        aMessage = message
    End Sub
    Public Sub New(ByVal count As Integer)
        aCount = count
    End Sub
    Public Function isLog() As Boolean
        ' A count of -1 passed to the integer constructor also reports true here.
        Return aCount = -1
    End Function
    ReadOnly Property Count As Integer
        Get
            Return aCount
        End Get
    End Property
    ReadOnly Property Message As String
        Get
            Return aMessage
        End Get
    End Property
End Class
