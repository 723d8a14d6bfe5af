''' <summary>
''' A page of the wizard. OnShow is called when the page is shown (nextPage is True when the user
''' came with Next), OnCancel when the user cancels, validateData before the wizard moves on.
''' </summary>
Public Interface WizardPage
    Sub OnShow(nextPage As Boolean)
    Sub OnCancel()
    Function validateData() As Boolean
End Interface
