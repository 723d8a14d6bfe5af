' Builds a wizard page that asks for every required test field of the connected Quality Center
' project, except name, subject and type. When the page is entered going forward, OnShow reads the
' required fields from the project's test factory once per domain and project. It turns each one
' into a QCTestField held in the shared WizardContext.defaultFields and lays out one
' label-and-editor row per field. validateData later reads each editor's text back into the
' field's Value, maps user full names to login names and hierarchical lookup paths to item names,
' and reports every problem in one dialog. The user list is cached on the page and reused until
' the project changes.
Option Explicit On

Imports System.ComponentModel
Imports TDAPIOLELib

Public Class DefaultsPage
    Implements WizardPage
    ''' <summary>
    ''' Cached users of the current project, returned to every user-list field; Nothing means they
    ''' are not loaded yet.
    ''' </summary>
    Private m_userList As List(Of QCUser) = Nothing
    ''' <summary>
    ''' The domain and project whose fields and users are loaded.
    ''' </summary>
    Private m_project As String = Nothing
    ''' <summary>
    ''' Shared wizard state that supplies the connection (tdc) and the defaultFields list this page
    ''' fills and validates.
    ''' </summary>
    Private m_ctxt As WizardContext
    ''' <summary>
    ''' Upper-case names of fields left off the page even when they are required; field names are
    ''' upper-cased before the comparison.
    ''' </summary>
    Private restrictedFields As New List(Of String)(New String() {"TS_NAME", "TS_SUBJECT", "TS_TYPE"})

    Public Sub New(ByVal ctxt As WizardContext)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_ctxt = ctxt
    End Sub

    ''' <summary>
    ''' Rebuilds the panel from scratch on each forward visit. It disposes the old controls, resets
    ''' field values and editor links, reloads the field list if the project changed or the list is
    ''' empty, then stacks one row per field vertically.
    ''' </summary>
    Private Sub createDefaultFieldComponents()
        ' Clear out current contents if any, disposing the old rows (their tooltips go with the labels)
        For Each old As Control In Me.mainPanel.Controls.Cast(Of Control)().ToArray()
            old.Dispose()
        Next
        Me.mainPanel.Controls.Clear()

        ' Stale values and editors from the previous visit are cleared, so validation sees only
        ' the editors created below.
        For Each field As QCTestField In m_ctxt.defaultFields
            field.Value = Nothing
            field.Editor = Nothing
        Next

        ' The field list is read once for each project, and later visits to the same project reuse
        ' it. Another project's fields and users are dropped first.
        If m_project <> m_ctxt.tdc.DomainName & "/" & m_ctxt.tdc.ProjectName Then
            m_project = m_ctxt.tdc.DomainName & "/" & m_ctxt.tdc.ProjectName
            m_ctxt.defaultFields.Clear()
            m_userList = Nothing
        End If
        If m_ctxt.defaultFields Is Nothing Or m_ctxt.defaultFields.Count = 0 Then
            ' Returning here leaves the panel empty when the project has no required fields
            ' outside the restricted ones.
            If Not createDefaultFieldObjects() Then
                Return
            End If
        End If

        Dim rowIdx As Integer = 0
        Dim rowY As Integer = 5
        For Each field As QCTestField In m_ctxt.defaultFields
            createRow(field, rowIdx, rowY)
            ' Each row starts 5 pixels below the previous editor; with 20-pixel editors, rows sit
            ' at y = 5, 30 and 55.
            rowY += field.Editor.Size.Height + 5
            rowIdx += 1
        Next
    End Sub

    ''' <summary>
    ''' Places a 100-pixel-wide label at x 5 and the field's editor at x 105, both at rowY, then
    ''' records the editor in field.Editor so validateData can read it.
    ''' </summary>
    Private Sub createRow(ByVal field As QCTestField, ByVal i As Integer, ByVal rowY As Integer)
        Dim lbl As Label
        Dim tt As ToolTip

        lbl = New Label()
        lbl.AutoSize = False
        lbl.Text = field.Label
        lbl.TextAlign = ContentAlignment.MiddleLeft
        lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        lbl.AutoEllipsis = True

        tt = New ToolTip()
        tt.SetToolTip(lbl, field.Label)
        ' A ToolTip is not a child control, so this handler disposes it together with its label
        ' when the panel is rebuilt.
        AddHandler lbl.Disposed, Sub() tt.Dispose()

        '   set value/type component
        Dim value As Control = Nothing
        Select Case field.Type
            Case QCTestField.QCFieldType.DateType
                Dim dtp As DateTimePicker = New DateTimePicker()
                dtp.Format = (DateTimePickerFormat.Short)
                value = dtp

            Case QCTestField.QCFieldType.UserList
                Dim cbox As ComboBox = New ComboBox()
                ' Sorting is allowed here because validation matches the chosen text by full name,
                ' not by list position.
                cbox.Sorted = True
                cbox.DropDownStyle = field.ComboStyle
                If field.Users.Count > 0 Then
                    For Each user As QCUser In field.Users
                        cbox.Items.Add(user.FullName)
                    Next
                    cbox.SelectedIndex = 0
                End If
                value = cbox
                value.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                ' The width is the panel width minus the 105-pixel label column and a 5-pixel
                ' margin, and the right anchor lets the editor grow with the panel.
                value.Size = New Size(mainPanel.Size.Width - 110, value.Size.Height)

            Case QCTestField.QCFieldType.LookupList
                Dim cbox As ComboBox = New ComboBox()
                ' A missing or empty value list leaves an empty combo with the default drop-down
                ' style.
                If field.Values IsNot Nothing AndAlso field.Values.Count > 0 Then
                    'we need to preserve order of the selection list (and not sort it) for the hierarchies paths to display correctly
                    cbox.DropDownStyle = field.ComboStyle
                    For Each val As LookupListItem In field.Values
                        cbox.Items.Add(val.DisplayName)
                        '   Default to first item
                        cbox.SelectedIndex = 0
                    Next
                End If
                value = cbox
                value.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                value.Size = New Size(mainPanel.Size.Width - 110, value.Size.Height)

            Case Else
                Dim tbox As TextBox = New TextBox()
                value = tbox
                value.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                value.Size = New Size(mainPanel.Size.Width - 110, value.Size.Height)

        End Select

        '   Add to panel
        mainPanel.Controls.Add(lbl)
        mainPanel.Controls.Add(value)

        lbl.Location = New Point(5, rowY)
        value.Location = New Point(105, rowY)
        lbl.Size = New Size(100, value.Size.Height)

        field.Editor = value
    End Sub

    ''' <summary>
    ''' Walks every field of the test factory and keeps the required ones not in restrictedFields.
    ''' Each kept field carries its label, size and verify flag, plus the shared user list or the
    ''' lookup items when its type needs them. Returns False when nothing was kept.
    ''' </summary>
    Private Function createDefaultFieldObjects() As Boolean
        Dim factory As TestFactory = m_ctxt.tdc.TestFactory
        For Each tdfield As TDField In factory.Fields
            Dim info As FieldProperty = tdfield.Property
            If info.IsRequired And Not restrictedFields.Contains(tdfield.Name.ToUpper) Then

                ' found a field; create a QCTestField and add to collection
                Dim type As QCTestField.QCFieldType = getFieldType(info.UserColumnType, info.EditStyle)
                Dim users As List(Of QCUser) = Nothing
                Dim values As List(Of LookupListItem) = Nothing
                If type = QCTestField.QCFieldType.UserList Then
                    users = getUserList()
                End If
                If type = QCTestField.QCFieldType.LookupList Then
                    Dim root As CustomizationListNode = info.Root
                    values = getLookupItems(root)
                End If

                Dim field As QCTestField = New QCTestField(tdfield.Name, info.UserLabel, type, users, values, info.FieldSize, info.IsVerify)
                m_ctxt.defaultFields.Add(field)
            End If
        Next

        Return m_ctxt.defaultFields.Count > 0
    End Function

    ' Hierarchy handling
    Private Function getLookupItems(ByVal root As CustomizationListNode) As List(Of LookupListItem)
        If root Is Nothing OrElse root.Children Is Nothing OrElse root.Children.Count = 0 Then
            Return Nothing
        End If
        ' we need to preserve order of the selection list
        Dim items As List(Of LookupListItem) = New List(Of LookupListItem)
        For Each node As CustomizationListNode In root.Children
            If (node.ChildrenCount <> 0) Then
                ' if a lookup list HAS heirarchy, we need to compute this array a different way
                getItems(root, items)
                If items.Count = 0 Then items = Nothing
                Return items
            End If
        Next
        For Each node As CustomizationListNode In root.Children
            ' Just get root names for non-dependent lookup
            Dim li As LookupListItem = createItem(node)
            If li IsNot Nothing Then items.Add(New LookupListItem(li.Name, li.Name))
        Next
        Return items
    End Function

    ''' <summary>
    ''' Pre-order recursion adds a node before its children, which keeps each parent above its
    ''' subtree in the combo.
    ''' </summary>
    Private Sub getItems(ByVal node As CustomizationListNode, ByVal list As List(Of LookupListItem))
        Dim li As LookupListItem = createItem(node)
        If li IsNot Nothing Then
            list.Add(li)
        End If
        For Each child In node.Children
            getItems(child, list)
        Next
    End Sub

    ''' <summary>
    ''' Pairs the node's own name, which is later stored as the field value, with its full path for
    ''' display.
    ''' </summary>
    Private Function createItem(ByVal node As CustomizationListNode) As LookupListItem
        Dim retval As LookupListItem = Nothing
        If node IsNot Nothing Then
            Dim path As String = getDisplayPath(node, node.Name)
            retval = New LookupListItem(node.Name, path)
        End If

        Return retval
    End Function

    ''' <summary>
    ''' Prepends ancestor names up to the first node without a Father; for example, B under A under
    ''' top node R yields "R-&gt;A-&gt;B".
    ''' </summary>
    Private Function getDisplayPath(ByVal node As CustomizationListNode, ByVal path As String) As String
        If (node.Father Is Nothing) Then
            Return path
        Else
            Dim father As CustomizationListNode = node.Father
            'Recursively get the father's path
            path = getDisplayPath(father, father.Name & "->" & path)
        End If
        Return path
    End Function

    ''' <summary>
    ''' The column type is matched case-insensitively. For char columns, the edit style (compared
    ''' case-sensitively) selects a user or tree combo, and any unknown type falls back to Text.
    ''' </summary>
    Private Function getFieldType(ByVal userType As String, ByVal editType As String) As QCTestField.QCFieldType
        userType = userType.ToLower()
        If (userType = "date") Then
            Return QCTestField.QCFieldType.DateType
        ElseIf (userType = "number") Then
            Return QCTestField.QCFieldType.Number
        ElseIf (userType = "float") Then
            Return QCTestField.QCFieldType.Float
        ElseIf (userType = "char") Then
            If (editType = "UserCombo") Then
                Return QCTestField.QCFieldType.UserList
            ElseIf (editType = "TreeCombo") Then
                Return QCTestField.QCFieldType.LookupList
            Else
                Return QCTestField.QCFieldType.Text
            End If
        Else
            Return QCTestField.QCFieldType.Text
        End If
    End Function

    ''' <summary>
    ''' Loads the project users once and returns the same list to every caller. Each user is shown
    ''' by full name, or by login name when the full name is missing or blank. On error, a message
    ''' is shown and an empty list is cached, so later calls do not retry until the project changes.
    ''' </summary>
    Private Function getUserList() As List(Of QCUser)
        If (m_userList Is Nothing) Then
            m_userList = New List(Of QCUser)
            On Error GoTo errorHandler
            m_ctxt.tdc.Customization.Load()
            Dim displayName As String
            For Each user As CustomizationUser In m_ctxt.tdc.Customization.Users.Users
                If user.FullName Is Nothing Then
                    displayName = user.Name
                ElseIf user.FullName.Trim = "" Then
                    displayName = user.Name
                Else
                    displayName = user.FullName
                End If
                m_userList.Add(New QCUser(user.Name, displayName))
            Next
        End If
        ' The Return comes before the handler label, so the handler runs only when a statement
        ' above raised an error.
        Return m_userList
errorHandler:
        MsgBox("Failed while retrieving project Users from Quality Center." & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "Data error")
        m_userList = New List(Of QCUser)
        Return m_userList
    End Function

    ''' <summary>
    ''' Copies every editor's trimmed text into its field's Value, converting where needed, and
    ''' collects one message per problem. It returns True only when no problem was found; otherwise
    ''' it shows all the problems in one dialog and returns False.
    ''' </summary>
    Public Function validateData() As Boolean Implements WizardPage.validateData
        Dim errors As New System.Text.StringBuilder

        For Each field As QCTestField In m_ctxt.defaultFields
            Dim value As String = field.Editor.Text.Trim()

            ' A blank editor fails for every field type, and its Value stays as it was cleared on
            ' show.
            If value = "" Then
                errors.AppendFormat("[{0}] A value must be provided for this field.{1}", field.Label, vbCrLf)

            ElseIf field.Type = QCTestField.QCFieldType.Number Then
                field.Value = value
                ' IsNumeric accepts any text Visual Basic can convert to a number, so Number
                ' fields are not checked for being whole.
                If Not IsNumeric(value) Then
                    errors.AppendFormat("[{0}] A numeric value must be provided for this field.{1}", field.Label, vbCrLf)
                End If

            ElseIf field.Type = QCTestField.QCFieldType.Float Then
                field.Value = value
                If Not IsNumeric(value) Then
                    errors.AppendFormat("[{0}] A numeric value must be provided for this field.{1}", field.Label, vbCrLf)
                End If

            ElseIf field.Type = QCTestField.QCFieldType.UserList Then
                field.Value = value
                If field.Users Is Nothing Or field.Users.Count <> 0 Then
                    ' The chosen full name is looked up in field.Users to store the login name
                    ' instead. Typed text that is no user's full name stays as typed.
                    Dim user As QCUser = field.Users.Find(Function(u) u.FullName = value)
                    If user IsNot Nothing Then
                        field.Value = user.UserName
                    End If
                End If
                ' Verify is checked against the value after it has been mapped to a login name.
                If field.Verify And Not field.containsUser(field.Value) Then
                    errors.AppendFormat("[{0}] Must contain a user from the list of users.{1}", field.Label, vbCrLf)
                End If

            ElseIf field.Type = QCTestField.QCFieldType.LookupList Then
                field.Value = value
                Dim combo As ComboBox = field.Editor
                'handle setting the field value to the key
                If combo.Text.Trim().Contains("->") AndAlso field.Values IsNot Nothing Then
                    Dim idx As Integer = combo.SelectedIndex
                    ' The bounds check covers text typed into the combo, for which SelectedIndex
                    ' is -1.
                    If (idx > -1) And (idx < field.Values.Count) Then
                        field.Value = field.Values(idx).Name
                    End If
                End If
                If field.Verify And Not field.containsValue(field.Value) Then
                    errors.AppendFormat("[{0}] Must contain a value from the list of items.{1}", field.Label, vbCrLf)
                End If

            Else
                field.Value = value
            End If
        Next

        If errors.Length = 0 Then
            Return True
        Else
            Dim problemDlg As ErrorsDialog
            problemDlg = New ErrorsDialog("Default Field Validation Results", "The following problems must be corrected before continuing:", errors.ToString())
            problemDlg.ShowDialog()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the page only when it is reached by a forward step; going back keeps the existing
    ''' rows and typed values.
    ''' </summary>
    Public Sub OnShow(ByVal nextPage As Boolean) Implements WizardPage.OnShow
        If Not nextPage Then
            Return
        End If

        On Error GoTo errorHandler
        ' The wait cursor covers the project queries made in createDefaultFieldComponents.
        Cursor.Current = Cursors.WaitCursor
        createDefaultFieldComponents()
        Cursor.Current = Cursors.Default
        Exit Sub

errorHandler:
        ' The error is shown and the fields read so far are dropped, so no field is left without an
        ' editor and the next forward step reads the list again.
        Cursor.Current = Cursors.Default
        MsgBox("Failed while retrieving the required test fields from Quality Center." & vbCrLf & Err.Number & " " & Err.Description, MsgBoxStyle.OkOnly, "Data error")
        m_ctxt.defaultFields.Clear()
    End Sub

    Public Sub OnCancel() Implements WizardPage.OnCancel
    End Sub

End Class
