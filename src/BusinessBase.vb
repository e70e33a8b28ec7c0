Imports QUARARA.CFIFielder.ErrorChecking

Public Class BusinessBase

    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


#Region "PropertiesList And Supporting Variables"

    'The property list for a class contains the property names and values for the class.
    Private _PropertiesListCopy As New Generic.Dictionary(Of String, String)
    Private _PropertiesList As New Generic.Dictionary(Of String, String)

    Public Overridable ReadOnly Property PropertiesList() As Generic.Dictionary(Of String, String)
        Get
            Return _PropertiesList
        End Get
    End Property

    Private _isDeleted As Boolean = False
    Public ReadOnly Property IsDeleted() As Boolean
        Get
            Return _isDeleted
        End Get
    End Property

    Private _isDirty As Boolean = False
    Public ReadOnly Property IsDirty() As Boolean
        Get
            ' This is true while the flag is set, even when the values match the snapshot again.
            ' MarkAsClean alone leaves values that differ from the snapshot showing as dirty.
            If _isDirty OrElse PropertiesAreDirty() Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private _isNew As Boolean = True
    Public ReadOnly Property IsNew() As Boolean
        Get
            Return _isNew
        End Get
    End Property

#End Region

#Region "Validation"

    Private _ErrorChecks As ErrorCheckRules

    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Me.ErrorCheckRules.IsValid
        End Get
    End Property

    Protected ReadOnly Property ErrorCheckRules() As QUARARA.CFIFielder.ErrorChecking.ErrorCheckRules
        Get
            ' The rules are created on first use and bound to this object.
            If _ErrorChecks Is Nothing Then
                _ErrorChecks = New ErrorChecking.ErrorCheckRules(Me)
            End If
            Return _ErrorChecks
        End Get
    End Property

    Public ReadOnly Property BrokenErrorChecks() As ErrorChecking.BrokenErrorCheckRulesCollection
        Get
            Return Me.ErrorCheckRules.GetBrokenErrorCheckRules
        End Get
    End Property

    Protected Overridable Sub AddErrorChecks()

    End Sub

#End Region

    'Helper routine for creating the PropertiesList.  This routine is not 
    'meant to be called directly, instead the child classes should call this routine
    'when they create their property list.
    Protected Sub LoadProperties(ByVal datalist As Generic.Dictionary(Of String, String), ByVal propertylist As Generic.Dictionary(Of String, String))
        ' Adding a key that propertylist already holds throws, so each list can be loaded only
        ' once.
        For Each key As String In datalist.Keys
            propertylist.Add(key, datalist.Item(key))
        Next
    End Sub


#Region "Standard Business Object State Methods"

    Protected Sub MarkAsDirty() 'Explicitly Mark the object instance as dirty
        _isDirty = True
    End Sub

    Protected Sub MarkAsClean()
        _isDirty = False
        _isDeleted = False
    End Sub

    Protected Sub MarkAsNew()
        _isNew = True
        _isDirty = True
    End Sub
    Protected Sub MarkAsOld()
        _isNew = False
    End Sub


    Protected Sub MarkForDeletion()
        _isDeleted = True
    End Sub


    Protected Overridable Sub OnPropertyChanged(ByVal fieldname As String)
        'The default behavior upon any changed property is to set the dirty
        'status of the object to true.  It is possible that the program is simply
        'setting the properties to the same values, in which case the dirty status 
        'of the object should be false if all properties match the copy in the 
        'property list.  Because this is not a frequent occurance it is more efficient
        'to go ahead and check the values individually when the data is saved.

        _isDirty = True
        'When a property is changed, we need to check the rules again.
        Me.ErrorCheckRules.CheckRules(fieldname)
        ' The event is raised after the rules are checked, so listeners see the updated IsValid.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(fieldname))
    End Sub

    Public Overridable Function GetProperty(ByVal fieldname As String) As String
        If _PropertiesList.ContainsKey(fieldname) Then
            Return _PropertiesList.Item(fieldname)
        Else
            ' A name that is not in the list gives the same empty result as a stored empty value.
            Return String.Empty
        End If
    End Function

    Public Overridable Sub SetProperty(ByVal fieldname As String, ByVal value As String)
        ' Turning Nothing into an empty string keeps the Equals call below working and keeps
        ' stored values non-null.
        If value Is Nothing Then
            value = String.Empty
        End If
        ' The field name must already be in the list. An unknown name throws instead of adding an
        ' entry.
        If Not (_PropertiesList.Item(fieldname).Equals(value)) Then
            _PropertiesList.Item(fieldname) = value
            Me.OnPropertyChanged(fieldname)
        End If
    End Sub

    Protected Sub MakePropertiesSnapshot()
        ' Run this after loading or saving so that PropertiesAreDirty compares against the current
        ' values.
        _PropertiesListCopy.Clear()
        For Each key As String In _PropertiesList.Keys
            _PropertiesListCopy.Add(key, _PropertiesList.Item(key))
        Next
    End Sub

    Protected Function PropertiesAreDirty() As Boolean
        Dim result As Boolean = False
        ' Only keys in the snapshot are checked. Before the first snapshot the copy is empty, so
        ' this returns False.
        For Each propertyname As String In _PropertiesListCopy.Keys
            Dim holddata As String = _PropertiesList.Item(propertyname)
            Dim copydata As String = _PropertiesListCopy.Item(propertyname)
            result = Not (copydata.Equals(holddata))
            If result = True Then Return result
        Next
        Return result
    End Function


#End Region


End Class
