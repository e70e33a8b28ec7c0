' Adds the plot-number field name to the inherited FieldNames constants.
Namespace Constants
	Public Class PlotFieldNameConstants
		Inherits FieldNames

		Public Const PlotNumber As String = "PLOT"

	End Class
End Namespace
