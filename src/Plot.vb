' Represents the plot record of one plot file, which is read from the file's plot line through
' PlotDataProvider and written back in place. GetPlot reads the file, snapshots the values, and
' marks the object clean and old before registering and running its checks. NewPlot skips the read
' and only registers and runs the checks. Save picks delete, insert or update from the deleted,
' new and dirty flags. It then has the owning PlotFolio reload its plot and marks this instance
' clean and old.
Imports QUARARA.CFIFielder.ErrorChecking

Partial Public Class Plot
	Inherits BusinessBase

	Private _PlotFolio As PlotFolio = Nothing

	Private _MyFieldCodeLists As New Dictionary(Of String, Dictionary(Of String, String))

	Public ReadOnly Property PlotFolio() As PlotFolio
		Get
			Return _PlotFolio
		End Get
	End Property

#Region " Complex ErrorChecking "

	Protected Overrides Sub AddErrorChecks()

	End Sub

#End Region

#Region " Factory Methods "

	Private Sub New()

	End Sub

	''' <summary>
	''' No data is read here, so the checks run against properties that were never loaded from a
	''' file.
	''' </summary>
	Private Sub New(ByVal plotfolio As PlotFolio, ByVal controller As ApplicationController)
		'constructor for new plot
		_PlotFolio = plotfolio
		_MyFieldCodeLists = controller.GetFieldCodeProvider.PlotListCodes

		AddErrorChecks()
		ErrorCheckRules.CheckRules()
	End Sub

	Private Sub New(ByVal plotfolio As PlotFolio, ByVal plotfilepath As String, ByVal controller As ApplicationController)
		'constructor for fetch
		_PlotFolio = plotfolio
		_MyFieldCodeLists = controller.GetFieldCodeProvider.PlotListCodes

		Fetch(plotfilepath, controller)

		AddErrorChecks()
		ErrorCheckRules.CheckRules()
	End Sub

	Public Shared Function NewPlot(ByVal plotfolio As PlotFolio, ByVal controller As ApplicationController) As Plot
		Return New Plot(plotfolio, controller)
	End Function

	Public Shared Function GetPlot(ByVal plotfolio As PlotFolio, ByVal plotfilepath As String, ByVal controller As ApplicationController) As Plot
		Return New Plot(plotfolio, plotfilepath, controller)
	End Function

	Public Sub Save(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		' An object that is both new and deleted matches no branch, so nothing is written and the
		' object is only reset.
		If IsDeleted AndAlso Not IsNew Then
			Delete()
		ElseIf IsNew AndAlso Not IsDeleted Then
			Insert()
		ElseIf Not IsNew AndAlso IsDirty Then
			Update(plotfilepath, controller)
		End If

		' RefreshPlot swaps in a freshly read Plot, so a caller still holding this instance keeps
		' an object the folio no longer references.
		_PlotFolio.RefreshPlot()
		MarkAsClean()
		MarkAsOld()
	End Sub

	Public Sub Remove()
		MarkForDeletion()
	End Sub

#End Region

#Region " Data Access "

	Private Sub Fetch(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Using db As New PlotDataProvider(plotfilepath)
			db.FieldList = controller.GetFieldCodeProvider.PlotDataFieldList
			Dim data As Dictionary(Of String, String) = db.ExecuteLineReader(PlotDataProvider.ReadLineCommandType.RetrievePlot)
			LoadProperties(data, PropertiesList)
		End Using
		MakePropertiesSnapshot()
		MarkAsClean()
		MarkAsOld()
	End Sub

	''' <summary>
	''' Unlike the header update, this sets no record version before writing the plot fields.
	''' </summary>
	Private Sub Update(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Using db As New PlotDataProvider(plotfilepath)
			db.FieldList = controller.GetFieldCodeProvider.PlotDataFieldList
			db.ExecuteCommand(PlotDataProvider.CommandType.UpdateFile, PropertiesList)
		End Using
	End Sub

	Private Sub Delete()
		Using db As New PlotDataProvider(_PlotFolio.PlotFilePath)
			db.ExecuteDeleteRecord(PropertiesList("GUID"))
		End Using
	End Sub

	' A plot file holds exactly one header and one plot record, on its first two lines, so there is nothing to insert.
	Private Sub Insert()
	End Sub

#End Region

End Class
