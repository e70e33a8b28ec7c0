''' <summary>
''' Shows one tree's fields for editing in a workspace, using a thin view and a presenter that does
''' the work. The TreeEditPanel constructor creates a TreeEditPresenter, which builds labelled
''' controls into the view, binds them to the tree and hooks their change and focus events. The view
''' passes its IWorkPanel properties and SaveWork to the presenter. Controller calls such as
''' OnPanelActivated raise view events, which the presenter handles through its WithEvents field.
''' While the panel is active, the presenter owns the shared Save and Cancel menu items. After a
''' save, the tree is reloaded from the PlotFolio and reported through SavedTree.
''' </summary>
Public Class TreeEditPanel
    Inherits System.Windows.Forms.UserControl
    Implements IWorkPanel

    ''' <summary>
    ''' Fixed title returned by PanelTitle, the same whichever tree is edited.
    ''' </summary>
    Private Const _PanelLabel As String = "Edit Tree"
#Region "Events"
    Public Event PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelActivated
    Public Event PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelDeactivated
    Public Event PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Implements IWorkPanel.PanelRemoved

    ''' <summary>
    ''' Event data for SavedTree, carrying the tree object as reloaded after a save.
    ''' </summary>
    Public Class SavedTreeEventArgs
        Inherits System.EventArgs
        Private _Tree As Tree = Nothing
        Public ReadOnly Property Tree() As Tree
            Get
                Return _Tree
            End Get
        End Property
        Public Sub New(ByVal savedtree As Tree)
            MyBase.New()
            _Tree = savedtree
        End Sub
    End Class
    Public Delegate Sub SavedTreeEventHandler(ByVal sender As Object, ByVal e As SavedTreeEventArgs)
    ''' <summary>
    ''' Raised only through OnTreeSaved, which the presenter calls once a save and reload have
    ''' finished.
    ''' </summary>
    Public Event SavedTree As SavedTreeEventHandler
#End Region

#Region "Constructor"
    Public Sub New(ByVal controller As ApplicationController, ByVal folio As PlotFolio, ByVal atree As Tree)
        ' InitializeComponent must run before the presenter is created, because the presenter's
        ' constructor adds controls to this view and walks its Controls; the presenter's ID is the
        ' tree's TreeID value.
        MyBase.new()
        'Required call UI Designer
        InitializeComponent()

        'Instantiate the EditTreePresenter
        _Presenter = New TreeEditPresenter(atree.GetProperty(Constants.TreeFieldNameConstants.TreeID), controller, Me, folio, atree)

        'Set up communication w its Controller
        _Presenter.RegisterWithController(Me)
    End Sub
#End Region

#Region "Public Interface"
    ''' <summary>
    ''' Read through the presenter, so after a save or cancel this returns the reloaded tree rather
    ''' than the object given to the constructor.
    ''' </summary>
    Public ReadOnly Property Tree() As Tree
        Get
            Return _Presenter.Tree
        End Get
    End Property
    Public ReadOnly Property ID() As String Implements IWorkPanel.ID
        Get
            Return _Presenter.ID
        End Get
    End Property
    Public ReadOnly Property PanelTitle() As String Implements IWorkPanel.PanelTitle
        Get
            Return _PanelLabel
        End Get
    End Property
    ''' <summary>
    ''' Stored on the presenter; it must hold a WorkSpace before activation, because the activation
    ''' handler casts it to read the client width.
    ''' </summary>
    Public Property ContainingWorkspace() As IWorkSpace Implements IWorkPanel.ContainingWorkspace
        Get
            Return _Presenter.ContainingWorkspace
        End Get
        Set(value As IWorkSpace)
            _Presenter.ContainingWorkspace = value
        End Set
    End Property
    Public ReadOnly Property IsDirty() As Boolean Implements IWorkPanel.IsDirty
        Get
            Return _Presenter.IsDirty
        End Get
    End Property
    Public ReadOnly Property IsSaveable() As Boolean Implements IWorkPanel.IsSaveable
        Get
            Return _Presenter.IsSaveable
        End Get
    End Property
    Public Sub SaveWork() Implements IWorkPanel.SaveWork
        _Presenter.SaveWork()
    End Sub
    ''' <summary>
    ''' The raised event is handled by the presenter, so the activation work happens there and not
    ''' in the view.
    ''' </summary>
    Public Sub OnPanelActivated() Implements IWorkPanel.OnPanelActivated
        #If DEBUG Then
        Debug.WriteLine("TreeEditPanel.OnPanelActivated")
#End If
        RaiseEvent PanelActivated(Me, New EventArgs)
    End Sub
    Public Sub OnPanelDeactivated() Implements IWorkPanel.OnPanelDeactivated
        #If DEBUG Then
        Debug.WriteLine("TreeEditPanel.OnPanelDeactivated")
#End If
        RaiseEvent PanelDeactivated(Me, New EventArgs)
    End Sub
    Public Sub OnPanelRemoved() Implements IWorkPanel.OnPanelRemoved
        #If DEBUG Then
        Debug.WriteLine("TreeEditPanel.OnPanelRemoved")
#End If
        RaiseEvent PanelRemoved(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Lets the presenter report a finished save to whoever listens to the view.
    ''' </summary>
    Public Sub OnTreeSaved(ByVal savedtree As Tree)
        RaiseEvent SavedTree(Me, New SavedTreeEventArgs(savedtree))
    End Sub
#End Region

#Region "Private"
    ''' <summary>
    ''' Created in the constructor and used by nearly every member above.
    ''' </summary>
    Private _Presenter As TreeEditPresenter = Nothing

#End Region
End Class
''' <summary>
''' Holds the tree, the PlotFolio it came from and the view, and links the shared menus, status bar
''' and active-tree label to whichever tree panel is active.
''' </summary>
Public Class TreeEditPresenter
    Inherits PanelPresenterBase
    ''' <summary>
    ''' Active-tree label text; for example, tree number 12 in period 3 gives "Tree 12 - 3".
    ''' </summary>
    Private Const TREE_HEADER_FORMAT As String = "Tree {0} - {1}"

    Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As TreeEditPanel, ByVal folio As PlotFolio, ByVal tree As Tree)
        MyBase.New(id, controller, view)
        ' Assigning the WithEvents field hooks the _View_Panel handlers below, and _View stays
        ' Nothing until this point, after the base constructor has run.
        _View = view
        _Folio = folio
        _Tree = tree

        'Build control columns, note location in view and assign fields to the ControlCollection.
        Dim builder As New ControlColumnBuilder(AppController.GetFieldCodeProvider.TreeDataFieldList)
        ' AssembleControls lays the fields out in the view with these settings and returns the
        ' total height they need, kept for sizing the view on activation.
        builder.ColumnGap = 3
        builder.RowGap = 3
        builder.BaseLabelWidth = 70
        builder.BaseControlHeight = 20
        builder.MultiLineHeight = 4
        builder.WideComboBoxes = True
        _AccumulatedControlHeight = builder.AssembleControls(view)

        'Connect to the data - this is when to DataBind everything prior to displaying.
        LoadControls(AppController.GetFieldCodeProvider.TreeListCodes, _Tree)

        ' Runs last, so the controls exist and _View is set when the taper diameter control is
        ' looked up by name.
        SetControlEventHandlers()
    End Sub

#Region "Public Interface"
    Public ReadOnly Property Tree As Tree
        Get
            Return _Tree
        End Get
    End Property

    ''' <summary>
    ''' Dirty state lives on the tree object itself, so it follows edits and is reset by reloads.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return _Tree.IsDirty
        End Get
    End Property
    ''' <summary>
    ''' A tree panel is always saveable, whatever its dirty state.
    ''' </summary>
    Public Overrides ReadOnly Property IsSaveable() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "Private"
    Private WithEvents _View As TreeEditPanel = Nothing
    ''' <summary>
    ''' Guards the shared Save and Cancel items against having the same handlers added twice, which
    ''' would make one click run a save or the cancel prompt twice.
    ''' </summary>
    Private _DataMenuHandlersSet As Boolean = False
    Private _Folio As PlotFolio = Nothing
    ''' <summary>
    ''' WithEvents, so reassigning it in UpdateView moves the PropertyChanged handler from the old
    ''' tree object to the reloaded one.
    ''' </summary>
    Private WithEvents _Tree As Tree = Nothing
    Private _AccumulatedControlHeight As Integer = 0 ' save control height from building ccollection
    Private _OrigStatusBarText As String = String.Empty ' file status bar text before modification

    ''' <summary>
    ''' Sizes the view to the built controls' height and the workspace width, then takes over the
    ''' menus and the active-tree label for this tree.
    ''' </summary>
    Private Sub _View_PanelActivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelActivated
#If DEBUG Then
        Debug.WriteLine("TreeEditPresenter.OnPanelActivated")
#End If
        MyBase.OnPanelActivated()
        _View.Height = _AccumulatedControlHeight
        _View.Width = DirectCast(ContainingWorkspace, WorkSpace).ClientSize.Width

        AddPanelDataMenuHandlers()
        DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.ActiveTreeLabel), Label).Text = String.Format(TREE_HEADER_FORMAT, _Tree.GetProperty(Constants.TreeFieldNameConstants.TreeNumber), _Tree.GetProperty(Constants.TreeFieldNameConstants.TreePeriod))
        ' Menus and the unsaved label are set from the tree's dirty state as it stands at
        ' activation.
        EnablePanelDataMenus(_Tree.IsDirty)
        SetUnsavedLabel(_Tree.IsDirty)
        SetHeaderBackgroundColor()

    End Sub

    ''' <summary>
    ''' Detaches the menus so that Save and Cancel clicks reach only the active panel, and resets
    ''' the label colour that SetHeaderBackgroundColor may have made gold.
    ''' </summary>
    Private Sub _View_PanelDeactivated(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelDeactivated
#If DEBUG Then
        Debug.WriteLine("TreeEditPresenter.OnPanelDeactivated")
#End If
        MyBase.OnPanelDeactivated()
        RemovePanelDataMenuHandlers()
        DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.ActiveTreeLabel), Label).BackColor = _View.BackColor
    End Sub

    Private Sub _View_PanelRemoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles _View.PanelRemoved
#If DEBUG Then
        Debug.WriteLine("TreeEditPresenter.OnPanelRemoved")
#End If
        MyBase.OnPanelRemoved()
    End Sub

    ''' <summary>
    ''' Order matters: SaveWork writes the tree first, UpdateView then reloads it from the folio,
    ''' and only after that is SavedTree raised, so listeners receive the reloaded tree.
    ''' </summary>
    Protected Overrides Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        'Save first so update processing is triggered.
        SaveWork()
        'View via reInitializefrom folio's copy and notify.
        UpdateView()
        _View.OnTreeSaved(_Tree)
    End Sub

    Protected Overrides Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnMenuItemClicked(sender, e)
        ' Button2 makes No the default answer; Yes swaps in the folio's copy of the tree, dropping
        ' edits held in the current tree object.
        If MessageBox.Show("Cancel changes since last save?", "Cancel Changes", _
                            System.Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            'View via reInitializefrom folio's copy and notify.
            UpdateView()
        End If
    End Sub


    Public Overrides Sub OnControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlTextChanged(sender, e)

        ' Expects a TextBox sender, whose text UpdateTextControl writes into the matching tree
        ' field.
        UpdateTextControl(_Tree, DirectCast(sender, TextBox))
    End Sub

    Public Overrides Sub OnListSelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnListSelectedValueChanged(sender, e)

        ' Expects a ComboBox sender, whose selection UpdateListControl writes into the tree.
        UpdateListControl(_Tree, DirectCast(sender, ComboBox))
    End Sub

    Public Overrides Sub OnControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlValueChanged(sender, e)

        ' The sender is taken as a general Control, so one handler serves several value-based
        ' control kinds.
        UpdateValueControl(_Tree, DirectCast(sender, Control))
    End Sub

    Public Overrides Sub OnControlGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.OnControlGotFocus(sender, e)
        ' When a control gains focus, DisplayErrors shows that field's errors for the current
        ' tree.
        DisplayErrors(_Tree, DirectCast(sender, Control))
    End Sub

    ''' <summary>
    ''' Attached only to the taper diameter control; it stores the status bar text before showing
    ''' the tree's calculated taper, so LostFocus can put it back.
    ''' </summary>
    Private Sub OnTaperTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'Save status bar text for later restoration
        Dim sb As StatusBar = DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
        _OrigStatusBarText = sb.Text
        sb.Text = String.Format("Calculated Taper Diameter is {0}", _Tree.TaperDiameter)
    End Sub

    Private Sub OnTaperTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        'Put original status text back
        Dim sb As StatusBar = DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)
        ' Restores the text saved by GotFocus; if focus is lost with no GotFocus first, the text
        ' becomes empty.
        sb.Text = _OrigStatusBarText
    End Sub
    ''' <summary>
    ''' Each property change on the tree refreshes the unsaved label and menus, then is forwarded to
    ''' the base presenter.
    ''' </summary>
    Private Sub _Tree_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _Tree.PropertyChanged
        SetUnsavedLabel(_Tree.IsDirty)
        EnablePanelDataMenus(_Tree.IsDirty)
        OnPropertyChanged(sender, e)
    End Sub

    Public Overrides Sub SaveWork()
        ' Writes to the plot file path of the folio that supplied the tree.
        _Tree.Save(_Folio.PlotFilePath, AppController)
    End Sub

    Private Sub AddPanelDataMenuHandlers()
        ' The menu items are fetched from the controller each time, so the same shared items are
        ' attached here and detached in RemovePanelDataMenuHandlers.
        If Not _DataMenuHandlersSet Then
            Dim save As MenuItem = DirectCast(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            Dim cancel As MenuItem = DirectCast(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)
            AddHandler save.Click, AddressOf OnSaveMenuItemClicked
            AddHandler cancel.Click, AddressOf OnCancelMenuItemClicked
            _DataMenuHandlersSet = True
        End If
    End Sub

    Private Sub RemovePanelDataMenuHandlers()
        If _DataMenuHandlersSet Then
            Dim save As MenuItem = DirectCast(AppController.GetUISiteByName(Constants.AppMenuItems.SaveMenuItem), MenuItem)
            Dim cancel As MenuItem = DirectCast(AppController.GetUISiteByName(Constants.AppMenuItems.CancelMenuItem), MenuItem)
            RemoveHandler save.Click, AddressOf OnSaveMenuItemClicked
            RemoveHandler cancel.Click, AddressOf OnCancelMenuItemClicked
            _DataMenuHandlersSet = False
        End If
    End Sub

    Private Sub UpdateView()
        ' Fetches the tree again from the folio by its TreeID and rebinds the controls to that
        ' object, so the unsaved state, menus and header match it.
        _Tree = _Folio.GetTree(_Tree.GetProperty(Constants.TreeFieldNameConstants.TreeID))
        LoadControls(AppController.GetFieldCodeProvider.TreeListCodes, _Tree)
        SetUnsavedLabel(_Tree.IsDirty)
        EnablePanelDataMenus(_Tree.IsDirty)
        DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.ActiveTreeLabel), Label).Text = String.Format(TREE_HEADER_FORMAT, _Tree.GetProperty(Constants.TreeFieldNameConstants.TreeNumber), _Tree.GetProperty(Constants.TreeFieldNameConstants.TreePeriod))
    End Sub

    Private Sub SetHeaderBackgroundColor()
        ' Gold marks a tree whose period is empty or earlier than the folio's current period, for
        ' example period 2 while the folio is at 3; OrElse skips the comparison when the period is
        ' empty.
        If String.IsNullOrEmpty(_Tree.GetProperty(Constants.TreeFieldNameConstants.TreePeriod)) OrElse _Tree.GetProperty(Constants.TreeFieldNameConstants.TreePeriod) < _Folio.CurrentPeriod Then
            DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.ActiveTreeLabel), Label).BackColor = System.Drawing.Color.Gold
        Else
            DirectCast(AppController.GetUISiteByName(Constants.UISiteItems.ActiveTreeLabel), Label).BackColor = _View.BackColor
        End If
    End Sub

    Protected Overrides Sub SetControlEventHandlers()
        MyBase.SetControlEventHandlers()
        ' Only direct children of the view are scanned, and the taper handlers go on the control
        ' whose Name equals the taper diameter field name.
        For Each ctl As Control In _View.Controls
            If ctl.Name.Equals(Constants.TreeFieldNameConstants.TreeTaperDiameter) Then
                AddHandler ctl.GotFocus, AddressOf OnTaperTextBox_GotFocus
                AddHandler ctl.LostFocus, AddressOf OnTaperTextBox_LostFocus
            End If
        Next
    End Sub

    Protected Overrides Sub RemoveControlEventHandlers()
        ' Mirrors SetControlEventHandlers, removing the same taper handlers from the same matched
        ' controls.
        MyBase.RemoveControlEventHandlers()
        For Each ctl As Control In _View.Controls
            If ctl.Name.Equals(Constants.TreeFieldNameConstants.TreeTaperDiameter) Then
                RemoveHandler ctl.GotFocus, AddressOf OnTaperTextBox_GotFocus
                RemoveHandler ctl.LostFocus, AddressOf OnTaperTextBox_LostFocus
            End If
        Next
    End Sub
#End Region

End Class
