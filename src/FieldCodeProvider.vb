' Reads a fixed-column text control file once, at construction, and sorts each line by the digit
' in its first column into five groups: plot header, plot, tree, regen and fuel. For each group it
' builds field definitions keyed by field number, and code lists keyed by field name and then by
' code value. Each record type it sees is also registered in the controller's AppModules. After
' the whole file is read, the tree field names decide the single tree tracking method. The
' read-only properties hand out the live dictionaries, not copies, so callers can change their
' contents.
Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' Parse the text-based lists of FSVeg field codes
''' </summary>
Public Class FieldCodeProvider

    ''' <summary>
    ''' Used only to register record types in AppModules while the file is read, so it must be
    ''' assigned before ReadCodes runs.
    ''' </summary>
    Dim _AppController As ApplicationController = Nothing

    ''' <summary>
    ''' Outer key is a field name and inner key is a code value, mapping to its description; a
    ''' repeated code for the same field aborts loading.
    ''' </summary>
    Dim _PlotHeaderListCodes As New Dictionary(Of String, Dictionary(Of String, String))
    Dim _PlotListCodes As New Dictionary(Of String, Dictionary(Of String, String))
    Dim _TreeListCodes As New Dictionary(Of String, Dictionary(Of String, String))
    Dim _RegenListCodes As New Dictionary(Of String, Dictionary(Of String, String))
    Dim _FuelListCodes As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' Keyed by field number; the first line seen for a number creates the entry and later lines
    ''' with that number never replace it, even if their field name differs.
    ''' </summary>
    Dim _PlotHeaderDataFieldList As New Dictionary(Of Integer, FieldDataDefinition)
    Dim _PlotDataFieldList As New Dictionary(Of Integer, FieldDataDefinition)
    Dim _TreeDataFieldList As New Dictionary(Of Integer, FieldDataDefinition)
    Dim _RegenDataFieldList As New Dictionary(Of Integer, FieldDataDefinition)
    Dim _FuelDataFieldList As New Dictionary(Of Integer, FieldDataDefinition)

    ''' <summary>
    ''' The default is overwritten by FetchTreeTrackingMethod at the end of construction, or
    ''' construction throws.
    ''' </summary>
    Dim _projectTreeTracking As TreeTrackingType = TreeTrackingType.History

    Public ReadOnly Property PlotHeaderListCodes() As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _PlotHeaderListCodes
        End Get
    End Property

    Public ReadOnly Property PlotListCodes() As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _PlotListCodes
        End Get
    End Property

    Public ReadOnly Property TreeListCodes() As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _TreeListCodes
        End Get
    End Property

    Public ReadOnly Property RegenListCodes() As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _RegenListCodes
        End Get
    End Property

    Public ReadOnly Property FuelListCodes() As Dictionary(Of String, Dictionary(Of String, String))
        Get
            Return _FuelListCodes
        End Get
    End Property

    Public ReadOnly Property PlotHeaderDataFieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            Return _PlotHeaderDataFieldList
        End Get
    End Property

    Public ReadOnly Property PlotDataFieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            Return _PlotDataFieldList
        End Get
    End Property

    Public ReadOnly Property TreeDataFieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            Return _TreeDataFieldList
        End Get
    End Property

    Public ReadOnly Property RegenDataFieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            Return _RegenDataFieldList
        End Get
    End Property

    Public ReadOnly Property FuelDataFieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            Return _FuelDataFieldList
        End Get
    End Property

    Public ReadOnly Property ProjectTreeTracking() As TreeTrackingType
        Get
            Return _projectTreeTracking
        End Get
    End Property


    ''' <summary>
    ''' Define an exception class for application-specific exeptions for this class
    ''' </summary>
    Public Class FieldCodeException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Used to wrap dictionary Add failures so the original exception stays available as the
        ''' inner exception.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerexception As Exception)
            MyBase.New(message, innerexception)
        End Sub
    End Class

    ''' <summary>
    ''' Initialize the definitions of every FS Veg code value by parsing the ASCII-based control file
    ''' </summary>
    ''' <remarks>Controls file must be prepared based on the FS Veg Field Sampling Guide format, and has a fixed fields line format</remarks>
    Public Sub New(ByVal controller As ApplicationController)
        ' Assigned before ReadCodes because ReadCodes dereferences the controller on every line.
        _AppController = controller

        ' The whole file is parsed inside the constructor, so any parse or tracking-method error
        ' escapes from New and no half-built provider reaches the caller.
        ReadCodes()
    End Sub


    Private Sub ReadCodes()
        ' Plain concatenation inserts no separator between the folder and the file name.
        Dim filePath As String = AppInfo.AppFilePath & AppInfo.FieldCodeFile
        Dim codeStream As FileStream = Nothing
        Dim inLine As String = String.Empty

        Dim recordType As Integer = Integer.MinValue
        'Starting position in FieldCodes.txt for record type code value
        Dim pos As Integer = 1
        ' Only a missing file is translated into a FieldCodeException; other open failures, such
        ' as a missing directory or denied access, propagate unchanged.
        Try
            codeStream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
        Catch ex As FileNotFoundException
            Throw New FieldCodeException(String.Format("{0} not Found.", filePath))
        End Try
        ' Disposing the reader also closes the FileStream opened above.
        Using reader As New StreamReader(codeStream)
            While Not reader.EndOfStream
                inLine = reader.ReadLine
                ' An empty line yields an empty first character and stops the whole load, so the
                ' file may not contain blank lines; a non-digit first character makes CInt throw
                ' instead.
                If Not (String.IsNullOrEmpty(Mid(inLine, pos, 1))) Then
                    recordType = CInt(Mid(inLine, pos, 1))
                Else
                    Throw New FieldCodeException("Invalid code file format. Unable to determine record type.")
                End If

                ' Every record type seen is registered, including digits outside 0 to 4 that the
                ' Select below ignores.
                If Not (_AppController.AppModules.ContainsKey(recordType)) Then
                    _AppController.AppModules.Add(recordType, "Module")
                End If

                ' Columns 7 to 10, one-based; Val skips spaces and stops at the first non-numeric
                ' character, so "  12" gives 12 and a blank field gives 0.
                Dim fieldNumber As Integer = CInt(Val(RTrim(Mid(inLine, 7, 4))))
                ' Substring is zero-based, so this reads columns 52 to 61. Unlike Mid, it throws
                ' if the line is too short, so every line must reach at least column 69 for the
                ' lock field below.
                Dim fieldName As String = inLine.Substring(51, 10).TrimEnd      '10
                ' CInt rejects a blank control type or lock field, so both must hold digits on
                ' every line.
                Dim ctrlType As Integer = CInt(inLine.Substring(61, 4).TrimStart())          '4
                ' Zero-based index 65 is column 66, so the lock value occupies columns 66 to 69.
                Dim ctrlLock As Integer = CInt(inLine.Substring(65, 4).TrimStart())           '4
                ' Built for every line, but it is stored only with the first line of each field
                ' number.
                Dim controlDef As New ControlDefinition(ctrlType, ctrlLock, fieldName)

                ' Columns 11 to 16; a blank code means the line only declares the field and adds
                ' nothing to a code list.
                Dim codeValue As String = RTrim(Mid(inLine, 11, 6))        '6
                ' Columns 19 to 51, ending just before the field name column.
                Dim recordDesc As String = RTrim(Mid(inLine, 19, 33))

                ' Each case repeats the same two steps against its own pair of dictionaries. For
                ' example, two tree lines with field number 5, name SPECIES and codes A and B give
                ' one entry 5 in the field list and a SPECIES list holding A and B.
                Select Case recordType
                    '------  Plot Header Measurement Code Lists ------------------------------------------
                    Case 0
                        ' Only the first line for a field number defines it; later lines just add
                        ' codes.
                        If Not (_PlotHeaderDataFieldList.ContainsKey(fieldNumber)) Then
                            _PlotHeaderDataFieldList.Add(fieldNumber, New FieldDataDefinition(fieldName, "", controlDef))
                        End If
                        If (Not String.IsNullOrEmpty(codeValue)) Then
                            ' Code lists are keyed by name, not number, so two field numbers
                            ' sharing a name share one code list.
                            If Not (_PlotHeaderListCodes.ContainsKey(fieldName)) Then _PlotHeaderListCodes.Add(fieldName, New Dictionary(Of String, String))
                            Try
                                ' A code already present for this field makes Add throw, which is
                                ' rewrapped below with the field name.
                                _PlotHeaderListCodes(fieldName).Add(codeValue, recordDesc)     '33 character Desc
                            Catch ex As Exception
                                Throw New FieldCodeException(String.Format("Error adding code {0} to plot header {1} list codes.", recordDesc, fieldName), ex)
                            End Try
                        End If
                    '------  Plot Measurement Code Lists ------------------------------------------
                    Case 1
                        ' Same first-wins rule as the plot header group, applied to plot fields.
                        If Not (_PlotDataFieldList.ContainsKey(fieldNumber)) Then
                            _PlotDataFieldList.Add(fieldNumber, New FieldDataDefinition(fieldName, "", controlDef))
                        End If
                        If (Not (String.IsNullOrEmpty(codeValue))) Then
                            If Not (_PlotListCodes.ContainsKey(fieldName)) Then _PlotListCodes.Add(fieldName, New Dictionary(Of String, String))

                            Try
                                _PlotListCodes(fieldName).Add(codeValue, recordDesc)       '33 character Desc
                            Catch ex As Exception
                                Throw New FieldCodeException(String.Format("Error adding code {0} to plot measurement {1} list codes.", recordDesc, fieldName), ex)
                            End Try
                        End If
                    Case 2
                        '------  Tree Measurement Code Lists ------------------------------------------
                        If Not (_TreeDataFieldList.ContainsKey(fieldNumber)) Then
                            ' Tree definitions created here are the ones scanned later to find the
                            ' tracking method.
                            _TreeDataFieldList.Add(fieldNumber, New FieldDataDefinition(fieldName, "", controlDef))
                        End If
                        If (Not String.IsNullOrEmpty(codeValue)) Then
                            If Not (_TreeListCodes.ContainsKey(fieldName)) Then _TreeListCodes.Add(fieldName, New Dictionary(Of String, String))

                            Try
                                _TreeListCodes(fieldName).Add(codeValue, recordDesc)       '33 character Desc
                            Catch ex As Exception
                                Throw New FieldCodeException(String.Format("Error adding code {0} to tree measurement {1} list codes.", recordDesc, fieldName), ex)
                            End Try
                        End If
                    '------  Regen Code Lists ------------------------------------------
                    Case 3
                        ' Same pattern as above for regen record lines.
                        If Not (_RegenDataFieldList.ContainsKey(fieldNumber)) Then
                            _RegenDataFieldList.Add(fieldNumber, New FieldDataDefinition(fieldName, "", controlDef))
                        End If
                        If (Not String.IsNullOrEmpty(codeValue)) Then
                            If Not (_RegenListCodes.ContainsKey(fieldName)) Then _RegenListCodes.Add(fieldName, New Dictionary(Of String, String))

                            Try
                                _RegenListCodes(fieldName).Add(codeValue, recordDesc)       '33 character Desc
                            Catch ex As Exception
                                Throw New FieldCodeException(String.Format("Error adding code {0} to regen measurement {1} list codes.", recordDesc, fieldName), ex)
                            End Try
                        End If
                    '------  Fuel Code Lists ------------------------------------------
                    Case 4
                        ' Same pattern as above for fuel record lines.
                        If Not (_FuelDataFieldList.ContainsKey(fieldNumber)) Then
                            _FuelDataFieldList.Add(fieldNumber, New FieldDataDefinition(fieldName, "", controlDef))
                        End If
                        If (Not String.IsNullOrEmpty(codeValue)) Then
                            If Not (_FuelListCodes.ContainsKey(fieldName)) Then _FuelListCodes.Add(fieldName, New Dictionary(Of String, String))

                            Try
                                _FuelListCodes(fieldName).Add(codeValue, recordDesc)       '33 character Desc
                            Catch ex As Exception
                                Throw New FieldCodeException(String.Format("Error adding code {0} to fuel measurement {1} list codes.", recordDesc, fieldName), ex)
                            End Try
                        End If
                End Select
            End While
        End Using

        ' Runs only after the loop so that every tree field in the file has been seen.
        FetchTreeTrackingMethod()
    End Sub

    ' the lifestage tree tracking method is either HISTORY, CLASS or STATUS.
    Private Sub FetchTreeTrackingMethod()
        ' check to see which tree tracking method the project is using, only one may be used
        Dim bitSumTreeTrackField As Byte = 0
        ' Each tracking field name sets its own bit: history 1, class 2, status 4. OR makes
        ' repeats harmless, and the sum tells exactly which kinds are present.
        Dim method As FieldDataDefinition
        For Each method In _TreeDataFieldList.Values
            Dim ltTrack As String = method.Name
            ' Equals is an ordinal, case-sensitive comparison, and names were trimmed only on the
            ' right, so leading spaces or different casing will not match.
            If ltTrack.Equals(Constants.TreeFieldNameConstants.TreeHistory) Then
                bitSumTreeTrackField = bitSumTreeTrackField Or CByte(1)
            ElseIf ltTrack.Equals(Constants.TreeFieldNameConstants.TreeClass) Then
                bitSumTreeTrackField = bitSumTreeTrackField Or CByte(2)
            ElseIf ltTrack.Equals(Constants.TreeFieldNameConstants.TreeStatus) Then
                bitSumTreeTrackField = bitSumTreeTrackField Or CByte(4)
            End If
        Next

        ' Exactly one bit must be set. For example, history plus status gives 1 Or 4 = 5 and is
        ' rejected.
        Select Case bitSumTreeTrackField
            Case 0
                ' These are plain Exceptions, not FieldCodeException, so a caller catching only
                ' FieldCodeException will not catch them.
                Throw New Exception("No tree lifecycle tracking method fields found.")
            Case 1
                _projectTreeTracking = TreeTrackingType.History
            Case 2
                _projectTreeTracking = TreeTrackingType.Class
            Case 3
                Throw New Exception("Tree history and tree class tracking method fields found. Only one allowed.")
            Case 4
                _projectTreeTracking = TreeTrackingType.Status
            Case 5
                Throw New Exception("Tree history and tree status tracking method fields found. Only one allowed.")
            Case 6
                Throw New Exception("Tree class and tree status tracking method fields found. Only one allowed.")
            ' With only bits 1, 2 and 4 possible, this branch is reached only by 7, meaning all
            ' three kinds are present.
            Case Else
                Throw New Exception("Tree history, class and status tracking method fields found. Only one allowed.")
        End Select
    End Sub


End Class
