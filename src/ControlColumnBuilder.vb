' Builds a single-column data-entry form inside a container. For each field definition whose type
' is not Ignore, it adds a caption label and an input control, places them from the gap, width and
' height settings, and stacks the rows downward. Set the layout properties before calling
' AssembleControls, because it reads them once and returns the height it used. The constructor
' doubles label width and control height when the primary screen is 480 pixels wide.
Imports System.Drawing

Public Class ControlColumnBuilder

#Region "  Fields  "

	''' <summary>
	''' Only the Values are read, in the dictionary's enumeration order. Each non-Ignore entry
	''' produces one row.
	''' </summary>
	Private _ControlDefinitions As Dictionary(Of Integer, FieldDataDefinition)

	Private _DefaultForeColor As Color = Color.Black
	Private _DefaultBackColor As Color = Color.White
	Private _DefaultErrorColor As Color = Color.LightPink

	Private _AssembledControlHeight As Integer = 0
	''' <summary>
	''' Multiplies the base label width and base control height. It stays 1 unless the constructor
	''' finds a 480-pixel-wide primary screen.
	''' </summary>
	Private _ScreenFactor As Integer = 1
	Private _ColumnGap As Integer = 0
	Private _RowGap As Integer = 0
	''' <summary>
	''' Typed Object, so AssembleControls multiplies and converts it late-bound. It must hold a
	''' number, for example 60, which becomes a label width of 120 when the factor is 2.
	''' </summary>
	Private _BaseLabelWidth As Object = 0
	Private _BaseControlHeight As Object = 0
	''' <summary>
	''' The height of a multiline text box, counted in base control heights. The default 2 with a
	''' control height of 20 gives 40.
	''' </summary>
	Private _MultiLineHeight As Integer = 2
	''' <summary>
	''' When True, combo boxes go below their label at full width, laid out the same way as
	''' multiline text boxes.
	''' </summary>
	Private _WideComboBoxes As Boolean = False

#End Region '  Fields

#Region "  Properties  "

	Public Property ForeColor() As Color
		Get
			Return _DefaultForeColor
		End Get
		Set(ByVal value As Color)
			_DefaultForeColor = value
		End Set
	End Property

	Public Property BackColor() As Color
		Get
			Return _DefaultBackColor
		End Get
		Set(ByVal value As Color)
			_DefaultBackColor = value
		End Set
	End Property

	Public Property ErrorColor() As Color
		Get
			Return _DefaultErrorColor
		End Get
		Set(ByVal value As Color)
			_DefaultErrorColor = value
		End Set
	End Property

	Public Property ColumnGap() As Integer
		Get
			Return _ColumnGap
		End Get
		Set(ByVal value As Integer)
			_ColumnGap = value
		End Set
	End Property

	Public Property RowGap() As Integer
		Get
			Return _RowGap
		End Get
		Set(ByVal value As Integer)
			_RowGap = value
		End Set
	End Property

	Public Property BaseLabelWidth() As Object
		Get
			Return _BaseLabelWidth
		End Get
		Set(ByVal value As Object)
			_BaseLabelWidth = value
		End Set
	End Property

	Public Property BaseControlHeight() As Object
		Get
			Return _BaseControlHeight
		End Get
		Set(ByVal value As Object)
			_BaseControlHeight = value
		End Set
	End Property

	Public Property MultiLineHeight() As Integer
		Get
			Return _MultiLineHeight
		End Get
		Set(ByVal value As Integer)
			_MultiLineHeight = value
		End Set
	End Property

	Public Property WideComboBoxes() As Boolean
		Get
			Return _WideComboBoxes
		End Get
		Set(ByVal value As Boolean)
			_WideComboBoxes = value
		End Set
	End Property


#End Region '  Properties

#Region "  Construction and Finalization  "

	Public Sub New(ByVal controldefinitions As Dictionary(Of Integer, FieldDataDefinition))
		_ControlDefinitions = controldefinitions

		' Only an exact width of 480 changes the factor. Every other width keeps 1.
		If Screen.PrimaryScreen.Bounds.Width = 480 Then
			_ScreenFactor = 2
		End If
	End Sub

#End Region '  Construction and Finalization

#Region "  Methods  "

	''' <summary>
	''' Adds each control to the container and returns the total height as rowstart plus one
	''' trailing RowGap. The function has no As clause, so the Integer comes back as Object.
	''' </summary>
	Public Function AssembleControls(ByVal container As Control)
		Dim rect As Rectangle = container.ClientRectangle
		Dim containerwidth As Integer = rect.Width
		Dim labelwidth As Integer = _BaseLabelWidth * _ScreenFactor
		Dim controlwidth As Integer
		Dim controlheight As Integer = _BaseControlHeight * _ScreenFactor
		Dim colstart As Integer
		Dim rowstart As Integer

		' Three gaps: the left margin, the space between label and control, and the right margin.
		' For example, width 240, label width 80 and gap 4 give 240 - 80 - 12 = 148.
		controlwidth = containerwidth - labelwidth - (_ColumnGap * 3)
		colstart = 0
		rowstart = 0

		For Each fielddatadef As FieldDataDefinition In _ControlDefinitions.Values
			' Fields of type Ignore get no label and no row.
			If Not fielddatadef.ControlDefinition.ControlType = ControlType.Ignore Then
				Dim label As New Label

				label.Height = controlheight
				label.Width = labelwidth
				' The label sits at the current row. rowstart is advanced only inside the Select
				' cases, by each control's own height.
				label.Top = rowstart + _RowGap
				label.Left = _ColumnGap
				label.Text = fielddatadef.ControlDefinition.DisplayName

				container.Controls.Add(label)

				Dim ctrl As Control = Nothing

				' Every control type other than Ignore must match one of these cases, or ctrl stays
				' Nothing when its Name is set.
				Select Case fielddatadef.ControlDefinition.ControlType
					Case ControlType.ComboBox
						ctrl = New ComboBox()
						DirectCast(ctrl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
						ctrl.Height = controlheight
						If _WideComboBoxes Then
							' Wide combos span from the left margin to the right margin and start
							' one control height down, below their label. With height 20 and gap
							' 2, rowstart moves from 0 to 42.
							ctrl.Width = labelwidth + _ColumnGap + controlwidth
							ctrl.Top = rowstart + _RowGap + controlheight
							ctrl.Left = _ColumnGap
							' This uses ctrl.Height rather than controlheight, so any height the
							' control keeps for itself decides where the next row starts.
							rowstart = rowstart + controlheight + _RowGap + ctrl.Height
						Else
							ctrl.Width = controlwidth
							ctrl.Top = rowstart + _RowGap
							' Side-by-side controls start after the left gap, the label and a
							' second gap.
							ctrl.Left = (_ColumnGap * 2) + labelwidth
							rowstart = rowstart + _RowGap + ctrl.Height
						End If

					Case ControlType.TextBox
						ctrl = New TextBox
						ctrl.Height = controlheight
						ctrl.Width = controlwidth
						ctrl.Top = rowstart + _RowGap
						ctrl.Left = (_ColumnGap * 2) + labelwidth
						rowstart = rowstart + _RowGap + ctrl.Height

					Case ControlType.MultiLineTextBox
						ctrl = New TextBox
						DirectCast(ctrl, TextBox).Multiline = True
						DirectCast(ctrl, TextBox).ScrollBars = ScrollBars.Vertical
						DirectCast(ctrl, TextBox).AcceptsReturn = False
						DirectCast(ctrl, TextBox).AcceptsTab = False
						' With a control height of 20, MultiLineHeight 2 and gap 2, rowstart
						' advances by 20 + 2 + 40 = 62.
						ctrl.Height = controlheight * _MultiLineHeight
						ctrl.Width = labelwidth + _ColumnGap + controlwidth
						ctrl.Top = rowstart + _RowGap + controlheight
						ctrl.Left = _ColumnGap
						rowstart = rowstart + controlheight + _RowGap + ctrl.Height

					Case ControlType.Label
						ctrl = New Label
						ctrl.Height = controlheight
						ctrl.Width = controlwidth
						ctrl.Top = rowstart + _RowGap
						ctrl.Left = (_ColumnGap * 2) + labelwidth
						rowstart = rowstart + _RowGap + ctrl.Height

					Case ControlType.[Date]
						ctrl = New DateTimePicker
						DirectCast(ctrl, DateTimePicker).Format = DateTimePickerFormat.Short
						ctrl.Height = controlheight
						ctrl.Width = controlwidth
						ctrl.Top = rowstart + _RowGap
						ctrl.Left = (_ColumnGap * 2) + labelwidth
						rowstart = rowstart + _RowGap + ctrl.Height

					Case ControlType.PercentUpDown
						ctrl = New NumericUpDown
						DirectCast(ctrl, NumericUpDown).Minimum = 0
						DirectCast(ctrl, NumericUpDown).Maximum = 100
						ctrl.Height = controlheight
						ctrl.Width = controlwidth
						ctrl.Top = rowstart + _RowGap
						ctrl.Left = (_ColumnGap * 2) + labelwidth
						rowstart = rowstart + _RowGap + ctrl.Height

					Case ControlType.NumericText
						ctrl = New NumericTextBox()
						ctrl.Height = controlheight
						ctrl.Width = controlwidth
						ctrl.Top = rowstart + _RowGap
						ctrl.Left = (_ColumnGap * 2) + labelwidth
						rowstart = rowstart + _RowGap + ctrl.Height

				End Select

				' Each control is named after its field. The presenter's LoadControls and
				' OnPropertyChanged find data properties by this name.
				ctrl.Name = fielddatadef.Name
				' Anchoring left and right lets the control's width follow the container when it
				' is resized.
				ctrl.Anchor = ((AnchorStyles.Top Or AnchorStyles.Left) Or AnchorStyles.Right)
				' Only FixedLock disables the control. Every other lock value leaves it editable.
				ctrl.Enabled = Not (fielddatadef.ControlDefinition.Lock = FieldLock.FixedLock)

				container.Controls.Add(ctrl)
			End If
		Next

		' Example: two text rows of height 20 with gap 2 leave rowstart at 44, so the function
		' returns 46.
		Return rowstart + _RowGap
	End Function

#End Region '  Methods

End Class
