' *****************************************************************************
'
' Filename:		LoginPage.Designer.vb
'
' Description:	Wizard page to provide the connection details and connect to QC.
'
' *****************************************************************************
' Environment: VB.NET 2017
' *****************************************************************************

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginPage
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.loginNameTxt = New System.Windows.Forms.TextBox()
        Me.passwordTxt = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.domainCB = New System.Windows.Forms.ComboBox()
        Me.projectCB = New System.Windows.Forms.ComboBox()
        Me.authenticateButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.hostTxt = New System.Windows.Forms.TextBox()
        Me.portTxt = New System.Windows.Forms.TextBox()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.progressLbl = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Login Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Password:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 180)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(43, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Project:"
        '
        'loginNameTxt
        '
        Me.loginNameTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.loginNameTxt.Location = New System.Drawing.Point(88, 64)
        Me.loginNameTxt.Name = "loginNameTxt"
        Me.loginNameTxt.Size = New System.Drawing.Size(367, 20)
        Me.loginNameTxt.TabIndex = 3
        Me.loginNameTxt.Text = "admin"
        '
        'passwordTxt
        '
        Me.passwordTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.passwordTxt.Location = New System.Drawing.Point(88, 90)
        Me.passwordTxt.Name = "passwordTxt"
        Me.passwordTxt.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.passwordTxt.Size = New System.Drawing.Size(367, 20)
        Me.passwordTxt.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Domain:"
        '
        'domainCB
        '
        Me.domainCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.domainCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.domainCB.Enabled = False
        Me.domainCB.FormattingEnabled = True
        Me.domainCB.Location = New System.Drawing.Point(87, 148)
        Me.domainCB.Name = "domainCB"
        Me.domainCB.Size = New System.Drawing.Size(368, 21)
        Me.domainCB.Sorted = True
        Me.domainCB.TabIndex = 6
        '
        'projectCB
        '
        Me.projectCB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.projectCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.projectCB.Enabled = False
        Me.projectCB.FormattingEnabled = True
        Me.projectCB.Location = New System.Drawing.Point(87, 176)
        Me.projectCB.Name = "projectCB"
        Me.projectCB.Size = New System.Drawing.Size(368, 21)
        Me.projectCB.Sorted = True
        Me.projectCB.TabIndex = 7
        '
        'authenticateButton
        '
        Me.authenticateButton.Location = New System.Drawing.Point(90, 117)
        Me.authenticateButton.Name = "authenticateButton"
        Me.authenticateButton.Size = New System.Drawing.Size(75, 23)
        Me.authenticateButton.TabIndex = 5
        Me.authenticateButton.Text = "Authenticate"
        Me.authenticateButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Hostname:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Port:"
        '
        'hostTxt
        '
        Me.hostTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hostTxt.Location = New System.Drawing.Point(87, 11)
        Me.hostTxt.Name = "hostTxt"
        Me.hostTxt.Size = New System.Drawing.Size(368, 20)
        Me.hostTxt.TabIndex = 1
        Me.hostTxt.Text = "localhost"
        '
        'portTxt
        '
        Me.portTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.portTxt.Location = New System.Drawing.Point(87, 37)
        Me.portTxt.Name = "portTxt"
        Me.portTxt.Size = New System.Drawing.Size(367, 20)
        Me.portTxt.TabIndex = 2
        Me.portTxt.Text = "8080"
        '
        'progressBar
        '
        Me.progressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.progressBar.Location = New System.Drawing.Point(10, 218)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(444, 23)
        Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.progressBar.TabIndex = 8
        Me.progressBar.Visible = False
        '
        'progressLbl
        '
        Me.progressLbl.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.progressLbl.AutoSize = True
        Me.progressLbl.Location = New System.Drawing.Point(142, 244)
        Me.progressLbl.Name = "progressLbl"
        Me.progressLbl.Size = New System.Drawing.Size(181, 13)
        Me.progressLbl.TabIndex = 9
        Me.progressLbl.Text = "Passing control to RIT. Please wait..."
        Me.progressLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.progressLbl.Visible = False
        '
        'LoginPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.progressLbl)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.authenticateButton)
        Me.Controls.Add(Me.projectCB)
        Me.Controls.Add(Me.domainCB)
        Me.Controls.Add(Me.portTxt)
        Me.Controls.Add(Me.passwordTxt)
        Me.Controls.Add(Me.hostTxt)
        Me.Controls.Add(Me.loginNameTxt)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "LoginPage"
        Me.Size = New System.Drawing.Size(465, 268)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents loginNameTxt As System.Windows.Forms.TextBox
    Friend WithEvents passwordTxt As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents domainCB As System.Windows.Forms.ComboBox
    Friend WithEvents projectCB As System.Windows.Forms.ComboBox
    Friend WithEvents authenticateButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents hostTxt As System.Windows.Forms.TextBox
    Friend WithEvents portTxt As System.Windows.Forms.TextBox
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents progressLbl As System.Windows.Forms.Label

End Class
