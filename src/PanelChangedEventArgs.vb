''' <summary>
''' Event data carrying the IWorkPanel that a panel-change event concerns. The panel is set in the
''' constructor and exposed read-only.
''' </summary>
Public Class PanelChangedEventArgs
	Inherits EventArgs

#Region "  Fields  "

	Private _Panel As IWorkPanel = Nothing

#End Region '  Fields

#Region "  Properties  "

	Public ReadOnly Property Panel() As IWorkPanel
		Get
			Return _Panel
		End Get
	End Property

#End Region '  Properties

#Region "  Construction and Finalization  "

	Public Sub New(ByVal panel As IWorkPanel)
		_Panel = panel
	End Sub

#End Region '  Construction and Finalization

End Class
