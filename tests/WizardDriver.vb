Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Drives the real wizard against the stand-ins as a user does: it clicks its buttons, fills its
''' controls, pumps its messages, and answers every message box and dialog with Yes or OK, keeping
''' their titles and texts in shown. Each test gets a Test Plan folder of its own.
''' </summary>
Partial Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh wizard per test, because xUnit builds a new instance of the test class for each
    ''' test.
    ''' </summary>
    Private ReadOnly wizard As New QuickLinkWizard
    Private ReadOnly shown As New List(Of String)
    Private ReadOnly plan As String = Path.Combine(Path.GetTempPath(), "qc-plan-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds each environment variable's value from before the test, to be restored in Dispose.
    ''' SetEnvironment records only the first value, so a second change to the same variable cannot
    ''' overwrite the original.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, String)
    ''' <summary>
    ''' A box stays open until its DialogResult closes it, and the timer fires every 50 ms, so this
    ''' set makes each box recorded and answered once only.
    ''' </summary>
    Private ReadOnly answered As New HashSet(Of Form)
    ''' <summary>
    ''' A Windows Forms timer ticks on this thread only while messages are pumped, whether by
    ''' WaitUntil's DoEvents or by the loop of a modal box. This is how boxes shown with ShowDialog
    ''' get answered.
    ''' </summary>
    Private WithEvents closer As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        ' BackgroundWorker raises its completion events through the current
        ' SynchronizationContext, so with this set they run on this thread when WaitUntil pumps
        ' messages.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        SetEnvironment("QC_PLAN", plan)
        closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not wizard.IsDisposed Then
            ' Waits for the worker to stop and the run to end before closing, so the wizard is not
            ' still writing into the plan folder when it is deleted below.
            WaitUntil(Function() Not wizard.BackgroundWorker1.IsBusy AndAlso wizard.closeButton.Text <> "Cancel")
            wizard.Close()
        End If
        closer.Dispose()
        If Directory.Exists(plan) Then Directory.Delete(plan, True)
        For Each pair In saved
            Environment.SetEnvironmentVariable(pair.Key, pair.Value)
        Next
    End Sub

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        ' Takes a copy first, because answering a box closes it and changes OpenForms while the
        ' loop runs.
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box Is wizard OrElse Not answered.Add(box) Then Continue For
            Dim errors As ErrorsDialog = TryCast(box, ErrorsDialog)
            ' Other boxes give their text through the private field msgbox_text, read by
            ' reflection. If that field is absent, the text is Nothing and the entry holds only
            ' the title and ": ".
            Dim text As Object = If(errors IsNot Nothing, errors.messagesTxt.Text,
                box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(box))
            shown.Add(box.Text & ": " & CStr(text))
            ' Setting DialogResult on a modal form closes it, and Yes is returned to the code that
            ' showed it.
            box.DialogResult = DialogResult.Yes
        Next
    End Sub

    Private Sub SetEnvironment(name As String, value As String)
        If Not saved.ContainsKey(name) Then saved(name) = Environment.GetEnvironmentVariable(name)
        Environment.SetEnvironmentVariable(name, value)
    End Sub

    Private Sub WaitUntil(condition As Func(Of Boolean))
        ' Gives up after 60 seconds. DoEvents lets the timer and the worker's events run, and the
        ' 10 ms sleep keeps the loop from spinning.
        Dim limit As Date = Date.Now.AddSeconds(60)
        While Not condition()
            Assert.True(Date.Now < limit, "The wizard did not get there in time.")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Private ReadOnly Property Page As Control
        Get
            ' Assumes the current page is the first, and only, control in mainPanel.
            Return wizard.mainPanel.Controls(0)
        End Get
    End Property

    Private ReadOnly Property Login As LoginPage
        Get
            Return CType(Page, LoginPage)
        End Get
    End Property

    Private ReadOnly Property Context As WizardContext
        Get
            ' The context is private to the wizard, so it is read through the field m_ctxt by
            ' reflection.
            Return CType(GetType(QuickLinkWizard).GetField("m_ctxt", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wizard), WizardContext)
        End Get
    End Property

    Private ReadOnly Property Log As String
        Get
            Return CType(Page, ProgressPage).logTxt.Text
        End Get
    End Property

    Private Sub Start()
        wizard.Show()
        Application.DoEvents()
    End Sub

    Private Sub Authenticate(Optional login As String = "admin", Optional password As String = "admin")
        Me.Login.loginNameTxt.Text = login
        Me.Login.passwordTxt.Text = password
        Me.Login.authenticateButton.PerformClick()
    End Sub

    ''' <summary>Starts, logs in, chooses the project and clicks Next, then waits for ResourceSelector.</summary>
    Private Sub OpenProject(domain As String, project As String)
        Start()
        Authenticate()
        Login.domainCB.SelectedItem = domain
        Login.projectCB.SelectedItem = project
        wizard.nextButton.PerformClick()
        ' Either the wizard has closed itself (no selection) or Close is enabled again once
        ' ResourceSelector has finished.
        WaitUntil(Function() wizard.IsDisposed OrElse wizard.closeButton.Enabled)
    End Sub

    Private Function Editor(label As String) As Control
        ' First throws when no required field has this label, so it can only be used for labels of
        ' the project that is open.
        Return Context.defaultFields.Cast(Of QCTestField)().First(Function(f) f.Label = label).Editor
    End Function

    Private Sub FillDefaults()
        ' Valid values for DEFAULT/Payments. Module takes the "->" path of a list item, and the
        ' Designer text is a user's full name.
        Editor("Designer").Text = "John Doe"
        Editor("Module").Text = "Modules->Accounts->Transfers"
        Editor("Steps").Text = "3"
        Editor("Effort").Text = "1.5"
        Editor("Component").Text = "Core"
    End Sub

    Private Sub WaitForRun()
        ' The close button reads Cancel while the run goes on, and then changes to Finish or
        ' Close.
        WaitUntil(Function() wizard.closeButton.Text <> "Cancel")
    End Sub

    Private Function TestPlan(project As String) As XElement
        ' The project argument is a relative domain\project path, which callers build with
        ' Path.Combine.
        Return XElement.Load(Path.Combine(plan, project, "plan.xml"))
    End Function
End Class
