Imports System

''' <summary>
''' Panel derived  workspace implementation
''' </summary>
Public Class WorkSpace
    Inherits Panel
    Implements IWorkSpace

    ''' <summary>
    ''' Raised at the end of every ShowInWorkspace call and on each panel's PanelActivated. A shown
    ''' panel therefore raises it twice. It is also raised with a Nothing panel when the last panel
    ''' is removed.
    ''' </summary>
    Public Event PanelChanged(ByVal sender As Object, ByVal e As PanelChangedEventArgs)

    Private _CurrentPanel As IWorkPanel = Nothing
    ''' <summary>
    ''' Keyed by panel ID, so IDs must be unique; Dictionary.Add throws on a duplicate.
    ''' </summary>
    Private _NameDictionary As New Dictionary(Of String, IWorkPanel)

    Public ReadOnly Property CurrentPanel() As IWorkPanel
        Get
            Return _CurrentPanel
        End Get
    End Property

    ''' <summary>
    ''' The item must be a Control. Adding a panel does not show or activate it; call
    ''' ShowInWorkspace for that.
    ''' </summary>
    Public Sub Add(ByVal item As IWorkPanel, ByVal dockingstyle As DockStyle) Implements IWorkSpace.Add
        'set panel docking
        CType(item, Control).Dock = dockingstyle
        'add control to workspace form
        Me.Controls.Add(item)
        'add to dictionary
        _NameDictionary.Add(item.ID, item)
        'set reference to self as containing workspace
        item.ContainingWorkspace = Me
        'add event handlers
        AddHandler item.PanelActivated, AddressOf Me.OnShowPanel
    End Sub

    Public Sub Remove(ByVal item As IWorkPanel) Implements IWorkSpace.Remove
        Dim newItem As IWorkPanel = Nothing

        'remove from dictionary
        _NameDictionary.Remove(item.ID)
        'notify removal; only the current panel is active
        If item Is _CurrentPanel Then
            item.OnPanelDeactivated()
            _CurrentPanel = Nothing
        End If
        ' Deactivation and removal are raised before the control leaves the collection, so panels
        ' can still release shared resources such as menu handlers.
        item.OnPanelRemoved()
        'remove from control collection
        Me.Controls.Remove(item)
        'remove event handlers
        RemoveHandler item.PanelActivated, AddressOf Me.OnShowPanel

        'Make some other panel the current panel.
        'This condition should only exist if the last panel in the workspace is removed,
        'which should never happen in this implementation for now
        If Me.Controls.Count > 0 Then
            'start at the front with the last-focused panel, which BringToFront put at index 0
            newItem = CType(Me.Controls.Item(0), IWorkPanel)
        Else
            'set current panel to empty state
            _CurrentPanel = Nothing
            'raise changed event
            OnShowPanel(_CurrentPanel, New EventArgs())
        End If

        'make new item the workpanel
        If newItem IsNot Nothing Then
            ShowInWorkspace(newItem)
        End If
    End Sub

    ''' <summary>
    ''' Unlike Remove, this raises no deactivation and no PanelChanged.
    ''' </summary>
    Public Sub Clear() Implements IWorkSpace.Clear
        Dim w As IWorkPanel

        ' Every child control must implement IWorkPanel, or the loop's cast throws.
        For Each w In Me.Controls
            'raise panel removed event
            w.OnPanelRemoved()
            RemoveHandler w.PanelActivated, AddressOf Me.OnShowPanel
        Next

        'now remove all controls
        Me.Controls.Clear()
        _NameDictionary.Clear()
        'set current panel to empty state
        _CurrentPanel = Nothing
    End Sub

    Public Function Contains(ByVal item As IWorkPanel) As Boolean Implements IWorkSpace.Contains
        ' Checks the control collection; ContainsByName checks the ID dictionary.
        Return Me.Controls.Contains(item)
    End Function

    Public Function ContainsByName(ByVal name As String) As Boolean Implements IWorkSpace.ContainsByName
        Return _NameDictionary.ContainsKey(name)
    End Function

    Public Function GetPanelByName(ByVal name As String) As IWorkPanel Implements IWorkSpace.GetPanelByName

        ' Throws KeyNotFoundException for an unknown name, so test with ContainsByName first.
        Return _NameDictionary.Item(name)

    End Function

    Public Sub ShowInWorkspace(ByVal workpanel As IWorkPanel) Implements IWorkSpace.ShowInWorkspace

        ' Panels are matched by ID, not by reference. If no child has that ID, nothing is
        ' activated, but PanelChanged is still raised.
        If CurrentPanel Is Nothing OrElse Not CurrentPanel.ID.Equals(workpanel.ID) Then
            'stop at the first match
            For Each w As IWorkPanel In Controls
                'switch tools: ensure screen swap tolerates null
                If w.ID.Equals(workpanel.ID) Then
                    'chage current panel
                    If CurrentPanel IsNot Nothing Then
                        ' The old panel is deactivated before the new one activates, so its menu
                        ' handlers are gone before the new panel attaches its own.
                        _CurrentPanel.OnPanelDeactivated()
                    End If

                    'set the bring to front
                    CType(w, Control).BringToFront()

                    'set the current panel
                    _CurrentPanel = w
                    _CurrentPanel.OnPanelActivated()
                    Exit For
                End If
            Next
        ElseIf CurrentPanel.ID.Equals(workpanel.ID) Then
            ' Showing the current panel again re-raises activation, so activation handlers must
            ' tolerate repeat calls.
            CurrentPanel.OnPanelActivated()
        End If

        'always raise the event
        OnShowPanel(workpanel, New EventArgs())

    End Sub

    ''' <summary>
    ''' Raises the appopriate event
    ''' </summary>
    ''' <param name="sender">The event sender</param>
    ''' <param name="e">The passed through event arguments</param>
    ''' <remarks>
    ''' Raises empty event if sender is <c>Nothing</c>
    ''' </remarks>
    Private Sub OnShowPanel(ByVal sender As Object, ByVal e As EventArgs)
        Dim args As PanelChangedEventArgs
        Dim item As IWorkPanel = Nothing

        ' A Nothing sender yields event args with no panel, which signals an empty workspace.
        If sender IsNot Nothing Then
            item = CType(sender, IWorkPanel)
        End If
        args = New PanelChangedEventArgs(item)
        RaiseEvent PanelChanged(Me, args)
    End Sub

End Class
