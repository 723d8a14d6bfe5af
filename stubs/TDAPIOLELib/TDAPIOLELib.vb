' Stand-in for the Quality Center client library (TDAPIOLELib) and the Quality Center server behind
' it, holding only the types and members that QuickLinkTool calls. The server is a site file named
' by the environment variable QC_SITE (stubs/site.xml is a sample): its URL, users, domains and
' projects, each project's test fields and lists, and whether it has version control. Each
' project's Test Plan is kept in QC_PLAN/<domain>/<project> (plan.xml and the tests' attachments;
' the temp folder's qc-plan when QC_PLAN is not set), so it persists between runs.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class TDConnection
    Private site As XElement
    Private user As XElement
    Private project As Project

    Public ReadOnly Property ServerURL As String
    Public ReadOnly Property UserName As String
    Public ReadOnly Property DomainName As String
    Public ReadOnly Property ProjectName As String

    ''' <summary>True while the connection to the server stands, from InitConnectionEx to ReleaseConnection.</summary>
    Public ReadOnly Property Connected As Boolean
        Get
            Return site IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property LoggedIn As Boolean
        Get
            Return user IsNot Nothing
        End Get
    End Property

    Public Sub InitConnectionEx(serverUrl As String)
        Dim s As XElement = XElement.Load(Environment.GetEnvironmentVariable("QC_SITE"))
        If Not String.Equals(s.@url, serverUrl, StringComparison.OrdinalIgnoreCase) Then
            Throw New COMException("Failed to connect to the server " & serverUrl)
        End If
        site = s
        _ServerURL = serverUrl
    End Sub

    Public Sub Login(userName As String, password As String)
        user = site.<User>.FirstOrDefault(Function(u) u.@name = userName AndAlso u.@password = password)
        If user Is Nothing Then Throw New COMException("Invalid user name or password")
        _UserName = userName
    End Sub

    Public Function GetAllVisibleProjectDescriptors() As List
        Return New List(From p In site.<Domain>.<Project> Select New ProjectDescriptor(p.Parent.@name, p.@name))
    End Function

    Public Sub Connect(domainName As String, projectName As String)
        Dim p As XElement = site.<Domain>.Where(Function(d) d.@name = domainName).<Project>.FirstOrDefault(Function(x) x.@name = projectName)
        If user Is Nothing OrElse p Is Nothing Then Throw New COMException("Failed to connect to the project " & domainName & "/" & projectName)
        project = New Project(p, domainName, projectName)
        _DomainName = domainName
        _ProjectName = projectName
    End Sub

    Public Sub Disconnect()
        project = Nothing
        _DomainName = Nothing
        _ProjectName = Nothing
    End Sub

    Public Sub Logout()
        user = Nothing
        _UserName = Nothing
    End Sub

    Public Sub ReleaseConnection()
        site = Nothing
        _ServerURL = Nothing
    End Sub

    Public ReadOnly Property Customization As Customization
        Get
            Return New Customization(site)
        End Get
    End Property

    Public ReadOnly Property TestFactory As TestFactory
        Get
            Return New TestFactory(project, Nothing)
        End Get
    End Property

    Public ReadOnly Property TreeManager As TreeManager
        Get
            Return New TreeManager(project)
        End Get
    End Property
End Class

''' <summary>A read-only collection, indexed from 1.</summary>
Public Class List
    Implements IEnumerable
    Private ReadOnly items As New ArrayList

    Friend Sub New(values As IEnumerable)
        For Each value In values
            items.Add(value)
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return items(index - 1)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function
End Class

Public Class ProjectDescriptor
    Public ReadOnly Property DomainName As String
    Public ReadOnly Property Name As String

    Friend Sub New(domainName As String, name As String)
        Me.DomainName = domainName
        Me.Name = name
    End Sub
End Class

''' <summary>A connected project: its definition in the site and its Test Plan.</summary>
Friend Class Project
    Friend ReadOnly Definition As XElement
    Friend ReadOnly Folder As String
    Friend ReadOnly Plan As XElement

    Friend Sub New(definition As XElement, domainName As String, projectName As String)
        Me.Definition = definition
        Dim planRoot As String = Environment.GetEnvironmentVariable("QC_PLAN")
        If String.IsNullOrEmpty(planRoot) Then planRoot = Path.Combine(Path.GetTempPath(), "qc-plan")
        Folder = Path.Combine(planRoot, domainName, projectName)
        Dim planFile As String = Path.Combine(Folder, "plan.xml")
        Plan = If(File.Exists(planFile), XElement.Load(planFile), <Folder name="Subject"/>)
    End Sub

    Friend ReadOnly Property HasVersionControl As Boolean
        Get
            Return Definition.@versionControl = "true"
        End Get
    End Property

    Friend Sub Save()
        Directory.CreateDirectory(Folder)
        Plan.Save(Path.Combine(Folder, "plan.xml"))
    End Sub
End Class

Public Class Customization
    Private ReadOnly site As XElement

    Friend Sub New(site As XElement)
        Me.site = site
    End Sub

    ''' <summary>The site is read whole by InitConnectionEx, so there is nothing more to load.</summary>
    Public Sub Load()
    End Sub

    Public ReadOnly Property Users As CustomizationUsers
        Get
            Return New CustomizationUsers(site)
        End Get
    End Property
End Class

Public Class CustomizationUsers
    Public ReadOnly Property Users As List

    Friend Sub New(site As XElement)
        Users = New List(From u In site.<User> Select New CustomizationUser(u.@name, u.@fullName))
    End Sub
End Class

Public Class CustomizationUser
    Public ReadOnly Property Name As String
    Public ReadOnly Property FullName As String

    Friend Sub New(name As String, fullName As String)
        Me.Name = name
        Me.FullName = fullName
    End Sub
End Class

Public Class TDField
    Public ReadOnly Property Name As String
    Public ReadOnly Property [Property] As FieldProperty

    Friend Sub New(field As XElement)
        Name = field.@name
        [Property] = New FieldProperty(field)
    End Sub
End Class

Public Class FieldProperty
    Public ReadOnly Property UserLabel As String
    Public ReadOnly Property UserColumnType As String
    Public ReadOnly Property EditStyle As String
    Public ReadOnly Property IsRequired As Boolean
    Public ReadOnly Property IsVerify As Boolean
    Public ReadOnly Property FieldSize As Integer
    ''' <summary>The root of the field's list (its items are the root's children), or Nothing.</summary>
    Public ReadOnly Property Root As CustomizationListNode

    Friend Sub New(field As XElement)
        UserLabel = field.@label
        UserColumnType = field.@type
        EditStyle = field.@style
        IsRequired = field.@required = "true"
        IsVerify = field.@verify = "true"
        FieldSize = CInt(Val(field.@size))
        If field.@list IsNot Nothing Then Root = New CustomizationListNode(field.@list, field, Nothing)
    End Sub
End Class

Public Class CustomizationListNode
    Private ReadOnly element As XElement
    Public ReadOnly Property Name As String
    Public ReadOnly Property Father As CustomizationListNode

    Friend Sub New(name As String, element As XElement, father As CustomizationListNode)
        Me.Name = name
        Me.element = element
        Me.Father = father
    End Sub

    Public ReadOnly Property Children As List
        Get
            Return New List(From i In element.<Item> Select New CustomizationListNode(i.@name, i, Me))
        End Get
    End Property

    Public ReadOnly Property ChildrenCount As Integer
        Get
            Return element.<Item>.Count
        End Get
    End Property
End Class

''' <summary>The Test Plan tree; its only root is the project's "Subject" folder.</summary>
Public Class TreeManager
    Private ReadOnly project As Project

    Friend Sub New(project As Project)
        Me.project = project
    End Sub

    ''' <summary>
    ''' The rootType argument is ignored here and the only root is always the plan's Subject folder,
    ''' unlike the library, where RootList returns the roots of the tree type that is asked for.
    ''' </summary>
    Default Public ReadOnly Property RootList(rootType As Integer) As List
        Get
            Return New List({project.Plan.@name})
        End Get
    End Property

    Public Function TreeRoot(rootName As String) As SubjectNode
        If rootName <> project.Plan.@name Then Throw New COMException("There is no tree root named " & rootName)
        Return New SubjectNode(project, project.Plan)
    End Function
End Class

''' <summary>A Test Plan folder; its child folders are indexed from 1.</summary>
Public Class SubjectNode
    Private ReadOnly project As Project
    Private ReadOnly element As XElement

    Friend Sub New(project As Project, element As XElement)
        Me.project = project
        Me.element = element
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return element.@name
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return element.<Folder>.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As SubjectNode
        Get
            Return New SubjectNode(project, element.<Folder>.ElementAt(index - 1))
        End Get
    End Property

    Public Function AddNode(nodeName As String) As SubjectNode
        If element.<Folder>.Any(Function(f) f.@name = nodeName) Then Throw New COMException("The folder " & nodeName & " already exists")
        Dim child As XElement = <Folder name=<%= nodeName %>/>
        element.Add(child)
        project.Save()
        Return New SubjectNode(project, child)
    End Function

    ''' <summary>A node reads the Test Plan itself, so it is never stale.</summary>
    Public Sub Refresh()
    End Sub

    Public ReadOnly Property TestFactory As TestFactory
        Get
            Return New TestFactory(project, element)
        End Get
    End Property
End Class

''' <summary>The tests of a folder, and the project's test fields.</summary>
Public Class TestFactory
    Private ReadOnly project As Project
    Private ReadOnly folder As XElement

    Friend Sub New(project As Project, folder As XElement)
        Me.project = project
        Me.folder = folder
    End Sub

    Public ReadOnly Property Fields As List
        Get
            Return New List(From f In project.Definition.<Field> Select New TDField(f))
        End Get
    End Property

    Public Function AddItem(testName As Object) As Test
        If folder.<Test>.Any(Function(t) t.@TS_NAME = CStr(testName)) Then Throw New COMException("A test named " & CStr(testName) & " already exists in this folder")
        Dim element As XElement = <Test id=<%= project.Plan.Descendants("Test").Count() + 1 %> TS_NAME=<%= testName %>/>
        folder.Add(element)
        project.Save()
        Return New Test(project, element)
    End Function

    Public ReadOnly Property Filter As TDFilter
        Get
            Return New TDFilter(project, folder)
        End Get
    End Property
End Class

''' <summary>Selects a folder's tests whose fields equal the given values ("quoted" or not).</summary>
Public Class TDFilter
    Private ReadOnly project As Project
    Private ReadOnly folder As XElement
    Private ReadOnly conditions As New Dictionary(Of String, String)

    Friend Sub New(project As Project, folder As XElement)
        Me.project = project
        Me.folder = folder
    End Sub

    Default Public Property Item(fieldName As String) As String
        Get
            Return If(conditions.ContainsKey(fieldName), conditions(fieldName), "")
        End Get
        Set(value As String)
            conditions(fieldName) = value
        End Set
    End Property

    Public Function NewList() As List
        Return New List(From t In folder.<Test>
                        Where conditions.All(Function(c) t.Attribute(c.Key)?.Value = c.Value.Trim(""""c))
                        Select New Test(project, t))
    End Function
End Class

''' <summary>A test; changed fields are stored by Post.</summary>
Public Class Test
    Private ReadOnly project As Project
    Private ReadOnly element As XElement
    Private ReadOnly changes As New Dictionary(Of String, Object)

    Friend Sub New(project As Project, element As XElement)
        Me.project = project
        Me.element = element
    End Sub

    Public Property Field(fieldName As String) As Object
        Get
            Return If(changes.ContainsKey(fieldName), changes(fieldName), element.Attribute(fieldName)?.Value)
        End Get
        Set(value As Object)
            changes(fieldName) = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return CStr(Field("TS_NAME"))
        End Get
        Set(value As String)
            Field("TS_NAME") = value
        End Set
    End Property

    Public Property Type As String
        Get
            Return CStr(Field("TS_TYPE"))
        End Get
        Set(value As String)
            Field("TS_TYPE") = value
        End Set
    End Property

    Public Sub Post()
        If project.HasVersionControl AndAlso element.@checkedOut <> "true" Then Throw New COMException("The test must be checked out before it is changed")
        For Each change In changes
            element.SetAttributeValue(change.Key, change.Value)
        Next
        changes.Clear()
        project.Save()
    End Sub

    ''' <summary>Drops the changes not posted yet.</summary>
    Public Sub Refresh()
        changes.Clear()
    End Sub

    ''' <summary>Nothing when the project has no version control.</summary>
    Public ReadOnly Property VCS As VCS
        Get
            Return If(project.HasVersionControl, New VCS(project, element), Nothing)
        End Get
    End Property

    Public ReadOnly Property ExtendedStorage As ExtendedStorage
        Get
            Return New ExtendedStorage(project, element.@id)
        End Get
    End Property
End Class

''' <summary>Version control of a test: a check-out, then a check-in that adds a version.</summary>
Public Class VCS
    Private ReadOnly project As Project
    Private ReadOnly element As XElement

    Friend Sub New(project As Project, element As XElement)
        Me.project = project
        Me.element = element
    End Sub

    ''' <summary>
    ''' This does nothing here, unlike the library, where Refresh rereads the object's version
    ''' control state from the server.
    ''' </summary>
    Public Sub Refresh()
    End Sub

    ''' <summary>
    ''' The version, comment and options are ignored here and the test is only marked checked out,
    ''' unlike the library, where the version argument chooses which version is checked out.
    ''' </summary>
    Public Sub CheckOut(version As Object, comment As String, ParamArray options() As Object)
        If element.@checkedOut = "true" Then Throw New COMException("The test is already checked out")
        element.@checkedOut = "true"
        project.Save()
    End Sub

    Public Sub CheckIn(version As String, comment As String, ParamArray options() As Object)
        If element.@checkedOut <> "true" Then Throw New COMException("The test is not checked out")
        element.@checkedOut = Nothing
        element.@version = CStr(Val(element.@version) + 1)
        element.@comment = comment
        project.Save()
    End Sub
End Class

''' <summary>
''' A test's attachments: files put in ClientPath, a local folder, are stored with the test by Save.
''' </summary>
Public Class ExtendedStorage
    Private ReadOnly project As Project
    Private ReadOnly testId As String

    Friend Sub New(project As Project, testId As String)
        Me.project = project
        Me.testId = testId
    End Sub

    Public ReadOnly Property ClientPath As String
        Get
            Return Path.Combine(project.Folder, "client", testId)
        End Get
    End Property

    ''' <summary>
    ''' The wait argument is ignored and the files are copied at once between two local folders,
    ''' unlike the library, which uploads the files matching the pattern from ClientPath to the
    ''' server.
    ''' </summary>
    Public Sub Save(pattern As String, wait As Boolean)
        Dim stored As String = Path.Combine(project.Folder, "attachments", testId)
        Directory.CreateDirectory(stored)
        For Each file In Directory.GetFiles(ClientPath, pattern)
            IO.File.Copy(file, Path.Combine(stored, Path.GetFileName(file)), True)
        Next
    End Sub
End Class
