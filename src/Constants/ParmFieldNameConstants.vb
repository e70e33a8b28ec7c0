' Adds the header measurement-date field name to the inherited FieldNames constants.
Namespace Constants
	Public Class ParmFieldNameConstants
		Inherits FieldNames

		Public Const MeasurementDate As String = "MEASDATE"

	End Class
End Namespace
