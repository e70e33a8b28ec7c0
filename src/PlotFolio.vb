' Manages one plot file through its working life. Opening copies the source file into the in-work
' folder with an nwk extension, unless that copy already exists, and loads the header, plot, tree
' list and regen list from the copy. The Refresh methods reload each part from the work file, and
' Parm.Save and Plot.Save call them after writing. Trees and regen items are created or fetched
' through this object so that they share its controller. TurnInPlot copies the work file to the
' finished folder as out, then deletes the source cfi file and the work file.
Imports System.ComponentModel
Imports QUARARA.CFIFielder.ErrorChecking
Imports QUARARA.CFIFielder.Constants
Imports System.IO


Public Class PlotFolio

	Private _PlotFilePath As String = String.Empty

	Private _AppController As ApplicationController = Nothing

	Private WithEvents _Header As Parm = Nothing
	Private WithEvents _Plot As Plot = Nothing

	Private _PlotTreeList As PlotTrees = Nothing
	Private _PlotRegenList As PlotRegenList = Nothing

	Public ReadOnly Property PlotFilePath() As String
		Get
			Return _PlotFilePath
		End Get
	End Property

	Public ReadOnly Property Header() As Parm
		Get
			Return _Header
		End Get
	End Property

	Public ReadOnly Property Plot() As Plot
		Get
			Return _Plot
		End Get
	End Property

	Public ReadOnly Property TreeList() As PlotTrees
		Get
			Return _PlotTreeList
		End Get
	End Property

	Public ReadOnly Property RegenList() As PlotRegenList
		Get
			Return _PlotRegenList
		End Get
	End Property

	''' <summary>
	''' Returns the highest tree period as text: periods 3, 7 and 5 give "7". If there are no trees,
	''' or no period is above zero, it falls back to the year parsed from the header's measurement
	''' date.
	''' </summary>
	Public ReadOnly Property CurrentPeriod() As String
		Get

			Dim period As Integer = 0

			For i As Integer = 0 To _PlotTreeList.Count - 1
				Dim tempPeriod As Integer = CInt(_PlotTreeList(i).TreePeriod)
				If tempPeriod > period Then
					period = tempPeriod
				End If
			Next

			If period = 0 Then
				Dim tempDate As String = _Header.GetProperty(ParmFieldNameConstants.MeasurementDate)
				period = DateTime.Parse(tempDate).Year
			End If

			Return period.ToString

		End Get
	End Property

#Region " Factory Methods "

	Private Sub New()

	End Sub

	Private Sub New(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Dim calculatedplotfile As String

		'Setup Work File
		Dim origplotfile As String = plotfilepath.Substring(plotfilepath.LastIndexOf("\") + 1)
		calculatedplotfile = String.Format("{0}{1}", origplotfile.Remove(origplotfile.Length - 3, 3), "nwk")
		Dim newplotfilepath As String = String.Format("{0}\{1}", AppInfo.InWorkFolderPath, calculatedplotfile)

		' An existing work file is kept, so reopening a plot resumes from the work file's contents
		' instead of recopying the source.
		If Not File.Exists(newplotfilepath) Then
			File.Copy(plotfilepath, newplotfilepath)
		End If

		'Setup objects
		_PlotFilePath = newplotfilepath
		_AppController = controller

		' Each part is read from the work path set above, which is why the path and controller
		' must be assigned before these calls.
		RefreshHeader()
		RefreshPlot()
		RefreshTreeList()
		RefreshRegenList()

	End Sub

	Public Shared Function GetPlotFolio(ByVal plotfilepath As String, ByVal controller As ApplicationController) As PlotFolio
		Return New PlotFolio(plotfilepath, controller)
	End Function

	Public Function GetTree(ByVal treeID As String) As Tree
		Return Tree.GetTree(Me, _AppController, treeID)
	End Function

	Public Function NewTree() As Tree
		Return Tree.NewTree(Me, _AppController)
	End Function

	Public Function GetRegenItem(ByVal regenID As String) As Regen
		Return Regen.GetRegen(Me, _AppController, regenID)
	End Function

	Public Function NewRegen() As Regen
		Return Regen.NewRegen(Me, _AppController)
	End Function

#End Region

	Public Sub RefreshHeader()
		_Header = Parm.GetParm(Me, PlotFilePath, _AppController)
	End Sub

	Public Sub RefreshPlot()
		_Plot = Plot.GetPlot(Me, PlotFilePath, _AppController)
	End Sub

	Public Sub RefreshTreeList()
		_PlotTreeList = PlotTrees.GetPlotTrees(PlotFilePath, _AppController)
	End Sub

	Public Sub RefreshRegenList()
		_PlotRegenList = PlotRegenList.GetPlotRegenList(PlotFilePath, _AppController)
	End Sub

	Public Sub TurnInPlot()
		' The out and cfi paths reuse the work file's base name: survey.nwk yields survey.out in
		' the finished folder, and survey.cfi is removed from the document folder.
		Dim origplotfile As String = PlotFilePath.Substring(PlotFilePath.LastIndexOf("\") + 1)

		'Copy Work File to Finished file
		Dim calculatedplotfile As String = String.Format("{0}{1}", origplotfile.Remove(origplotfile.Length - 3, 3), "out")
		Dim newplotfilepath As String = String.Format("{0}\{1}", AppInfo.FinishedFolderPath, calculatedplotfile)

		' File.Copy without overwrite throws if the out file already exists, and that happens
		' before either file is deleted.
		File.Copy(PlotFilePath, newplotfilepath)

		'Delete original cfi file
		Dim calculatedOrigfile As String = String.Format("{0}{1}", origplotfile.Remove(origplotfile.Length - 3, 3), "cfi")
		Dim originalfilepath As String = String.Format("{0}\{1}", AppInfo.DocumentFolderPath, calculatedOrigfile)

		File.Delete(originalfilepath)

		'Delete nwk file
		File.Delete(PlotFilePath)
	End Sub

End Class

''' <summary>
''' Holds the regen rows of a plot file. ContainsKey and ItemByKey scan the list in order and match
''' the first item whose RegenKey equals the key exactly.
''' </summary>
Public Class PlotRegenList
	Inherits BindingList(Of PlotRegenListItem)

	Public Overloads Function ContainsKey(ByVal key As String) As Boolean
		Dim retval As Boolean = False

		For Each regen As PlotRegenListItem In Me
			If regen.RegenKey.Equals(key) Then
				retval = True
				Exit For
			End If
		Next

		Return retval

	End Function

	''' <summary>
	''' Returns Nothing when no item has the key.
	''' </summary>
	Public Overloads Function ItemByKey(ByVal key As String) As PlotRegenListItem
		Dim retval As PlotRegenListItem = Nothing

		For Each regen As PlotRegenListItem In Me
			If regen.RegenKey.Equals(key) Then
				retval = regen
				Exit For
			End If
		Next

		Return retval

	End Function

#Region " Factory Methods "

	Private Sub New()
	End Sub

	Private Sub New(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Fetch(plotfilepath, controller)
	End Sub

	Public Shared Function GetPlotRegenList(ByVal plotfilepath As String, ByVal controller As ApplicationController) As PlotRegenList
		Return New PlotRegenList(plotfilepath, controller)
	End Function

#End Region

#Region " Data Access "

	''' <summary>
	''' Each dictionary in the list becomes one PlotRegenListItem, added in the order the reader
	''' returns them.
	''' </summary>
	Private Sub Fetch(ByVal plotfilepath As String, ByVal controller As ApplicationController)
		Using db As New PlotDataProvider(plotfilepath)
			db.FieldList = controller.GetFieldCodeProvider.RegenDataFieldList
			Dim data As ArrayList = db.ExecuteListReader(PlotDataProvider.ReadListCommandType.RetrieveRegen)

			For Each regeninfo As Dictionary(Of String, String) In data
				Me.Add(New PlotRegenListItem(controller, regeninfo))
			Next regeninfo

		End Using
	End Sub

#End Region

End Class
