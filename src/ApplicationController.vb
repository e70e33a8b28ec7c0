''' <summary>
''' Keeps named application objects in string-keyed dictionaries, choosing the dictionary by each
''' object's runtime type in Add, and lazily creates one shell form that all instances share. The
''' shell form's constructor registers itself, its workspace, its menus and its status bar through
''' Add. So GetShellForm must run before those names can be looked up by name.
''' </summary>
Public Class ApplicationController

#Region "Constructors"
  Public Sub New()

  End Sub
#End Region

#Region "Variables"
  Private _Forms As New Dictionary(Of String, Form)
  Private _Workspaces As New Dictionary(Of String, IWorkSpace)
  Private _Workpanels As New Dictionary(Of String, IWorkPanel)
  Private _UISites As New Dictionary(Of String, Object)
  Private _Events As New Dictionary(Of String, Object)
  Private _Items As New Dictionary(Of String, Object)
  Private _AppModules As New Dictionary(Of Integer, String)
  ''' <summary>
  ''' This field is shared, so every controller returns the same shell form, which is built with
  ''' whichever controller first called GetShellForm.
  ''' </summary>
  Private Shared WithEvents _ShellForm As MainAppForm = Nothing
#End Region

#Region "Properties"
  Public ReadOnly Property Forms() As Dictionary(Of String, Form)
    Get
      Return _Forms
    End Get
  End Property

  Public ReadOnly Property Workspaces() As Dictionary(Of String, IWorkSpace)
    Get
      Return _Workspaces
    End Get
  End Property

  Public ReadOnly Property Workpanels() As Dictionary(Of String, IWorkPanel)
    Get
      Return _Workpanels
    End Get
  End Property

  Public ReadOnly Property UISites() As Dictionary(Of String, Object)
    Get
      Return _UISites
    End Get
  End Property

  Public ReadOnly Property Events() As Dictionary(Of String, Object)
    Get
      Return _Events
    End Get
  End Property
  Public ReadOnly Property Items() As Dictionary(Of String, Object)
    Get
      Return _Items
    End Get
  End Property

  Public ReadOnly Property AppModules() As Dictionary(Of Integer, String)
    Get
      Return _AppModules
    End Get
  End Property
#End Region

  Public Function GetShellForm() As MainAppForm
    If _ShellForm Is Nothing Then
      _ShellForm = New MainAppForm(Me)
    End If
    Return _ShellForm
  End Function

  Public Function FindWorkspaceForWorkPanel(ByVal workpanel As IWorkPanel) As IWorkSpace

    Return Nothing
  End Function

  Public Function GetFieldCodeProvider() As FieldCodeProvider
    ' The call throws if nothing was added under this key, and the cast fails if the stored entry
    ' is another type.
    Return CType(_Items.Item(Constants.AppInfoItems.FieldCodes), FieldCodeProvider)
  End Function
#Region "Factory Methods"
  Public Function GetFormByName(ByVal name As String) As Form
    ' Dictionary.Item throws KeyNotFoundException for an unregistered name rather than returning
    ' Nothing, and the other lookups below behave the same way.
    Return _Forms.Item(name)
  End Function


  Public Function GetWorkspaceByName(ByVal name As String) As IWorkSpace
    Return _Workspaces.Item(name)
  End Function


  Public Function GetWorkpanelByName(ByVal name As String) As IWorkPanel
    Return _Workpanels.Item(name)
  End Function

  Public Function GetUISiteByName(ByVal name As String) As Object
    Return _UISites.Item(name)
  End Function

  Public Function GetItemByName(ByVal name As String) As Object
    Return _Items.Item(name)
  End Function
#End Region

  Public Sub Add(ByVal name As String, ByVal item As Object)
    ' The type tests run in order, so an object that is both a work panel and a workspace goes
    ' only to Workpanels. Controls and menus share UISites, and anything unmatched goes to Items.
    ' Reusing a name within the chosen dictionary throws ArgumentException.
    If TypeOf item Is IWorkPanel Then
      _Workpanels.Add(name, CType(item, IWorkPanel))
    ElseIf TypeOf item Is IWorkSpace Then
      _Workspaces.Add(name, CType(item, IWorkSpace))
    ElseIf TypeOf item Is Form Then
      _Forms.Add(name, CType(item, Form))
    ElseIf TypeOf item Is Control Then
      _UISites.Add(name, item)
    ElseIf TypeOf item Is Menu Then
      _UISites.Add(name, item)
    Else
      _Items.Add(name, item)
    End If
  End Sub

End Class
