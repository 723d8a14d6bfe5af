''' <summary>
''' One required test field. Type decides which list matters: Users for UserList, Values for
''' LookupList. Value holds the default chosen for it.
''' </summary>
Public Class QCTestField
    ''' <summary>
    ''' The name of the field (e.g. Description, Creation-Date). This is the name of the Column in QC.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aName As String

    ''' <summary>
    ''' The label to be displayed on the form.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aLabel As String

    ''' <summary>
    ''' The type of this field per the QCFieldType enumeration.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aType As QCFieldType

    ''' <summary>
    ''' List of active QCUsers.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aUsers As List(Of QCUser)

    ''' <summary>
    ''' Values in the QC list.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aValues As List(Of LookupListItem)

    ''' <summary>
    ''' When the field is of QCDateType, the length is the number
    ''' of numeric digits allowed in the date.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aLength As Integer

    ''' <summary>
    ''' The default value this field is to be set to.
    ''' </summary>
    ''' <remarks></remarks>
    Dim aValue As String

    ''' <summary>
    ''' The way the Editor is to be painted.
    ''' </summary>
    Dim aEditor As Control

    ''' <summary>
    ''' For the combo box types, determine if the default behavior (types text
    ''' into a drop down) or should the default behavior be no text entry.
    ''' </summary>
    Dim aComboStyle As ComboBoxStyle
    ''' <summary>
    ''' Set only through the constructor and defaults to False.
    ''' </summary>
    Dim aVerify As Boolean

    ''' <summary>
    ''' The Type value decides whether Users, Values or neither is meaningful for the field.
    ''' </summary>
    Public Enum QCFieldType
        LookupList
        UserList
        Text
        Number
        DateType
        Float
    End Enum

    ''' <summary>
    ''' Users and Values may be Nothing. Length defaults to 255. Value and Editor stay Nothing until
    ''' they are assigned.
    ''' </summary>
    Public Sub New(ByVal Name As String, _
                   ByVal Label As String, _
                   ByVal Type As QCFieldType, _
                   Optional ByVal Users As List(Of QCUser) = Nothing, _
                   Optional ByVal Values As List(Of LookupListItem) = Nothing, _
                   Optional ByVal Length As Integer = 255, _
                   Optional ByVal Verify As Boolean = False)
        aName = Name
        aLabel = Label
        aType = Type
        aUsers = Users
        aValues = Values
        aLength = Length
        aVerify = Verify

        ' Nothing in this class changes the style after construction, so every field's combo
        ' accepts typed text.
        aComboStyle = ComboBoxStyle.DropDown
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return (aName)
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return (aLabel)
        End Get
    End Property
    Public ReadOnly Property Type() As QCFieldType
        Get
            Return (aType)
        End Get
    End Property

    Public ReadOnly Property Users() As List(Of QCUser)
        Get
            Return (aUsers)
        End Get
    End Property

    Public ReadOnly Property Values() As List(Of LookupListItem)
        Get
            Return (aValues)
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Return (aLength)
        End Get
    End Property


    ''' <summary>
    ''' Value and Editor are the only members that can change after construction.
    ''' </summary>
    Public Property Value() As String
        Get
            Return (aValue)
        End Get
        Set(ByVal Value As String)
            aValue = Value
        End Set
    End Property

    Public ReadOnly Property ComboStyle() As ComboBoxStyle
        Get
            Return (aComboStyle)
        End Get
    End Property

    Public ReadOnly Property Verify() As Boolean
        Get
            Return (aVerify)
        End Get
    End Property

    Public Property Editor() As Control
        Get
            Return (aEditor)
        End Get
        Set(ByVal Value As Control)
            aEditor = Value

        End Set
    End Property

    Public Sub printMe()
        Dim tmp As String = "["
        Dim user As QCUser
        If aUsers IsNot Nothing AndAlso aType = QCFieldType.UserList Then
            For Each user In aUsers
                tmp = tmp & user.FullName & vbTab
            Next
        End If
        tmp = tmp & "]"
    End Sub

    ''' <summary>
    ''' Matches on UserName, not FullName. It returns True at the first match, so duplicates don't
    ''' matter, and returns False when the user list is Nothing.
    ''' </summary>
    Public Function containsUser(ByVal name As String) As Boolean
        If Not aUsers Is Nothing Then
            For Each user As QCUser In aUsers
                If user.UserName = name Then
                    containsUser = True
                    Exit Function
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Compares against each item's Name and stops at the first match. It returns False when the
    ''' value list is Nothing.
    ''' </summary>
    Public Function containsValue(ByVal name As String) As Boolean
        If Not aValues Is Nothing Then
            For Each item As LookupListItem In aValues
                If item.Name = name Then
                    containsValue = True
                    Exit Function
                End If
            Next
        End If
        Return False
    End Function
End Class
