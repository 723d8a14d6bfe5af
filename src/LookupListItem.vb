' *****************************************************************************
'
' Filename:		LookupListItem.vb
'
' Description:	Class to store and display values in comboboxes with support of
'              the comboboxes.
'
' *****************************************************************************
' Environment: VB.NET 2017
' *****************************************************************************

''' <summary>
''' Pairs a stored value with its display text; both are fixed at construction.
''' </summary>
Public Class LookupListItem
   '---------------
   'Data Membership
   '---------------
   Private aName As String
   Private aDisplayName As String

   '-----------
   'Constructor
   '-----------
   Public Sub New(name As String, displayName As String)
      aName = name
      aDisplayName = displayName

   End Sub


   '----------
   'Properties
   '----------
   Public ReadOnly Property Name() As String
      Get
         Return aName
      End Get
   End Property

   Public ReadOnly Property DisplayName() As String
      Get
         Return aDisplayName
      End Get
   End Property
End Class
