' Models a tree of folders, each holding child folders, assets and a link back to its parent. The
' parent is fixed at construction, while the child and asset lists are handed out directly, so
' callers add members to them. debugString walks the tree depth-first to build an indented text
' dump.
Imports System.Collections.Generic
Imports System.Text

Public Class Folder

    Private aName As String
    Private aChildren As New List(Of Folder)
    Private aAssets As New List(Of Asset)
    Private aParent As Folder
    Private aVisible As Boolean = True

    Public Sub New(ByVal parent As Folder, ByVal name As String)
        aName = name
        aParent = parent
    End Sub

    Public Property Name() As String
        Get
            Return aName
        End Get
        Set(ByVal value As String)
            aName = value
        End Set
    End Property

    Public ReadOnly Property Parent() As Folder
        Get
            Return aParent
        End Get
    End Property

    Public ReadOnly Property Children() As List(Of Folder)
        Get
            Return aChildren
        End Get
    End Property

    Public ReadOnly Property Assets() As List(Of Asset)
        Get
            Return aAssets
        End Get
    End Property

    Public Property Visible() As Boolean
        Get
            Return aVisible
        End Get
        Set(ByVal value As Boolean)
            aVisible = value
        End Set
    End Property

    Public Function debugString(ByVal indent As String) As String
        Dim builder As New StringBuilder
        builder.Append(indent).Append("Folder: ").AppendLine(Me.Name)
        ' Each level nests three spaces deeper; indent is ByVal, so the caller's value stays
        ' unchanged.
        indent = indent & "   "
        For Each a As Asset In aAssets
            builder.AppendLine(a.debugString(indent))
        Next
        For Each f As Folder In aChildren
            ' Append, not AppendLine, because a child's result already ends with a newline from
            ' its own heading.
            builder.Append(f.debugString(indent))
        Next
        Return builder.ToString
    End Function

End Class
