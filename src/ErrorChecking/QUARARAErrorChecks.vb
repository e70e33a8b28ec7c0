' Validation functions that each take a target and an args object, return a Boolean and write a
' message into the args' Description; each casts the args to its own nested args class, so another
' args type throws. Most read the checked value from FieldValueList by FieldName, while
' StringRequired reads it from the Tree target. The growth and tracking checks gather this tree's
' visits from the plot folio's tree list into a period-sorted list, find the latest period before
' the current one, and compare against that visit's value. True means passed for some functions
' and broken for others, as noted at each.
Namespace ErrorChecking

#Region "General Rules"

    Public Module QUARARAErrorChecks

#Region "Required Field"

        ''' <summary>
        ''' Returns True when the field has a value and False when it is Nothing or empty, since Len
        ''' of Nothing is 0; only the failing case sets a description, such as "Name required" for a
        ''' field Name.
        ''' </summary>
        Public Function StringRequired(target As Object, e As ErrorCheckArgs) As Boolean
            ' The target must be a Tree, or DirectCast throws.
            Dim value As String = DirectCast(target, Tree).GetProperty(e.FieldName)
            If Len(value) = 0 Then
                e.Description = String.Format("{0} required", e.FieldName)
                Return False
            End If
            Return True
        End Function

#End Region

#Region "Integer In Range"

        ''' <summary>
        ''' Returns True when the rule is broken, the reverse of StringRequired. A blank or
        ''' non-numeric value counts as broken, and the inclusive bounds are compared as Double, so
        ''' with Min 1 and Max 10 the values "1" and "10" pass while "10.5", "0" and "" break.
        ''' </summary>
        Public Function IntegerInRange(target As Object, e As ErrorCheckArgs) As Boolean
            Dim BrokenRule As Boolean = False
            Dim args As IntegerInRangeRuleArgs = CType(e, IntegerInRangeRuleArgs)
            Dim values As Dictionary(Of String, String) = args.FieldValueList
            Dim Min As Integer = args.MinValue
            Dim Max As Integer = args.MaxValue
            ' Throws KeyNotFoundException when FieldName is not a key of the field value
            ' dictionary.
            Dim Value As String = values(e.FieldName)
            If Not String.IsNullOrEmpty(Value) AndAlso IsNumeric(Value) Then
                If CDbl(Value) < Min OrElse CDbl(Value) > Max Then
                    BrokenRule = True
                End If
            Else
                BrokenRule = True
            End If

            If BrokenRule Then
                e.Description = String.Format("{0} must be within the range of {1} to {2}", e.FieldName, Min.ToString, Max.ToString)
            End If
            Return BrokenRule
        End Function

#End Region

#Region "Integer In List"

        ''' <summary>
        ''' Returns True when broken, that is when the value is not a key of this field's code list;
        ''' the value is looked up as text, not converted to a number. A field with no entry in
        ''' ListCodes throws KeyNotFoundException, which is not caught here.
        ''' </summary>
        Public Function IntegerInList(target As Object, e As ErrorCheckArgs) As Boolean
            Dim BrokenRule As Boolean = False
            Dim args As IntegerInListRuleArgs = CType(e, IntegerInListRuleArgs)
            Dim values As Dictionary(Of String, String) = args.FieldValueList
            Dim CodeLists As Dictionary(Of String, Dictionary(Of String, String)) = args.ListCodes
            Dim Value As String = values(e.FieldName)
            Try
                ' ContainsKey throws ArgumentNullException for a Nothing key, and catching it
                ' reports an unset value as broken.
                BrokenRule = Not CodeLists(e.FieldName).ContainsKey(Value)
            Catch ex As ArgumentNullException
                BrokenRule = True
            End Try

            If BrokenRule Then
                e.Description = String.Format("{0} must be within the list of valid values", e.FieldName)
            End If
            Return BrokenRule
        End Function

        ''' <summary>
        ''' Stores the caller's dictionary reference, so the check reads whatever values that
        ''' dictionary holds when it runs.
        ''' </summary>
        Public Class IntegerInRangeRuleArgs : Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property MinValue() As Integer
            Public ReadOnly Property MaxValue() As Integer

            Public Sub New(ByVal propertyName As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal minValue As Integer, ByVal maxValue As Integer)
                MyBase.New(propertyName)
                _FieldValueList = fieldvalues
                _MinValue = minValue
                _MaxValue = maxValue
            End Sub

            Public Overrides Function ToString() As String
                ' Appends the bounds to the base text, giving "!1-10" for 1 and 10, so rules on
                ' one field with different bounds give different strings.
                Return MyBase.ToString & "!" & _MinValue.ToString & "-" & _MaxValue.ToString
            End Function

        End Class

        Public Class IntegerInListRuleArgs : Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property ListCodes() As Dictionary(Of String, Dictionary(Of String, String))

            Public Sub New(ByRef propertyname As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal codelist As Dictionary(Of String, Dictionary(Of String, String)))
                MyBase.New(propertyname)
                _FieldValueList = fieldvalues
                _ListCodes = codelist
            End Sub

            Public Overrides Function ToString() As String
                ' The suffix is the same for every list, so this text does not tell apart rules
                ' with different code lists.
                Return MyBase.ToString & "!ListCodes"
            End Function

        End Class

#End Region

#Region "Height/Dbh Growing"


        ''' <summary>
        ''' Returns True when the check passes and False when the current DBH is below the DBH of
        ''' this tree's latest earlier visit. It passes when the tree list is empty, when no earlier
        ''' period exists, or when either DBH is blank; with an empty list the period field is not
        ''' even read.
        ''' </summary>
        Public Function DBHGrowing(target As Object, e As ErrorCheckArgs) As Boolean
            Dim brokenrule As Boolean = False
            If DirectCast(target, Tree).PlotFolio.TreeList.Count > 0 Then
                Dim TreeHistory As New SortedList(Of String, String)
                Dim args As DBHGrowingRuleArgs = CType(e, DBHGrowingRuleArgs)
                Dim Values As Dictionary(Of String, String) = args.FieldValueList
                Dim CurrentPeriod As String = Values(args.PeriodPropertyName)
                Dim PriorPeriod As String = CurrentPeriod
                Dim CurrentDbh As String = Values(e.FieldName)

                For Each treevisit As PlotTreesItem In DirectCast(target, Tree).PlotFolio.TreeList
                    ' A visit joins the history only if its tree number equals this tree's; the
                    ' first visit listed for a period is kept and later ones for that period are
                    ' skipped, since Add would throw on a repeated key.
                    If treevisit.TreeNumber.Equals(DirectCast(target, Tree).GetProperty(Constants.TreeFieldNameConstants.TreeNumber)) AndAlso Not TreeHistory.ContainsKey(treevisit.TreePeriod) Then
                        TreeHistory.Add(treevisit.TreePeriod, treevisit.DBH)
                    End If
                Next

                ' Keys come in ascending text order, so PriorPeriod ends as the greatest period
                ' below the current one: with keys "2", "5", "8" and current "8" it becomes "2"
                ' then "5", and the loop stops at "8", which keeps the current visit out. Being
                ' text, "10" sorts before "9".
                For Each period As String In TreeHistory.Keys
                    Select Case CurrentPeriod.CompareTo(period)
                        Case -1, 0
                            Exit For
                        Case 1
                            PriorPeriod = period
                    End Select
                Next

                ' An unchanged PriorPeriod means there is no earlier visit, so nothing is compared
                ' and the check passes.
                If Not PriorPeriod.Equals(CurrentPeriod) Then
                    Dim CurrentValue As Integer = -1
                    Dim PriorValue As Integer = -1
                    ' Blank values stay -1 and skip the comparison; CInt rounds and throws on
                    ' non-numeric text. Current "12" after prior "15" fails with "12 is less than
                    ' previous DBH of 15", while equal values pass.
                    If Not String.IsNullOrEmpty(CurrentDbh) Then
                        CurrentValue = CInt(CurrentDbh)
                    End If
                    If Not String.IsNullOrEmpty(TreeHistory(PriorPeriod)) Then
                        PriorValue = CInt(TreeHistory(PriorPeriod))
                    End If
                    If CurrentValue > -1 AndAlso PriorValue > -1 AndAlso CurrentValue < PriorValue Then
                        e.Description = String.Format("{0} is less than previous DBH of {1}", CurrentValue.ToString, PriorValue.ToString)
                        brokenrule = True
                    End If
                End If
            End If
            ' The broken flag is inverted here, so the function reports True for a pass.
            If brokenrule Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Follows the same steps as DBHGrowing over each visit's Height: returns True on a pass
        ''' and False when the current height is below the latest earlier visit's height, passing on
        ''' an empty list, no earlier period or a blank value.
        ''' </summary>
        Public Function HeightGrowing(target As Object, e As ErrorCheckArgs) As Boolean
            Dim brokenrule As Boolean = False
            If DirectCast(target, Tree).PlotFolio.TreeList.Count > 0 Then
                Dim TreeHistory As New SortedList(Of String, String)
                Dim args As HeightGrowingRuleArgs = CType(e, HeightGrowingRuleArgs)
                Dim Values As Dictionary(Of String, String) = args.FieldValueList
                Dim CurrentPeriod As String = Values(args.PeriodPropertyName)
                Dim PriorPeriod As String = CurrentPeriod
                Dim CurrentHt As String = Values(e.FieldName)

                For Each treevisit As PlotTreesItem In DirectCast(target, Tree).PlotFolio.TreeList
                    If treevisit.TreeNumber.Equals(DirectCast(target, Tree).GetProperty(Constants.TreeFieldNameConstants.TreeNumber)) AndAlso Not TreeHistory.ContainsKey(treevisit.TreePeriod) Then
                        TreeHistory.Add(treevisit.TreePeriod, treevisit.Height)
                    End If
                Next

                For Each period As String In TreeHistory.Keys
                    Select Case CurrentPeriod.CompareTo(period)
                        Case -1, 0
                            Exit For
                        Case 1
                            PriorPeriod = period
                    End Select
                Next

                If Not PriorPeriod.Equals(CurrentPeriod) Then
                    Dim CurrentValue As Integer = -1
                    Dim PriorValue As Integer = -1
                    If Not String.IsNullOrEmpty(CurrentHt) Then
                        CurrentValue = CInt(CurrentHt)
                    End If
                    If Not String.IsNullOrEmpty(TreeHistory(PriorPeriod)) Then
                        PriorValue = CInt(TreeHistory(PriorPeriod))
                    End If
                    ' Current "20" after prior "25" fails with "20 is less than previous Height of
                    ' 25".
                    If CurrentValue > -1 AndAlso PriorValue > -1 AndAlso CurrentValue < PriorValue Then
                        e.Description = String.Format("{0} is less than previous Height of {1}", CurrentValue.ToString, PriorValue.ToString)
                        brokenrule = True
                    End If
                End If
            End If
            If brokenrule Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Accepted is True when the transition is accepted, and it is returned as is. It starts
        ''' True, so the check passes for an empty tree list, no earlier period, a blank current
        ''' code, or a code missing from the tables below.
        ''' </summary>
        Public Function TreeTrackingTrend(target As Object, e As ErrorCheckArgs) As Boolean
            Dim Accepted As Boolean = True
            If DirectCast(target, Tree).PlotFolio.TreeList.Count > 0 Then
                Dim TreeHistory As New SortedList(Of String, String)
                Dim args As TreeTrackingTrendRuleArgs = CType(e, TreeTrackingTrendRuleArgs)
                Dim Values As Dictionary(Of String, String) = args.FieldValueList
                Dim CurrentPeriod As String = Values(args.PeriodPropertyName)
                Dim TrackingType As TreeTrackingType = args.TrackingType
                Dim PriorPeriod As String = CurrentPeriod
                Dim CurrentTrackingCode As String = Values(e.FieldName)

                For Each treevisit As PlotTreesItem In DirectCast(target, Tree).PlotFolio.TreeList
                    If treevisit.TreeNumber.Equals(DirectCast(target, Tree).GetProperty(Constants.TreeFieldNameConstants.TreeNumber)) AndAlso Not TreeHistory.ContainsKey(treevisit.TreePeriod) Then
                        TreeHistory.Add(treevisit.TreePeriod, treevisit.Tracking)
                    End If
                Next

                For Each period As String In TreeHistory.Keys
                    Select Case CurrentPeriod.CompareTo(period)
                        Case -1, 0
                            Exit For
                        Case 1
                            PriorPeriod = period
                    End Select
                Next

                If Not PriorPeriod.Equals(CurrentPeriod) Then

                    Dim CurrentCode As Integer = -1
                    Dim PriorCode As Integer = -1
                    If Not String.IsNullOrEmpty(CurrentTrackingCode) Then
                        CurrentCode = CInt(CurrentTrackingCode)
                    End If
                    ' A blank prior code stays -1, a case of its own in the tables: History
                    ' accepts current 5 only after a blank, and -1 in a Class or Status set
                    ' accepts a blank prior.
                    If Not String.IsNullOrEmpty(TreeHistory(PriorPeriod)) Then
                        PriorCode = CInt(TreeHistory(PriorPeriod))
                    End If

                    If CurrentCode > -1 Then
                        ' TrackingType picks the table, and any other tracking type leaves
                        ' Accepted True.
                        Select Case TrackingType
                            Case TreeTrackingType.History
                                Select Case CurrentCode
                                    Case 0 'ND,NS - Not Detected, Not Sampled
                                        ' Accepts a prior of 0 or a blank prior.
                                        Accepted = (PriorCode < 1)
                                    Case 1, 2, 3, 4, 6 'AL - Alive
                                        Accepted = PriorCode.Equals(0)
                                    Case 5 'DTC - Dead to check
                                        Accepted = PriorCode.Equals(-1)
                                    Case 7 'DBF - Dead, breakage fallen
                                        Accepted = {2, 3, 4}.Contains(PriorCode)
                                    Case 8 'DMCF - Dead, measurable cull fallen
                                        Accepted = PriorCode.Equals(1)
                                    Case 9 'AMF - Alive, merch to frass
                                        Accepted = {0, 1, 2, 3, 4, 9}.Contains(PriorCode)
                                End Select
                            ' Class current 0 is accepted only after 5, 6, 7 or 8, so a prior of 1
                            ' gives "0 cannot be after previous <field> of 1".
                            Case TreeTrackingType.Class
                                Select Case CurrentCode
                                    Case 0 'ND,NS - Not Detected, Not Sampled
                                        Accepted = {5, 6, 7, 8}.Contains(PriorCode)
                                    Case 1, 2 'AM,DMC,DM - Alive Merch, Dead Merch Cull, Dead Merch
                                        Accepted = {-1, 1, 2}.Contains(PriorCode)
                                    Case 3 'DMF - Dead Merch Fine
                                        Accepted = {1, 2, 3, 9}.Contains(PriorCode)
                                    Case 4, 5, 6, 8 'LBC-, LBC+, LBCT, LBR - Live Broken Top changes
                                        Accepted = {1, 2, 3, 4, 9}.Contains(PriorCode)
                                    Case 7 'LC - Live Cull
                                        Accepted = {1, 2, 9}.Contains(PriorCode)
                                    Case 9 'AMF - Alive Merch to Frass
                                        Accepted = {-1, 1, 2, 9}.Contains(PriorCode)
                                    Case 10 'PS - Survey Problem
                                        Accepted = {-1, 0, 1, 2, 9}.Contains(PriorCode)
                                    Case 99 'Missing
                                        Accepted = {1, 2, 3, 4, 5, 6, 7, 8, 9}.Contains(PriorCode)
                                End Select
                            ' Status has rows only for current codes 1 to 5, so other current
                            ' codes pass.
                            Case TreeTrackingType.Status
                                Select Case CurrentCode
                                    Case 1 'DB - Dead Member Breakage, DM - Dead Member
                                        Accepted = {-1, 1}.Contains(PriorCode)
                                    Case 2 'DC - Dead Member Cull
                                        Accepted = {-1, 1, 2}.Contains(PriorCode)
                                    Case 3, 4, 5 'DBC+, DBC-, DBCT - Dead Member Broken Top
                                        Accepted = {-1, 1, 2, 3}.Contains(PriorCode)
                                End Select
                        End Select
                    End If
                    If Not Accepted Then
                        ' The arguments are current, prior and field name, but the format places
                        ' the field name between the two codes.
                        e.Description = String.Format("{0} cannot be after previous {2} of {1}", CurrentCode.ToString, PriorCode.ToString, e.FieldName)
                    End If
                End If
            End If
            Return Accepted
        End Function

        ''' <summary>
        ''' Holds the field values and the key within them of the period field; DBHGrowing reads the
        ''' value at PeriodPropertyName, so that key must be present whenever the tree list is not
        ''' empty.
        ''' </summary>
        Public Class DBHGrowingRuleArgs
            Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property PeriodPropertyName As String
                Get
                    Return mPeriodPropertyName
                End Get
            End Property
            Private mPeriodPropertyName As String

            Public Sub New(ByRef propertyname As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal periodpropertyname As String)
                MyBase.New(propertyname)
                _FieldValueList = fieldvalues
                mPeriodPropertyName = periodpropertyname
            End Sub

            Public Overrides Function ToString() As String
                ' Appends the period field name to the base text.
                Return MyBase.ToString & "!" & mPeriodPropertyName
            End Function

        End Class

        ''' <summary>
        ''' Same shape as DBHGrowingRuleArgs and read the same way by HeightGrowing.
        ''' </summary>
        Public Class HeightGrowingRuleArgs
            Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property PeriodPropertyName As String
                Get
                    Return mPeriodPropertyName
                End Get
            End Property
            Private mPeriodPropertyName As String

            Public Sub New(ByRef propertyname As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal periodpropertyname As String)
                MyBase.New(propertyname)
                _FieldValueList = fieldvalues
                mPeriodPropertyName = periodpropertyname
            End Sub

            Public Overrides Function ToString() As String
                Return MyBase.ToString & "!" & mPeriodPropertyName
            End Function

        End Class

        ''' <summary>
        ''' Adds the TrackingType that selects which transition table TreeTrackingTrend uses.
        ''' </summary>
        Public Class TreeTrackingTrendRuleArgs
            Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property PeriodPropertyName As String
                Get
                    Return mPeriodPropertyName
                End Get
            End Property
            Private mPeriodPropertyName As String
            Public ReadOnly Property TrackingType() As TreeTrackingType
                Get
                    Return _TrackingType
                End Get
            End Property
            Private _TrackingType As TreeTrackingType

            Public Sub New(ByRef propertyname As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal periodpropertyname As String, ByVal treetrackingtype As TreeTrackingType)
                MyBase.New(propertyname)
                _FieldValueList = fieldvalues
                mPeriodPropertyName = periodpropertyname
                _TrackingType = treetrackingtype
            End Sub

            Public Overrides Function ToString() As String
                ' TrackingType is not part of this text, so two rules that differ only in tracking
                ' type give the same string.
                Return MyBase.ToString & "!" & mPeriodPropertyName
            End Function

        End Class

#End Region

#Region "Greater Than"

        ''' <summary>
        ''' Returns True when the field's value is greater than CheckValue, and sets a description
        ''' for both outcomes. If the value is numeric, CheckValue must be integer text for CInt.
        ''' Both are rounded, so "5.4" is not greater than "5". Non-numeric values use a
        ''' culture-aware string comparison, under which "b" is greater than "a" and an unset value
        ''' is never greater.
        ''' </summary>
        Public Function GreaterThanValue(target As Object, e As ErrorCheckArgs) As Boolean
            Dim args As GreaterThanValueRuleArgs = CType(e, GreaterThanValueRuleArgs)
            Dim values As Dictionary(Of String, String) = args.FieldValueList
            Dim checkvalue As String = args.CheckValue
            Dim Value As String = values(e.FieldName)
            Dim ComparisonResult As Integer
            ' Only Value decides the branch; when it is numeric and CheckValue is not,
            ' CInt(checkvalue) throws InvalidCastException.
            If IsNumeric(Value) Then
                'numeric comparison
                ComparisonResult = CInt(Value).CompareTo(CInt(checkvalue))
            Else
                'string comparison
                ComparisonResult = String.Compare(Value, checkvalue)
            End If

            If ComparisonResult > 0 Then
                e.Description = String.Format("{0} greater than {1}", e.FieldName, checkvalue)
                Return True
            End If
            e.Description = String.Format("{0} not greater than {1}", e.FieldName, checkvalue)
            Return False
        End Function

        ''' <summary>
        ''' Carries the field values and the fixed text each value is compared against.
        ''' </summary>
        Public Class GreaterThanValueRuleArgs
            Inherits ErrorCheckArgs

            Public ReadOnly Property FieldValueList() As Dictionary(Of String, String)
            Public ReadOnly Property CheckValue() As String

            Public Sub New(ByRef propertyname As String, ByVal fieldvalues As Dictionary(Of String, String), ByVal checkvalue As String)
                MyBase.New(propertyname)
                _FieldValueList = fieldvalues
                _CheckValue = checkvalue
            End Sub

            Public Overrides Function ToString() As String
                ' Appends CheckValue, giving "!5" for a CheckValue of "5".
                Return MyBase.ToString & "!" & _CheckValue
            End Function

        End Class

#End Region

    End Module

#End Region


End Namespace
