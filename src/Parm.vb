' Represents the header record of one plot file, which is read from the file's header line through
' PlotDataProvider and written back in place. GetParm reads the file, snapshots the loaded values,
' and marks the object clean and old, then registers and runs its checks. Save chooses delete,
' insert or update from the deleted, new and dirty flags. It then has the owning PlotFolio reload
' its header and marks this instance clean and old.
Imports QUARARA.CFIFielder.ErrorChecking

Partial Public Class Parm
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

	Private Sub New(ByVal plotfolio As PlotFolio, ByVal plotfilepath As String, ByVal controller As ApplicationController)
		'constructor for fetch
		_PlotFolio = plotfolio
		_MyFieldCodeLists = controller.GetFieldCodeProvider.PlotHeaderListCodes
		Fetch(plotfilepath, controller)

		AddErrorChecks()
		ErrorCheckRules.CheckRules()
	End Sub

	Public Shared Function GetParm(ByVal plotfolio As PlotFolio, ByVal plotfilepath As String, ByVal controller As ApplicationController) As Parm
		Return New Parm(plotfolio, plotfilepath, controller)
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

		' RefreshHeader replaces the folio's header with a freshly read Parm, so after saving this
		' instance is no longer the one the folio holds.
		_PlotFolio.RefreshHeader()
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
			db.FieldList = controller.GetFieldCodeProvider.PlotHeaderDataFieldList
			Dim data As Dictionary(Of String, String) = db.ExecuteLineReader(PlotDataProvider.ReadLineCommandType.RetrieveHeader)
			LoadProperties(data, PropertiesList)
		End Using
		MakePropertiesSnapshot()
		MarkAsClean()
		MarkAsOld()
	End Sub

	Private Sub Update(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Using db As New PlotDataProvider(plotfilepath)
			db.FieldList = controller.GetFieldCodeProvider.PlotHeaderDataFieldList

			'set version of plot data
			SetProperty(Constants.ParmFieldNameConstants.RecordVersion, AppInfo.RequiredRecordVersion)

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
