Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Three pages take turns in mainPanel. Between the login and defaults pages, ResourceSelector.exe
''' runs on BackgroundWorker1 and writes its result to m_ctxt.resultPath.
''' </summary>
Public Class QuickLinkWizard
    ''' <summary>
    ''' The MAX_PATH on Unix is 1024, and on Microsoft Windows areas is 
    ''' at least 260. Unfortunately, in the SDK 4.7 the MAX_PATH seems has been
    ''' called from 260 to 516.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const MAX_PATH = 516

    ''' <summary>
    ''' No file association exists between for this file type.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERROR_FILE_NO_ASSOCIATION As Long = 31

    ''' <summary>
    ''' The file was not found. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERROR_FILE_NOT_FOUND As Long = 2

    ''' <summary>
    ''' The path was not found. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERROR_PATH_NOT_FOUND As Long = 3

    ''' <summary>
    ''' The specified DLL was not found.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const ERROR_DLL_NOT_FOUND As Long = 32

    ''' <summary>
    ''' ResourceSelector.exe returns the following exit codes.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RETVAL_INVALID_PATH = 9001
    ''' <summary>
    ''' This exit code closes the wizard without the confirmation prompt, because FormClosing checks
    ''' for it.
    ''' </summary>
    Private Const RETVAL_CANCELLED = 1
    ''' <summary>
    ''' ResourceSelector ran without errors.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RETVAL_OK = 0
    ''' <summary>
    ''' DoWork also assigns this code on any failure, which sends the user back to the login page.
    ''' </summary>
    Private Const RETVAL_BACK_PRESSED = 9002

    ''' <summary>
    ''' This exit code is not a return value of the ResourceSelector,
    ''' but a fake value used during the Form's operations.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RETVAL_UNDEFINED = -9999

    ''' <summary>
    ''' Indexed by page number, so the order must match LOGIN_PAGE, DEFAULTS_PAGE and PROGRESS_PAGE.
    ''' </summary>
    Dim CAPTIONS() As String = {"Enter valid login credentials to Authenticate. Then choose the desired Quality Center Project you wish to create linked RIT tests in.", _
                                "Enter default values for the required test fields in Quality Center.", _
                                "Please wait while the Quality Center tests are created and linked to RIT test assets."}
    ''' <summary>
    ''' These values index CAPTIONS and select the page in switchPage.
    ''' </summary>
    Const LOGIN_PAGE As Integer = 0
    Const DEFAULTS_PAGE As Integer = 1
    Const PROGRESS_PAGE As Integer = 2

    ''' <summary>
    ''' Where the authentication is entered and logged in QC.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_loginPage As LoginPage

    ''' <summary>
    ''' The values used to assign defaults.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_defaultsPage As DefaultsPage

    ''' <summary>
    ''' Where the new QC tests are created and the RIT assets linked.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_progressPage As ProgressPage

    ''' <summary>
    ''' Which page the wizard is currently on.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_currentPage As Integer

    ''' <summary>
    ''' The exit code returned from the ResourceSelector.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_exitCode As Integer = RETVAL_UNDEFINED

    ''' <summary>
    ''' Accumulates information gathered from the other pages.
    ''' </summary>
    ''' <remarks></remarks>
    Dim m_ctxt As New WizardContext()

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BackgroundWorker1.WorkerReportsProgress = True
        ' There is no cancellation. FormClosing refuses to close while the worker is busy, so a
        ' running ResourceSelector cannot be stopped from the form.
        BackgroundWorker1.WorkerSupportsCancellation = False
    End Sub

    Private Sub QuickLinkWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '
        ' These three buttons are hosted by this object and given to the
        ' different pages to use.
        '
        m_ctxt.backButton = backButton
        ' The pages get the context rather than the form, so they reach these buttons only through
        ' it.
        m_ctxt.nextButton = nextButton
        m_ctxt.closeButton = closeButton

        m_loginPage = New LoginPage(m_ctxt)
        m_defaultsPage = New DefaultsPage(m_ctxt)
        m_progressPage = New ProgressPage(m_ctxt)

        '
        ' Specify that the pages should stretch with size. There's no way to
        ' do this in the Designer.
        '
        m_loginPage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        m_defaultsPage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        m_progressPage.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' With nextPage True the Next button starts disabled on the login page.
        switchPage(LOGIN_PAGE, True)
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        ' The button text doubles as wizard state. "Close" and "Finish" close the form, "Cancel"
        ' hands off to the progress page and keeps the form open, and any other text does nothing.
        If closeButton.Text = "Close" Then
            Close()
        ElseIf closeButton.Text = "Finish" Then
            Close()
        ElseIf closeButton.Text = "Cancel" Then
            m_progressPage.OnCancel()
        End If
    End Sub

    Private Sub nextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nextButton.Click
        ' The progress page has no Next action, and switchPage disables Next there.
        Select Case (m_currentPage)
            Case LOGIN_PAGE
                loginNext()
            Case DEFAULTS_PAGE
                defaultsNext()
        End Select
    End Sub

    Private Sub backButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backButton.Click
        Select Case (m_currentPage)
            Case DEFAULTS_PAGE
                switchPage(LOGIN_PAGE, False)
            Case PROGRESS_PAGE
                switchPage(DEFAULTS_PAGE, False)
        End Select
    End Sub

    Private Sub QuickLinkWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing now would let cleanup delete the result file that ResourceSelector is still
        ' writing.
        If BackgroundWorker1.IsBusy Then
            MsgBox("The RIT portion of the tool is still running. The Close operation is not permitted.", MsgBoxStyle.Information)
            e.Cancel = True
            Exit Sub
        End If

        '
        ' Always ask if the user really wants to close the Wizard.
        ' There is no guarantee any one page is valid to exit the
        ' Wizard.
        '
        Dim answer As MsgBoxResult
        ' Finish and a cancelled ResourceSelector skip the prompt. Every other close asks first.
        If closeButton.Text = "Finish" Or m_exitCode = RETVAL_CANCELLED Then
            answer = MsgBoxResult.Yes
        Else
            answer = MsgBox("Are you sure you want to exit?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
        End If
        If (answer = MsgBoxResult.Yes) Then

            ' cleanup catches and reports its own errors, so disconnect still runs afterwards.
            cleanup()

            '
            ' If we had logged in, disconnect.
            '
            m_loginPage.disconnect()
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Make the connection to the ResourceSelector run the ResourceSelector.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub loginNext()
        ' Any error is shown and goes back to the login page, and the wait cursor is always restored.
        On Error GoTo ErrorHandler

        Cursor.Current = Cursors.WaitCursor

        '
        ' Prevent the user from clicking on a button during the 
        ' authentication network operations. A better way to
        ' prevent hanging the GUI is to put this stuff in a separate thread.
        '
        closeButton.Enabled = False
        ' These stay disabled while the worker runs. switchPage sets them again when the worker
        ' completes, or here when the connection fails.
        nextButton.Enabled = False

        ' We dont want to tie the runtime of RIT to that of a temporarily
        ' allocated ResourcesSelector.exe. Run this using background worker.
        ' ...prevents GUI hangs.
        If m_loginPage.connect() Then
            ' Calling RunWorkerAsync on a busy worker throws InvalidOperationException, so it is
            ' guarded here.
            If BackgroundWorker1.IsBusy <> True Then
                BackgroundWorker1.RunWorkerAsync()
            End If
        Else
            switchPage(LOGIN_PAGE, False)
        End If

ResetCursor:
        Cursor.Current = Cursors.Default
        Exit Sub

ErrorHandler:
        MsgBox("Failed starting ResourceSelector." & vbCrLf & Err.Number & " " & Err.Description, _
            MsgBoxStyle.OkOnly, "Data error")
        switchPage(LOGIN_PAGE, False)
        Resume ResetCursor
    End Sub

    ''' <summary>
    ''' Enable the save of all defaults. Load the progress page which will initiate the creation
    ''' of tests.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub defaultsNext()
        ' If validation fails, the user stays on the defaults page.
        If m_defaultsPage.validateData() Then
            switchPage(PROGRESS_PAGE, True)
        End If
    End Sub

    ''' <summary>
    ''' Look on the system for the actual location of the ResourceSelector.exe.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getResourceSelector() As String
        '
        ' Find the ResourceSelector.exe path dynamically by getting the current user
        ' temp directory, creating a Dummy temp file that Windows uses to resolve the executable
        ' file associated with .ghp extentions.
        '
        Dim tempPath As String = Path.GetTempPath()
        ' FindExecutable needs an existing file with the .ghp extension, and an empty one is
        ' enough. cleanup does not remove it.
        Dim tempFile As String = tempPath & "Dummy.ghp"
        If Not File.Exists(tempFile) Then
            Dim fs As New StreamWriter(tempFile)
            fs.Close()
            fs = Nothing
        End If
        Dim resourceSelector As String = getExecutableFile("Dummy.ghp", tempPath)
        '
        ' Extract the path from returned executable which for example will look like:
        '
        'c:\Program Files (x86)\...\RIT\ResourceSelector.exe
        '
        Dim inx As Long = InStrRev(resourceSelector, "\")
        ' This assumes ResourceSelector.exe sits beside the executable associated with .ghp. For
        ' example, C:\Apps\RIT\Runner.exe becomes C:\Apps\RIT\ResourceSelector.exe. With no
        ' backslash, inx is 0 and Left(…, -1) throws.
        Return Strings.Left(resourceSelector, inx - 1) & "\ResourceSelector.exe"

    End Function

    ''' <summary>
    ''' Wraps a Windows API call to dynamically find the executable for a specified
    ''' file and the file's directory.
    ''' 
    ''' NOTE: Some other code I pulled out of the intertubes says that the path can
    ''' actually be a URL (not a drive or filename), and that FindExecutable can work
    ''' with that. Further tests don't confirm this, however.
    ''' 
    ''' This value occurs in the system registry either as:
    ''' HKEY_CLASSES_ROOT\<Program Name>\shell\open\command
    '''  or without open in post 2000 release
    ''' HKEY_CLASSES_ROOT\<Program Name>\shell\command
    ''' 
    ''' A situation occurred where the .ghp file type was not
    ''' recognized on the Windows OS yet the ResourceSelector was correctly
    ''' registered. Thus, getting the registry value does not work. Instead,
    ''' use the FindExecutable. Note that the Windows DLLimposes an undocumented
    ''' limit to 260 characters on the length of a file 
    ''' 
    ''' Return the first instance of the application to execute on the
    ''' file.
    ''' </summary>
    ''' <param name="lpFile">The file name that we mimic was open (double-clicked) by the user.</param>
    ''' <param name="lpDirectory">The path where this file will temporarily reside.</param>
    ''' <returns>The path of the runtime application</returns>
    ''' <remarks></remarks>
    <DllImport("shell32.dll", EntryPoint:="FindExecutable", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function FindExecutable( _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFile As String, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpDirectory As String, _
     ByVal sResult As System.Text.StringBuilder) As IntPtr
    End Function

    ''' <summary>
    ''' Extract the runtime application which will be run to 
    ''' execute open (double click) on the temporary
    ''' fileName in the path.
    ''' 
    ''' Returns the runtime application AND path of a runtime 
    ''' application which opens the temporary file created.
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getExecutableFile(ByVal fileName As String, ByVal path As String) As String
        ' FindExecutable writes the found executable path into this 260-character buffer.
        Dim result As New System.Text.StringBuilder(260)
        Dim ptr As IntPtr = FindExecutable(fileName, path, result)
        Dim returnCode As Integer = ptr.ToInt32
        ' Results of 32 or less are treated as failures. Only values above 32 fall through and
        ' read the buffer.
        Select Case returnCode
            Case ERROR_FILE_NOT_FOUND
                Throw New ApplicationException("File not found")
            Case ERROR_PATH_NOT_FOUND
                Throw New ApplicationException("Path not found")
            Case 5 ' ERROR_ACCESS_DENIED
                Throw New ApplicationException("Access denied")
            Case 8 ' ERROR_NOT_ENOUGH_MEMORY
                Throw New ApplicationException("Out of memory")
            Case ERROR_FILE_NO_ASSOCIATION
                Throw New ApplicationException("RIT is not associated with the extension .ghp.")
            Case ERROR_DLL_NOT_FOUND
                Throw New ApplicationException("DLL not found")
            Case Is < 32
                Throw New ApplicationException(String.Format("Unknown error #{0}", returnCode))
        End Select
        getExecutableFile = result.ToString
    End Function

    ''' <summary>
    ''' BackgroundWorker to run the RSelector.exe in a separate thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, _
                                         ByVal e As System.ComponentModel.DoWorkEventArgs) _
          Handles BackgroundWorker1.DoWork


        ' Failures in any step land in ErrorHandler, which sets RETVAL_BACK_PRESSED so completion
        ' returns to the login page.
        On Error GoTo ErrorHandler

        ' msg is updated before each step so the handler names the step that failed.
        Dim msg As String = "Failed retrieving ResourceSelector.exe in the RIT installation folder."
        Dim rsexe As String = getResourceSelector()

        msg = "Failed getting temp file from Windows OS."
        ' An earlier run's export folder and result file are deleted before a new run replaces them.
        cleanup()
        m_ctxt.tempFolder = Nothing
        ' GetTempFileName creates an empty file. ResourceSelector writes its result there,
        ' findTempFolderFromText reads it, and cleanup deletes it.
        m_ctxt.resultPath = Path.GetTempFileName
        ' The path is quoted so a temp path containing spaces stays a single argument.
        Dim args As String = "-batch -path " & Chr(34) & m_ctxt.resultPath & Chr(34)

        msg = "Failed staring ResourceSelector using: " & vbCrLf & _
            rsexe & " " & args
        Dim proc As Process = Process.Start(rsexe, args)

        ' This blocks only the worker thread. The exit code passes through a field to
        ' RunWorkerCompleted.
        proc.WaitForExit()
        m_exitCode = proc.ExitCode
        proc.Dispose()
        Return

ErrorHandler:
        MsgBox(msg & vbCrLf & Err.Number & " " & Err.Description, _
            MsgBoxStyle.OkOnly, "Data error")
        m_exitCode = RETVAL_BACK_PRESSED

    End Sub

    ''' <summary>
    ''' Run when the BackgroundWorker1 has completed running the ResourceSelector.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted( _
    ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
    Handles BackgroundWorker1.RunWorkerCompleted
        ' RETVAL_OK moves on and RETVAL_CANCELLED closes. Any other code goes back to the login
        ' page, so Next and Close are enabled again.
        Select Case m_exitCode
            Case RETVAL_OK
                switchPage(DEFAULTS_PAGE, True)
            ' Close runs FormClosing while m_exitCode still equals RETVAL_CANCELLED, which skips
            ' the prompt. That is why the reset happens after the Select.
            Case RETVAL_CANCELLED
                Close()
            Case RETVAL_INVALID_PATH
                MsgBox("An invalid path parameter was passed to ResourceSelector.exe.", MsgBoxStyle.OkOnly, _
                "ResourceSelector error")
                switchPage(LOGIN_PAGE, False)
            Case RETVAL_BACK_PRESSED
                switchPage(LOGIN_PAGE, False)
            Case Else
                ' RETVAL_UNDEFINED means no code was recorded, so no message is shown.
                If m_exitCode <> RETVAL_UNDEFINED Then
                    MsgBox("An unexpected return code was received from ResourceSelector.exe: " & m_exitCode, MsgBoxStyle.OkOnly, _
                        "ResourceSelector error")
                End If
                switchPage(LOGIN_PAGE, False)
        End Select
        ' The reset keeps a stale code from affecting a later run or a later FormClosing check.
        m_exitCode = RETVAL_UNDEFINED
    End Sub

    ''' <summary>
    ''' Perform the operation of hiding the current page. And displaying
    ''' </summary>
    ''' <param name="page">The page to display. One of LOGIN_PAGE, DEFAULTS_PAGE, or PROGRESS_PAGE,</param>
    ''' <param name="nextPage">True if the user pressed the Next button to get to this page.</param>
    ''' <remarks></remarks>
    Private Sub switchPage(ByVal page As Integer, ByVal nextPage As Boolean)
        ' This is set before the Select. The recursive calls for DEFAULTS_PAGE overwrite it with the
        ' page actually shown.
        m_currentPage = page
        captionLbl.Text = CAPTIONS(page)

        Select Case page
            Case LOGIN_PAGE
                m_loginPage.OnShow(nextPage)
                switchControls(mainPanel, m_loginPage)
                closeButton.Text = "Close"
                nextButton.Enabled = Not nextPage
                backButton.Enabled = False
                closeButton.Enabled = True
            Case DEFAULTS_PAGE
                ' OnShow is skipped when arriving via Back from the progress page.
                If nextPage Then
                    m_defaultsPage.OnShow(nextPage)
                End If
                ' With no required fields, the page is skipped in the direction of travel, so Back
                ' from the progress page lands on the login page.
                If m_ctxt.defaultFields.Count = 0 Then
                    If nextPage Then
                        switchPage(PROGRESS_PAGE, True)
                    Else
                        ' Instead of disabling the Back Button, go back to the
                        ' previous page.
                        switchPage(LOGIN_PAGE, False)
                    End If

                Else
                    switchControls(mainPanel, m_defaultsPage)
                    closeButton.Text = "Close"
                    nextButton.Enabled = True
                    backButton.Enabled = True
                    closeButton.Enabled = True
                End If
            Case PROGRESS_PAGE
                ' The page goes into the panel before OnShow, which starts the test creation.
                switchControls(mainPanel, m_progressPage)
                nextButton.Enabled = False
                backButton.Enabled = False
                closeButton.Enabled = True
                ' The "Cancel" text makes closeButton_Click call m_progressPage.OnCancel instead
                ' of closing.
                closeButton.Text = "Cancel"
                m_progressPage.OnShow(nextPage)
        End Select
    End Sub

    Private Sub switchControls(ByVal parent As Panel, ByVal child As UserControl)
        ' Controls.Clear removes the previous page without disposing it. The pages live in fields
        ' and are reused on every switch.
        parent.Controls.Clear()
        parent.Controls.Add(child)

        '
        ' Make the size of the UserControl the same as the Panel
        ' to facilitate automatbic resizing.
        '
        child.Size = parent.Size
    End Sub

    ''' <summary>
    ''' Delete the contents of the temporary files used to decompress the XMLs and HTMLs
    ''' created by ResourceSelector.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cleanup()
        Dim errmsg As String = ""

        On Error GoTo ErrorHandler

        Dim folder As String
        ' m_ctxt.tempFolder is preferred. Parsing the result file is the fallback.
        If m_ctxt.tempFolder IsNot Nothing Then
            folder = m_ctxt.tempFolder
        Else
            folder = findTempFolderFromText()
        End If
        If folder IsNot Nothing Then
            ' The last path segment is dropped and that directory is deleted with all its
            ' contents. For example, C:\Tmp\Run1\links.html deletes C:\Tmp\Run1.
            Dim inx As Integer = folder.LastIndexOf("\")
            If inx > -1 Then
                Dim dirPath As String = folder.Substring(0, inx)
                errmsg = "Failed to delete the temporary folder: " & dirPath

                Directory.Delete(dirPath, True)
                ' Clearing errmsg after each success means the handler names only the step that
                ' failed. An error in the folder delete skips the result-file delete below.
                errmsg = ""
            End If
        End If

        If Not m_ctxt.resultPath Is Nothing Then
            errmsg = "Failed to delete the temporary file: " & m_ctxt.resultPath
            ' File.Delete does not throw when the file is already gone.
            File.Delete(m_ctxt.resultPath)
            errmsg = ""
        End If
        Return

ErrorHandler:
        MsgBox(errmsg & vbCrLf & _
            Err.Number & " " & Err.Description, _
            MsgBoxStyle.OkOnly, "Cleanup error")
    End Sub

    ''' <summary>
    ''' Extract the folder where the RIT assets were created.
    ''' </summary>
    ''' <remarks>This is no longer necessary, m_ctxt.tempFolder contains this value obtained directly
    ''' from ritFileCreated in ProgressPage.
    ''' </remarks>
    Private Function findTempFolderFromText() As String
        ' RSelector.exe StdOut and Debug output occurs in two consecutive lines
        ' in the .RSELECTORLOG_DEBUG file. The 2nd line (starting with <QCLink )
        ' contains the file path we want to identify.
        '
        ' Extract the contents of the file to figure out the path of the html file 
        ' containing the test links.
        '
        If Not m_ctxt.resultPath Is Nothing Then

            Try
                Dim sr As New StreamReader(m_ctxt.resultPath)
                Dim s As String = sr.ReadToEnd
                sr.Close()
                Dim inx As Integer = s.IndexOf("html=" & Chr(34))
                If inx > -1 Then
                    inx = inx + 6
                    Dim inx2 As Integer = s.IndexOf(".html" & Chr(34), inx)
                    If inx2 > -1 Then
                        inx2 = inx2 + 5
                        Return s.Substring(inx, inx2 - inx)
                    End If
                End If
            Catch ex As Exception
                ' Returning Nothing makes cleanup skip the folder delete while still deleting the
                ' result file.
                MsgBox("Failed to determine the temporary folder. Unable to delete it." & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Cleanup error")
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function
End Class
