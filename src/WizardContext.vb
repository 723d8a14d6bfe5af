''' <summary>
''' What the wizard pages share: the Quality Center connection, the wizard's buttons, the
''' ResourceSelector result and the required test fields with their default values.
''' </summary>
Public Class WizardContext
    Public tdc As TDAPIOLELib.TDConnection
    Public backButton As Button
    Public nextButton As Button
    Public closeButton As Button
    Public resultPath As String
    Public tempFolder As String
    Public rootFolder As Folder
    Public defaultFields As New Collection
End Class
