''' <summary>
''' TreeEditPanel forwards each member to its presenter, and its ID is the tree's GUID.
''' </summary>
Public Interface IWorkPanel
    ReadOnly Property ID() As String
    ReadOnly Property PanelTitle() As String
    Property ContainingWorkspace() As IWorkSpace
    ReadOnly Property IsDirty() As Boolean
    ReadOnly Property IsSaveable() As Boolean
    ''' <summary>
    ''' TreeEditPanel writes to the folio's plot file whenever this is called.
    ''' </summary>
    Sub SaveWork()

    'Notification  of acrivation and deactivation to aid in manuing
    Event PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs)
    Event PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs)
    Event PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Methods that can be called by a controller to trigger the notifications listed above, 
    '   providing a known indirection to them.
    Sub OnPanelActivated()
    Sub OnPanelDeactivated()
    Sub OnPanelRemoved()
End Interface
