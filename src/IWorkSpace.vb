' Interface to a panel container in the UI
Public Interface IWorkSpace
    ''' <summary>
    ''' Places a panel in the container with a WinForms dock style; the ByName members find panels
    ''' by a name string.
    ''' </summary>
    Sub Add(ByVal item As IWorkPanel, ByVal dockingstyle As DockStyle)
    Sub Remove(ByVal item As IWorkPanel)
    Sub Clear()
    Function Contains(ByVal item As IWorkPanel) As Boolean
    Function ContainsByName(ByVal name As String) As Boolean
    Function GetPanelByName(ByVal name As String) As IWorkPanel
    Sub ShowInWorkspace(ByVal workpanel As IWorkPanel)
End Interface
