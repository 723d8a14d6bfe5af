' *****************************************************************************
'
' Filename:		LoginPage.vb
'
' Description:	Wizard page to provide the connection details and connect to QC.
'
' *****************************************************************************
' Environment: VB.NET 2017
' *****************************************************************************

Option Explicit On 
Option Strict On


Public Class LoginPage
   Inherits UserControl
   Implements WizardPage


   '---------------
   'Data Membership
   '---------------

   Private m_projectDescs As TDAPIOLELib.List
   ''' <summary>
   ''' Holds the connection object tdc and the wizard's Next button, both read and changed by this
   ''' page.
   ''' </summary>
   Private m_ctxt As WizardContext


   '-----------
   'Constructor
   '-----------
   Public Sub New(ctxt As WizardContext)
      m_ctxt = ctxt

      ' This call is required by the designer.
      InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
   End Sub


   '--------------
   'Event handlers
   '--------------
   Private Sub authenticateButton_Click(sender As Object, e As EventArgs) Handles authenticateButton.Click
      ' Any error jumps to RestoreControls, so the button and cursor are always restored.
      On Error GoTo RestoreControls
      authenticateButton.Enabled = False
      Cursor.Current = Cursors.WaitCursor

      ' If authenticate fails, its handler has already cleared the lists and shown a message. If
      ' populateDomains returns False, for example when no projects are visible, the lists are
      ' cleared and disabled.
      If (authenticate(hostTxt.Text, portTxt.Text, loginNameTxt.Text, passwordTxt.Text)) Then
         If (populateDomains()) Then
            enableControls(True)
         Else
            enableControls(False)
         End If
      End If
RestoreControls:
      authenticateButton.Enabled = True
      Cursor.Current = Cursors.Default
   End Sub


   '-----------
   'Subroutines
   '-----------
   Private Function authenticate(qcHostName As String, qcPort As String, qcUser As String, qcPassword As String) As Boolean
      On Error GoTo ErrorHandler
      Dim message As String = ""

      Dim serverURL As String = "http://" & qcHostName & ":" & qcPort
      serverURL &= "/qcbin"

      ' Any earlier session is released first. A successful disconnect sets tdc to Nothing, so the
      ' next line then builds a fresh connection object.
      disconnect()
      ' message is reassigned before each step so the handler reports which step failed.
      message = "Failed to create TDConnection"
      If m_ctxt.tdc Is Nothing Then m_ctxt.tdc = New TDAPIOLELib.TDConnection()
      If m_ctxt.tdc Is Nothing Then GoTo ErrorHandler

      message = "Failed to connect to the specified Hostname/Port. " & serverURL
      m_ctxt.tdc.InitConnectionEx(serverURL)
      message = "Failed to log in with the specified Username/Password. " & serverURL
      m_ctxt.tdc.Login(qcUser, qcPassword)

      'Save the most recent settings
      On Error GoTo Authenticated
      ' A failure while saving settings jumps to Authenticated and still returns True; only connect
      ' or login failures count. The password is never stored.
      My.Settings.hostname = qcHostName
      My.Settings.port = qcPort
      My.Settings.username = qcUser
      My.Settings.Save()
Authenticated:

      'Authenticated successfully
      Return True


ErrorHandler:
      ' Clears and disables the lists and Next so nothing from an earlier login stays selectable.
      enableControls(False)
      MsgBox(message & ControlChars.NewLine & Err.Number & " " & Err.Description, vbOKOnly, "Authentication error")

      Return False
   End Function


   Public Function connect() As Boolean
      On Error GoTo ErrorHandler
      m_ctxt.tdc.Connect(CType(domainCB.SelectedItem, String), CType(projectCB.SelectedItem, String))
      ' The progress controls are shown only after Connect succeeds.
      progressBar.Visible = True
      progressLbl.Visible = True

      'Connected successfully
      Return True

ErrorHandler:
      MsgBox("Failed to connect to the specified Domain/Project." & ControlChars.NewLine & Err.Number & " " & Err.Description, vbOKOnly, "Connection error")

      Return False
   End Function

   Private Function populateDomains() As Boolean
      On Error GoTo ErrorHandler

      Dim domains As New Collection
      domainCB.Items.Clear()
      Dim message As String
      message = "Failed to retrieve the domains from the TDConnection object."

      ' Cached for populateProjects, which filters this same list by domain.
      m_projectDescs = m_ctxt.tdc.GetAllVisibleProjectDescriptors
      ' Returns False without a message when no projects are visible.
      If m_projectDescs.Count = 0 Then Return False
      Dim projectDesc As TDAPIOLELib.ProjectDescriptor
      For Each projectDesc In m_projectDescs
         ' The Collection is keyed by domain name, so Contains skips repeats and domains keep
         ' first-seen order; descriptors in domains A, B, A give A, B.
         If (domains.Contains(projectDesc.DomainName) = False) Then domains.Add(projectDesc.DomainName, projectDesc.DomainName)
      Next

      Dim domainName As Object
      For Each domainName In domains
         domainCB.Items.Add(domainName)
      Next

      If (domainCB.Items.Count > 0) Then
         ' Moving from no selection to index 0 raises SelectedIndexChanged, which already fills
         ' the projects; the call below fills them again for the first domain.
         domainCB.SelectedIndex = 0
      End If

      populateProjects(CType(domainCB.Items(0), String))

      Return True
ErrorHandler:
      MsgBox(message & ControlChars.NewLine & Err.Number & " " & Err.Description, vbOKOnly, "Domain population error")
      Return False
   End Function

   Private Function populateProjects(domain As String) As Boolean
      On Error GoTo ErrorHandler

      Dim message As String
      message = "Failed to load projects"

      projectCB.Items.Clear()

      Dim projectDesc As TDAPIOLELib.ProjectDescriptor
      For Each projectDesc In m_projectDescs
         If (projectDesc.DomainName = domain) Then projectCB.Items.Add(projectDesc.Name)
      Next

      ' Next is enabled only when the domain has projects. It is not disabled here when the list
      ' is empty; only enableControls(False) does that.
      If (projectCB.Items.Count > 0) Then
         projectCB.SelectedIndex = 0
         m_ctxt.nextButton.Enabled = True
      End If

      Return True
ErrorHandler:
      MsgBox(message & ControlChars.NewLine & Err.Number & " " & Err.Description, vbOKOnly, "Project population error")
      Return False
   End Function

   Public Sub disconnect()
      On Error GoTo ErrorHandler
      If Not m_ctxt.tdc Is Nothing Then
         With m_ctxt.tdc
            ' Logout is attempted only after a Disconnect, while ReleaseConnection runs for any
            ' existing object.
            If .Connected Then
               .Disconnect()
               If .LoggedIn Then .Logout()
            End If

            .ReleaseConnection()
         End With

         m_ctxt.tdc = Nothing
      End If

      Exit Sub
' An error here leaves tdc set, because the reset to Nothing is skipped.
ErrorHandler:
      MsgBox("Failed while disconnecting from Quality Center." & ControlChars.NewLine & Err.Number & " " & Err.Description, vbOKOnly, "Disconnect error")

   End Sub

   Private Sub enableControls(state As Boolean)
      If (state) Then
         domainCB.Enabled = True
         projectCB.Enabled = True
      Else
         domainCB.Enabled = False
         projectCB.Enabled = False
         ' Besides disabling, this clears the lists and hides progress, returning the page to its
         ' pre-login state.
         domainCB.Items.Clear()
         projectCB.Items.Clear()
         m_ctxt.nextButton.Enabled = False
         progressBar.Visible = False
         progressLbl.Visible = False
      End If
   End Sub

   '---------------------
   'WizardPage Interface
   '---------------------
   Public Sub OnShow(nextPage As Boolean) Implements WizardPage.OnShow
      progressBar.Visible = False
      progressLbl.Visible = False
      ' Only host, port and user name are restored, since the password is never saved.
      hostTxt.Text = My.Settings.hostname
      portTxt.Text = My.Settings.port
      loginNameTxt.Text = My.Settings.username
   End Sub


   Public Sub OnCancel() Implements WizardPage.OnCancel
   End Sub

   Public Function validateData() As Boolean Implements WizardPage.validateData
      ' Always accepts; this page adds no checks of its own.
      Return True
   End Function

   Private Sub domainCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles domainCB.SelectedIndexChanged
      populateProjects(CType(domainCB.SelectedItem, String))
   End Sub
End Class
