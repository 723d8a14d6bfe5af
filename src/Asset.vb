''' <summary>
''' Holds a fixed record of a named asset with an id, optional HTML and image file names, and the
''' Folder that contains it. The constructor sets every value once, and read-only properties expose
''' them. debugString renders the record as one indented line. For example, indent "  ", name
''' "Logo", id "7", no files and no parent give "  Asset: Logo: 7: &lt;Root Folder&gt;".
''' </summary>
Public Class Asset

    Private aName As String
    Private aId As String
    Private aHtmlFile As String
    Private aImageFile As String

    Private aParent As Folder

    Public Sub New(ByVal parent As Folder, ByVal name As String, ByVal id As String, ByVal htmlFile As String, ByVal imageFile As String)
        aParent = parent
        aName = name
        aId = id
        aHtmlFile = htmlFile
        aImageFile = imageFile
    End Sub

    Public ReadOnly Property Parent() As Folder
        Get
            Return aParent
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return aName
        End Get
    End Property

    Public ReadOnly Property Id() As String
        Get
            Return aId
        End Get
    End Property

    Public ReadOnly Property HtmlFile() As String
        Get
            Return aHtmlFile
        End Get
    End Property

    Public ReadOnly Property ImageFile() As String
        Get
            Return aImageFile
        End Get
    End Property

    ''' <summary>
    ''' Each optional file is appended only when present, so a missing file leaves no empty
    ''' separator. A Nothing parent is shown as the root folder instead of being dereferenced.
    ''' </summary>
    Public Function debugString(ByVal indent As String) As String
        Dim buf As System.Text.StringBuilder = New System.Text.StringBuilder
        buf.Append(indent).Append("Asset: ").Append(aName).Append(": ").Append(aId)
        If (aHtmlFile IsNot Nothing) Then
            buf.Append(": ").Append(aHtmlFile)
        End If
        If (aImageFile IsNot Nothing) Then
            buf.Append(": ").Append(aImageFile)
        End If
        If (aParent IsNot Nothing) Then
            buf.Append(": ").Append(aParent.Name)
        Else
            buf.Append(": ").Append("<Root Folder>")
        End If

        Return buf.ToString()
    End Function

End Class
