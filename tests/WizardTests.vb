Imports System.IO

Partial Public Class WizardTests

    <Fact>
    Public Sub StartShowsTheLoginPageWithTheSavedSettings()
        ' Set before Start, so the login page picks the saved name up when it is shown.
        Global.QuickLinkTool.My.MySettings.Default.username = "jdoe"
        Start()
        Assert.Equal({"localhost", "8080", "jdoe"}, {Login.hostTxt.Text, Login.portTxt.Text, Login.loginNameTxt.Text})
        Assert.False(wizard.nextButton.Enabled)
        Assert.False(Login.domainCB.Enabled)
    End Sub

    <Fact>
    Public Sub AuthenticateFillsDomainsAndProjectsAndSavesTheSettings()
        Start()
        Authenticate("jdoe", "doe")
        ' No box at all means the login for jdoe/doe succeeded.
        Assert.Empty(shown)
        Assert.Equal({"DEFAULT", "QA"}, Login.domainCB.Items.Cast(Of String))
        Assert.Equal({"Payments", "Plain"}, Login.projectCB.Items.Cast(Of String))
        Assert.True(Login.domainCB.Enabled AndAlso Login.projectCB.Enabled AndAlso wizard.nextButton.Enabled)
        ' The setting now holds the login that authenticated.
        Assert.Equal("jdoe", Global.QuickLinkTool.My.MySettings.Default.username)
    End Sub

    <Theory>
    <InlineData("8080", "wrong", "Failed to log in with the specified Username/Password.")>
    <InlineData("8081", "admin", "Failed to connect to the specified Hostname/Port.")>
    Public Sub AuthenticationErrorNamesTheStepAndClearsTheLists(port As String, password As String, message As String)
        Start()
        ' A first login succeeds and fills the lists, so the failure that follows shows that the
        ' lists are cleared, not merely left empty.
        Authenticate()
        Login.portTxt.Text = port
        ' With port 8081 the expected server URL no longer equals the site's url, so
        ' InitConnectionEx throws. With the wrong password, Login finds no matching user and
        ' throws.
        Authenticate("admin", password)
        ' The error box is recorded only once the timer has ticked, so the test pumps until it is
        ' there.
        WaitUntil(Function() shown.Count > 0)
        Assert.StartsWith("Authentication error: " & message, shown.Single())
        Assert.Empty(Login.domainCB.Items)
        Assert.Empty(Login.projectCB.Items)
        Assert.False(Login.domainCB.Enabled OrElse Login.projectCB.Enabled OrElse wizard.nextButton.Enabled)
    End Sub

    <Fact>
    Public Sub ChoosingADomainShowsItsProjects()
        Start()
        Authenticate()
        Login.domainCB.SelectedItem = "QA"
        Assert.Equal({"Mobile", "Web"}, Login.projectCB.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub NextRunsResourceSelectorAndShowsTheDefaultsPage()
        OpenProject("DEFAULT", "Payments")
        Assert.IsType(Of DefaultsPage)(Page)
        Dim export As XElement = XElement.Load(Context.resultPath)
        ' resultPath is the export ResourceSelector wrote: the path attribute and the five assets
        ' come from the selection file.
        Assert.Equal("Payments/Payments.ghp", export.@path)
        Assert.Equal(5, export...<Asset>.Count)
        Assert.All(export...<Asset>, Sub(a) Assert.True(File.Exists(a.@html.Replace("\", "/")) AndAlso File.Exists(a.@image.Replace("\", "/"))))
    End Sub

    <Fact>
    Public Sub NoSelectionClosesTheWizardWithoutAsking()
        SetEnvironment("RIT_SELECTION", Nothing)
        OpenProject("DEFAULT", "Payments")
        WaitUntil(Function() wizard.IsDisposed)
        Assert.Empty(shown)
    End Sub

    <Theory>
    <InlineData(Nothing, "Data error: Failed retrieving ResourceSelector.exe")>
    <InlineData("exit 7", "ResourceSelector error: An unexpected return code was received from ResourceSelector.exe: 7")>
    Public Sub ResourceSelectorFailureReturnsToTheLoginPage(selector As String, message As String)
        ' With no selector, SHELL32_ASSOC_GHP is cleared and the wizard cannot locate
        ' ResourceSelector.exe.
        Dim program As String = Nothing
        If selector IsNot Nothing Then
            ' Otherwise a shell script named ResourceSelector.exe is placed beside the Runner.exe
            ' path put in SHELL32_ASSOC_GHP. This is where the test expects the wizard to look,
            ' and the script runs "exit 7" to give an unknown return code.
            program = Path.Combine(plan, "RIT", "Runner.exe")
            Directory.CreateDirectory(Path.GetDirectoryName(program))
            File.WriteAllText(Path.Combine(plan, "RIT", "ResourceSelector.exe"), "#!/bin/sh" & vbLf & selector & vbLf)
            ' The script can run only once it is marked executable.
            Process.Start("chmod", "+x " & Path.Combine(plan, "RIT", "ResourceSelector.exe")).WaitForExit()
        End If
        SetEnvironment("SHELL32_ASSOC_GHP", program)
        OpenProject("DEFAULT", "Payments")
        WaitUntil(Function() shown.Count > 0)
        Assert.StartsWith(message, shown.Single())
        Assert.IsType(Of LoginPage)(Page)
        ' After the failure the user is back on the login page and can retry or close.
        Assert.True(wizard.nextButton.Enabled AndAlso wizard.closeButton.Enabled)
    End Sub

    <Fact>
    Public Sub DefaultsPageShowsARowPerRequiredField()
        OpenProject("DEFAULT", "Payments")
        Dim rows = Context.defaultFields.Cast(Of QCTestField).Select(Function(f) f.Label & ":" & f.Editor.GetType().Name)
        ' One row per required field, in this order. Creation Date gets a date picker, listed
        ' fields get a ComboBox and other fields get a TextBox.
        Assert.Equal({"Creation Date:DateTimePicker", "Designer:ComboBox", "Status:ComboBox", "Module:ComboBox",
                      "Priority:ComboBox", "Steps:TextBox", "Effort:TextBox", "Component:TextBox"}, rows)
        ' The users' names are expected in alphabetical order without regard to case.
        Assert.Equal({"Anna Smith", "guest", "John Doe", "Site Administrator"}, CType(Editor("Designer"), ComboBox).Items.Cast(Of String))
        ' The list tree is flattened depth first, with each item shown by its path from the root,
        ' joined with "->".
        Assert.Equal({"Modules", "Modules->Accounts", "Modules->Accounts->Transfers", "Modules->Accounts->Statements", "Modules->Cards"},
                     CType(Editor("Module"), ComboBox).Items.Cast(Of String))
        Assert.Equal({"Design", "Ready", "Repair"}, CType(Editor("Status"), ComboBox).Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub FieldsThatCannotBeReadAreReportedAndDropped()
        Start()
        Authenticate()
        wizard.nextButton.PerformClick()
        Context.tdc.Disconnect()
        WaitUntil(Function() shown.Count > 0)
        Assert.StartsWith("Data error: Failed while retrieving the required test fields", shown.First())
        ' A field that cannot be read leaves no row behind.
        Assert.Empty(Context.defaultFields)
    End Sub

    <Fact>
    Public Sub ValidationListsEveryProblemThenKeepsTheValues()
        OpenProject("DEFAULT", "Payments")
        FillDefaults()
        ' Four fields are made invalid, and Module keeps its valid value from FillDefaults.
        Editor("Steps").Text = "many"
        Editor("Component").Text = " "
        Editor("Designer").Text = "Nobody"
        Editor("Status").Text = "Done"
        wizard.nextButton.PerformClick()
        ' One box lists every problem in field order, not in the order the values were set. The
        ' message ends in a line break, so the split leaves a last empty entry.
        Assert.Equal({"Default Field Validation Results: [Designer] Must contain a user from the list of users.",
                      "[Status] Must contain a value from the list of items.",
                      "[Steps] A numeric value must be provided for this field.",
                      "[Component] A value must be provided for this field.", ""}, shown.Single().Split({vbCrLf}, StringSplitOptions.None))
        Assert.IsType(Of DefaultsPage)(Page)

        ' Only new values are typed in here. The checks below then show what the fields store once
        ' the page is accepted.
        FillDefaults()
        Editor("Status").Text = "Ready"
        wizard.nextButton.PerformClick()
        Assert.IsType(Of ProgressPage)(Page)
        Dim values = Context.defaultFields.Cast(Of QCTestField).ToDictionary(Function(f) f.Label, Function(f) f.Value)
        ' Stored values are not the displayed text. "John Doe" is stored as the user name jdoe,
        ' and "Modules->Accounts->Transfers" as the last item, Transfers.
        Assert.Equal({"jdoe", "Ready", "Transfers", "3"}, {values("Designer"), values("Status"), values("Module"), values("Steps")})
    End Sub

    <Fact>
    Public Sub CreatesTheFolderTreeAndLinkedTests()
        Directory.CreateDirectory(Path.Combine(plan, "DEFAULT", "Payments"))
        ' A Workspace folder already exists under Subject, so the run is expected to make its top
        ' folder Workspace1 rather than reuse it.
        Call <Folder name="Subject"><Folder name="Workspace"/></Folder>.Save(Path.Combine(plan, "DEFAULT", "Payments", "plan.xml"))
        OpenProject("DEFAULT", "Payments")
        FillDefaults()
        wizard.nextButton.PerformClick()
        WaitForRun()
        Assert.EndsWith("Process Complete." & vbCrLf, Log)
        ' 5 of 5 means every asset of the selection became a test.
        Assert.Equal({"Finish", "5", "5"}, {wizard.closeButton.Text, CType(Page, ProgressPage).countLbl.Text, CType(Page, ProgressPage).totalLbl.Text})

        Dim top As XElement = TestPlan(Path.Combine("DEFAULT", "Payments")).<Folder>.Single(Function(f) f.@name = "Workspace1")
        Dim tree = top.Descendants().Select(Function(e) e.Name.LocalName & ":" & If(e.@name, e.@TS_NAME))
        Assert.Equal({"Folder:Payments", "Folder:Transfers", "Test:Limits", "Folder:Tests", "Test:Domestic Transfer", "Test:Transfer_ EUR_USD_",
                      "Folder:Statements", "Test:Monthly", "Test:Monthly1"}, tree)
        For Each test In top...<Test>
            Assert.Equal({"GH-Tester", "jdoe", "Transfers", "Core", "1", Nothing}, {test.@TS_TYPE, test.@TS_RESPONSIBLE, test.@TS_USER_01, test.@TS_USER_04, test.@version, test.@checkedOut})
        Next
        Dim domestic As String = Path.Combine(plan, "DEFAULT", "Payments", "attachments", top...<Test>.Single(Function(t) t.@TS_NAME = "Domestic Transfer").@id)
        Assert.Equal({"test.envs", "test.html", "test.props", "testableResource.jpg"}, Directory.GetFiles(domestic).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        ' test.props holds three lines: the project path, the asset's folder path with its name,
        ' and the asset's id.
        Assert.Equal(String.Join(Environment.NewLine, "Payments/Payments.ghp", "Transfers/Domestic Transfer", "T-101"), File.ReadAllText(Path.Combine(domestic, "test.props")))
        ' test.envs holds an environment file, then its name, for each environment.
        Assert.Equal(String.Join(Environment.NewLine, "Development.env", "Dev", "Staging.env", "Staging"), File.ReadAllText(Path.Combine(domestic, "test.envs")))
        Assert.Contains("Domestic Transfer", File.ReadAllText(Path.Combine(domestic, "test.html")))
    End Sub

    <Fact>
    Public Sub CancelStopsTheRun()
        OpenProject("DEFAULT", "Payments")
        FillDefaults()
        wizard.nextButton.PerformClick()
        ' Cancel is clicked right after the run starts, so how many tests exist by then depends on
        ' timing. That is why the plan may be missing, or may hold fewer than 5 tests.
        wizard.closeButton.PerformClick()
        WaitForRun()
        Assert.Contains("The process was canceled by user.", Log)
        Assert.Equal("Close", wizard.closeButton.Text)
        Assert.True(Not File.Exists(Path.Combine(plan, "DEFAULT", "Payments", "plan.xml")) OrElse TestPlan(Path.Combine("DEFAULT", "Payments"))...<Test>.Count < 5)
        ' After a cancel the button reads Close, and clicking it asks for confirmation, which the
        ' timer answers with Yes.
        wizard.closeButton.PerformClick()
        Assert.EndsWith(": Are you sure you want to exit?", shown.Single())
    End Sub

    <Fact>
    Public Sub BackGoesFromProgressToDefaultsToLogin()
        OpenProject("DEFAULT", "Payments")
        FillDefaults()
        wizard.nextButton.PerformClick()
        WaitForRun()
        wizard.backButton.PerformClick()
        Assert.IsType(Of DefaultsPage)(Page)
        ' Going back keeps the values already typed into the editors.
        Assert.Equal("Core", Editor("Component").Text)
        wizard.backButton.PerformClick()
        Assert.IsType(Of LoginPage)(Page)
        Login.domainCB.SelectedItem = "QA"
        ' Choosing QA and clicking Next reads that project's fields again, replacing the Payments
        ' rows with the single Platform field.
        wizard.nextButton.PerformClick()
        WaitUntil(Function() wizard.closeButton.Enabled)
        Assert.Equal({"Platform"}, Context.defaultFields.Cast(Of QCTestField).Select(Function(f) f.Label))
    End Sub

    <Fact>
    Public Sub ProjectWithoutExtraFieldsSkipsTheDefaultsPageBothWays()
        ' Plain has no extra required fields, so Next goes straight to the run, and Back from the
        ' run returns to the login page.
        OpenProject("DEFAULT", "Plain")
        Assert.IsType(Of ProgressPage)(Page)
        WaitForRun()
        Assert.EndsWith("Process Complete." & vbCrLf, Log)
        wizard.backButton.PerformClick()
        Assert.IsType(Of LoginPage)(Page)
    End Sub

    <Fact>
    Public Sub FinishDeletesTheExportAndLogsOut()
        OpenProject("QA", "Mobile")
        CType(Editor("Platform"), ComboBox).SelectedItem = "iOS"
        wizard.nextButton.PerformClick()
        WaitForRun()
        Dim exportFolder As String = Path.GetDirectoryName(Context.tempFolder.Replace("\", "/"))
        Dim resultPath As String = Context.resultPath
        Dim connection As TDAPIOLELib.TDConnection = Context.tdc
        Assert.True(Directory.Exists(exportFolder))
        wizard.closeButton.PerformClick()
        Assert.True(wizard.IsDisposed)
        ' Finish closes the wizard without asking.
        Assert.Empty(shown)
        Assert.False(Directory.Exists(exportFolder) OrElse File.Exists(resultPath))
        ' Both flags are false only after the wizard has logged out and released the connection.
        Assert.False(connection.Connected OrElse connection.LoggedIn)
        ' The value chosen for Platform is stored in TS_USER_01 of the tests.
        Assert.Equal("iOS", TestPlan(Path.Combine("QA", "Mobile"))...<Test>.First().@TS_USER_01)
    End Sub

    <Fact>
    Public Sub CloseIsRefusedWhileResourceSelectorRuns()
        Start()
        Authenticate()
        wizard.nextButton.PerformClick()
        ' Close is attempted while ResourceSelector is still running, so the wizard must refuse
        ' with a box and stay open until the export arrives.
        wizard.Close()
        Assert.Equal("QuickLinkTool: The RIT portion of the tool is still running. The Close operation is not permitted.", shown.Single())
        Assert.False(wizard.IsDisposed)
        WaitUntil(Function() wizard.closeButton.Enabled)
        Assert.IsType(Of DefaultsPage)(Page)
    End Sub

    <Theory>
    <InlineData("<Project><Folders><Folder name='R'><Asset name='A' id='1'/></Folder></Folders></Project>", "ERROR: No project path was returned from RIT.")>
    <InlineData("<Project path='p'><Folders/></Project>", "ERROR: RIT passed back data with no folders.")>
    <InlineData("<Project path='p'><Folders><Folder name='R'><Asset name='A'/><Asset name='B' id='2'/></Folder></Folders></Project>", "WARNING: Asset received from RIT with no id or name.")>
    Public Sub FaultsInTheExportAreLogged(selection As String, message As String)
        Dim selectionFile As String = Path.Combine(plan, "selection.xml")
        Directory.CreateDirectory(plan)
        File.WriteAllText(selectionFile, selection)
        SetEnvironment("RIT_SELECTION", selectionFile)
        ' Plain skips the defaults page, so the run starts right after ResourceSelector, and the
        ' log shows how the faulty export was handled.
        OpenProject("DEFAULT", "Plain")
        WaitForRun()
        Assert.Contains(message, Log)
    End Sub
End Class
