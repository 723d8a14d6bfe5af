Option Explicit On

Imports TDAPIOLELib
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' Wizard page that parses the exported XML, then on a background worker creates a folder tree and
''' linked tests in the Test Plan. Worker output reaches the UI only through ReportProgress.
''' </summary>
Public Class ProgressPage
    Implements WizardPage

    'Currently just one linkable test type is supported.
    Private Const TEST_TYPE As String = "GH-Tester"

    Private m_ctxt As WizardContext

    'Property values to be used when creating test assets
    Private Const TEST_HTML As String = "<html><head></head><body><img src=""testableResource.jpg""/></body></html>"
    Private Const HTML_FILENAME As String = "test.html"
    ''' <summary>
    ''' Resources are always stored under these fixed names, whatever the source file names are.
    ''' Copies overwrite existing files.
    ''' </summary>
    Private Const IMAGE_FILENAME As String = "testableResource.jpg"
    Private Const PROPS_FILENAME As String = "test.props"
    Private Const ENVIRONMENTS_FILENAME As String = "test.envs"
    Private m_projectPath As String 'The common asset path in all test properties
    Private m_environmentData As String 'String representation of all environments in .env/.env.name pairs in all test environment file

    'Progress tracking
    Private m_assetCount As Integer
    Private m_currentAsset As Integer
    Private m_startTime As DateTimeOffset

    'Replacement of certain characters for asset and folder names
    Private m_regex As New Regex("\\|/|:|""|\?|'|<|>|\||\*|%")

    Public Sub New(ByVal ctxt As WizardContext)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_ctxt = ctxt

    End Sub

    ''' <summary>
    ''' Ingest the test data from the results file returned by RIT's export utility
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseXML(ByVal filename As String) As Boolean

        ' msg is updated before each stage so that the handler below names the stage that failed.
        On Error GoTo formatErr

        Dim dom As XmlDocument
        Dim msg As String
        Dim projectNode As XmlNode

        'Clear tracking variables; values determined from received test data
        Me.m_assetCount = 0
        Me.m_currentAsset = 0

        'Open dom with received test links data
        msg = "ERROR: A problem occurred while reading from the output file:" & vbCrLf & filename
        dom = New XmlDocument()
        ' A missing file or malformed XML raises here and lands in formatErr with the read-error
        ' message.
        dom.Load(filename)

        msg = "ERROR: An unexpected error occurred while processing the data received from RIT."

        'Use the project to grab the root path for the none-tdapi specific section of
        'the property files followed by the list of environments
        projectNode = dom.SelectSingleNode("Project")
        ' The document element must be Project. If it is not, projectNode is Nothing and the path
        ' check below ends the run.
        Me.m_projectPath = getAttrValue(projectNode, "path")
        If Me.m_projectPath Is Nothing Then reportLog("ERROR: No project path was returned from RIT.") : Return False
        Me.m_environmentData = parseEnvironmentData(dom)
        ' parseEnvironmentData always returns a string, possibly empty. Having no environments
        ' only warns, and the run continues.
        If Me.m_environmentData.Trim.Length = 0 Then reportLog("WARNING: There were no environments found in the data received from RIT.")

        'Load all asset data into an object hierarchy and set on wizard context
        m_ctxt.rootFolder = parseFolders(dom)
        ' A missing root folder, or a root folder without a name, ends the run here.
        If m_ctxt.rootFolder Is Nothing Then reportLog("ERROR: There were no test assets found in the data received from RIT. Aborting.") : Return False

        Return True

        'Return to UI with error message
formatErr:

        reportLog(msg & vbCrLf & Err.Number & " " & Err.Description)
        Return False

    End Function

    ''' <summary>
    ''' Ingest the environment file data in the the results file returned by RIT's export utility
    ''' </summary>
    ''' <param name="root"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseEnvironmentData(ByVal root As XmlNode) As String
        Dim sb As New System.Text.StringBuilder
        Dim nodes As XmlNodeList
        Dim envNode As XmlNode
        Dim envFilename As String
        Dim envName As String

        'ingest all environment data
        nodes = root.SelectNodes("/Project/Environments/Environment")
        For Each envNode In nodes

            'The name and file name of the environment comprise the data required to create the file.
            'The file name value is optional, however. That slot will, ideally, contain a value that
            'matches the environment name with a ".env" extension. But, that may not be the case so
            'build the file name from the environment name is a file name is not given
            envName = getAttrValue(envNode, "name")
            If envName Is Nothing Then
                reportLog("WARNING: RIT passed back an environment with no name.")
            Else
                envFilename = getAttrValue(envNode, "filename")
                ' Each environment adds two lines, the file name and then the name. A missing file
                ' name becomes the name plus ".env", e.g. "Dev" gives "Dev.env" then "Dev".
                If envFilename Is Nothing Then
                    sb.AppendLine(envName & ".env")
                Else
                    sb.AppendLine(envFilename)
                End If
                sb.AppendLine(envName)
            End If
        Next

        'Remove terminating CRLF text text as it is not needed
        Dim len As Integer = System.Environment.NewLine.Length
        ' Drops the line break after the last pair so the file does not end with an empty line. An
        ' empty builder is left as it is.
        If sb.Length > len Then sb.Remove(sb.Length - len, len)

        Return sb.ToString

    End Function


    ''' <summary>
    ''' Ingest the asset data in the the results file returned by RIT's export utility
    ''' </summary>
    ''' <param name="dom"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseFolders(ByVal dom As XmlDocument) As Folder
        Dim fldrNode As XmlNode

        'Find root folder
        fldrNode = dom.SelectSingleNode("/Project/Folders/Folder")
        If fldrNode Is Nothing Then
            reportLog("ERROR: " _
            & "RIT passed back data with no folders.")
            Return Nothing
        End If

        'Ingest rest of folders
        Return parseFolder(fldrNode, Nothing)

    End Function

    ''' <summary>
    ''' Ingest the asset data in the the results file returned by RIT's export utility
    ''' NOTE: Recursive
    ''' </summary>
    ''' <param name="node"></param>         The target XML node
    ''' <param name="parentFolder"></param> The current parent folder
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function parseFolder(ByVal node As XmlNode _
    , ByVal parentFolder As Folder) As Folder
        Dim nodes As XmlNodeList
        Dim childNode As XmlNode
        Dim fullName As String
        Dim folder As Folder
        Dim childFolder As Folder

        'An assumption is made here that a fully qualified name will be returned
        'from RIT. This name is stripped of characters not allowed by Quality
        'Center but the user can manually correct the message and resend the
        'request without altering the filter in RIT.
        fullName = getAttrValue(node, "name")
        ' Returning Nothing drops this folder along with all its assets and subfolders. For the
        ' top folder, it ends the whole run.
        If fullName Is Nothing Then
            reportLog("WARNING: RIT passed in a folder with no name.")
            Return Nothing
        End If

        '(these will be truncated from Quality Center objects)
        folder = New Folder(parentFolder, fullName)

        'Start: Ensure root level object is invisible
        If folder.Parent Is Nothing Then
            folder.Visible = False
        Else
            If folder.Parent.Parent Is Nothing Then
                folder.Visible = False
            Else
                folder.Visible = True
            End If
        End If
        'End: Ensure root level object is invisible

        'Start: Parse Assets
        nodes = node.SelectNodes("Asset")
        ' Assets are read before subfolders, and createFolder creates them in the same order.
        For Each childNode In nodes
            parseAsset(childNode, folder)
        Next
        'End: Parse Assets

        'Start: Parse Folders
        nodes = node.SelectNodes("Folder")
        For Each childNode In nodes
            childFolder = parseFolder(childNode, folder)
            If childFolder IsNot Nothing Then
                folder.Children.Add(childFolder)
            End If
        Next
        'End: Parse Folders

        Return folder

    End Function

    ''' <summary>
    ''' Initialize asset data
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Private Sub parseAsset(ByVal node As XmlNode _
    , ByVal parent As Folder)
        Dim asset As Asset
        Dim name As String
        Dim id As String
        Dim htmlPath As String
        Dim imagePath As String

        'Aggregate asset data as long as a name and Quality Center ID
        'Without both values no match in Quality Center can be made.
        'Most QC objects impose a name limitation on assets due to file
        'system constraints. Thus, an assumption is made here that a
        'name is returned from RIT. This name is truncated from Quality
        'Center objects.
        name = getAttrValue(node, "name")
        id = getAttrValue(node, "id")
        htmlPath = getAttrValue(node, "html")
        imagePath = getAttrValue(node, "image")
        ' The count is raised before the id and name check, so skipped assets still count toward
        ' the total shown in the progress bar.
        Me.m_assetCount += 1
        If id Is Nothing Or name Is Nothing Then
            reportLog("WARNING: Asset received from RIT with no id or name.")
            Return
        End If

        'Temp file folder is the result of a web call
        If m_ctxt.tempFolder Is Nothing AndAlso Not (htmlPath Is Nothing) AndAlso htmlPath.Trim.Length > 4 Then
            m_ctxt.tempFolder = htmlPath
        ElseIf m_ctxt.tempFolder Is Nothing AndAlso Not (imagePath Is Nothing) AndAlso imagePath.Trim.Length > 4 Then
            m_ctxt.tempFolder = imagePath
        End If

        'Add asset data to internal folder schema
        asset = New Asset(parent, name, id, htmlPath, imagePath)
        parent.Assets.Add(asset)

    End Sub

    ''' <summary>
    ''' Returns the trimmed attribute value, or Nothing when the node or attribute is missing or the
    ''' value is blank. Callers test only for Nothing.
    ''' </summary>
    Private Function getAttrValue(ByVal node As XmlNode, ByVal name As String) As String
        Dim attr As XmlNode
        If Not node Is Nothing Then
            attr = node.Attributes.GetNamedItem(name)
            If Not attr Is Nothing AndAlso Not attr.Value Is Nothing Then
                If attr.Value.Trim.Length > 0 Then Return attr.Value.Trim
            End If
        End If
        Return Nothing
    End Function

#Region "ControlMethods"

    ''' <summary>
    ''' Implements interface method called when this progress page is displayed
    ''' </summary>
    Public Sub OnShow(ByVal nextPage As Boolean) Implements WizardPage.OnShow

        'Configure progress bar
        Me.progressBar.Style = ProgressBarStyle.Marquee

        'Disable Back and Next buttons
        Me.m_ctxt.backButton.Enabled = False
        Me.m_ctxt.nextButton.Enabled = False
        Me.m_ctxt.closeButton.Enabled = True
        Me.m_ctxt.closeButton.Text = "Cancel"
        Me.logTxt.Text = ""

        'Announce intended destination of tests
        Me.log("Creating tests in:" & vbCrLf _
        & "Server:  " & Me.m_ctxt.tdc.ServerURL & vbCrLf _
        & "User:    " & Me.m_ctxt.tdc.UserName & vbCrLf _
        & "Domain:  " & Me.m_ctxt.tdc.DomainName & vbCrLf _
        & "Project: " & Me.m_ctxt.tdc.ProjectName)

        'Initiate processing
        Me.progressBar.MarqueeAnimationSpeed = 100
        ' RunWorkerAsync throws while the worker is busy, so showing the page again mid-run does
        ' not restart it. The start time is reset only for a new run.
        If Not Me.task.IsBusy Then
            Me.m_startTime = DateTime.Now
            Me.task.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Implements interface method called when this page must handle cancellations.
    ''' </summary>
    Public Sub OnCancel() Implements WizardPage.OnCancel
        ' CancelAsync only sets CancellationPending. The worker stops at its next check.
        Me.task.CancelAsync()
    End Sub

    Public Function validateData() As Boolean Implements WizardPage.validateData
        Return True
    End Function

    ''' <summary>
    ''' Runs on a worker thread. All UI output goes through reportLog and bumpProgess, which hand
    ''' data to ProgressChanged on the UI thread.
    ''' </summary>
    Private Sub task_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles task.DoWork
        Dim treeMgr As TreeManager
        Dim root As SubjectNode
        Dim msg As String = "ERROR: Failed to parse the data returned from RIT."

        ' Each failure below has been logged. It is raised with msg, so RunWorkerCompleted reports
        ' an error instead of completion.
        'Obtain test data from RIT
        If Not Me.parseXML(m_ctxt.resultPath) Then Throw New ApplicationException(msg)

        msg = "ERROR: Failed to access the root Quality Center tree node."
        treeMgr = CType(Me.m_ctxt.tdc.TreeManager, TreeManager)
        root = getRootFolder(treeMgr)
        If root Is Nothing Then Throw New ApplicationException(msg)

        If Not deriveRootFolderName(root, m_ctxt.rootFolder) _
        Then Throw New ApplicationException(msg)

        If Me.task.CancellationPending Then
            ' Setting e.Cancel is what makes RunWorkerCompleted report Cancelled.
            If Not e.Cancel Then e.Cancel = True
            Return
        End If

        msg = "ERROR: Failed to create the folder tree in Quality Center."
        If Not createFolder(root, m_ctxt.rootFolder, e) AndAlso Not e.Cancel Then Throw New ApplicationException(msg)

    End Sub

    Private Sub task_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles task.ProgressChanged
        Dim pd As ProgressData

        If Not (e.UserState Is Nothing) Then
            pd = CType(e.UserState, ProgressData)
            If Not pd.isLog Then
                Me.progressBar.Style() = ProgressBarStyle.Continuous
                ' Maximum is set before Value because a Value above Maximum throws. Maximum is the
                ' parsed asset count, which includes assets skipped for a missing id or name.
                Me.progressBar.Maximum = Me.m_assetCount
                Me.progressBar.Text = e.ProgressPercentage.ToString + "%"
                Me.progressBar.Value = pd.Count
                Me.totalLbl.Text = CStr(Me.m_assetCount)
                Me.countLbl.Text = CStr(Me.progressBar.Value)
            Else
                Me.log(pd.Message)
            End If
        End If
    End Sub

    Private Sub task_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles task.RunWorkerCompleted
        ' DateTime.Now converts implicitly to DateTimeOffset at the local offset, matching
        ' m_startTime.
        Dim t1 As DateTimeOffset = DateTime.Now
        Dim ts As TimeSpan = t1 - Me.m_startTime
        Me.log("Elapsed time: " & ts.ToString)

        If e.Cancelled Then
            Me.log("The process was canceled by user. " _
            & "Unwanted tests will have to be manually deleted " _
            & "in the Quality Center client.")
            Me.m_ctxt.closeButton.Text = "Close"

        ElseIf Not e.Error Is Nothing Then
            MsgBox("An error occurred while creating tests: " _
            & vbCrLf & e.Error.Message, , "Task error")
            Me.log("An error occurred while creating tests: " _
            & vbCrLf & e.Error.Message)
            Me.log("Unwanted tests will have to be manually deleted " _
            & "in the Quality Center client.")
            Me.m_ctxt.closeButton.Text = "Close"
        Else
            Me.log("Process Complete.")
            Me.m_ctxt.closeButton.Text = "Finish"
        End If
        Me.m_ctxt.backButton.Enabled = True
        Me.m_ctxt.nextButton.Enabled = False
        Me.m_ctxt.closeButton.Enabled = True
        ' Leaves marquee mode so the full bar shows however the run ended, including before any
        ' asset was processed.
        If Me.progressBar.Style() = ProgressBarStyle.Marquee Then
            Me.progressBar.Style() = ProgressBarStyle.Continuous
        End If
        Me.progressBar.MarqueeAnimationSpeed = 0
        Me.progressBar.Value = Me.progressBar.Maximum
    End Sub

    ''' <summary>
    ''' Sends a log message to the UI operation
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Public Sub reportLog(ByVal message As String)
        ' Log messages travel through ReportProgress with 0 percent. ProgressChanged tells them
        ' apart by ProgressData.isLog.
        Me.task.ReportProgress(0, New ProgressData(message))
    End Sub

    Public Sub bumpProgess()
        Me.m_currentAsset += 1
        ' Percent is the rounded share of assets handled so far, e.g. 1 of 3 gives 33.33 and
        ' rounds to 33. m_assetCount is at least 1 here, because this is reached only for assets
        ' that were counted while parsing.
        Me.task.ReportProgress( _
        CType((Me.m_currentAsset / Me.m_assetCount) * 100, Integer) _
        , New ProgressData(Me.m_currentAsset))
    End Sub

#End Region

#Region "WriteTests"

    ''' <summary>
    ''' Write the progress messages from the output process to the UI
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub log(ByVal message As String)
        ' Moving the caret to the end and scrolling keeps the newest line in view.
        Me.logTxt.Text = Me.logTxt.Text & message & vbCrLf
        Me.logTxt.SelectionStart = Me.logTxt.Text.Length
        Me.logTxt.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Recursive function that creates a semantic, grouping folder at each
    ''' traversed tree node followed by a test at each child folder
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="folder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createFolder(ByVal parent As SubjectNode _
    , ByVal folder As Folder _
    , ByVal e As DoWorkEventArgs) As Boolean
        Dim node As SubjectNode
        Dim asset As Asset
        Dim childFolder As Folder
        Dim folderName As String

        On Error GoTo createFolderErr

        'Check before performing I/O operations
        If Me.task.CancellationPending Then
            If Not e.Cancel Then e.Cancel = True
            Return False
        End If

        'Create folder
        folderName = Me.createSafeName(parent, folder.Name, False)
        node = CType(parent.AddNode(folderName), SubjectNode)
        reportLog("[Created Folder]: " & folder.Name & " (" & folderName & ")")

        'Process assets
        For Each asset In folder.Assets

            'Check before performing I/O operations
            If Me.task.CancellationPending Then
                If Not e.Cancel Then e.Cancel = True
                Return False
            End If

            ' createAsset handles its own errors, so one failed asset does not stop the folder.
            createAsset(node, asset)
        Next

        'Process child folders - Recursive
        For Each childFolder In folder.Children
            ' A False from a subfolder also stops all remaining siblings and ancestors.
            If Not createFolder(node, childFolder, e) _
            Then Return False
        Next

        'Return to normal operation
        Return True

        'Return to UI with error message
createFolderErr:
        ' A failure while adding this folder returns False, which ends the rest of the traversal.
        reportLog("ERROR: Failed to create folder: " & folder.Name _
        & vbCrLf & Err.Number & " " & Err.Description)
        Return False

    End Function

    ''' <summary>
    ''' Logs and returns Nothing when no root name is found. task_DoWork then ends without creating
    ''' anything.
    ''' </summary>
    Private Function getRootFolder(ByVal treeMgr As TreeManager) As SubjectNode
        Dim rootName As String = CType(treeMgr(0)(1), String)

        If rootName Is Nothing OrElse rootName.Length = 0 Then
            reportLog("ERROR: Could not retrieve root node of Quality Center Test Plan project tree")
            Return Nothing
        End If

        Return CType(treeMgr.TreeRoot(rootName), SubjectNode)

    End Function

    ''' <summary>
    ''' Create a uniquely named folder on the root node of the Test Plan
    ''' project tree to hold all new test links
    ''' </summary>
    ''' <param name="rootNode">Root node of the Test Plan folder structure</param>
    ''' <param name="folder">A folder instance containing all new Asset objects to be links
    ''' to Quality Center tests</param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Function deriveRootFolderName(ByVal rootNode As SubjectNode, ByVal folder As Folder) As Boolean

        On Error GoTo deriveRootFolderNameErr

        ' Makes the top folder name unique among the children of the Test Plan root before
        ' anything is created, so a rerun with the same export gets a new numbered folder.
        folder.Name = Me.deriveFolderUniqueName(rootNode, folder.Name)
        reportLog("Folder created to contain new tests in Quality Center: /Subject/" & folder.Name)
        Return True

        'Return to UI with error message
deriveRootFolderNameErr:
        reportLog("ERROR: Failed to derive a suitable root folder name: " & folder.Name _
        & vbCrLf & Err.Number & " " & Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' Test for a name-based, child node existence
    ''' </summary>
    ''' <param name="node"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function nodeExists(ByVal node As SubjectNode, ByVal name As String) As Boolean
        Dim child As SubjectNode

        ' Quality Center collections are indexed from 1, hence 1 To Count. Only direct children
        ' are checked.
        For i As Integer = 1 To node.Count
            child = CType(node(i), SubjectNode)
            If Not child Is Nothing And child.Name = name Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Link a Quality Center test to an RIT asset
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <param name="asset"></param>
    ''' <remarks></remarks>
    Private Sub createAsset(ByVal parent As SubjectNode, ByVal asset As Asset)
        Dim test As Test
        Dim vcs As VCS
        Dim factory As TestFactory
        Dim assetName As String = asset.Name

        On Error GoTo createAssetErr

        'Record the processing of an asset
        Me.bumpProgess()

        'Create test
        factory = CType(parent.TestFactory, TestFactory)

        'Try first to create a test object with a safe name.
        assetName = createSafeName(parent, asset.Name, True)
        ' Resume Next lets the first AddItem fail without jumping to the handler. Err.Clear makes
        ' sure the check below sees only this call's error.
        On Error Resume Next
        Err.Clear()
        test = CType(factory.AddItem(assetName), Test)

        'On error the reason for the error is almost certainly that the name exists already.
        'Send the name to be evaluated and get back a semantically instructive name from it
        'maybe with a numerical extension.
        If Err.Number <> 0 Then
            ' The retry uses a numbered name. If this second AddItem also fails, the error goes to
            ' createAssetErr and the asset is skipped.
            assetName = Me.deriveAssetUniqueName(parent, assetName)
            On Error GoTo createAssetErr
            test = CType(factory.AddItem(assetName), Test)
        End If

        On Error GoTo createAssetErr

        'Check for version control
        vcs = getVersionControlTest(test)
        If Not vcs Is Nothing Then

            vcs = test.VCS
            vcs.Refresh()
            vcs.CheckOut(-1, "Link the test to an RIT Asset.", False, False, True)
            vcs.Refresh()

            'Set data members and persist changes to Quality Center
            test.Name = assetName
            ' In the version-controlled branch nothing is posted until after linking. The Post
            ' below persists these values before check-in.
            test.Type = TEST_TYPE
        Else

            'Set data members and persist changes to Quality Center
            test.Refresh()
            test.Name = assetName
            test.Type = TEST_TYPE
            test.Post()
        End If

        ' Every test gets the same default field values from the wizard context, applied before
        ' the final Post.
        setDefaultTestFieldValues(m_ctxt.defaultFields, test)
        linkTest(test, asset)

        test.Post()

        If Not vcs Is Nothing Then
            ' Check-in comes after the Post so the checked-in version holds the linked fields and
            ' files.
            vcs.CheckIn("", "Link the test to an RIT Asset.", True, True)
        End If

        Me.reportLog("[Created Test]: " & asset.Name & " (" & assetName & ")")
        Return

        'Return to UI with error message
createAssetErr:
        ' The failure is logged and the sub returns normally, so createFolder carries on with the
        ' next asset.
        reportLog("ERROR: Failed to create asset: " & asset.Name & " (" & assetName & ")" _
        & vbCrLf & Err.Number & " " & Err.Description)
    End Sub

    ''' <summary>
    ''' Any error raised by reading test.VCS is caught, and the function then returns Nothing.
    ''' </summary>
    Private Function getVersionControlTest(ByVal test As Test) As VCS

        Dim vcs As VCS

        On Error GoTo getVersionControlTestErr

        'Check for version control
        vcs = test.VCS

        If Not vcs Is Nothing Then
            Return vcs
        End If

' Reached both on error and when VCS is Nothing.
getVersionControlTestErr:
        Return Nothing

    End Function

    Private Sub linkTest(ByVal test As Test, ByVal asset As Asset)
        Dim folder As String
        Dim storage As ExtendedStorage
        Dim content As StringBuilder

        'Create container folder for test assets in Quality Center repository.
        'Values set to this folder are not persisted until saved (see further
        'below).
        storage = CType(test.ExtendedStorage, ExtendedStorage)
        ' Files are written into the storage's client path first and are only uploaded by the Save
        ' at the end, so every file must exist before that call.
        folder = storage.ClientPath
        FileIO.FileSystem.CreateDirectory(folder)

        'Copy test assets from temp directory to the Quality Center repository
        If asset.ImageFile.Trim.Length <> 0 _
        Then FileIO.FileSystem.CopyFile(asset.ImageFile, folder & "\" & IMAGE_FILENAME, True)
        If asset.HtmlFile.Trim.Length <> 0 _
        Then FileIO.FileSystem.CopyFile(asset.HtmlFile, folder & "\" & HTML_FILENAME, True)

        'If any environments were passed back then write the data to the output file
        If m_environmentData.Length > 0 Then
            ' StreamWriter replaces any existing file and writes UTF-8.
            Using sw As New StreamWriter(folder & "\" & ENVIRONMENTS_FILENAME)
                sw.Write(m_environmentData)
            End Using
        End If

        'Write test properties file
        content = New StringBuilder
        ' The props file has three lines with no trailing line break: the project path, the asset
        ' path from deriveAssetPath, then the asset id.
        content.AppendLine(m_projectPath)
        content.AppendLine(deriveAssetPath(asset))
        content.Append(asset.Id)
        Using sw As New StreamWriter(folder & "\" & PROPS_FILENAME)
            sw.Write(content.ToString)
        End Using

        'Extended storage files are a file system analog to cabinet files. Here
        'each file in the client path is added to the object.
        storage.Save("*.*", True)

    End Sub

    Private Sub setDefaultTestFieldValues(ByVal fields As Collection, ByVal test As Test)

        Dim field As QCTestField

        For Each field In fields
            test.Field(field.Name) = field.Value
        Next

    End Sub

    Private Function deriveAssetPath(ByVal asset As Asset) As String
        Dim path As New StringBuilder("/" & asset.Name)

        ' Only the asset's immediate folder is skipped, and only when it is named exactly "Suites"
        ' or "Tests". The comparison is case-sensitive.
        Dim parent As Folder = asset.Parent
        If Not asset.Parent Is Nothing _
        AndAlso (parent.Name = "Suites" Or parent.Name = "Tests") _
        Then parent = parent.Parent

        ' Example: root R and its child P are invisible, P holds X, X holds Tests, and Tests holds
        ' asset Login. Tests is skipped and X is prepended, giving "/X/Login". R and P are left
        ' out, and removing the leading slash yields "X/Login".
        Do
            If parent.Visible _
            Then path.Insert(0, "/" & parent.Name)
            parent = parent.Parent
        Loop Until parent Is Nothing

        'Removed root (invisible) folder
        path.Remove(0, 1)

        Return path.ToString

    End Function

    ''' <summary>
    ''' Quality Center imposes character limits for assets and test names
    ''' It makes little sense to force a caller to then instruct the server
    ''' about the nature of the character restrictions as well as their own
    ''' so replacements are made in all cases. Here, the proper naming
    ''' restrictions are then communicated back to the user.
    ''' </summary>
    ''' <param name="node">The current Quality Center node</param>
    ''' <param name="name">The MS filesystem-safe (a subset of its own allowed values)
    ''' name of the Quality Center asset/folder</param>
    ''' <param name="isAsset">Whether or not the name is for an asset
    ''' Otherwise the name for a folder is being evaluated</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSafeName(ByVal node As SubjectNode _
    , ByVal name As String, ByVal isAsset As Boolean) As String

        Dim c As Match

        c = m_regex.Match(name)
        ' A name without any of the listed characters is returned unchanged and is not checked for
        ' uniqueness here.
        If c Is Nothing Or Not c.Success Then Return name

        Dim safeName As String
        Dim uniqueName As String
        Dim nodeType As String

        ' Every listed character becomes an underscore, e.g. "a/b:c" becomes "a_b_c". Only then is
        ' a numbered suffix added if needed.
        safeName = m_regex.Replace(name, "_")
        If isAsset Then
            nodeType = "asset"
            uniqueName = Me.deriveAssetUniqueName(node, safeName)
        Else
            nodeType = "folder"
            uniqueName = Me.deriveFolderUniqueName(node, safeName)
        End If
        reportLog("WARNING: RIT " & nodeType & " name contained illegal characters for a QC test name. Changed to: " & uniqueName)
        Return uniqueName

    End Function

    ''' <summary>
    ''' Test asset names must be unique in the test plan tree at the target folder
    ''' This function will determine whether or not a sequentially numbered name
    ''' is need to nsure uniqueness.
    ''' </summary>
    ''' <param name="node">The tree node containing the target test</param>
    ''' <param name="assetName">The name requested to be created</param>
    ''' <returns>String - the name given to the test to ensure uniqueness</returns>
    ''' <remarks></remarks>
    Private Function deriveAssetUniqueName(ByVal node As SubjectNode, ByVal assetName As String) As String
        Dim factory As TestFactory = CType(node.TestFactory, TestFactory)
        Dim filter As TDFilter = CType(factory.Filter, TDFilter)
        Dim i As Integer = 1
        Dim uniqueName As String = assetName
        While Me.testExists(filter, uniqueName)
            ' The counter is appended to the original name, not to the last attempt. With "Login"
            ' and "Login1" taken, the result is "Login2".
            uniqueName = assetName & CStr(i)
            i += 1
        End While
        Return uniqueName
    End Function

    ''' <summary>
    ''' Determines whether or not a test of the given name exists in the folder with the given ID
    ''' </summary>
    ''' <param name="filter"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function testExists(ByVal filter As TDFilter, ByVal name As String) As Boolean
        Dim testList As List

        ' Quoting keeps a name containing spaces as one value in the filter.
        filter("TS_NAME") = """" & name & """"
        testList = filter.NewList()
        Return testList.Count > 0
    End Function

    ''' <summary>
    ''' Folder names must be unique in the test plan tree at the target sub folder
    ''' This function will determine whether or not a sequentially numbered name
    ''' is needed to ensure uniqueness.
    ''' </summary>
    ''' <param name="node">The tree node containing the target folder</param>
    ''' <param name="folderName">The name requested to be created</param>
    ''' <returns>String - the name given to the folder to ensure uniqueness</returns>
    ''' <remarks></remarks>
    Private Function deriveFolderUniqueName(ByVal node As SubjectNode, ByVal folderName As String) As String
        Dim i As Integer = 1
        Dim uniqueName As String = folderName
        While Me.nodeExists(node, uniqueName)
            ' Same numbering as for tests, but checked against the node's direct children. With
            ' "Suite" and "Suite1" taken, the result is "Suite2".
            uniqueName = folderName & CStr(i)
            i += 1
        End While
        Return uniqueName
    End Function

    ''' <summary>
    ''' Tests that a folder or test name with the same name does not exist in the requested parent
    ''' </summary>
    ''' <param name="node">The node to be evaluated as containing the requested new child</param>
    ''' <param name="newName">The name of the requested child item</param>
    ''' <returns>Boolean - true if a duplicate name exists</returns>
    ''' <remarks></remarks>
    Private Function childExists(ByVal node As SubjectNode, ByVal newName As String) As Boolean
        Dim child As SubjectNode

        ' Refreshes so that children added since the node was last read are included.
        node.Refresh()
        For i As Integer = 1 To node.Count
            child = CType(node(i), SubjectNode)
            If newName = child.Name Then Return True
        Next
        Return False
    End Function

#End Region

End Class
