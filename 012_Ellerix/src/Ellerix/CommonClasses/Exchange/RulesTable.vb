' Loads a folder's server-side rules into a DataTable and writes edited rules back through
' IExchangeModifyTable. The constructor reads the rules table sorted by PR_RULE_SEQUENCE and makes
' one Object column per MAPI property tag, named by its hex tag. Each cell holds a MAPI33 Value,
' and rows can be limited to rules whose PR_RULE_PROVIDER matches given names or patterns. The
' rows property wraps the DataRows as RuleItemClass objects, whose SaveType and RowError markers
' decide whether each becomes an add, modify or remove RowEntry. SaveRulesOnFolder and the older
' SaveChanges submit one entry per ModifyTable call and keep the folder's rule history table,
' which maps a rule's earlier id to the id the store gave it when re-added, so a later save can
' still modify that rule. Option Compare Text makes every String = comparison in this file ignore
' case.
Option Compare Text
Imports MAPI33
Imports MAPI33.MapiTypes
Imports System.Text.RegularExpressions

Namespace Ellerix.CommonClasses.Exchange
''' <summary>
''' ContainsRuleID and HighestSequenceNumber cover every rule read from the folder, including those
''' the provider filter left out of Rows, so the save code can tell a rule deleted here from one
''' that was only filtered out.
''' </summary>
Public Class RulesTable
    Inherits DataTable
    ''' <summary>
    ''' Folder the rules were read from; the one-argument SaveChanges writes back to it.
    ''' </summary>
    Private _thatFolder As FolderClass
    ''' <summary>
    ''' Provider names or patterns given to the constructor. They are stored only once a rule row
    ''' has been read, so for a folder with no rules this stays Nothing. SaveChanges passes it on to
    ''' reload the folder's rules with the same filter.
    ''' </summary>
    Private _onlyRulesOfType() As String = Nothing
    Private _useRegexForRuleTypes As Boolean
    ''' <summary>
    ''' Ids of every rule row read, added before the provider filter runs, so ContainsRuleID also
    ''' knows rules that are not in Rows.
    ''' </summary>
    Private _ruleIDs As New List(Of Long)
    ''' <summary>
    ''' Stays -1 when the folder has no rules; otherwise the largest PR_RULE_SEQUENCE seen.
    ''' </summary>
    Private _highestSequenceNumber As Integer = -1
    ''' <summary>
    ''' Set only when opening PR_RULES_TABLE fails in the constructor.
    ''' </summary>
    Private _lastError As MAPI33.Error
    ''' <summary>
    ''' When True, SaveRulesOnFolder starts from an empty history and sends rules as adds with a
    ''' reconcile call instead of modifying them.
    ''' </summary>
    Private _replaceExistingRulesOnSave As Boolean
#Region "Public Interface"
    Public Sub New(ByVal Folder As FolderClass, Optional ByVal OnlyRulesOfType() As String = Nothing, Optional ByVal UseRegex As Boolean = False)
        ' The DataTable is named after the folder, so a folder shown as Inbox gives Inbox.Rules.
        MyBase.New(Folder.DisplayName & ".Rules")
        _thatFolder = Folder
        Dim unkObject As IUnknown = Nothing
        ' On failure nothing below runs: the table has no columns or rows and LastError holds the
        ' code.
        Dim objError As MAPI33.Error = Folder.thisFolder.OpenProperty(MAPI33.Tags.PR_RULES_TABLE, IExchangeModifyTable.IID, 0, Nothing, unkObject)
        If objError = MAPI33.Error.SUCCESS Then
            Using unkObject
                Using objRules As IExchangeModifyTable = unkObject
                    Dim objRuleTable As IMAPITable
                    objError = objRules.GetTable(objRuleTable)
                    If objError = MAPI33.Error.SUCCESS Then
                        Using objRuleTable
                            Dim sc As New SortCriteria
                            ' Ascending sort by sequence, so rows and the ids recorded below come
                            ' in sequence order.
                            sc.AddAscending(MAPI33.Tags.PR_RULE_SEQUENCE)
                            objRuleTable.SortTable(sc.SortSet, 0)
                            ' The array is indexed [row, column] in the column order QueryColumns
                            ' reports, because cells are copied below by position.
                            Dim values As MAPI33.MapiTypes.Value(,) = Utility.GetTableRows(objRuleTable, Folder.thatStore.Session, False, Nothing)
                            ' The columns are the table's own, so a folder without rules still
                            ' gets them (there is no first row to read them from).
                            Dim ruleColumns() As MAPI33.Tags = Nothing
                            objRuleTable.QueryColumns(0, ruleColumns)
                            Dim uRow As Integer = values.GetUpperBound(0)
                            Dim uCol As Integer = ruleColumns.Length - 1
                            For i As Integer = 0 To uCol
                                ' A tag can repeat in the column set. The repeat gets a suffix so
                                ' Columns.Add does not throw on a duplicate name. The suffix is
                                ' uCol, the last column index: with 10 columns a duplicate becomes
                                ' the hex tag followed by -9.
                                If Me.Columns.Contains(CType(ruleColumns(i), MAPI33.Tags).ToString("X")) Then
                                    With Me.Columns.Add(CType(ruleColumns(i), MAPI33.Tags).ToString("X") & "-" & uCol, GetType(Object))
                                        ' GetName returns Nothing for a tag that is not a named
                                        ' MAPI33.Tags member. Nothing compares equal to
                                        ' String.Empty, so the caption falls back to the hex
                                        ' column name.
                                        .Caption = System.Enum.GetName(GetType(MAPI33.Tags), ruleColumns(i))
                                        If .Caption = String.Empty Then .Caption = .ColumnName
                                    End With
                                Else
                                    ' Every later lookup finds cells by this hex column name
                                    ' rather than by position.
                                    With Me.Columns.Add(CUInt(ruleColumns(i)).ToString("X"), GetType(Object))
                                        .Caption = System.Enum.GetName(GetType(MAPI33.Tags), ruleColumns(i))
                                        If .Caption = String.Empty Then .Caption = .ColumnName
                                    End With
                                End If
                            Next
                            For i As Integer = 0 To uRow
                                Dim newRow As DataRow = Me.NewRow
                                For j As Integer = 0 To uCol
                                    ' Copied by position, which is why the columns were added in
                                    ' QueryColumns order.
                                    newRow(j) = values(i, j)
                                Next
                                ' Every rule row is expected to carry a PR_RULE_SEQUENCE Value.
                                ' The cell's value is read late-bound, so a row without one throws
                                ' here.
                                Dim intSequence As Integer = newRow(Tags.PR_RULE_SEQUENCE.ToString("X")).value
                                If _highestSequenceNumber < intSequence Then
                                    _highestSequenceNumber = intSequence
                                End If
                                ' Recorded before filtering; see _ruleIDs.
                                _ruleIDs.Add(newRow(Tags.PR_RULE_ID.ToString("X")).value)
                                ' With no filter every row is kept.
                                If OnlyRulesOfType Is Nothing OrElse OnlyRulesOfType.Length = 0 Then
                                    MyBase.Rows.Add(newRow)
                                Else
                                    _onlyRulesOfType = OnlyRulesOfType
                                    _useRegexForRuleTypes = UseRegex
                                    For Each strName As String In OnlyRulesOfType
                                        ' Regex mode matches anywhere in the provider name unless
                                        ' the pattern is anchored: the pattern OOF keeps a rule
                                        ' whose provider is MSFT:TDX OOF Rules. Plain mode needs
                                        ' the whole provider name to equal one entry, ignoring
                                        ' case. Exit For stops a row from being added twice when
                                        ' several entries match.
                                        If UseRegex AndAlso Regex.IsMatch(newRow(Tags.PR_RULE_PROVIDER.ToString("X")).value, strName, RegexOptions.IgnoreCase) Then
                                            MyBase.Rows.Add(newRow)
                                            Exit For
                                        ElseIf Not UseRegex AndAlso String.Equals(newRow(Tags.PR_RULE_PROVIDER.ToString("X")).value, strName, StringComparison.OrdinalIgnoreCase) Then
                                            MyBase.Rows.Add(newRow)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                        End Using
                    End If
                End Using
            End Using
        Else
            _lastError = objError
        End If
    End Sub
    ''' <summary>
    ''' The MAPI error from opening the rules table in the constructor, or the type's default value
    ''' if that open succeeded.
    ''' </summary>
    Public ReadOnly Property LastError() As MAPI33.Error
        Get
            Return _lastError
        End Get
    End Property
    Public ReadOnly Property HighestSequenceNumber() As Integer
        Get
            Return _highestSequenceNumber
        End Get
    End Property
    ''' <summary>
    ''' Answers for every rule read from the folder, filtered or not. Rules added later by NewRule
    ''' are not in this list.
    ''' </summary>
    Public Function ContainsRuleID(ByVal ID As Long) As Boolean
        Return _ruleIDs.Contains(ID)
    End Function
    Public Property ReplaceExistingRulesOnSave() As Boolean
        Get
            Return _replaceExistingRulesOnSave
        End Get
        Set(ByVal value As Boolean)
            _replaceExistingRulesOnSave = value
        End Set
    End Property
    ''' <summary>
    ''' Writes back to the folder the table was read from, appending by default.
    ''' </summary>
    Public Function SaveChanges(Optional ByVal Flags As FLAGS = FLAGS.APPEND, Optional ByRef Problems() As SaveRuleException = Nothing) As Boolean
        Return SaveChanges(_thatFolder, Flags, Problems)
    End Function
    ''' <summary>
    ''' Builds every ROWENTRY first, then submits them one per ModifyTable call, so a failing rule
    ''' is dropped without stopping the rest.
    ''' </summary>
    <Obsolete("This method is marked obsolete.  Should use the .Rules property setter to update a folder's rules.")> _
    Public Function SaveChanges(ByVal targetFolder As FolderClass, ByVal Flags As FLAGS, Optional ByRef Problems() As SaveRuleException = Nothing) As Boolean
        Dim RulesTable As New List(Of MAPI33.ROWENTRY)
        'step a: get the current history table (so that we can remove any rules that are deleted)
        Dim objHistoryTable As FolderClass.RuleHistoryTable
        Dim uHighestSequenceNumberInFolder As UInteger
        ' REPLACE starts from an empty history; otherwise the stored history is pruned in two
        ' passes before use.
        If Flags = FLAGS.REPLACE Then
            objHistoryTable = New FolderClass.RuleHistoryTable
        Else
            objHistoryTable = targetFolder.GetRuleHistoryTable
            ' The keys are copied first because removing entries while enumerating the live
            ' collection would break the enumeration.
            For Each ExistingRuleIDInHistoryTable As Long In New List(Of Long)(objHistoryTable.Keys)
                ' Drops mappings whose old id is no longer a rule in this table, meaning the rule
                ' was deleted here.
                If Not Me.ContainsRuleID(ExistingRuleIDInHistoryTable) Then
                    'this rule has been deleted!
                    objHistoryTable.Remove(ExistingRuleIDInHistoryTable)
                End If
            Next
            ' Collected first and removed after the loop, for the same enumeration reason.
            Dim arrKeysToRemove As New List(Of Long)
            For Each RuleInfo As KeyValuePair(Of Long, Long) In objHistoryTable
                ' Entries whose new id is gone from the folder are dropped.
                If Not targetFolder.Rules(_useRegexForRuleTypes, _onlyRulesOfType).ContainsRuleID(RuleInfo.Value) Then
                    arrKeysToRemove.Add(RuleInfo.Key)
                End If
            Next
            For Each key As Long In arrKeysToRemove
                objHistoryTable.Remove(key)
            Next
        End If
        'step b:
        For Each row As DataRow In CType(targetFolder.Rules(False), DataTable).Rows
            Dim objSeqNumber As UInteger = row(Tags.PR_RULE_SEQUENCE.ToString("X")).value
            If objSeqNumber > uHighestSequenceNumberInFolder Then
                uHighestSequenceNumberInFolder = objSeqNumber
            End If
        Next
        For Each row As DataRow In MyBase.Rows
            ' Any row carrying a RowError is skipped. This includes rows marked IsNew: by NewRule
            ' and DELETED: by DeleteRule, so this overload saves neither.
            If String.IsNullOrEmpty(row.RowError) Then
                Dim PropVals As New List(Of MAPI33.MapiTypes.Value)
                Dim objProviderName As Object = row(Tags.PR_RULE_PROVIDER.ToString("X")).value
                Dim flgRowFlags As RowEntry.FLAGS
                ' An id found in the history was re-added earlier under a new id. The row's
                ' PR_RULE_ID Value is therefore rewritten in place to that new id, and the rule is
                ' modified rather than added again.
                If Not row(Tags.PR_RULE_ID.ToString("X")).value Is Nothing AndAlso objHistoryTable.ContainsKey(row(Tags.PR_RULE_ID.ToString("X")).value) Then
                    row(Tags.PR_RULE_ID.ToString("X")).value = objHistoryTable.Item(row(Tags.PR_RULE_ID.ToString("X")).value)
                    flgRowFlags = RowEntry.FLAGS.ROW_MODIFY
                ElseIf Flags = FLAGS.APPEND OrElse Flags = FLAGS.REPLACE Then
                    'this is a new rule; add it to the history table
                    flgRowFlags = RowEntry.FLAGS.ROW_ADD
                    ' The mapped id is recorded as 0 because the store has not assigned one yet.
                    objHistoryTable.Add(row(Tags.PR_RULE_ID.ToString("X")).value, 0)
                Else
                    ' MODIFY sends the existing id so the store knows which rule to change.
                    If Not row(Tags.PR_RULE_ID.ToString("X")).value Is Nothing Then
                        PropVals.Add(Value.Create(Tags.PR_RULE_ID, row(Tags.PR_RULE_ID.ToString("X")).value))
                    End If
                    flgRowFlags = RowEntry.FLAGS.ROW_MODIFY
                End If
                If Not row(Tags.PR_RULE_SEQUENCE.ToString("X")).value Is Nothing Then
                    If flgRowFlags = RowEntry.FLAGS.ROW_ADD Then
                        'PR_RULE_SEQUENCE is ignored on ROW_ADD
                    Else
                        PropVals.Add(New MapiInt32(Tags.PR_RULE_SEQUENCE, row(Tags.PR_RULE_SEQUENCE.ToString("X")).value))
                    End If
                End If
                If Not String.IsNullOrEmpty(objProviderName) Then
                    PropVals.Add(New MapiString(Tags.PR_RULE_PROVIDER, objProviderName))
                End If
                If Not row(Tags.PR_RULE_STATE.ToString("X")).value Is Nothing Then
                    PropVals.Add(New MapiInt32(Tags.PR_RULE_STATE, row(Tags.PR_RULE_STATE.ToString("X")).value))
                End If
                If Not row(Tags.PR_RULE_USER_FLAGS.ToString("X")).value Is Nothing Then
                    PropVals.Add(New MapiInt32(Tags.PR_RULE_USER_FLAGS, row(Tags.PR_RULE_USER_FLAGS.ToString("X")).value))
                End If
                If Not row(Tags.PR_RULE_CONDITION.ToString("X")).value Is Nothing Then
                    PropVals.Add(New MapiRestriction(Tags.PR_RULE_CONDITION, row(Tags.PR_RULE_CONDITION.ToString("X")).value))
                End If
                If Not row(Tags.PR_RULE_ACTIONS.ToString("X")).value Is Nothing Then
                    PropVals.Add(New MapiActions(Tags.PR_RULE_ACTIONS, row(Tags.PR_RULE_ACTIONS.ToString("X")).value))
                End If
                ' Under Option Compare Text this test ignores case. For this provider the name,
                ' level and provider data are not sent, only the fields above.
                If Not String.IsNullOrEmpty(objProviderName) AndAlso objProviderName = "MSFT:TDX OOF Rules" Then
                    'trust what is in the table for this recipient...
                Else
                    If Not String.IsNullOrEmpty(row(Tags.PR_RULE_NAME.ToString("X")).value) Then
                        PropVals.Add(New MapiString(Tags.PR_RULE_NAME, row(Tags.PR_RULE_NAME.ToString("X")).value))
                    End If
                    If Not row(Tags.PR_RULE_LEVEL.ToString("X")).value Is Nothing Then
                        PropVals.Add(New MapiInt32(Tags.PR_RULE_LEVEL, row(Tags.PR_RULE_LEVEL.ToString("X")).value))
                    End If
                    ' Provider data is sent only when non-empty; a zero-length array is left out.
                    If Not row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")).value Is Nothing AndAlso row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")).value.length > 0 Then
                        PropVals.Add(Value.Create(Tags.PR_RULE_PROVIDER_DATA, row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")).value))
                    End If
                End If
                ' RowEntry is sized to the property count before its slots are filled.
                Dim entry As New RowEntry(flgRowFlags, PropVals.Count)
                For c As Integer = 0 To PropVals.Count - 1
                    entry.PropVals(c) = PropVals(c)
                Next
                RulesTable.Add(entry)
            End If
        Next
        Dim lngHResult As Integer
        Dim objMAPIIUnknown As IUnknown
        Dim flag As IMAPIProp.FLAGS = Nothing
        ' The rules table is opened again for writing. If that fails, nothing is submitted and
        ' Problems is left as passed in.
        lngHResult = targetFolder.thisFolder.OpenProperty(Tags.PR_RULES_TABLE, IExchangeModifyTable.IID, 0, flag, objMAPIIUnknown)
        If lngHResult = 0 Then
            Using objMAPIIUnknown
                Using objRules As IExchangeModifyTable = objMAPIIUnknown
                    Dim arrProblems As New List(Of SaveRuleException)
                    Dim arrSuccessfulModifyTable As New List(Of ROWENTRY)
                    ' Each entry is appended, submitted, then taken out again: on failure right
                    ' after the call, on success by the Remove below. Because the list starts
                    ' empty, every ModifyTable call carries exactly one row.
                    For Each r As ROWENTRY In RulesTable
                        Try
                            arrSuccessfulModifyTable.Add(r)
                            ' Under REPLACE the reconcile flag is used until one call succeeds.
                            ' Flags then becomes APPEND so later rows go with no flags; the change
                            ' stays local because Flags is ByVal.
                            If Flags = FLAGS.REPLACE Then
                                lngHResult = objRules.ModifyTable(IExchangeModifyTable.FLAGS.RECONCILE_ENTRIES, arrSuccessfulModifyTable.ToArray)
                                ' Any nonzero HRESULT converts to True and counts as failure.
                                If lngHResult Then
                                    'this row caused the modify table call to fail!
                                    arrSuccessfulModifyTable.RemoveAt(arrSuccessfulModifyTable.Count - 1)
                                Else
                                    'change the flag for all other entries...
                                    Flags = FLAGS.APPEND
                                End If
                            Else
                                lngHResult = objRules.ModifyTable(0, arrSuccessfulModifyTable.ToArray)
                                If lngHResult Then
                                    'this row caused the modify table call to fail!
                                    arrSuccessfulModifyTable.RemoveAt(arrSuccessfulModifyTable.Count - 1)
                                End If
                            End If
                            arrSuccessfulModifyTable.Remove(r)
                        Catch ex As Exception
                            ' The entry just appended is r, so removing the last item undoes it.
                            arrSuccessfulModifyTable.RemoveAt(arrSuccessfulModifyTable.Count - 1)
                            Try
                                ' The message carries the rule's PR_RULE_NAME when it is among the
                                ' entry's values as a MapiString. If reading it throws, a message
                                ' without a name is used instead.
                                arrProblems.Add(New SaveRuleException("Error Saving Rule: " & DirectCast(MAPI33.Helpers.[Property].FindProp(r.PropVals, Tags.PR_RULE_NAME), MAPI33.MapiTypes.MapiString).Value, ex))
                            Catch
                                arrProblems.Add(New SaveRuleException("Error Saving Rule: ", ex))
                            End Try
                        End Try
                    Next
                    ' Problems is only assigned when the rules table opened.
                    Problems = arrProblems.ToArray()
                    ' The folder's own SaveChanges runs after all entries, whatever their outcome.
                    targetFolder.SaveChanges()
                End Using
            End Using
        End If
    End Function
    ''' <summary>
    ''' Writes a RulesTable's RuleItemClass rows to TargetFolder, one rule per ModifyTable call.
    ''' Failures go into Problems, and the rules written go into SuccessfulRules as name [provider].
    ''' New rules are added with a marker sequence so their assigned id can be found and recorded in
    ''' the folder's history table.
    ''' </summary>
    Friend Shared Sub SaveRulesOnFolder(ByVal TargetFolder As FolderClass, ByVal Rules As RulesTable, Optional ByRef Problems() As SaveRuleException = Nothing, Optional ByRef SuccessfulRules() As String = Nothing)
        Dim objOriginalRules As RulesTable = TargetFolder.Rules  'should get all the rules
        Dim objHistoryTable As FolderClass.RuleHistoryTable
        ' Replacing starts from an empty history. Otherwise mappings are pruned whose old id is
        ' not in Rules, or whose new id is no longer among the folder's rules.
        If Rules.ReplaceExistingRulesOnSave Then
            objHistoryTable = New FolderClass.RuleHistoryTable
        Else
            objHistoryTable = TargetFolder.GetRuleHistoryTable
            ' Keys are copied so entries can be removed while looping.
            For Each intRuleID As Long In New List(Of Long)(objHistoryTable.Keys)
                If Not Rules.ContainsRuleID(intRuleID) Then
                    objHistoryTable.Remove(intRuleID)
                End If
            Next
            Dim arrKeysToRemove As New List(Of Long)
            For Each RuleInfo As KeyValuePair(Of Long, Long) In objHistoryTable
                ' Checked against the folder's rules as loaded once above, not reloaded per entry.
                If Not objOriginalRules.ContainsRuleID(RuleInfo.Value) Then
                    arrKeysToRemove.Add(RuleInfo.Key)
                End If
            Next
            For Each key As Long In arrKeysToRemove
                objHistoryTable.Remove(key)
            Next
        End If
        'step b:
        Dim uHighestSequenceNumberInFolder As Integer = objOriginalRules.HighestSequenceNumber
        ' Becomes True after the first successful reconcile and stays so; from then on every rule
        ' takes the add/modify path below. A failed reconcile leaves it False, so the next rule
        ' tries the reconcile again.
        Dim boolSuccessLastTime As Boolean
        Dim lngHResult As MAPI33.Error
        Dim objMAPIIUnknown As IUnknown
        Dim flag As IMAPIProp.FLAGS = Nothing
        lngHResult = TargetFolder.thisFolder.OpenProperty(Tags.PR_RULES_TABLE, IExchangeModifyTable.IID, 0, flag, objMAPIIUnknown)
        ' Despite its name, it collects the rules that were written, as name [provider], and
        ' becomes SuccessfulRules.
        Dim arrProblemRules As New List(Of String)
        If lngHResult = MAPI33.Error.SUCCESS Then
            Using objMAPIIUnknown
                Using objRules As IExchangeModifyTable = objMAPIIUnknown
                    Dim arrProblems As New List(Of SaveRuleException)
                    ' Loaded rows come first, then any added through AddItem. Each r is turned
                    ' into a RowEntry or RowEntry() by the widening operators when passed to
                    ' ModifyTable.
                    For Each r As RuleItemClass In Rules.rows
                        Try
                            If (Rules.ReplaceExistingRulesOnSave AndAlso Not boolSuccessLastTime) Then
                                r.SaveType = 1
                                ' The rule goes in as ROW_ADD with the reconcile flag.
                                lngHResult = objRules.ModifyTable(IExchangeModifyTable.FLAGS.RECONCILE_ENTRIES, r)
                                If lngHResult = 0 Then
                                    arrProblemRules.Add(r.PR_RULE_NAME & " [" & r.PR_RULE_PROVIDER & "]")
                                    boolSuccessLastTime = True
                                    'now the table history table...
                                    Try
                                        Dim objTable As IMAPITable
                                        ' After the reconcile the table is read back in batches of
                                        ' 20, with only the id and sequence columns. The id in the
                                        ' first row of each batch is recorded against r's old id.
                                        ' Any failure in this read-back is swallowed, and the rule
                                        ' still counts as written.
                                        lngHResult = objRules.GetTable(objTable)
                                        If lngHResult = 0 Then
                                            Using tbl As IMAPITable = objTable
                                                tbl.SetColumns(New MAPI33.Tags() {MAPI33.Tags.PR_RULE_ID, MAPI33.Tags.PR_RULE_SEQUENCE}, 0)
                                                Dim values As MAPI33.MapiTypes.Value(,) = Nothing
                                                Dim lngNewRuleID As Long

                                                lngHResult = tbl.QueryRows(20, 0, values)
                                                ' The loop ends on a failed query or an empty batch
                                                ' (upper bound -1).
                                                Do While lngHResult = MAPI33.Error.SUCCESS AndAlso values.GetUpperBound(0) >= 0
                                                    Dim uRow As Integer = values.GetUpperBound(0)
                                                    For i As Integer = 0 To uRow
                                                        lngNewRuleID = Utility.GetLong(values(i, 0))
                                                        objHistoryTable.Add(r.PR_RULE_ID, lngNewRuleID)
                                                        ' Exit For leaves after the first row of the batch.
                                                        Exit For
                                                    Next
                                                    lngHResult = tbl.QueryRows(20, 0, values)
                                                Loop
                                            End Using
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Else
                                    ' The HRESULT appears as eight hex digits followed by the
                                    ' enum's name. boolSuccessLastTime stays False.
                                    arrProblems.Add(New SaveRuleException("Could not save the rule, " & r.PR_RULE_NAME & ", using ModifyTable - HRESULT=[0x" & CInt(lngHResult).ToString("X8") & "]; " & lngHResult.ToString))
                                End If
                            Else
                                ' SaveType is chosen here: rows from NewRule, and every rule that
                                ' follows a replacing reconcile, are added; ids still in the folder
                                ' are modified, and ids reached through the history are modified
                                ' under the mapped id.
                                If r.IsNew OrElse (Rules.ReplaceExistingRulesOnSave AndAlso r.SaveType <> RowEntry.FLAGS.ROW_REMOVE) Then
                                    r.SaveType = 1 'ROW_ADD
                                ElseIf objOriginalRules.ContainsRuleID(r.PR_RULE_ID) Then
                                    ' Only a SaveType still at 0 becomes ROW_MODIFY. A ROW_REMOVE
                                    ' set by DeleteRule is kept, so that rule is deleted by its
                                    ' id.
                                    If r.SaveType = 0 Then
                                        r.SaveType = 2  'ROW_MODIFY
                                    End If
                                ElseIf objHistoryTable.ContainsKey(r.PR_RULE_ID) AndAlso objOriginalRules.ContainsRuleID(objHistoryTable(r.PR_RULE_ID)) Then
                                    r.SaveType = 2  'ROW_MODIFY
                                    r.PR_RULE_ID = objHistoryTable(r.PR_RULE_ID)
                                Else
                                    ' Neither the id nor a mapping for it is in the folder, so the
                                    ' rule is added again.
                                    r.SaveType = 1
                                End If
                                If r.SaveType = 1 Then
                                    'This is a new rule; we need to get a valid sequence number...
                                    Dim iSequence As Integer = r.PR_RULE_SEQUENCE
                                    r.PR_RULE_SEQUENCE = Integer.MaxValue
                                    Dim tmp() As ROWENTRY = r
                                    lngHResult = objRules.ModifyTable(0, tmp)
                                    If lngHResult = 0 Then
                                        'now get the rule id...
                                        Dim objTable As IMAPITable
                                        lngHResult = objRules.GetTable(objTable)
                                        If lngHResult = 0 Then
                                            ' Counted as written before the sequence is restored;
                                            ' removed again below if that modify fails.
                                            arrProblemRules.Add(r.PR_RULE_NAME & " [" & r.PR_RULE_PROVIDER & "]")
                                            Using tbl As IMAPITable = objTable
                                                tbl.SetColumns(New MAPI33.Tags() {MAPI33.Tags.PR_RULE_ID, MAPI33.Tags.PR_RULE_SEQUENCE}, 0)
                                                Dim values As MAPI33.MapiTypes.Value(,) = Nothing
                                                lngHResult = tbl.QueryRows(20, 0, values)
                                                Do While lngHResult = MAPI33.Error.SUCCESS AndAlso values.GetUpperBound(0) >= 0
                                                    Dim uRow As Integer = values.GetUpperBound(0)
                                                    For i As Integer = 0 To uRow
                                                        ' Column 1 is PR_RULE_SEQUENCE because SetColumns
                                                        ' put the id first.
                                                        If CType(values(i, 1), MapiTypes.MapiInt32).Value = Integer.MaxValue Then
                                                            r.SaveType = 2  'ROW_MODIFY
                                                            r.PR_RULE_SEQUENCE = iSequence
                                                            Dim lngNewRuleID As Long = Utility.GetLong(values(i, 0))
                                                            ' A rule from NewRule has no earlier id to map, so
                                                            ' only existing rules get a history entry from old
                                                            ' id to new id.
                                                            If Not r.IsNew Then
                                                                objHistoryTable.Add(r.PR_RULE_ID, lngNewRuleID)
                                                            End If
                                                            ' The row now carries the store's id, so the modify
                                                            ' below targets the rule just added.
                                                            r.PR_RULE_ID = lngNewRuleID
                                                            Dim prevValue As Boolean = r.UpdateSequenceNumberOnModify
                                                            ' The ROW_MODIFY conversion sends the sequence only
                                                            ' while this flag is set; the caller's setting is
                                                            ' restored after the call.
                                                            r.UpdateSequenceNumberOnModify = True
                                                            lngHResult = objRules.ModifyTable(0, r)
                                                            r.UpdateSequenceNumberOnModify = prevValue
                                                            If lngHResult <> MAPI33.Error.SUCCESS Then
                                                                arrProblemRules.RemoveAt(arrProblemRules.Count - 1)
                                                                arrProblems.Add(New SaveRuleException("Could not set the sequence of the rule, " & r.PR_RULE_NAME & ", using ModifyTable - HRESULT=[0x" & CInt(lngHResult).ToString("X8") & "]; " & lngHResult.ToString))
                                                            End If
                                                            Exit For
                                                        End If
                                                    Next
                                                    lngHResult = tbl.QueryRows(20, 0, values)
                                                Loop
                                            End Using
                                        End If
                                    Else
                                        arrProblems.Add(New SaveRuleException("Could not save the rule, " & r.PR_RULE_NAME & ", using ModifyTable - HRESULT=[0x" & CUInt(lngHResult).ToString("X8") & "]; " & lngHResult.ToString))
                                    End If
                                Else
                                    ' ROW_MODIFY or ROW_REMOVE goes straight to ModifyTable, with
                                    ' no read-back.
                                    lngHResult = objRules.ModifyTable(0, r)
                                    If lngHResult = MAPI33.Error.SUCCESS Then
                                        arrProblemRules.Add(r.PR_RULE_NAME & " [" & r.PR_RULE_PROVIDER & "]")
                                    Else
                                        arrProblems.Add(New SaveRuleException("Could not save the rule, " & r.PR_RULE_NAME & ", using ModifyTable - HRESULT=[0x" & CUInt(lngHResult).ToString("X8") & "]; " & lngHResult.ToString))
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Reading PR_RULE_NAME can itself throw, for example when the cell
                            ' holds DBNull, so a message without the name is the fallback.
                            Try
                                arrProblems.Add(New SaveRuleException("Error Saving Rule: " & r.PR_RULE_NAME, ex))
                            Catch
                                arrProblems.Add(New SaveRuleException("Error Saving Rule: ", ex))
                            End Try
                        End Try
                    Next
                    Problems = arrProblems.ToArray()
                    ' The history is written back only when it has at least one mapping; a nonzero
                    ' Count converts to True.
                    If objHistoryTable.Count Then
                        TargetFolder.SetRuleHistoryTable(objHistoryTable)
                    End If
                End Using
            End Using
        Else
            ' The only problem reported is the failed open; no rule is submitted.
            Problems = New SaveRuleException() {New SaveRuleException("Could not open the rules table - HRESULT=[0x" & CInt(lngHResult).ToString("X8") & "]; " & lngHResult.ToString)}
        End If
        ' The folder is saved even when the rules table could not be opened. In that case Problems
        ' holds the single open failure.
        TargetFolder.SaveChanges()
        ' SuccessfulRules is assigned on every path and is empty when the open failed.
        SuccessfulRules = arrProblemRules.ToArray
    End Sub
#End Region
#Region " Column Definitions For Easy Table "
    ''' <summary>
    ''' Wrapper over the DataRows, reused until NewRule marks it out of date.
    ''' </summary>
    Private _rows As RulesItemCollection
    Private _ruleCollectionModified As Boolean
    ''' <summary>
    ''' The same collection is returned until NewRule sets _ruleCollectionModified, so the same
    ''' RuleItemClass objects keep their SaveType. A rebuild wraps every row afresh and keeps only
    ''' what lives in the DataRow: the values and the IsNew:/DELETED: markers.
    ''' </summary>
    Public ReadOnly Property rows() As RulesItemCollection
        Get
            If _rows Is Nothing OrElse _ruleCollectionModified Then
                _rows = New RulesItemCollection(MyBase.Rows)
            End If
            _ruleCollectionModified = False
            Return _rows
        End Get
    End Property
    ''' <summary>
    ''' Read-only view of the rows as RuleItemClass, enumerable and indexable by position or by rule
    ''' id.
    ''' </summary>
    Public Class RulesItemCollection
        Inherits System.Data.InternalDataCollectionBase
        ''' <summary>
        ''' Rule ids in row order, skipping rows whose id cell is DBNull.
        ''' </summary>
        Private index_ID As New List(Of Long)
        ''' <summary>
        ''' Items from AddItem. They are enumerated after the loaded rows but are neither counted by
        ''' Count nor reachable through either indexer.
        ''' </summary>
        Private ReadOnly newItems As New List(Of RuleItemClass)
        Private ReadOnly list As New List(Of RuleItemClass)
        Friend Sub New(ByVal rows As DataRowCollection)
            For Each dr As DataRow In rows
                list.Add(New RuleItemClass(dr))
                If Not dr(Tags.PR_RULE_ID.ToString("X")) Is DBNull.Value Then
                    index_ID.Add(dr(Tags.PR_RULE_ID.ToString("X")).value)
                End If
            Next
        End Sub
        Friend Sub AddItem(ByVal item As RuleItemClass)
            newItems.Add(item)
        End Sub
        ''' <summary>
        ''' Counts only loaded rows, not newItems.
        ''' </summary>
        Public Overrides ReadOnly Property Count() As Integer
            Get
                Return list.Count
            End Get
        End Property
        Public Overrides Function GetEnumerator() As System.Collections.IEnumerator
            Return New RuleEnumerator(Me)
        End Function
        Private Class RuleEnumerator
            Implements System.Collections.IEnumerator
            Private _rules As List(Of RuleItemClass)
            Private _currentItem As Integer = -1
            Private _coll As RulesItemCollection
            Public Sub New(ByVal coll As RulesItemCollection)
                _rules = coll.list
                _coll = coll
            End Sub
            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                Get
                    ' Positions past the loaded rows index into newItems: with 3 loaded rows and 2
                    ' added items, position 4 returns newItems(1).
                    If _currentItem >= _rules.Count Then
                        Return _coll.newItems(_currentItem - _rules.Count)
                    ElseIf _currentItem < 0 Then
                        ' Before the first MoveNext, or after Reset, Current is Nothing.
                        Return Nothing
                    Else
                        Return _rules(_currentItem)
                    End If
                End Get
            End Property
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                ' Advances while a next item exists; with 3 loaded and 2 added items, the last
                ' True call reaches position 4.
                If _currentItem < _rules.Count + _coll.newItems.Count - 1 Then
                    _currentItem += 1
                    Return True
                Else
                    Return False
                End If
            End Function
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                _currentItem = -1
            End Sub
        End Class
        ''' <summary>
        ''' Looks up by rule id through index_ID, whose positions match list only while every row
        ''' has an id. An unknown id gives index -1, and the List indexer throws
        ''' ArgumentOutOfRangeException. Pass a Long, as in 12L, because an Integer argument selects
        ''' the positional overload.
        ''' </summary>
        Default Public ReadOnly Property Rule(ByVal RuleID As Long) As RuleItemClass
            Get
                Return list(index_ID.IndexOf(RuleID))
            End Get
        End Property
        Default Public ReadOnly Property Rule(ByVal index As Integer) As RuleItemClass
            Get
                Return list(index)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Typed access to one DataRow. The row's RowError text holds the IsNew: and DELETED: markers,
    ''' so a fresh wrapper over the same row recovers IsNew and ROW_REMOVE.
    ''' </summary>
    Public Class RuleItemClass
        Private _row As DataRow
        Friend _isNew As Boolean
        ''' <summary>
        ''' 0 means undecided. SaveRulesOnFolder sets 1 (ROW_ADD) or 2 (ROW_MODIFY), and DeleteRule
        ''' sets ROW_REMOVE.
        ''' </summary>
        Public SaveType As RowEntry.FLAGS = 0
        ''' <summary>
        ''' When True, the ROW_MODIFY conversion also sends PR_RULE_SEQUENCE.
        ''' </summary>
        Public UpdateSequenceNumberOnModify As Boolean
        Friend Sub New(ByVal row As DataRow)
            _row = row
            ' Both marker tests are String = comparisons and so ignore case under Option Compare
            ' Text.
            _isNew = (_row.RowError = "IsNew:")
            If _row.RowError = "DELETED:" Then SaveType = RowEntry.FLAGS.ROW_REMOVE
        End Sub
        Public ReadOnly Property IsNew() As Boolean
            Get
                Return _isNew
            End Get
        End Property
        ''' <summary>
        ''' Builds the entry ModifyTable needs from SaveType. With SaveType 0 no branch runs and
        ''' Nothing is returned, so SaveType must be set first.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal value As RuleItemClass) As RowEntry
            Dim row As RowEntry
            If value.SaveType = RowEntry.FLAGS.ROW_ADD Then
                Dim PropVals As New List(Of MAPI33.MapiTypes.Value)
                ' ROW_ADD sends every cell that holds a MAPI33 Value; DBNull cells fail the TypeOf
                ' test and are left out.
                For Each val As Object In value._row.ItemArray
                    If TypeOf val Is MAPI33.MapiTypes.Value Then
                        Dim objValue As MAPI33.MapiTypes.Value = val
                        'skip any PR_RULE_ID and PR_INSTANCE_KEY
                        If objValue.PropTag <> Tags.PR_RULE_ID AndAlso objValue.PropTag <> Tags.PR_INSTANCE_KEY Then
                            Dim blnCheck As Boolean = True
                            ' Select Case True runs the first Case that is True. The empty Cases
                            ' drop blank strings, Nothing actions or restrictions, and null or
                            ' zero-length binaries; only Case Else keeps the value.
                            Select Case blnCheck
                                Case TypeOf (objValue) Is MapiTypes.MapiString AndAlso String.IsNullOrEmpty(CType(objValue, MapiTypes.MapiString).Value)

                                Case TypeOf (objValue) Is MapiTypes.MapiUnicode AndAlso String.IsNullOrEmpty(CType(objValue, MapiTypes.MapiUnicode).Value)

                                Case TypeOf (objValue) Is MapiTypes.MapiActions AndAlso CType(objValue, MapiTypes.MapiActions).Value Is Nothing

                                Case TypeOf (objValue) Is MapiTypes.MapiRestriction AndAlso CType(objValue, MapiTypes.MapiRestriction).Value Is Nothing

                                Case TypeOf (objValue) Is MapiTypes.MapiBinary AndAlso (CType(objValue, MapiTypes.MapiBinary).Value Is Nothing OrElse CType(objValue, MapiTypes.MapiBinary).Value.Length = 0)

                                Case Else
                                    PropVals.Add(objValue)
                            End Select
                        End If
                    End If
                Next
                row = New RowEntry(value.SaveType, PropVals.Count)
                row.PropVals = PropVals.ToArray
            ElseIf value.SaveType = RowEntry.FLAGS.ROW_MODIFY Then
                Dim PropVals As New List(Of MAPI33.MapiTypes.Value)
                ' ROW_MODIFY sends a fixed set: id, actions, condition, level, state and user
                ' flags, never name, provider or provider data. Each of these cells must hold a
                ' Value, because CType on a DBNull cell throws InvalidCastException.
                PropVals.Add(CType(value._row(Tags.PR_RULE_ID.ToString("X")), MapiTypes.Value))
                PropVals.Add(CType(value._row(Tags.PR_RULE_ACTIONS.ToString("X")), MapiTypes.Value))
                PropVals.Add(CType(value._row(Tags.PR_RULE_CONDITION.ToString("X")), MapiTypes.Value))
                PropVals.Add(CType(value._row(Tags.PR_RULE_LEVEL.ToString("X")), MapiTypes.Value))
                PropVals.Add(CType(value._row(Tags.PR_RULE_STATE.ToString("X")), MapiTypes.Value))
                PropVals.Add(CType(value._row(Tags.PR_RULE_USER_FLAGS.ToString("X")), MapiTypes.Value))
                If value.UpdateSequenceNumberOnModify Then
                    PropVals.Add(CType(value._row(Tags.PR_RULE_SEQUENCE.ToString("X")), MapiTypes.Value))
                End If
                row = New RowEntry(RowEntry.FLAGS.ROW_MODIFY, PropVals.Count)
                row.PropVals = PropVals.ToArray
            ElseIf value.SaveType = RowEntry.FLAGS.ROW_REMOVE Then
                ' ROW_REMOVE needs only the rule id.
                row = New RowEntry(value.SaveType, 1)
                row.PropVals(0) = CType(value._row(Tags.PR_RULE_ID.ToString("X")), MapiTypes.Value)
            End If
            Return row
        End Operator
        ''' <summary>
        ''' Lets a single rule be passed where ModifyTable takes an array.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal value As RuleItemClass) As RowEntry()
            Return New RowEntry() {value}
        End Operator
        ''' <summary>
        ''' Marks RowError as well as SaveType, so the mark survives a rebuild of rows. Nothing is
        ''' sent until a save runs.
        ''' </summary>
        Public Function DeleteRule() As Boolean
            'no return...
            _row.RowError = "DELETED:"
            SaveType = RowEntry.FLAGS.ROW_REMOVE
        End Function
        ''' <summary>
        ''' Each property reads its cell's Value late-bound, so reading a DBNull cell throws.
        ''' Setting a DBNull cell creates a new Value with the matching tag; otherwise the existing
        ''' Value is changed in place.
        ''' </summary>
        Public Property PR_RULE_ID() As Long
            Get
                Return _row(Tags.PR_RULE_ID.ToString("X")).value
            End Get
            Set(ByVal value As Long)
                If _row(Tags.PR_RULE_ID.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_ID.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_ID, value)
                Else
                    _row(Tags.PR_RULE_ID.ToString("X")).value = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' SaveRulesOnFolder sets this to Integer.MaxValue and back while adding a rule.
        ''' </summary>
        Public Property PR_RULE_SEQUENCE() As Integer
            Get
                Return _row(Tags.PR_RULE_SEQUENCE.ToString("X")).value
            End Get
            Set(ByVal value As Integer)
                If _row(Tags.PR_RULE_SEQUENCE.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_SEQUENCE.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_SEQUENCE, value)
                Else
                    _row(Tags.PR_RULE_SEQUENCE.ToString("X")).value = value
                End If
            End Set
        End Property
        Public Property PR_RULE_STATE() As Integer
            Get
                Return _row(Tags.PR_RULE_STATE.ToString("X")).value
            End Get
            Set(ByVal value As Integer)
                If _row(Tags.PR_RULE_STATE.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_STATE.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_STATE, value)
                Else
                    _row(Tags.PR_RULE_STATE.ToString("X")).value = value
                End If
            End Set
        End Property
        Public Property PR_RULE_USER_FLAGS() As Integer
            Get
                Return _row(Tags.PR_RULE_USER_FLAGS.ToString("X")).value
            End Get
            Set(ByVal value As Integer)
                If _row(Tags.PR_RULE_USER_FLAGS.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_USER_FLAGS.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_USER_FLAGS, value)
                Else
                    _row(Tags.PR_RULE_USER_FLAGS.ToString("X")).value = value
                End If
            End Set
        End Property
        Public Property PR_RULE_CONDITION() As MapiRestrictions.Restriction
            Get
                Return _row(Tags.PR_RULE_CONDITION.ToString("X")).value
            End Get
            Set(ByVal value As MapiRestrictions.Restriction)
                If _row(Tags.PR_RULE_CONDITION.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_CONDITION.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_CONDITION, value)
                Else
                    _row(Tags.PR_RULE_CONDITION.ToString("X")).value = value
                End If
            End Set
        End Property
        Public Property PR_RULE_ACTIONS() As MapiRuleActions.Actions
            Get
                Return _row(Tags.PR_RULE_ACTIONS.ToString("X")).value
            End Get
            Set(ByVal value As MapiRuleActions.Actions)
                If _row(Tags.PR_RULE_ACTIONS.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_ACTIONS.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_ACTIONS, value)
                Else
                    _row(Tags.PR_RULE_ACTIONS.ToString("X")).value = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The provider name is the field the constructor's filter tests.
        ''' </summary>
        Public Property PR_RULE_PROVIDER() As String
            Get
                Return _row(Tags.PR_RULE_PROVIDER.ToString("X")).value
            End Get
            Set(ByVal value As String)
                If _row(Tags.PR_RULE_PROVIDER.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_PROVIDER.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_PROVIDER, value)
                Else
                    _row(Tags.PR_RULE_PROVIDER.ToString("X")).value = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Used in problem messages and in SuccessfulRules; the ROW_MODIFY conversion does not send
        ''' it.
        ''' </summary>
        Public Property PR_RULE_NAME() As String
            Get
                Return _row(Tags.PR_RULE_NAME.ToString("X")).value
            End Get
            Set(ByVal value As String)
                If _row(Tags.PR_RULE_NAME.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_NAME.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_NAME, value)
                Else
                    _row(Tags.PR_RULE_NAME.ToString("X")).value = value
                End If
            End Set
        End Property
        Public Property PR_RULE_LEVEL() As Integer
            Get
                Return _row(Tags.PR_RULE_LEVEL.ToString("X")).value
            End Get
            Set(ByVal value As Integer)
                If _row(Tags.PR_RULE_LEVEL.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_LEVEL.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_LEVEL, value)
                Else
                    _row(Tags.PR_RULE_LEVEL.ToString("X")).value = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' A zero-length array is left out when the rule is added.
        ''' </summary>
        Public Property PR_RULE_PROVIDER_DATA() As Byte()
            Get
                Return _row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")).value
            End Get
            Set(ByVal value() As Byte)
                If _row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")) Is DBNull.Value Then
                    _row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")) = MAPI33.MapiTypes.Value.Create(Tags.PR_RULE_PROVIDER_DATA, value)
                Else
                    _row(Tags.PR_RULE_PROVIDER_DATA.ToString("X")).value = value
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Adds an empty row to the table and returns a wrapper for it; its values are filled in
    ''' through the properties before saving.
    ''' </summary>
    Public Function NewRule() As RuleItemClass
        'should add a row to the Rows datatable...
        Dim dr As DataRow = NewRow
        MyBase.Rows.Add(dr)
        ' The marker makes the older SaveChanges skip this row. It also lets RuleItemClass report
        ' IsNew, so SaveRulesOnFolder sends the row as ROW_ADD.
        dr.RowError = "IsNew:"
        Dim obj As New RuleItemClass(dr)
        obj._isNew = True
        ' Forces rows to rebuild on next access, so the new row appears among the loaded rows. The
        ' object returned here is not the one rows hands out after that rebuild.
        _ruleCollectionModified = True
        Return obj
    End Function
#End Region
#Region " Enumeration Definitions "
    ''' <summary>
    ''' REPLACE is 0, so an unset FLAGS value means REPLACE.
    ''' </summary>
    Public Enum FLAGS
        ''' <summary>
        ''' Starts from an empty history and submits with the reconcile flag until one call
        ''' succeeds.
        ''' </summary>
        REPLACE = 0
        ''' <summary>
        ''' Keeps the history; rules without a mapping are sent as ROW_MODIFY with their id.
        ''' </summary>
        MODIFY = 1
        ''' <summary>
        ''' Keeps the history; rules without a mapping are added.
        ''' </summary>
        APPEND = 2
    End Enum
#End Region
End Class
End Namespace
