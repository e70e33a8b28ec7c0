' Base presenter that ties an IWorkPanel view, whose child controls are named after data
' properties, to a BusinessBase object and the ApplicationController. LoadControls copies property
' values into the controls while _Loading suppresses write-back. SetControlEventHandlers wires the
' controls to overridable handlers, and the Update helpers push a control's value into the data
' object and read the stored value back. DisplayErrors colors controls and writes broken-check
' text to the shared status bar. Menus, labels and the status bar are fetched by name from the
' controller's UI sites.
Imports System.Collections
Imports System.Reflection
Public Class PanelPresenterBase

#Region "  PanelPresenterException class  "

	Public Class PanelPresenterException
		Inherits Exception

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal innerexception As Exception)
			MyBase.New(message, innerexception)
		End Sub

	End Class '  PanelPresenterException

#End Region '  PanelPresenterException class

#Region "  Constants  "
	''' <summary>
	''' These titles are both the UI site names used to fetch the shared Save and Cancel items and
	''' the texts RemovePanelDataMenus matches on.
	''' </summary>
	Private Const SaveMenuTitle As String = Constants.AppMenuItems.SaveMenuItem
	Private Const CancelMenuTitle As String = Constants.AppMenuItems.CancelMenuItem
#End Region

#Region "  Fields  "

	Private _ID As String = String.Empty
	Private _AppController As ApplicationController = Nothing
	Private _Workspace As IWorkSpace = Nothing
	Private _View As IWorkPanel = Nothing
	Private _Loading As Boolean = False
	''' <summary>
	''' Set by MarkAsClosing or OnPanelRemoved and never cleared in this class. Once set,
	''' SetUnsavedLabel, UpdateListControl and UpdateValueControl do nothing.
	''' </summary>
	Private _Closing As Boolean = False
	''' <summary>
	''' The status bar text saved when a control gains focus. It is restored on lost focus and
	''' whenever DisplayErrors finds no error for a control.
	''' </summary>
	Private _OrigStatusBarText As String = String.Empty

	Private _DefaultForeColor As Color = Color.Black
	Private _DefaultBackColor As Color = Color.White
	''' <summary>
	''' Errors are shown by swapping the colors: this color as the background, with the default back
	''' color as the text color.
	''' </summary>
	Private _DefaultErrorColor As Color = Color.Firebrick

#End Region '  Fields

#Region "  Properties  "

	Public ReadOnly Property View() As IWorkPanel
		Get
			Return _View
		End Get
	End Property

	Public ReadOnly Property ID() As String
		Get
			Return _ID
		End Get
	End Property

	Public Overridable Property ContainingWorkspace() As IWorkSpace
		Get
			Return _Workspace
		End Get
		Set(ByVal value As IWorkSpace)
			_Workspace = value
		End Set
	End Property

	Public ReadOnly Property AppController() As ApplicationController
		Get
			Return _AppController
		End Get
	End Property

	Public ReadOnly Property Loading() As Boolean
		Get
			Return _Loading
		End Get
	End Property

	Protected ReadOnly Property Closing() As Boolean
		Get
			Return _Closing
		End Get
	End Property

	Public Overridable ReadOnly Property IsDirty() As Boolean
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property IsSaveable() As Boolean
		Get
			Return False
		End Get
	End Property

#End Region '  Properties

#Region "  Construction and Finalization  "

	''' <summary>
	''' A missing controller throws at once. The id and view are stored without checks.
	''' </summary>
	Public Sub New(ByVal id As String, ByVal controller As ApplicationController, ByVal view As IWorkPanel)
		_ID = id

		If Not controller Is Nothing Then
			_AppController = controller
		Else
			Throw New PanelPresenterException("Presenter application controller not initialized")
		End If

		_View = view

	End Sub

#End Region '  Construction and Finalization

#Region "  Methods  "

	Public Overridable Sub SaveWork()

	End Sub

	''' <summary>
	''' Registers the panel with the controller under panel.ID. A missing controller throws a
	''' PanelPresenterException.
	''' </summary>
	Public Overridable Sub RegisterWithController(ByVal panel As IWorkPanel)
		If Not _AppController Is Nothing Then
			_AppController.Add(panel.ID, panel)
		Else
			Throw New PanelPresenterException("Presenter application controller not initialized")
		End If
	End Sub

	''' <summary>
	''' Removes the panel from the controller's Workpanels by its ID, without first checking that it
	''' is present.
	''' </summary>
	Public Overridable Sub DeregisterFromController(ByVal panel As IWorkPanel)
		If Not _AppController Is Nothing Then
			_AppController.Workpanels.Remove(panel.ID)
		Else
			Throw New PanelPresenterException("Presenter application controller not initialized")
		End If
	End Sub

	Public Sub MarkAsClosing()
		_Closing = True
	End Sub

	Protected Sub SetMainPanelTitle()
		Dim plotmainpanellabel As Label = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.PlotMainPanelLabel), Label)

		' The title is appended with a leading space only if it is not already there, so repeated
		' calls don't stack it. For example, "Plot" with title "North" becomes "Plot North", and a
		' second call leaves it as is.
		If Not plotmainpanellabel.Text.Contains(Space(1) + Me.View.PanelTitle) Then
			plotmainpanellabel.Text = String.Format("{0} {1}", plotmainpanellabel.Text, Me.View.PanelTitle)
		End If
	End Sub

	Protected Sub ResetMainPanelTitle()
		Dim plotmainpanellabel As Label = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.PlotMainPanelLabel), Label)

		' Replace removes every occurrence of the space-prefixed title, not just the last one.
		plotmainpanellabel.Text = plotmainpanellabel.Text.Replace(Space(1) + Me.View.PanelTitle, String.Empty)
	End Sub

	Protected Overridable Sub SetUnsavedLabel(ByVal show As Boolean)
		' While closing, the label is left as it is.
		If Not _Closing Then
			Dim unsavedlabel As Label = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.UnsavedLabel), Label)
			unsavedlabel.Visible = show
		End If
	End Sub

	Protected Overridable Sub LoadControls(ByVal listcodes As Dictionary(Of String, Dictionary(Of String, String)), _
			ByVal dataobject As BusinessBase)

		' While this is True, UpdateListControl and UpdateValueControl ignore the change events
		' raised by assigning values. Any load failure is rethrown as PanelPresenterException, and
		' the flag is cleared on every path.
		_Loading = True

		Try
			For Each ctrl As Control In DirectCast(Me.View, Control).Controls
				' Only the view's direct child controls are visited. A control with no property of
				' the same name is skipped.
				If dataobject.PropertiesList.ContainsKey(ctrl.Name) Then
					If TypeOf ctrl Is DateTimePicker Then
						Try
							DirectCast(ctrl, DateTimePicker).Value = CDate(dataobject.GetProperty(ctrl.Name))
						Catch ex As Exception
							Throw New PanelPresenterException(String.Format("Error loading {0}.", ctrl.Name), ex)
						End Try
					ElseIf TypeOf ctrl Is ComboBox OrElse TypeOf ctrl Is ListBox Then
						Dim bindingitems As ArrayList = New ArrayList()

						Try
							' AddRange on a dictionary adds KeyValuePair items, so Value is shown
							' and Key is selected. If the control's name is not in listcodes, the
							' lookup fails and the error is wrapped.
							bindingitems.AddRange(listcodes.Item(ctrl.Name))
							DirectCast(ctrl, ListControl).DataSource = bindingitems
							DirectCast(ctrl, ListControl).DisplayMember = "Value"
							DirectCast(ctrl, ListControl).ValueMember = "Key"
							' SelectedValue is set last, because matching it against Key needs the
							' DataSource and ValueMember already in place.
							DirectCast(ctrl, ListControl).SelectedValue = dataobject.GetProperty(ctrl.Name)
						Catch ex As Exception
							Throw New PanelPresenterException(String.Format("Error loading codes for {0}.", ctrl.Name), ex)
						End Try
					ElseIf TypeOf ctrl Is NumericUpDown Then
						' An empty property loads as 0. Otherwise the value is converted with
						' CInt, and a value outside Minimum to Maximum throws; for example, 150 in
						' a 0 to 100 percent box is reported as "Error loading" for that control.
						If String.IsNullOrEmpty(dataobject.GetProperty(ctrl.Name)) Then
							Try
								DirectCast(ctrl, NumericUpDown).Value = 0
							Catch ex As Exception
								Throw New PanelPresenterException(String.Format("Error loading {0}.", ctrl.Name), ex)
							End Try
						Else
							Try
								DirectCast(ctrl, NumericUpDown).Value = CInt(dataobject.GetProperty(ctrl.Name))
							Catch ex As Exception
								Throw New PanelPresenterException(String.Format("Error loading {0}.", ctrl.Name), ex)
							End Try
						End If
					Else
						Try
							' Text boxes, labels and numeric text boxes all receive the raw
							' property string.
							ctrl.Text = dataobject.GetProperty(ctrl.Name)
						Catch ex As Exception
							Throw New PanelPresenterException(String.Format("Error loading {0}.", ctrl.Name), ex)
						End Try
					End If
					' Refreshes error coloring for each control just loaded.
					DisplayErrors(dataobject, ctrl)
				End If
			Next ctrl
		Finally
			_Loading = False
		End Try
	End Sub

	''' <summary>
	''' ComboBoxes and TextBoxes, including NumericTextBox, get change handlers; ListBoxes do not.
	''' Every control gets both focus handlers. RemoveControlEventHandlers mirrors these branches,
	''' and calling this method twice attaches each handler twice.
	''' </summary>
	Protected Overridable Sub SetControlEventHandlers()
		Dim ctrl As Control

		For Each ctrl In DirectCast(Me.View, Control).Controls
			If TypeOf ctrl Is ComboBox Then
				AddHandler DirectCast(ctrl, ComboBox).SelectedValueChanged, AddressOf OnListSelectedValueChanged
			ElseIf TypeOf ctrl Is TextBox Then
				AddHandler DirectCast(ctrl, TextBox).TextChanged, AddressOf OnControlTextChanged
			ElseIf TypeOf ctrl Is DateTimePicker Then
				AddHandler DirectCast(ctrl, DateTimePicker).ValueChanged, AddressOf OnControlValueChanged
			ElseIf TypeOf ctrl Is NumericUpDown Then
				AddHandler DirectCast(ctrl, NumericUpDown).ValueChanged, AddressOf OnControlValueChanged
			End If
			AddHandler ctrl.GotFocus, AddressOf OnControlGotFocus
			AddHandler ctrl.LostFocus, AddressOf OnControlLostFocus
		Next

	End Sub

	Protected Overridable Sub RemoveControlEventHandlers()
		Dim ctrl As Control

		For Each ctrl In DirectCast(Me.View, Control).Controls
			If TypeOf ctrl Is ComboBox Then
				RemoveHandler DirectCast(ctrl, ComboBox).SelectedValueChanged, AddressOf OnListSelectedValueChanged
			ElseIf TypeOf ctrl Is TextBox Then
				RemoveHandler DirectCast(ctrl, TextBox).TextChanged, AddressOf OnControlTextChanged
			ElseIf TypeOf ctrl Is DateTimePicker Then
				RemoveHandler DirectCast(ctrl, DateTimePicker).ValueChanged, AddressOf OnControlValueChanged
			ElseIf TypeOf ctrl Is NumericUpDown Then
				RemoveHandler DirectCast(ctrl, NumericUpDown).ValueChanged, AddressOf OnControlValueChanged
			End If
			RemoveHandler ctrl.GotFocus, AddressOf OnControlGotFocus
			RemoveHandler ctrl.LostFocus, AddressOf OnControlLostFocus
		Next

	End Sub

	''' <summary>
	''' Writes the text, then shows whatever value the data object kept. Unlike the list and value
	''' helpers, it has no _Loading or _Closing check.
	''' </summary>
	Protected Sub UpdateTextControl(ByVal dataobject As BusinessBase, ByVal ctrl As TextBox)
		dataobject.SetProperty(ctrl.Name, ctrl.Text)
		ctrl.Text = dataobject.GetProperty(ctrl.Name)
	End Sub

	Protected Sub UpdateListControl(ByVal dataobject As BusinessBase, ByVal ctrl As ComboBox)
		If Not _Loading AndAlso Not _Closing Then
			' The selection goes in as a string code, and the stored value is then reselected.
			dataobject.SetProperty(ctrl.Name, CStr(ctrl.SelectedValue))
			ctrl.SelectedValue = dataobject.GetProperty(ctrl.Name)
		End If
	End Sub

	Protected Sub UpdateValueControl(ByVal dataobject As BusinessBase, ByVal ctrl As Control)
		If Not _Loading AndAlso Not _Closing Then
			If TypeOf ctrl Is DateTimePicker Then
				' Dates round-trip through CStr and CDate, so GetProperty must return a string
				' CDate can parse.
				dataobject.SetProperty(ctrl.Name, CStr(DirectCast(ctrl, DateTimePicker).Value))
				DirectCast(ctrl, DateTimePicker).Value = CDate(dataobject.GetProperty(ctrl.Name))
			ElseIf TypeOf ctrl Is NumericUpDown Then
				dataobject.SetProperty(ctrl.Name, CStr(DirectCast(ctrl, NumericUpDown).Value))
				DirectCast(ctrl, NumericUpDown).Value = CDec(dataobject.GetProperty(ctrl.Name))
			End If
		End If
	End Sub

	Protected Overridable Sub SetupMainMenu()
		' child class implements this to create and add anything necessary besides the default menu
		' items for both main menus

	End Sub

	Protected Overridable Sub SetupDefaultLeftMenu()
		' Appends a new Exit item to the shared left menu on every call. Its click is dispatched
		' by text in OnDefaultMenuItemClicked.
		Dim lm As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.LeftMenu), MenuItem)
		Dim lmi As MenuItem

		' add 'Exit' menu item...
		lmi = New MenuItem
		lmi.Text = Constants.AppMenuItems.ExitMenuItem
		lm.MenuItems.Add(lmi)
		AddHandler lmi.Click, AddressOf OnDefaultMenuItemClicked

	End Sub

	Protected Overridable Sub SetupDefaultRightMenu()
		Dim rm As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.RightMenu), MenuItem)
		Dim rmi As MenuItem

		' add 'About' menu item...
		rmi = New MenuItem
		rmi.Text = Constants.AppMenuItems.AboutMenuItem
		rm.MenuItems.Add(rmi)
		AddHandler rmi.Click, AddressOf OnDefaultMenuItemClicked

	End Sub

	Protected Overridable Sub ResetMainMenu(ByVal mainappmenu As MainMenu)
		Dim ptr As Integer

		' Removing from the end keeps the remaining indexes valid as the count shrinks.
		For ptr = mainappmenu.MenuItems.Count - 1 To 0 Step -1
			mainappmenu.MenuItems.RemoveAt(ptr)
		Next
	End Sub

	Protected Overridable Sub ResetMenu(ByVal menu As MenuItem)
		Dim ptr As Integer

		' remove current menu entries
		For ptr = menu.MenuItems.Count - 1 To 0 Step -1
			menu.MenuItems.RemoveAt(ptr)
		Next
	End Sub

	Protected Overridable Sub AddMenuSeparator(ByVal menu As MenuItem)
		Dim mitem As New MenuItem

		mitem.Text = Constants.AppMenuItems.MenuSeparator
		menu.MenuItems.Add(mitem)
	End Sub

	Protected Overridable Sub AddPanelDataMenus(ByVal menu As MenuItem)
		' The shared Save and Cancel items are reused, not created. Their text is reset to the
		' title before they are appended to the given menu.
		Dim savemi As MenuItem = CType(AppController.GetUISiteByName(SaveMenuTitle), MenuItem)
		Dim cancelmi As MenuItem = CType(AppController.GetUISiteByName(CancelMenuTitle), MenuItem)

		' add save and cancel menu items
		savemi.Text = SaveMenuTitle
		menu.MenuItems.Add(savemi)
		cancelmi.Text = CancelMenuTitle
		menu.MenuItems.Add(cancelmi)
	End Sub

	Protected Overridable Sub RemovePanelDataMenus()
		Dim menu As MenuItem = CType(AppController.GetUISiteByName(Constants.AppMenuItems.LeftMenu), MenuItem)
		Dim sidx As Integer

		' Searches only the left menu, from the end, removing every item whose text matches either
		' title.
		For sidx = menu.MenuItems.Count - 1 To 0 Step -1
			If menu.MenuItems(sidx).Text = SaveMenuTitle OrElse _
					menu.MenuItems(sidx).Text = CancelMenuTitle Then
				menu.MenuItems.RemoveAt(sidx)
			End If
		Next sidx

	End Sub

	Protected Overridable Sub EnablePanelDataMenus(ByVal enable As Boolean)

		Dim savemi As MenuItem = CType(AppController.GetUISiteByName(SaveMenuTitle), MenuItem)
		Dim cancelmi As MenuItem = CType(AppController.GetUISiteByName(CancelMenuTitle), MenuItem)

		savemi.Enabled = enable
		cancelmi.Enabled = enable

	End Sub

	''' <summary>
	''' Each non-matching check resets the colors and status text, and a matching check applies the
	''' error colors and stops the loop. For example, with checks for "Name" then "Date", a control
	''' named "Date" is first reset and then marked as an error.
	''' </summary>
	Protected Sub DisplayErrors(ByVal dataobject As BusinessBase, ByVal ctrl As Control)
		Dim statusbar As StatusBar = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)

		If Not dataobject.IsValid Then
			For Each errorcheck As ErrorChecking.BrokenErrorCheck In dataobject.BrokenErrorChecks
				If errorcheck.FieldName.Equals(ctrl.Name) Then
					ctrl.BackColor = _DefaultErrorColor
					ctrl.ForeColor = _DefaultBackColor
					statusbar.Text = errorcheck.Description
					Exit For
				Else
					ctrl.BackColor = _DefaultBackColor
					ctrl.ForeColor = _DefaultForeColor
					statusbar.Text = _OrigStatusBarText
				End If
			Next
		Else
			ctrl.BackColor = _DefaultBackColor
			ctrl.ForeColor = _DefaultForeColor
			statusbar.Text = _OrigStatusBarText
		End If

	End Sub

	Public Overridable Sub OnPanelActivated()

	End Sub

	Public Overridable Sub OnPanelDeactivated()

	End Sub

	Public Overridable Sub OnPanelRemoved()
		' The flag is set first, so change events raised during teardown are ignored by the
		' guarded update helpers.
		_Closing = True
		If Not _AppController Is Nothing Then
			RemoveControlEventHandlers()
			If _AppController.Workpanels.ContainsKey(Me.View.ID) Then _AppController.Workpanels.Remove(Me.View.ID)
		Else
			Throw New PanelPresenterException("Presenter application controller not initialized")
		End If

	End Sub

	Protected Overridable Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub

	Protected Sub OnDefaultMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
		' The sender is matched by its text: Exit removes the view from its workspace and then
		' exits the application, and About shows a modal dialog and disposes it.
		Select Case CType(sender, MenuItem).Text
			Case Constants.AppMenuItems.ExitMenuItem
				ContainingWorkspace.Remove(Me.View)
				Application.Exit()

			Case Constants.AppMenuItems.AboutMenuItem
				Dim dlgAbout As New AboutDialog
				dlgAbout.ShowDialog()
				dlgAbout.Dispose()

		End Select

	End Sub

	''' <summary>
	''' Re-runs DisplayErrors only for the first control named after the changed property. The
	''' sender must be a BusinessBase.
	''' </summary>
	Protected Overridable Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		For Each ctrl As Control In DirectCast(Me.View, Control).Controls
			If ctrl.Name.Equals(e.PropertyName) Then
				DisplayErrors(CType(sender, BusinessBase), ctrl)
				Exit Sub
			End If
		Next ctrl

	End Sub

	Protected Overridable Sub OnSaveMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	Protected Overridable Sub OnCancelMenuItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	Public Overridable Sub OnControlGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim statusbar As StatusBar = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)

		' Saving the text here lets OnControlLostFocus undo any error message DisplayErrors wrote
		' while the control had focus.
		_OrigStatusBarText = statusbar.Text
	End Sub

	Public Overridable Sub OnControlLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim statusbar As StatusBar = CType(Me.AppController.GetUISiteByName(Constants.UISiteItems.MainStatusBar), StatusBar)

		statusbar.Text = _OrigStatusBarText
	End Sub

	''' <summary>
	''' This and the next two empty handlers are overridable hooks that SetControlEventHandlers
	''' attaches to the view's controls.
	''' </summary>
	Public Overridable Sub OnControlTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	Public Overridable Sub OnListSelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	Public Overridable Sub OnControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

#End Region '  Methods

End Class
