''' <summary>
''' An immutable pair. QCTestField.containsUser looks users up by UserName, and printMe lists
''' FullName.
''' </summary>
Public Class QCUser
    ''' <summary>
    ''' The User Name of the QCUser
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_username As String

    ''' <summary>
    ''' The Full Name of the QCUser
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_fullName As String

    Public Sub New(ByVal userName As String, ByVal fullName As String)
        m_username = userName
        m_fullName = fullName
    End Sub

    Public ReadOnly Property UserName() As String
        Get
            Return (m_username)
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return (m_fullName)
        End Get
    End Property
End Class
