' A WorkSpace manages a collection of open panels on the user side.
' This interface defines how a controller should communicate with a workspace.
Public Interface IWorkspaceContainer
    ''' <summary>
    ''' Both calls name the target workspace, unlike IWorkSpace.ShowInWorkspace.
    ''' </summary>
    Sub ShowInWorkspace(ByVal workpanel As IWorkPanel, ByVal wrkspc As IWorkSpace)
    Sub RemoveFromWorkspace(ByVal workpanel As IWorkPanel, ByVal wrkspc As IWorkSpace)
End Interface
