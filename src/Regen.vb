' Editable regen record held as a name-to-value property list on BusinessBase and saved to a plot
' file through PlotDataProvider. NewRegen seeds a fresh record with a new GUID and the first DBH
' and species codes. GetRegen loads an existing record by ID and snapshots it. Save chooses
' delete, insert or update from the new, deleted and dirty flags, then refreshes the owning
' folio's regen list and resets the object to clean and old. AddErrorChecks adds no checks here.
Imports QUARARA.CFIFielder.Constants

Public Class Regen
    Inherits BusinessBase

    ''' <summary>
    ''' Owning folio, whose regen list Save refreshes after each write.
    ''' </summary>
    Private _PlotFolio As PlotFolio = Nothing

    Public ReadOnly Property PlotFolio As PlotFolio
        Get
            Return Me._PlotFolio
        End Get
    End Property

    ''' <summary>
    ''' Code lists keyed by field name, each mapping codes to names; both constructors replace it
    ''' with the provider's lists.
    ''' </summary>
    Private _MyFieldCodeLists As New Generic.Dictionary(Of String, Generic.Dictionary(Of String, String))

    ''' <summary>
    ''' Empty, so this class registers no field checks of its own.
    ''' </summary>
    Protected Overrides Sub AddErrorChecks()
    End Sub

#Region " Factory Method "

    Private Sub New()
        ' require use of factory methods
    End Sub
    Private Sub New(plotfolio As PlotFolio, controller As ApplicationController, regenID As String)
        Me._PlotFolio = plotfolio
        Me._MyFieldCodeLists = controller.GetFieldCodeProvider.RegenListCodes()
        ' Loading runs before the checks, so the checks see the stored values.
        Me.Fetch(plotfolio.PlotFilePath, controller, regenID)
        Me.AddErrorChecks()
        Me.ErrorCheckRules.CheckRules()
    End Sub

    Private Sub New(plotfolio As PlotFolio, controller As ApplicationController)
        Me._PlotFolio = plotfolio
        ' Code lists are loaded before the field loop, because the loop reads the first DBH and
        ' species codes from them.
        Me._MyFieldCodeLists = controller.GetFieldCodeProvider.RegenListCodes()
        ' Adds one property entry for each field the project defines for regen records.
        For Each f As Generic.KeyValuePair(Of Integer, FieldDataDefinition) In controller.GetFieldCodeProvider.RegenDataFieldList
            If f.Value.Name.Equals(Constants.RegenFieldNameConstants.RegenID) Then
                Dim id As System.Guid = Guid.NewGuid
                ' The new ID is a fresh GUID written between braces.
                Me.PropertiesList.Add(f.Value.Name, "{" & id.ToString & "}")
            ElseIf f.Value.Name.Equals(Constants.RegenFieldNameConstants.RegenDBH) Then
                ' Defaults to the first key of the DBH code list, so the result depends on that
                ' dictionary's enumeration order.
                Dim dbh = Me._MyFieldCodeLists(Constants.RegenFieldNameConstants.RegenDBH).Keys(0)
                Me.PropertiesList.Add(f.Value.Name, dbh)
            ElseIf f.Value.Name.Equals(Constants.RegenFieldNameConstants.RegenSpeciesCode) Then
                Dim sp = Me._MyFieldCodeLists(Constants.RegenFieldNameConstants.RegenSpeciesCode).Keys(0)
                Me.PropertiesList.Add(f.Value.Name, sp)
            Else
                Me.PropertiesList.Add(f.Value.Name, String.Empty)
            End If
        Next
        ' Marked new so that Save inserts the record instead of updating it.
        Me.MarkAsNew()
        Me.AddErrorChecks()
        Me.ErrorCheckRules.CheckRules()
    End Sub

    Public Shared Function NewRegen(plotfolio As PlotFolio, controller As ApplicationController) As Regen
        Return New Regen(plotfolio, controller)
    End Function
    Public Shared Function GetRegen(plotfolio As PlotFolio, controller As ApplicationController, regenID As String) As Regen
        Return New Regen(plotfolio, controller, regenID)
    End Function

#End Region

#Region " Business Methods "

    Public Sub Save(ByVal plotfilepath As String, controller As ApplicationController)
        ' A new record that was also deleted is never written; it only gets the refresh and the
        ' flag reset below.
        If Me.IsDeleted AndAlso Not Me.IsNew Then
            Me.Delete(plotfilepath, controller)
        ElseIf Me.IsNew AndAlso Not Me.IsDeleted Then
            Me.Insert(plotfilepath, controller)
        ElseIf Not Me.IsNew AndAlso Me.IsDirty Then
            Me.Update(plotfilepath, controller)
        End If
        ' Runs whichever branch was taken, so the folio's list reflects the file before the flags
        ' are reset.
        Me._PlotFolio.RefreshRegenList()
        ' Clean and old afterwards, so a second Save with no edits writes nothing.
        Me.MarkAsClean()
        Me.MarkAsOld()
    End Sub
    Public Sub Remove()
        ' Only flags the record; the row leaves the file on the next Save.
        Me.MarkForDeletion()
    End Sub

#End Region

#Region " Data Access "

    ' used by factory method of editable root object
    Private Sub Fetch(ByVal plotfilepath As String, controller As ApplicationController, regenID As String)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.RegenDataFieldList
            Dim rec = dao.ExecuteLineReader(PlotDataProvider.ReadLineCommandType.RetrieveRegen, regenID)
            ' Fills PropertiesList from the single record returned for regenID.
            Me.LoadProperties(rec, PropertiesList)
        End Using
        ' The snapshot holds the freshly loaded values and is taken before the object is marked
        ' clean and old.
        Me.MakePropertiesSnapshot()
        Me.MarkAsClean()
        Me.MarkAsOld()
    End Sub


#Region " Persistance Methods "

    Private Sub Insert(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.RegenDataFieldList
            dao.ExecuteCommand(PlotDataProvider.CommandType.CreateRegen, Me.PropertiesList)
        End Using
    End Sub

    Private Sub Update(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.RegenDataFieldList
            ' Writes the whole property list back with the regen field list set on the provider.
            dao.ExecuteCommand(PlotDataProvider.CommandType.UpdateFile, Me.PropertiesList)
        End Using
    End Sub

    Private Sub Delete(ByVal plotfilepath As String, controller As ApplicationController)
        Using dao = New PlotDataProvider(plotfilepath)
            dao.FieldList = controller.GetFieldCodeProvider.RegenDataFieldList
            ' The ID field value, a braced GUID string, identifies the row to delete.
            dao.ExecuteDeleteRecord(Me.PropertiesList(Constants.RegenFieldNameConstants.RegenID))
        End Using
    End Sub

#End Region

#End Region

End Class
