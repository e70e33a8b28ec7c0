' Reads and rewrites a comma-separated plot file in which each line starts with a numeric record
' type and holds a lookup key in its second column. Open loads every line into a list keyed by its
' zero-based position and builds a key-to-position index. The read methods split lines on commas
' and map columns to names through FieldList, which must be assigned before any read, insert or
' update. Inserts, updates and deletes build the new content in memory, write it to a sibling file
' whose name ends in "tmp", then delete the original and copy the temporary file into its place.
' The public Execute methods dispatch command values to these private routines.
Imports System.IO
Public Class PlotDataProvider : Implements IDisposable


#Region "Fields"
    Private _AppController As ApplicationController = Nothing
    ''' <summary>
    ''' The stream is set by Open and disposed once LoadFileRecords finishes. Its Name is still read
    ''' later to derive the temporary file path for rewrites.
    ''' </summary>
    Private _PlotDataFile As FileStream = Nothing
    Private _PlotDataFilePath As String = String.Empty
    ''' <summary>
    ''' Maps a zero-based column position, counted after the type column, to the definition whose
    ''' Name becomes the result key. Position 0 therefore reads column 1, the key column.
    ''' </summary>
    Private _FieldList As Dictionary(Of Integer, FieldDataDefinition) = Nothing
    ''' <summary>
    ''' Raw lines keyed by their position in the file as loaded, so key 0 is the first line.
    ''' SortedList enumerates in that order, which the rewrites rely on.
    ''' </summary>
    Private _FileRecords As SortedList(Of Integer, String) = Nothing
    ''' <summary>
    ''' Maps each line's second-column value to its position key in _FileRecords. A repeated value
    ''' is rejected while loading.
    ''' </summary>
    Private _RecordIndex As Dictionary(Of String, Integer) = Nothing
#End Region

#Region "Properites"

    Public Property AppController() As ApplicationController
        Get
            Return Me._AppController
        End Get
        Set(ByVal value As ApplicationController)
            Me._AppController = value
        End Set
    End Property

    Public Property FieldList() As Dictionary(Of Integer, FieldDataDefinition)
        Get
            ' Every read, insert and update passes through this getter, so all of them fail with
            ' PlotDataProviderException until a field map is assigned.
            If Me._FieldList Is Nothing Then
                Throw New PlotDataProviderException("FieldList property must be set")
            End If
            Return Me._FieldList
        End Get
        Set(ByVal value As Dictionary(Of Integer, FieldDataDefinition))
            Me._FieldList = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Leaves the provider unopened. Open must be called before any reader or command.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Opens and loads immediately, so a missing or empty file surfaces as an exception from the
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal plotfilepath As String)
        Me.Open(plotfilepath)
    End Sub

    Public Sub New(ByVal plotfilepath As String, ByVal appcontroller As ApplicationController)
        Me._AppController = appcontroller
        Me.Open(plotfilepath)
    End Sub

    Public Sub Open(ByVal plotfilepath As String)
        Me._PlotDataFilePath = plotfilepath
        ' Only FileNotFoundException is translated here. Other IO errors, and the
        ' PlotDataProviderException that LoadFileRecords raises for empty or malformed content,
        ' pass through unchanged.
        Try
            Me._PlotDataFile = New FileStream(plotfilepath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Me.LoadFileRecords()
        Catch ex As IO.FileNotFoundException
            Throw New PlotDataProviderException(String.Format("{0} not found.", plotfilepath), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the loaded records and index, so reads and commands need a fresh Open afterwards.
    ''' </summary>
    Public Sub Close()
        Me._PlotDataFile.Close()
        Me._PlotDataFile = Nothing
        Me._FileRecords = Nothing
        Me._RecordIndex = Nothing
    End Sub

    Public Function ExecuteLineReader(ByVal command As ReadLineCommandType) As Dictionary(Of String, String)
        Return Me.ExecuteLineReader(command, String.Empty)
    End Function

    Public Function ExecuteLineReader(ByVal command As ReadLineCommandType, ByVal key As String) As Dictionary(Of String, String)
        Dim returnvalue As New Dictionary(Of String, String)
        Select Case command
            Case ReadLineCommandType.RetrieveHeader
                returnvalue = Me.ReadLine(0, RecordType.PlotHeader)
            Case ReadLineCommandType.RetrievePlot
                returnvalue = Me.ReadLine(1, RecordType.PlotMeasurement)
            Case ReadLineCommandType.RetrieveTree
                returnvalue = Me.ReadKeyedLine(key, RecordType.Tree)
            Case ReadLineCommandType.RetrieveRegen
                returnvalue = Me.ReadKeyedLine(key, RecordType.Regen)
            Case ReadLineCommandType.RetrieveFuel

            Case Else
                Throw New PlotDataProviderException("Invalid ReadLineCommandType for ExecuteLineReader")
        End Select
        Return returnvalue
    End Function

    ''' <summary>
    ''' Each element is a field-name dictionary built by ReadLine, in the order the lines appear in
    ''' the file.
    ''' </summary>
    Public Function ExecuteListReader(ByVal command As ReadListCommandType) As ArrayList
        Dim returnvalue As New ArrayList
        Select Case command
            Case ReadListCommandType.RetrieveTrees
                returnvalue = Me.ReadList(RecordType.Tree)
            Case ReadListCommandType.RetrieveRegen
                returnvalue = Me.ReadList(RecordType.Regen)
            Case ReadListCommandType.RetrieveFuels

            Case Else
                Throw New PlotDataProviderException("Invalid ReadListCommandType for ExecuteListReader")
        End Select
        Return returnvalue
    End Function

    Public Sub ExecuteDeleteRecord(ByVal recordkey As String)
        Me.DeleteRecord(recordkey)
    End Sub

    ''' <summary>
    ''' UpdateFile finds its target line through the "GUID" entry of recorddata, so that entry must
    ''' be present. Creates add a new line of the given type.
    ''' </summary>
    Public Sub ExecuteCommand(ByVal command As CommandType, ByVal recorddata As Dictionary(Of String, String))
        Select Case command
            Case CommandType.UpdateFile
                Me.UpdateRecord(recorddata)
            Case CommandType.CreateTree
                Me.InsertRecord(RecordType.Tree, recorddata)
            Case CommandType.CreateRegen
                Me.InsertRecord(RecordType.Regen, recorddata)
            Case Else
                Throw New PlotDataProviderException("Invalid CommandType for ExecuteCommand")
        End Select
    End Sub

    Private Function ReadLine(ByVal linenumber As Integer, ByVal linetype As RecordType) As Dictionary(Of String, String)
        Dim line As String
        Dim record() As String

        Dim datavalue As New Dictionary(Of String, String)

        ' Throws KeyNotFoundException when the position is absent, for example a file holding only
        ' a header line read as RetrievePlot.
        line = _FileRecords(linenumber)
        record = Split(line, ",")

        Select Case linetype
            Case RecordType.PlotHeader

                If Me.GetRecordType(record) = RecordType.PlotHeader Then
                    Try
                        datavalue = Me.GetRecordLineData(record)
                    Catch ex As IndexOutOfRangeException
                        Throw New PlotDataProviderException(String.Format("Record definition and field mismatch on line number {0} in plot header information.", linenumber), ex)
                    Catch ex As Exception
                        Throw New PlotDataProviderException(String.Format("Record error on line number {0} in plot header information.", linenumber), ex)
                    End Try
                Else
                    Throw New PlotDataProviderException(String.Format("Plot header data not found at line {0}", linenumber))
                End If

            Case RecordType.PlotMeasurement

                If Me.GetRecordType(record) = RecordType.PlotMeasurement Then
                    Try
                        datavalue = Me.GetRecordLineData(record)
                    Catch ex As IndexOutOfRangeException
                        Throw New PlotDataProviderException(String.Format("Record definition and field mismatch on line number {0} in plot measurement information.", linenumber), ex)
                    Catch ex As Exception
                        Throw New PlotDataProviderException(String.Format("Record error on line number {0} in plot measurement information.", linenumber), ex)
                    End Try
                Else
                    Throw New PlotDataProviderException(String.Format("Plot measurement data not found at line {0}", linenumber))
                End If

            Case RecordType.Tree
                Try
                    datavalue = Me.GetRecordLineData(record)
                Catch ex As IndexOutOfRangeException
                    Throw New PlotDataProviderException(String.Format("Record definition and field mismatch on line number {0} in tree measurement information.", linenumber), ex)
                Catch ex As Exception
                    Throw New PlotDataProviderException(String.Format("Record error on line number {0} in tree measurement information.", linenumber), ex)
                End Try

            Case RecordType.Regen
                Try
                    datavalue = Me.GetRecordLineData(record)
                Catch ex As IndexOutOfRangeException
                    Throw New PlotDataProviderException(String.Format("Record definition and field mismatch on line number {0} in regen measurement information.", linenumber), ex)
                Catch ex As Exception
                    Throw New PlotDataProviderException(String.Format("Record error on line number {0} in regen measurement information.", linenumber), ex)
                End Try

            Case RecordType.Fuel
                Try
                    datavalue = Me.GetRecordLineData(record)
                Catch ex As IndexOutOfRangeException
                    Throw New PlotDataProviderException(String.Format("Record definition and field mismatch on line number {0} in fuels measurement information.", linenumber), ex)
                Catch ex As Exception
                    Throw New PlotDataProviderException(String.Format("Record error on line number {0} in fuels measurement information.", linenumber), ex)
                End Try
        End Select
        Return datavalue
    End Function

    Private Function ReadKeyedLine(ByVal key As String, ByVal listtype As RecordType) As Dictionary(Of String, String)
        ' An unknown key throws KeyNotFoundException from the index rather than a
        ' PlotDataProviderException.
        Return Me.ReadLine(_RecordIndex.Item(key), listtype)
    End Function

    Private Function ReadList(ByVal listtype As RecordType) As ArrayList
        Dim returnvalue As New ArrayList
        ' Every loaded line is split once here to test its type, and split again inside ReadLine
        ' to map its fields.
        For Each record As KeyValuePair(Of Integer, String) In Me._FileRecords
            Dim rec() As String = Split(record.Value, ",")
            If Me.GetRecordType(rec) = listtype Then
                returnvalue.Add(Me.ReadLine(record.Key, listtype))
            End If
        Next
        Return returnvalue
    End Function

    ''' <summary>
    ''' Rebuilds the whole file grouped by type in the order header, plot measurement, tree, regen,
    ''' fuel. The new line goes at the end of its group, and the file is then reloaded so positions
    ''' and index match the new layout.
    ''' </summary>
    Private Sub InsertRecord(ByVal linetype As RecordType, ByVal recorddata As Dictionary(Of String, String))
        ' Get all file records
        Dim phrecords As New ArrayList
        Dim pmrecords As New ArrayList
        Dim trrecords As New ArrayList
        Dim rrrecords As New ArrayList
        Dim flrecords As New ArrayList
        ' Existing lines are bucketed by type, so the rewrite keeps each group together whatever
        ' order they had in the file.
        For Each record As KeyValuePair(Of Integer, String) In Me._FileRecords
            Dim rec() As String = Split(record.Value, ",")
            Select Case Me.GetRecordType(rec)
                Case RecordType.PlotHeader
                    phrecords.Add(record.Value)
                Case RecordType.PlotMeasurement
                    pmrecords.Add(record.Value)
                Case RecordType.Tree
                    trrecords.Add(record.Value)
                Case RecordType.Regen
                    rrrecords.Add(record.Value)
                Case RecordType.Fuel
                    flrecords.Add(record.Value)
            End Select
        Next

        Dim newrecord As String = String.Empty
        ' Every FieldList name must exist in recorddata, or Item throws. Values are joined in
        ' FieldList order with a comma after each, and the last comma is then removed: values a
        ' and b give "a,b," and then "a,b". An empty FieldList leaves an empty string, on which
        ' Remove throws.
        For Each field As KeyValuePair(Of Integer, FieldDataDefinition) In Me.FieldList
            newrecord &= recorddata.Item(field.Value.Name) & ","
        Next
        newrecord = newrecord.Remove(newrecord.Length - 1, 1)

        ' The type code is prefixed to the joined values, giving a line such as "2,a,b" for a
        ' tree.
        Select Case linetype
            Case RecordType.PlotHeader
                newrecord = "0," & newrecord
            Case RecordType.PlotMeasurement
                newrecord = "1," & newrecord
            Case RecordType.Tree
                newrecord = "2," & newrecord
                trrecords.Add(newrecord)
            Case RecordType.Regen
                newrecord = "3," & newrecord
                rrrecords.Add(newrecord)
            Case RecordType.Fuel
                newrecord = "4," & newrecord
                flrecords.Add(newrecord)
        End Select

        Dim newchar As Char = " "c
        Dim rchar As Char = ControlChars.Cr
        Dim nchar As Char = ControlChars.Lf

        ' Carriage returns and line feeds become spaces so the record stays on one physical line.
        ' Otherwise the reload would read it as several records.
        newrecord = newrecord.Replace(rchar, newchar)
        newrecord = newrecord.Replace(nchar, newchar)

        ' Replaces the last three characters of the file name with "tmp", so plot.csv becomes
        ' plot.tmp. CreateNew throws if that file already exists.
        Dim tempfilename As String = Me._PlotDataFile.Name.Remove(Me._PlotDataFile.Name.Length - 3, 3) & "tmp"
        Dim filestream As New FileStream(tempfilename, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Try
            Using filewriter As New StreamWriter(filestream)
                For Each record As Object In phrecords
                    filewriter.WriteLine(record)
                Next
                For Each record As Object In pmrecords
                    filewriter.WriteLine(record)
                Next
                For Each record As Object In trrecords
                    filewriter.WriteLine(record)
                Next
                For Each record As Object In rrrecords
                    filewriter.WriteLine(record)
                Next
                For Each record As Object In flrecords
                    filewriter.WriteLine(record)
                Next
            End Using
        Catch ex As Exception
            ' The partial temporary file is removed so that a later attempt can create it again
            ' with CreateNew.
            If IO.File.Exists(tempfilename) Then
                IO.File.Delete(tempfilename)
            End If
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
        ' The handle is released before the original file is deleted and replaced by a copy of the
        ' temporary file.
        Me._PlotDataFile.Close()
        IO.File.Delete(Me._PlotDataFilePath)
        IO.File.Copy(tempfilename, Me._PlotDataFilePath)
        IO.File.Delete(tempfilename)
        ' Reloaded so the records and index in memory hold the new line in its written place.
        Me.Open(Me._PlotDataFilePath)
    End Sub

    ''' <summary>
    ''' Replaces one line at its existing position, keeping its type character, then rewrites every
    ''' loaded line in position order. No reload follows, because the in-memory list already holds
    ''' the new text.
    ''' </summary>
    Private Sub UpdateRecord(ByVal recorddata As Dictionary(Of String, String))
        Dim rindex As Integer = Integer.MinValue
        rindex = Me._RecordIndex.Item(recorddata.Item("GUID"))

        Dim newrecord As String
        ' Only the first character of the existing line is kept as the type, so "3,x,y"
        ' contributes "3,".
        newrecord = Me._FileRecords.Item(rindex).Chars(0) & ","
        For Each field As KeyValuePair(Of Integer, FieldDataDefinition) In Me.FieldList
            newrecord &= recorddata.Item(field.Value.Name) & ","
        Next
        newrecord = newrecord.Remove(newrecord.Length - 1, 1)
        Dim newchar As Char = " "c
        Dim rchar As Char = ControlChars.Cr
        Dim nchar As Char = ControlChars.Lf
        newrecord = newrecord.Replace(rchar, newchar)
        newrecord = newrecord.Replace(nchar, newchar)
        Me._FileRecords.Item(rindex) = newrecord

        Dim tempfilename As String = Me._PlotDataFile.Name.Remove(Me._PlotDataFile.Name.Length - 3, 3) & "tmp"
        Dim filestream As New FileStream(tempfilename, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Try
            Using filewriter As New StreamWriter(filestream)
                For Each record As KeyValuePair(Of Integer, String) In Me._FileRecords
                    filewriter.WriteLine(record.Value)
                Next
            End Using
        Catch ex As Exception
            If IO.File.Exists(tempfilename) Then
                IO.File.Delete(tempfilename)
            End If
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
        Me._PlotDataFile.Close()
        IO.File.Delete(Me._PlotDataFilePath)
        IO.File.Copy(tempfilename, Me._PlotDataFilePath)
        IO.File.Delete(tempfilename)
    End Sub

    ''' <summary>
    ''' Removes the keyed line from the in-memory list and rewrites the rest. The index and the
    ''' remaining position keys stay as loaded, so positions after the removed line differ from the
    ''' file's line numbers until the next Open.
    ''' </summary>
    Private Sub DeleteRecord(ByVal key As String)
        ' An unknown key throws KeyNotFoundException before anything is written.
        Me._FileRecords.Remove(Me._RecordIndex.Item(key))
        Dim tempfilename As String = Me._PlotDataFile.Name.Remove(Me._PlotDataFile.Name.Length - 3, 3) & "tmp"
        Dim filestream As New FileStream(tempfilename, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Try
            Using filewriter As New StreamWriter(filestream)
                For Each record As KeyValuePair(Of Integer, String) In Me._FileRecords
                    filewriter.WriteLine(record.Value)
                Next
            End Using
        Catch ex As Exception
            If IO.File.Exists(tempfilename) Then
                IO.File.Delete(tempfilename)
            End If
            Throw New Exception(ex.Message, ex.InnerException)
        End Try
        Me._PlotDataFile.Close()
        IO.File.Delete(Me._PlotDataFilePath)
        IO.File.Copy(tempfilename, Me._PlotDataFilePath)
        IO.File.Delete(tempfilename)
    End Sub

    ''' <summary>
    ''' Reads the whole stream once, storing each line under a running zero-based counter and
    ''' indexing it by its second column. The Using block disposes the reader, and with it
    ''' _PlotDataFile, even on the early Return.
    ''' </summary>
    Private Sub LoadFileRecords()
        Dim recordcount As Integer

        recordcount = 0

        Me._FileRecords = New SortedList(Of Integer, String)
        Me._RecordIndex = New Dictionary(Of String, Integer)

        Using reader As New StreamReader(Me._PlotDataFile)
            If Not reader.EndOfStream Then
                Dim line As String = String.Empty
                While Not reader.EndOfStream
                    Try
                        line = reader.ReadLine
                        Dim record() As String = Split(line, ",")
                        Me._FileRecords.Add(recordcount, line)
                        ' A line without a comma has no column 1 and fails here, as does a key
                        ' already seen. Both are reported with the counter, which equals the
                        ' zero-based position of the failing line.
                        Me._RecordIndex.Add(record(1), recordcount)
                        recordcount += 1
                    Catch ex As Exception
                        Throw New PlotDataProviderException(String.Format("Error reading line number {0} of Plot file {1}.", recordcount, Me._PlotDataFile.Name), ex)
                    End Try
                End While
                Return
            Else
                ' An empty file is rejected outright, so a loaded provider always holds at least
                ' one line.
                Throw New PlotDataProviderException("Plot file contains no data")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a map from field name to text. With FieldList {0: GUID, 1: Size}, the parts
    ''' "2","k7","14" give GUID=k7 and Size=14. A repeated Name makes Add throw.
    ''' </summary>
    Private Function GetRecordLineData(ByVal dataline() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each field As KeyValuePair(Of Integer, FieldDataDefinition) In Me.FieldList
            d.Add(field.Value.Name, dataline(field.Key + 1))
        Next
        Return d
    End Function

    ''' <summary>
    ''' Reads only column 0. Non-numeric text fails in CInt and is rethrown as
    ''' PlotDataProviderException, while a number outside the enum is returned as is and matches no
    ''' Select Case branch in the callers.
    ''' </summary>
    Private Function GetRecordType(ByVal dataline() As String) As RecordType
        Dim returnvalue As Integer = Integer.MinValue
        Try
            returnvalue = CInt(dataline(0))
        Catch ex As Exception
            Throw New PlotDataProviderException("Invalid record type on data line", ex)
        End Try
        Return CType(returnvalue, RecordType)
    End Function

    ''' <summary>
    ''' Raised for a missing file, empty or malformed content, bad command values and an unset
    ''' FieldList.
    ''' </summary>
    Public Class PlotDataProviderException : Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerexception As Exception)
            MyBase.New(message, innerexception)
        End Sub

    End Class

    Public Enum ReadLineCommandType
        RetrieveHeader
        RetrievePlot
        RetrieveTree
        RetrieveRegen
        RetrieveFuel
    End Enum

    Public Enum ReadListCommandType
        RetrieveTrees
        RetrieveRegen
        RetrieveFuels
    End Enum

    Public Enum CommandType
        CreateTree
        CreateRegen
        CreateFuel
        UpdateFile
    End Enum

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The check is needed because Close sets this field to Nothing.
                If Me._PlotDataFile IsNot Nothing Then
                    Me._PlotDataFile.Close()
                End If
                Me._PlotDataFile = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
