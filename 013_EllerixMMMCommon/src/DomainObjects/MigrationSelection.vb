' Pairs one source mailbox recipient with its matched target recipient and migration state, and
' turns that pairing into rows of UltraListView subitems for several grid views (mail-store
' assignment, matched, package, pending, unmatched, source). A selection is built either from a
' late-bound directory helper object or from an Exchange 5.5 directory entry; every constructor
' first calls SetupClass so the source, target and state objects are never Nothing. The view
' methods only read the shared recipient and state fields, except DoMailStoreAssignmentView, which
' can reset an Assigned selection with no target server back to Unassigned. GetParameterValues
' renders selected property values as one quoted argument string for script parameters.
Imports Ellerix.ScriptCommon
Imports System.DirectoryServices
Imports System.Text
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.MSOL

Namespace DomainObjects

    ''' <summary>
    ''' Formatter-based serialization copies every field, so the source, target and migrated-state
    ''' types held here must also be serializable.
    ''' </summary>
    <Serializable()> _
    Public Class MigrationSelection
        ''' <summary>
        ''' Every selection starts Unassigned; the views treat Reprovision, Merge and Assigned
        ''' differently, so this default decides which target fields a fresh selection shows.
        ''' </summary>
        Private _MailboxMergeState As EnumAndConstant.MailboxState = Ellerix.MMMCommon.EnumAndConstant.MailboxState.Unassigned
        Private _matched As Boolean
        ''' <summary>
        ''' Backing field for FailedOnceDueToTargetLimits; the class only stores the flag and never
        ''' reads it itself.
        ''' </summary>
        Private _FaliedOnceDueToTargetLimits As Boolean = False
        Private _MigratedState As MigratedState
        ''' <summary>
        ''' Exposed through the TargetRecipient property; the views read both its normal and its
        ''' Reprovision-prefixed server, store and storage-group fields.
        ''' </summary>
        Private _TargetMatchedRecipient As TargetRecipient
        Private _SourceRecipient As SourceRecipient
        ''' <summary>
        ''' Public field with no logic attached; nothing in this class assigns it, so it stays 0
        ''' unless a caller sets it.
        ''' </summary>
        Public SelectionID As Integer

        Public Property FailedOnceDueToTargetLimits() As Boolean
            Get
                Return _FaliedOnceDueToTargetLimits
            End Get
            Set(ByVal value As Boolean)
                _FaliedOnceDueToTargetLimits = value
            End Set
        End Property
        ''' <summary>
        ''' Builds 13 subitems (indexes 0 to 12) for the mail-store assignment grid: source columns,
        ''' target server/store columns, the state name in column 9 and Office 365 license
        ''' information in column 12. Every subitem is created first, so a column the logic skips
        ''' still exists with no value.
        ''' </summary>
        Public Function DoMailStoreAssignmentView() As Array
            Dim TempListViewSubItems(12) As UltraListViewSubItem
            For J As Integer = 0 To 12 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
            Next
            ' A Reprovision selection shows the separate reprovision placement; every other state
            ' shows the normal target placement in the same columns 5 to 8.
            If _MailboxMergeState = EnumAndConstant.MailboxState.Reprovision Then
                TempListViewSubItems(6).Value = _TargetMatchedRecipient.TargetReprovisionServerName
                TempListViewSubItems(5).Value = _TargetMatchedRecipient.TargetReprovisionMailStoreDN
                TempListViewSubItems(8).Value = _TargetMatchedRecipient.TargetReprovisionStorageGroup
                TempListViewSubItems(7).Value = _TargetMatchedRecipient.TargetReprovisionMailStore
            Else
                TempListViewSubItems(6).Value = _TargetMatchedRecipient.TargetServerName
                TempListViewSubItems(5).Value = _TargetMatchedRecipient.TargetMailStoreDN
                TempListViewSubItems(8).Value = _TargetMatchedRecipient.TargetStorageGroup
                TempListViewSubItems(7).Value = _TargetMatchedRecipient.TargetMailStore
            End If
            TempListViewSubItems(0).Value = _SourceRecipient.SourceServerName
            TempListViewSubItems(2).Value = _SourceRecipient.Department
            TempListViewSubItems(3).Value = _SourceRecipient.ManagerDisplayName
            TempListViewSubItems(4).Value = _SourceRecipient.Office
            TempListViewSubItems(1).Value = _SourceRecipient.DN
            TempListViewSubItems(10).Value = SourceRecipient.ISVIPUser
            TempListViewSubItems(11).Value = SourceRecipient.SourceMailStore
            ' Assigned with no target server is treated as not really assigned. This changes the
            ' selection itself: the state becomes Unassigned and the target store fields are
            ' blanked, so later calls to other views and to MailboxMergeState see Unassigned too.
            If _MailboxMergeState = Ellerix.MMMCommon.EnumAndConstant.MailboxState.Assigned AndAlso _TargetMatchedRecipient.TargetServerName = String.Empty Then
                _MailboxMergeState = Ellerix.MMMCommon.EnumAndConstant.MailboxState.Unassigned
                _TargetMatchedRecipient.TargetServerName = String.Empty
                _TargetMatchedRecipient.TargetMailStoreDN = String.Empty
                _TargetMatchedRecipient.TargetMailStore = String.Empty
                _TargetMatchedRecipient.TargetStorageGroup = String.Empty
                ' Enum.GetName gives the member name as text, so column 9 shows the state name
                ' rather than its numeric value.
                TempListViewSubItems(9).Value = [Enum].GetName(GetType(EnumAndConstant.MailboxState), EnumAndConstant.MailboxState.Unassigned)
                ' Columns 5 to 8 were already filled above from the target fields; they are
                ' overwritten here so the row matches the reset state.
                TempListViewSubItems(6).Value = String.Empty
                TempListViewSubItems(5).Value = String.Empty
                TempListViewSubItems(8).Value = String.Empty
                TempListViewSubItems(7).Value = String.Empty
            Else
                TempListViewSubItems(9).Value = [Enum].GetName(GetType(EnumAndConstant.MailboxState), _MailboxMergeState)
            End If
            ' Column 12 is only meaningful for an Office 365 target. For other states of an Office
            ' 365 target (for example Unassigned or Reprovision) no branch sets it, so the subitem
            ' keeps no value.
            If _TargetMatchedRecipient.IsOffice365Based = True Then
                If _MailboxMergeState = EnumAndConstant.MailboxState.Merge Then
                    ' AdditionalProperties is probed by key before each Item lookup; a missing key
                    ' falls through to the "Unknown" text.
                    If _TargetMatchedRecipient.AdditionalProperties.ContainsKey("MsOLMailbox") Then
                        Dim O365Mailbox As Office365Mailbox = _TargetMatchedRecipient.AdditionalProperties.Item("MsOLMailbox")
                        ' Not (Not aux AndAlso Not resource) reduces to aux OrElse resource.
                        ' Example: aux False, resource False, shared True still takes this branch
                        ' and shows the recipient type wrapped in braces; only a plain non-shared
                        ' user mailbox goes on to the license search.
                        If Not (Not O365Mailbox.IsAuxMailbox AndAlso Not O365Mailbox.IsResource) OrElse O365Mailbox.IsShared = True Then
                            TempListViewSubItems(12).Value = "{" & O365Mailbox.RecipientTypeDetails & "}"
                        Else
                            If _TargetMatchedRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                If _TargetMatchedRecipient.AdditionalProperties.Item("MsolUserData").licenses IsNot Nothing Then
                                    ' Searches the licenses for a service plan that is provisioned
                                    ' and whose service type starts with "exchange" (ignoring
                                    ' case). Exit For leaves only the service-plan loop, so a
                                    ' later license with a matching plan replaces the value, and
                                    ' if none matches column 12 stays without a value.
                                    For Each LicOption As MSOLicense In _TargetMatchedRecipient.AdditionalProperties.Item("MsolUserData").licenses
                                        For Each ServPlan As MSOLServiceStatus In LicOption.ServiceStatus
                                            ' Lowercasing before comparing makes the provisioning
                                            ' status match whatever its casing.
                                            If ServPlan.ProvisioningStatus.ToLower = "success" Then
                                                If ServPlan.serviceplan.ServiceType.StartsWith("exchange", StringComparison.OrdinalIgnoreCase) Then
                                                    TempListViewSubItems(12).Value = LicOption.AccountSkuId
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Next
                                Else
                                    TempListViewSubItems(12).Value = "Unknown"
                                End If
                            Else
                                TempListViewSubItems(12).Value = "Unknown"
                            End If
                        End If
                    Else
                        TempListViewSubItems(12).Value = "Unknown"
                    End If
                ElseIf _MailboxMergeState = EnumAndConstant.MailboxState.Assigned Then
                    If _TargetMatchedRecipient.AdditionalProperties.ContainsKey("O365LicenseToAssign") Then
                        TempListViewSubItems(12).Value = _TargetMatchedRecipient.AdditionalProperties.Item("O365LicenseToAssign")
                    Else
                        TempListViewSubItems(12).Value = "No Office 365 license assigned"
                    End If
                End If
            Else
                ' A target that is not Office 365 based gets an empty string so the column is
                ' blank rather than unset.
                TempListViewSubItems(12).Value = String.Empty
            End If
            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Builds 7 subitems for the matched grid: source server, then target account, display
        ''' name, mail-enabled flag, DN, a short container tag and the UPN.
        ''' </summary>
        Public Function DoMatchedView() As Array
            ' Both '=' and ',' act as split points, so the RDN label and its value become separate
            ' elements.
            Dim Tokens As String = "=,"
            Dim DelimiterChars() As Char = Tokens.ToCharArray()
            Dim OUTAG As String = String.Empty
            Try
                ' Example: TargetContainer "OU=Sales,DC=corp,DC=local" splits into "OU", "Sales",
                ' "DC", ... and element 1, "Sales", becomes the tag. An empty container or fewer
                ' than two parts leaves the tag empty, and any exception here is swallowed with
                ' the same result.
                If Not (_TargetMatchedRecipient.TargetContainer = "") Then
                    Dim ParsedOU() As String = _TargetMatchedRecipient.TargetContainer.Split(DelimiterChars)
                    If ParsedOU.Length >= 2 Then
                        OUTAG = ParsedOU(1)
                    End If
                End If
            Catch ex As Exception

            End Try
            Dim TempListViewSubItems(6) As UltraListViewSubItem
            Dim SourceRecipientSourceServerName As String = _SourceRecipient.SourceServerName
            Dim TargetRecipientTargetDisplayName As String = _TargetMatchedRecipient.TargetDisplayName
            Dim TargetRecipientTargetsamAccount As String = _TargetMatchedRecipient.TargetSamAccount
            ' The Boolean is turned into its text form ("True"/"False") for display.
            Dim TargetRecipientTargetMailEnabled As String = _TargetMatchedRecipient.TargetMailEnabled.ToString
            Dim TargetRecipientTargetDN As String = _TargetMatchedRecipient.TargetDN
            Dim TargetRecipientOU As String = OUTAG
            Dim TargetRecipientTargetMailStoreDN As String = _TargetMatchedRecipient.TargetUpn
            ' Each subitem first gets its own index as text; all seven are then overwritten below,
            ' so these placeholder values never reach the grid.
            For J As Integer = 0 To 6 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
                TempListViewSubItems(J).Value = J.ToString
            Next
            TempListViewSubItems(0).Value = SourceRecipientSourceServerName
            TempListViewSubItems(2).Value = TargetRecipientTargetDisplayName
            TempListViewSubItems(1).Value = TargetRecipientTargetsamAccount
            TempListViewSubItems(3).Value = TargetRecipientTargetMailEnabled
            TempListViewSubItems(4).Value = TargetRecipientTargetDN
            TempListViewSubItems(5).Value = TargetRecipientOU
            ' Despite the variable name, column 6 carries the target UPN.
            TempListViewSubItems(6).Value = TargetRecipientTargetMailStoreDN
            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Builds 5 subitems for the package grid: migration state name, target server, target
        ''' storage group, source server, and a TRUE/FALSE log flag.
        ''' </summary>
        Public Function DoPackageView() As Array
            Dim TempListViewSubItems(4) As UltraListViewSubItem
            For J As Integer = 0 To 4 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
            Next
            TempListViewSubItems(0).Value = [Enum].GetName(GetType(EnumAndConstant.MigrationState), MigratedState.CurrentState)
            If Not MigratedState.MigrationLogs Is Nothing Then
                ' TRUE only when at least one migration log entry exists; the log collection
                ' itself rides in the subitem Tag so the grid can reach it without another lookup.
                TempListViewSubItems(4).Value = IIf(MigratedState.MigrationLogs.Count <> 0, "TRUE", "FALSE")
                TempListViewSubItems(4).Tag = MigratedState.MigrationLogs
            Else
                ' With no log collection at all, Tag stays empty and the flag reads FALSE.
                TempListViewSubItems(4).Value = "FALSE"
            End If

            With TargetRecipient
                ' Merge and Assigned use the normal target placement; every other state,
                ' Reprovision included, uses the reprovision placement.
                If MailboxMergeState = EnumAndConstant.MailboxState.Merge OrElse MailboxMergeState = EnumAndConstant.MailboxState.Assigned Then
                    ' An empty server or storage group leaves the subitem without a value instead
                    ' of writing an empty string.
                    If Not .TargetServerName = String.Empty Then
                        TempListViewSubItems(1).Value = .TargetServerName
                    End If
                    If Not .TargetStorageGroup = String.Empty Then
                        TempListViewSubItems(2).Value = .TargetStorageGroup
                    End If
                Else
                    If Not .TargetReprovisionServerName = String.Empty Then
                        TempListViewSubItems(1).Value = .TargetReprovisionServerName
                    End If
                    If Not .TargetReprovisionStorageGroup = String.Empty Then
                        TempListViewSubItems(2).Value = .TargetReprovisionStorageGroup
                    End If
                End If
            End With


            ' Column 3 always shows the source server regardless of state.
            TempListViewSubItems(3).Value = SourceRecipient.SourceServerName
            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Same layout as the package view minus the log column; column 0 is always the literal
        ''' "Pending" instead of the real migration state.
        ''' </summary>
        Public Function DoPendingView() As Array
            Dim TempListViewSubItems(3) As UltraListViewSubItem
            For J As Integer = 0 To 3 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
            Next
            TempListViewSubItems(0).Value = "Pending"
            With TargetRecipient
                ' Picks normal versus reprovision placement exactly as DoPackageView does, so the
                ' two views agree for the same selection.
                If MailboxMergeState = EnumAndConstant.MailboxState.Merge OrElse MailboxMergeState = EnumAndConstant.MailboxState.Assigned Then
                    If Not .TargetServerName = String.Empty Then
                        TempListViewSubItems(1).Value = .TargetServerName
                    End If
                    If Not .TargetStorageGroup = String.Empty Then
                        TempListViewSubItems(2).Value = .TargetStorageGroup
                    End If
                Else
                    If Not .TargetReprovisionServerName = String.Empty Then
                        TempListViewSubItems(1).Value = .TargetReprovisionServerName
                    End If
                    If Not .TargetReprovisionStorageGroup = String.Empty Then
                        TempListViewSubItems(2).Value = .TargetReprovisionStorageGroup
                    End If
                End If
            End With

            TempListViewSubItems(3).Value = SourceRecipient.SourceServerName
            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Builds 8 subitems for the unmatched grid from source data only; the target recipient is
        ''' not read.
        ''' </summary>
        Public Function DoUnmatchedView() As Array

            Dim TempListViewSubItems(7) As UltraListViewSubItem
            For J As Integer = 0 To 7 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
            Next
            With _SourceRecipient
                ' In Visual Basic, = treats Nothing as equal to String.Empty, so a missing value
                ' is skipped the same way as an empty one and that column keeps no value.
                If Not .FirstName = String.Empty Then
                    TempListViewSubItems(2).Value = .FirstName
                End If
                If Not .LastName = String.Empty Then
                    TempListViewSubItems(3).Value = .LastName
                End If
                If Not .SourceServerName = String.Empty Then
                    TempListViewSubItems(0).Value = .SourceServerName
                End If
                ' HasDelegates is always written, as its text form, so this column is never blank.
                TempListViewSubItems(7).Value = .HasDelegates.ToString
                If Not .Department = String.Empty Then
                    TempListViewSubItems(4).Value = .Department
                End If
                If Not .ManagerDisplayName = String.Empty Then
                    TempListViewSubItems(5).Value = .ManagerDisplayName
                End If
                If Not .Office = String.Empty Then
                    TempListViewSubItems(6).Value = .Office
                End If
                If Not .DN = String.Empty Then
                    TempListViewSubItems(1).Value = .DN
                End If
            End With

            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Builds 11 subitems with every source field written unconditionally, including empty
        ''' ones, unlike DoUnmatchedView which skips empty values.
        ''' </summary>
        Public Function DoSourceRecipView() As Array
            Dim TempListViewSubItems(10) As UltraListViewSubItem
            For J As Integer = 0 To 10 Step 1
                TempListViewSubItems(J) = New UltraListViewSubItem
            Next
            TempListViewSubItems(0).Value = _SourceRecipient.SourceServerName
            TempListViewSubItems(1).Value = _SourceRecipient.DN
            TempListViewSubItems(2).Value = _SourceRecipient.FirstName
            TempListViewSubItems(3).Value = _SourceRecipient.LastName
            TempListViewSubItems(4).Value = _SourceRecipient.Department
            ' This view shows Manager, while the assignment and unmatched views show
            ' ManagerDisplayName.
            TempListViewSubItems(5).Value = _SourceRecipient.Manager
            TempListViewSubItems(6).Value = _SourceRecipient.Office
            TempListViewSubItems(7).Value = _SourceRecipient.HasDelegates.ToString
            ' MailboxSize is filled for Exchange 5.5 sources by DoAdd55object; otherwise it
            ' carries whatever value the caller or the SourceRecipient type gives it.
            TempListViewSubItems(8).Value = _SourceRecipient.MailboxSize
            TempListViewSubItems(9).Value = _SourceRecipient.ISVIPUser
            TempListViewSubItems(10).Value = _SourceRecipient.SourceMailStore
            Return TempListViewSubItems
        End Function
        ''' <summary>
        ''' Returns the stored object itself; DoPackageView reads CurrentState and MigrationLogs
        ''' from it.
        ''' </summary>
        Public Property MigratedState As MigratedState
            Get
                Return _MigratedState
            End Get
            Set(ByVal value As MigratedState)
                _MigratedState = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the stored source object itself, so changes made through it are seen by every
        ''' view; setting it to Nothing would make the view methods fail when they dereference it.
        ''' </summary>
        Public Property SourceRecipient() As SourceRecipient
            Get
                Return _SourceRecipient
            End Get
            Set(ByVal value As SourceRecipient)
                _SourceRecipient = value
            End Set
        End Property
        ''' <summary>
        ''' Backed by _TargetMatchedRecipient; the views and the assignment reset read and write
        ''' this same instance.
        ''' </summary>
        Public Property TargetRecipient() As TargetRecipient
            Get
                Return _TargetMatchedRecipient
            End Get
            Set(ByVal value As TargetRecipient)
                _TargetMatchedRecipient = value
            End Set
        End Property
        Public Property Matched() As Boolean
            Get
                Return _matched
            End Get
            Set(ByVal value As Boolean)
                _matched = value
            End Set
        End Property
        ''' <summary>
        ''' Changing the state here changes which target fields the package, pending and assignment
        ''' views read.
        ''' </summary>
        Public Property MailboxMergeState() As EnumAndConstant.MailboxState
            Get
                Return _MailboxMergeState
            End Get
            Set(ByVal value As EnumAndConstant.MailboxState)
                _MailboxMergeState = value
            End Set
        End Property
        ''' <summary>
        ''' Builds one string from the properties named by the given script parameters. Parameters
        ''' are walked in their own order, and inside each one the names are checked in the fixed
        ''' order below, so the output order follows the parameter list. Nothing in returns an empty
        ''' string.
        ''' </summary>
        Public Function GetParameterValues(ByVal parameters As Object) As String
            If parameters Is Nothing Then
                Return String.Empty
            End If
            Try
                ' The string starts with a space and two double quotes, and every appended value
                ' is followed by the same three characters. Example: one parameter naming Office
                ' with Office = "HQ" gives  ""HQ "".
                Dim adReturnedParameters As String = " """""
                ' parameters is typed Object, so the loop is late bound: it must be enumerable,
                ' and each element is cast to ScriptParameter.
                For Each ADSearchParameter As ScriptParameter In parameters
                    ' The property name is looked up by reflection and compared with
                    ' ReplacementParameter; on a match the property value is read by reflection
                    ' from this instance and appended.
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("DisplayName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("DisplayName").GetValue(Me, Nothing) & " """""
                    End If


                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("FirstName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("FirstName").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("LastName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("LastName").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("HomeServer").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("HomeServer").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("HasDelegates").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("HasDelegates").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("Department").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("Department").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("Manager").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("Manager").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("Office").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("Office").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("DN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("DN").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("sAMAccountName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("sAMAccountName").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("PrimarySMTP").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("PrimarySMTP").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("SourcePath").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("SourcePath").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("SourceMailStore").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("SourceMailStore").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("SourceMailStoreDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("SourceMailStoreDN").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("SourcStorageGroup").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("SourcStorageGroup").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("LegacyExchangeDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("LegacyExchangeDN").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("SourceServerName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("SourceServerName").GetValue(Me, Nothing) & " """""
                    End If
                    'Target Matched recipient objects parameters

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetDisplayName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetDisplayName").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetsamAccount").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetsamAccount").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetMailEnabled").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetMailEnabled").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetDN").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetContainer").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetContainer").GetValue(Me, Nothing) & " """""
                    End If


                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetUPN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetUPN").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetMailStore").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetMailStore").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TagetServerName").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TagetServerName").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetMailStoreDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetMailStoreDN").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetStorageGroup").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetStorageGroup").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("Matched").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("Matched").GetValue(Me, Nothing) & " """""
                    End If
                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetLegacyExchangeDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetLegacyExchangeDN").GetValue(Me, Nothing) & " """""
                    End If

                    If ADSearchParameter.ReplacementParameter = GetType(MigrationSelection).GetProperty("TargetExchangeServerDN").Name Then
                        adReturnedParameters &= GetType(MigrationSelection).GetProperty("TargetExchangeServerDN").GetValue(Me, Nothing) & " """""
                    End If

                Next
                Return adReturnedParameters
            Catch ex As Exception

                ' Any exception from the reflection lookups or the cast is passed on to the
                ' caller; no partial string is returned.
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Gives an empty selection with fresh source, target and state objects and the Unassigned
        ''' default.
        ''' </summary>
        Public Sub New()
            SetupClass()
        End Sub
        ''' <summary>
        ''' Copies source fields from a helper object by late binding: each member is resolved by
        ''' name at run time, so the object must expose every member read below. Nothing leaves the
        ''' empty selection from SetupClass.
        ''' </summary>
        Public Sub New(ByVal ADHelper_iObject As Object)
            SetupClass()
            If Not ADHelper_iObject Is Nothing Then
                _matched = False
                With _SourceRecipient
                    ' These assignments write into the SourceRecipient instance just created by
                    ' SetupClass.
                    .DisplayName = ADHelper_iObject.DisplayName
                    .FirstName = ADHelper_iObject.FirstName
                    .LastName = ADHelper_iObject.LastName
                    .Department = ADHelper_iObject.Department
                    .Manager = ADHelper_iObject.Manager
                    .Office = ADHelper_iObject.Office
                    .Street = ADHelper_iObject.Street
                    .POBox = ADHelper_iObject.POBox
                    .City = ADHelper_iObject.City
                    ' The helper's State goes into Region, ObjectPath into SourcePath and
                    ' SourceMailboxDN into SourceMailStoreDN; the other members map by the same
                    ' name.
                    .Region = ADHelper_iObject.State
                    .ZipCode = ADHelper_iObject.ZipCode
                    .Country = ADHelper_iObject.Country
                    .UserAccountControl = ADHelper_iObject.UserAccountControl
                    .DN = ADHelper_iObject.DN
                    .HomeServer = ADHelper_iObject.HomeServer
                    .EmailAddresses = ADHelper_iObject.EmailAddresses
                    .SamAccountName = ADHelper_iObject.SamAccountName
                    .PrimarySMTP = ADHelper_iObject.PrimarySMTP
                    .SourcePath = ADHelper_iObject.ObjectPath
                    .SourceMailStoreDN = ADHelper_iObject.SourceMailboxDN
                    .HasDelegates = ADHelper_iObject.HasDelegates
                    .Delegates = ADHelper_iObject.Delegates
                    .LegacyExchangeDN = ADHelper_iObject.LegacyExchangeDN
                End With
            End If
        End Sub
        ''' <summary>
        ''' Looks up the directory entry for an Exchange 5.5 tree node, using the node Key and the
        ''' credential domain, user name and password, then fills the source from it. A Nothing node
        ''' gives an empty selection without error.
        ''' </summary>
        Public Sub New(ByVal Exchange55TreeNode As UltraTreeNode, ByVal Credentials As EllerixDomainController)
            SetupClass()
            If Not Exchange55TreeNode Is Nothing Then
                Dim DE As DirectoryEntry
                DE = EllerixADHelperClass.EllerixADHelper.GetAdObject(Exchange55TreeNode.Key, Credentials.Domain, Credentials.UserName, Credentials.Password, True, False, Nothing)
                If Not DE Is Nothing Then
                    _matched = False
                    DoAdd55object(DE)
                Else
                    ' A node whose entry cannot be found stops construction with an exception.
                    Throw New Exception("Problem while adding recipient.")
                End If
            End If

        End Sub
        ''' <summary>
        ''' Fills the source from an Exchange 5.5 directory entry. Unlike the tree-node constructor,
        ''' a Nothing entry throws here instead of giving an empty selection.
        ''' </summary>
        Public Sub New(ByVal Exchange55DE As DirectoryEntry)
            SetupClass()
            If Not Exchange55DE Is Nothing Then
                _matched = False
                DoAdd55object(Exchange55DE)
            Else
                Throw New Exception("Problem while adding recipient.")
            End If
        End Sub
        ''' <summary>
        ''' Reads one directory property, refreshing the cache first so the value is current.
        ''' Returns the property Value (a single value, or an array for a multi-valued property) or
        ''' Nothing when the property is absent or cannot be read.
        ''' </summary>
        Private Function GetProp(ByVal DE As DirectoryEntry, ByVal PropName As String) As Object
            If DE Is Nothing Then
                Throw New ArgumentNullException("DE")
            End If
            If String.IsNullOrEmpty(PropName) Then
                Throw New ArgumentNullException("PropName")
            End If

            Try
                ' Loading only the named property is tried first; if that fails the whole cache is
                ' reloaded instead.
                DE.RefreshCache(New String() {PropName})
            Catch ex As Exception
                DE.RefreshCache()
            End Try

            ' Contains is checked first so an absent attribute returns Nothing instead of being
            ' read.
            If DE.Properties.Contains(PropName) Then
                Try
                    Return DE.Properties(PropName).Value
                Catch ex As Exception
                    Return Nothing
                Finally
                    ' The Finally runs after the value has been taken but before the method
                    ' returns, so the full cache reload does not change the returned value.
                    DE.RefreshCache()
                End Try
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Anything that is not a Boolean, including a missing property, yields False.
        ''' </summary>
        Private Function GetBooleanProp(ByVal DE As DirectoryEntry, ByVal PropName As String) As Boolean
            Dim O As Object = GetProp(DE, PropName)
            If TypeOf O Is Boolean Then
                Return CBool(O)
            End If
            Return False
        End Function

        Private Function ObjectToString(ByVal O As Object) As String
            Return O.ToString()
        End Function

        ''' <summary>
        ''' Converts a property to text. An array whose first element is a String is joined with the
        ''' delimiter, carriage return by default; an empty array, an array of non-strings, a
        ''' missing property or any other type gives "". Example: values "a" and "b" give "a" &amp;
        ''' vbCr &amp; "b".
        ''' </summary>
        Private Function GetStringProp(ByVal DE As DirectoryEntry, ByVal PropName As String, Optional ByVal MultiValueDelimiter As String = vbCr) As String
            Dim O As Object = GetProp(DE, PropName)
            If TypeOf O Is Array Then
                If (O.length > 0 AndAlso (TypeOf O(0) Is String)) Then
                    ' Only the first element is type-checked; each element is turned into text
                    ' with ToString through ObjectToString.
                    Dim StringValues() As String = Array.ConvertAll(O, New Converter(Of Object, String)(AddressOf ObjectToString))
                    Return String.Join(MultiValueDelimiter, StringValues)
                End If
            ElseIf TypeOf O Is String Then
                Return CStr(O)
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Maps an Exchange 5.5 directory entry onto the source recipient. Most text fields fall
        ''' back to "Unknown" when empty, a few are fixed (Manager Nothing, POBox empty,
        ''' UserAccountControl 0), and an empty home-MDB stops construction with an exception.
        ''' </summary>
        Private Sub DoAdd55object(ByVal Exchange55DE As DirectoryEntry)
            With _SourceRecipient
                .SourcePath = Exchange55DE.Path
                ' Marks the source as coming from Exchange 5.5, so code reading SourceRecipient
                ' can tell it apart from the late-bound constructor path.
                .Is55Recipient = True
                .DisplayName = GetStringProp(Exchange55DE, "cn")
                If .DisplayName = "" Then
                    .DisplayName = "Unknown"
                End If

                .FirstName = GetStringProp(Exchange55DE, "givenName")
                If .FirstName = "" Then
                    .FirstName = "Unknown"
                End If

                .LastName = GetStringProp(Exchange55DE, "sn")
                If .LastName = "" Then
                    .LastName = "Unknown"
                End If

                .Department = GetStringProp(Exchange55DE, "department")
                If .Department = "" Then
                    .Department = "Unknown"
                End If

                .Manager = Nothing

                .Office = GetStringProp(Exchange55DE, "physicalDeliveryOfficeName")
                If .Office = "" Then
                    .Office = "Unknown"
                End If

                .Street = GetStringProp(Exchange55DE, "postaladdress")
                If .Street = "" Then
                    .Street = "Unknown"
                End If

                .POBox = String.Empty

                .City = GetStringProp(Exchange55DE, "l")
                If .City = "" Then
                    .City = "Unknown"
                End If

                .Region = GetStringProp(Exchange55DE, "st")
                If .Region = "" Then
                    .Region = "Unknown"
                End If

                .ZipCode = GetStringProp(Exchange55DE, "postalcode")
                If .ZipCode = "" Then
                    .ZipCode = "Unknown"
                End If

                .Country = GetStringProp(Exchange55DE, "co")
                If .Country = "" Then
                    .Country = "Unknown"
                End If
                .UserAccountControl = 0

                .DN = GetStringProp(Exchange55DE, "distinguishedName")
                If .DN = "" Then
                    .DN = "Unknown"
                End If

                ' extension-data is multi-valued; each value is a byte array decoded with the
                ' default encoding and checked for a fixed marker prefix.
                Dim O As Object = GetProp(Exchange55DE, "extension-data")
                Try
                    If TypeOf O Is Array Then
                        For Each X As Byte() In O
                            Dim HexValueStringBuilder As New StringBuilder(Text.Encoding.Default.GetString(X))
                            If HexValueStringBuilder.ToString.StartsWith("4D61696C626F7853697A65") Then
                                ' Takes eight two-character hex pairs from positions 24 to 39,
                                ' joins them in reverse order and parses the result as hex.
                                ' Example: characters 24 to 39 "0010000000000000" give pairs
                                ' 00,10,00,00,00,00,00,00; reversed they read "0000000000001000",
                                ' which parses to 4096. Only the first matching value is used, and
                                ' any parse or index failure is swallowed, leaving MailboxSize
                                ' unchanged.
                                .MailboxSize = Long.Parse(HexValueStringBuilder.ToString(38, 2) & HexValueStringBuilder.ToString(36, 2) & HexValueStringBuilder.ToString(34, 2) & HexValueStringBuilder.ToString(32, 2) & HexValueStringBuilder.ToString(30, 2) & HexValueStringBuilder.ToString(28, 2) & HexValueStringBuilder.ToString(26, 2) & HexValueStringBuilder.ToString(24, 2), Globalization.NumberStyles.HexNumber)
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try

                ' home-MDB is required; it is turned into a path and trimmed here before being
                ' stored as HomeServer.
                .HomeServer = GetStringProp(Exchange55DE, "home-MDB")
                If Not .HomeServer = "" Then
                    ' Drops the last path segment and rebuilds the rest with a leading slash,
                    ' skipping empty segments. Example: if the converted text is "/o=A/ou=B/cn=C",
                    ' the loop covers "", "o=A" and "ou=B" and produces "/o=A/ou=B".
                    Dim X500HomeServer() As String = EllerixADHelperClass.DNtoX500(.HomeServer).Split("/"c)
                    .HomeServer = ""
                    For I As Integer = 0 To X500HomeServer.Length - 2 Step 1
                        If Not X500HomeServer(I) = "" Then
                            .HomeServer &= "/" & X500HomeServer(I)
                        End If
                    Next
                Else
                    Throw New Exception("Could not get the home-MTA property of the source recipient")
                End If
                Try
                    ' Splitting on carriage return undoes GetStringProp's default join, so each
                    ' address becomes its own list entry; an empty value gives a list holding one
                    ' empty string. Any failure leaves EmailAddresses unchanged.
                    .EmailAddresses = New ArrayList(GetStringProp(Exchange55DE, "otherMailbox").Split(vbCr))
                Catch ex As Exception
                End Try
                .SamAccountName = GetStringProp(Exchange55DE, "rdn")
                .PrimarySMTP = GetStringProp(Exchange55DE, "mail")
                ' The untrimmed home-MDB value is kept here, while HomeServer holds the trimmed
                ' path.
                .SourceMailStoreDN = GetStringProp(Exchange55DE, "Home-MDB")
                Dim PublicDelegates As Object = GetProp(Exchange55DE, "Public-Delegates")
                ' Delegates count as present whenever GetProp returns any value for
                ' Public-Delegates; the delegate list itself is not loaded.
                .HasDelegates = Not PublicDelegates Is Nothing
                .Delegates = Nothing
                Try
                    ' LegacyExchangeDN is derived from the DN read above, which may already be
                    ' "Unknown"; a conversion failure stores an empty string instead of aborting.
                    .LegacyExchangeDN = EllerixADHelperClass.DNtoX500(.DN)
                Catch ex As Exception
                    .LegacyExchangeDN = String.Empty
                End Try
            End With
        End Sub
        ''' <summary>
        ''' Every constructor calls this first; the view methods and DoAdd55object dereference these
        ''' three objects without Nothing checks, so they must exist before anything else runs.
        ''' </summary>
        Private Sub SetupClass()
            _TargetMatchedRecipient = New TargetRecipient
            _SourceRecipient = New SourceRecipient
            _MigratedState = New MigratedState
        End Sub

    End Class
End Namespace
