' Searches a directory and loads what it finds into the picker's grid. A constructor sets a root
' entry, either one built from the logon server or one passed in. LoadContents then builds an LDAP
' filter from the object-type filter, the filter box and any extra filter. It points the shared
' searcher _dss at a DN or at the tree's selected entry and collects the attributes to fetch from
' the grid's visible bound columns plus a fixed set. It either walks a group's members one by one
' or runs a one-level or subtree search, passing each run to LoadContentsFromSearch. CloneDirEntry
' gives every derived entry the source's server, authentication type and credentials.
Imports System.Net, System.Text.RegularExpressions, Infragistics.Win, ComponentFactory.Krypton, System.Text, System.DirectoryServices, Ellerix.Controls, Ellerix.Migration.Staging, System.IO

Partial Public Class frmAccountPicker : Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

	Sub New(Optional ByVal InitWithLogonServer As Boolean = True)
		_initializing = True

		InitializeComponent()

		_theseClassItems = New ClassItems(Me)
		Try
			If InitWithLogonServer Then
				_theseClassItems.SetRoot(New DirectoryEntry("LDAP://" & Environ("logonserver").Replace("\", "")), "")
			End If
		Catch ex As Exception

		End Try

		_initializing = False
	End Sub

	Sub New(ByVal root As DirectoryEntry, Optional ByVal ContainerFilter As String = "")

		InitializeComponent()

		_theseClassItems = New ClassItems(Me)

		' Reads the private credentials field of the supplied entry by reflection, since the entry
		' does not expose its password through a public property.
		_creds = CType(root.GetType.GetField("credentials", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(root), System.Net.NetworkCredential)
		_theseClassItems.SetRoot(root, ContainerFilter)
	End Sub

#Region "Windows Designer Code"
	Friend WithEvents AdTree As Ellerix.Controls.ADTree = New Ellerix.Controls.ADTree
#End Region

	Private _rootRequired As Boolean = True
	''' <summary>
	''' Supplies the object-type part of every filter that LoadContents builds through FilterString.
	''' </summary>
	Private _types As New frmObjectTypes
	Private _previousFilter As String = ""

	''' <summary>
	''' Builds a searcher whose page size is 99 when the directory's naming context ends in an o=
	''' component and 1000 otherwise, with referrals chased externally and a five-minute limit for
	''' the server, the client and each page.
	''' </summary>
	Private Shared Function CreateDirectorySearcher(ByVal RootDE As DirectoryEntry, ByVal Scope As SearchScope, ByVal Filter As String, ByVal ParamArray PropertiesToLoad() As String) As DirectorySearcher
		Dim thisDSS As New DirectorySearcher(RootDE)

		With thisDSS
			.PropertiesToLoad.Clear()

			' The array's length is converted to Boolean here, so an empty array adds nothing.
			If Not PropertiesToLoad Is Nothing AndAlso PropertiesToLoad.Length Then .PropertiesToLoad.AddRange(PropertiesToLoad)

			.SearchScope = Scope

			.PageSize = 99
			' A RootDSE path carries no naming context of its own, so the context is read from
			' defaultNamingContext, and from the first namingContexts value if that read fails.
			If RootDE.Path.IndexOf("rootdse", StringComparison.OrdinalIgnoreCase) >= 0 Then
				Try
					If Regex.IsMatch(LDAP.Common.GetStringProp(RootDE, "defaultNamingContext", vbCr), "(?:,|^)o=[!-ÿ]+$") Then
						.PageSize = 99
					Else
						.PageSize = 1000
					End If
				Catch ex As Exception
					Try
						File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & RootDE.Username & ControlChars.NewLine)	'***  Save info for tracing purposes
						File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & ControlChars.NewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)	'***  Save info for tracing purposes
					Catch
					End Try
					Try
						Dim CurrentNamingContexts() As String = LDAP.Common.GetStringProp(RootDE, "namingcontexts", vbCr).Split(ControlChars.Cr)
						If TypeOf CurrentNamingContexts Is Array AndAlso CurrentNamingContexts.Length Then
							If Regex.IsMatch(CurrentNamingContexts(0), "(?:,|^)o=[ -ÿ]+$") Then
								.PageSize = 99
							Else
								.PageSize = 1000
							End If
						End If
					Catch ex2 As Exception
						Try
							File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex2.Message & ControlChars.NewLine & Replace(ex2.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)	'***  Save info for tracing purposes
						Catch
						End Try
					End Try
				End Try
			ElseIf Not Regex.IsMatch(RootDE.Path, "(?<!/|:)/") Then
				If Regex.IsMatch(RootDE.Name, "(?:,|^)o=[!-ÿ]+$") Then
					.PageSize = 99
				Else
					.PageSize = 1000
				End If
			Else
				If Regex.IsMatch(RootDE.Path, "(?:,|/)o=[!-ÿ]+$") Then
					.PageSize = 99
				Else
					.PageSize = 1000
				End If
			End If
			.ReferralChasing = ReferralChasingOption.External

			.Filter = Filter

			.ServerTimeLimit = New TimeSpan(0, 5, 0)
			.ClientTimeout = New TimeSpan(0, 5, 0)
			.ServerPageTimeLimit = New TimeSpan(0, 5, 0)
		End With

		Return thisDSS
	End Function

	''' <summary>
	''' Joins the Tag of each visible bound column in band 0 with commas; it needs at least one such
	''' column, because the trailing comma is removed by shortening the length by one.
	''' </summary>
	Private Function PropsToRetrieve() As String
		Dim thisSB As StringBuilder = New StringBuilder
		Dim thisColDef As Infragistics.Win.UltraWinGrid.ColumnEnumerator = gridMain.DisplayLayout.Bands(0).Columns.GetEnumerator
		Dim thisColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn

		While thisColDef.MoveNext
			thisColumn = thisColDef.Current
			If thisColumn.Hidden OrElse Not thisColumn.IsBound Then Continue While
			thisSB.Append(thisColumn.Tag.ToString).Append(",")
		End While
		thisSB.Length -= 1

		Return thisSB.ToString
	End Function

	Private Sub LoadContents(Optional ByVal AppendToPrevious As Boolean = False, Optional ByVal AdditonalFilter As String = "", Optional ByVal LoadFromDN As String = "", Optional ByVal IncludeSubcontainers As TriState = TriState.UseDefault)
		Dim previousCursor As Cursor = Cursor.Current

		Try
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

			Dim typeAndAdditionalFilter As String = _types.FilterString(_PublicItems.AdditionalFilter)
			' A type filter that lacks an outer parenthesis is wrapped, so with a type filter of
			' objectClass=user and a filter box of cn=bob the result is
			' (&(objectClass=user)(cn=bob)).
			Dim insertAdditions = Not typeAndAdditionalFilter.StartsWith("(")

			If Not String.IsNullOrEmpty(txtFilter.Text) Then
				Dim insertedFilterNeedsParen = Not txtFilter.Text.StartsWith("(")
				Dim insertAdditionalFilterNeedsParen = Not AdditonalFilter.StartsWith("(")
				_dss.Filter = "(&" & IIf(insertAdditions, "(", "") & _types.FilterString("") & IIf(insertAdditions, ")", "") & IIf(insertedFilterNeedsParen, "(", "") & txtFilter.Text & IIf(insertedFilterNeedsParen, ")", "") & IIf(String.IsNullOrEmpty(AdditonalFilter), "", IIf(insertAdditionalFilterNeedsParen, "(", "") & AdditonalFilter & IIf(insertAdditionalFilterNeedsParen, ")", "")) & ")"
			Else
				If String.IsNullOrEmpty(AdditonalFilter) Then
					_dss.Filter = typeAndAdditionalFilter
				Else
					Dim insertAdditionalFilterNeedsParen = Not AdditonalFilter.StartsWith("(")
					_dss.Filter = "(&" & IIf(insertAdditions, "(", "") & _types.FilterString("") & IIf(insertAdditions, ")", "") & IIf(insertAdditionalFilterNeedsParen, "(", "") & AdditonalFilter & IIf(insertAdditionalFilterNeedsParen, ")", "") & ")"
				End If
			End If

			' A DN given by the caller takes precedence over the tree selection and is turned into
			' an entry on the same server with the same credentials.
			If Not String.IsNullOrEmpty(LoadFromDN) Then
				_dss.SearchRoot = CloneDirEntry(_dse, LoadFromDN)
			Else
				_dss.SearchRoot = AdTree.SelectedEntry
			End If

			_dss.PropertiesToLoad.Clear()
			_dss.PropertiesToLoad.AddRange(PropsToRetrieve.Split(","c))

			' The directory flag picks between two fixed attribute sets that are always fetched,
			' whatever columns the grid shows; distinguishedName and objectclass are added in both
			' cases.
			If AdTree.DirectoryIs55 Then
				If Not _dss.PropertiesToLoad.Contains("hide-from-address-book") Then _dss.PropertiesToLoad.Add("hide-from-address-book")
				If Not _dss.PropertiesToLoad.Contains("is-deleted") Then _dss.PropertiesToLoad.Add("is-deleted")
				If Not _dss.PropertiesToLoad.Contains("home-mdb") Then _dss.PropertiesToLoad.Add("home-mdb")
				If Not _dss.PropertiesToLoad.Contains("target-address") Then _dss.PropertiesToLoad.Add("target-address")
				If Not _dss.PropertiesToLoad.Contains("uid") Then _dss.PropertiesToLoad.Add("uid")
			Else
				If Not _dss.PropertiesToLoad.Contains("objectGuid") Then _dss.PropertiesToLoad.Add("objectGuid")
				If Not _dss.PropertiesToLoad.Contains("mailnickname") Then _dss.PropertiesToLoad.Add("mailnickname")
				If Not _dss.PropertiesToLoad.Contains("msexchhomeservername") Then _dss.PropertiesToLoad.Add("msexchhomeservername")
				If Not _dss.PropertiesToLoad.Contains("targetaddress") Then _dss.PropertiesToLoad.Add("targetaddress")
				If Not _dss.PropertiesToLoad.Contains("useraccountcontrol") Then _dss.PropertiesToLoad.Add("useraccountcontrol")
				If Not _dss.PropertiesToLoad.Contains("msExchHideFromAddressLists") Then _dss.PropertiesToLoad.Add("msExchHideFromAddressLists")
			End If
			If Not _dss.PropertiesToLoad.Contains("distinguishedName") Then _dss.PropertiesToLoad.Add("distinguishedName")
			If Not _dss.PropertiesToLoad.Contains("objectclass") Then _dss.PropertiesToLoad.Add("objectclass")

			' Loads the chosen attributes plus member into the root's property cache, so the title
			' and the member check below can read them.
			Dim searchFilter As New ArrayList(_dss.PropertiesToLoad)
			If Not searchFilter.Contains("member") Then searchFilter.Add("member")
			_dss.SearchRoot.RefreshCache(searchFilter.ToArray(GetType(String)))

			Text = "Directory Object Browser - " & _dss.SearchRoot.Properties("distinguishedname").Value

			' Unless results are being appended, both the rows and the record of loaded object
			' types are reset.
			If Not AppendToPrevious Then
				dsMain.Rows.Clear()
				_loadedObjectTypes.Clear()
			End If

			' A group is treated as a container only when that option is checked and the group has
			' members; each member is then read with a base-scope search, and Exit Try skips the
			' normal search while the Finally block still runs.
			If _dss.SearchRoot.SchemaClassName.ToLower = "group" OrElse _dss.SearchRoot.SchemaClassName.ToLower = "groupofnames" Then
				If chkGroupsAsContainers.Checked AndAlso _dss.SearchRoot.Properties("member").Count Then
					Dim thoseMembers As Object
					If IncludeSubcontainers = TriState.UseDefault Then
						If chkSubcontainers.Checked Then
							thoseMembers = ExpandGroup(_dss.SearchRoot)
						Else
							thoseMembers = _dss.SearchRoot.Properties("member").Value
							' A single-valued member attribute comes back as one string rather
							' than an array, so it is wrapped to keep the loop uniform.
							If Not TypeOf thoseMembers Is Array Then thoseMembers = New String() {CType(thoseMembers, String)}
						End If
					ElseIf IncludeSubcontainers = TriState.True Then
						thoseMembers = ExpandGroup(_dss.SearchRoot)
					Else
						thoseMembers = _dss.SearchRoot.Properties("member").Value
						If Not TypeOf thoseMembers Is Array Then thoseMembers = New String() {CType(thoseMembers, String)}
					End If
					For Each thisMember As String In CType(thoseMembers, IEnumerable)
						Dim thisDE = CloneDirEntry(_dse, thisMember)
						Try
							' Reading the class name forces a bind, so a member that cannot be
							' reached throws here and is skipped.
							Dim scratch = thisDE.SchemaClassName
							_dss.SearchRoot = thisDE
							_dss.SearchScope = SearchScope.Base
							LoadContentsFromSearch()
						Catch ex As Exception
							Continue For
						End Try
					Next
					Exit Try
				End If
			End If

			' An explicit True or False overrides the subcontainers checkbox, which decides only
			' when the caller passes UseDefault.
			If IncludeSubcontainers = TriState.UseDefault Then
				If chkSubcontainers.Checked Then
					_dss.SearchScope = SearchScope.Subtree
				Else
					_dss.SearchScope = SearchScope.OneLevel
				End If
			ElseIf IncludeSubcontainers = TriState.True Then
				_dss.SearchScope = SearchScope.Subtree
			Else
				_dss.SearchScope = SearchScope.OneLevel
			End If


			' Any failure of the search is appended to UnhandledExceptions.txt in the application
			' folder and the filter box is cleared, so the next load runs without the text that
			' may have caused it.
			Try
				LoadContentsFromSearch()
			Catch exa As ArgumentException
				Try
					System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & exa.Message & ControlChars.NewLine & Replace(exa.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)	'***  Save info for tracing purposes
				Catch
				End Try
				txtFilter.Clear()		'Replace currently bad filter with framework compliant filter
			Catch ex As Exception
				txtFilter.Clear()		'Replace currently bad filter with framework compliant filter
				Try
					System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & ControlChars.NewLine & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & ControlChars.NewLine & ControlChars.NewLine)	'***  Save info for tracing purposes
				Catch
				End Try
			End Try

		Finally
			' These steps run on every exit, including the group path's Exit Try, so the cursor,
			' the grid and the task panel are always restored.
			System.Windows.Forms.Cursor.Current = previousCursor
			gridMain.Enabled = True
			grpTasks.Enabled = True
			progressSubcontainers.Hide()
			btnCancelSubcontainerLoad.Hide()
		End Try


		statMain.Text = "Total objects: " & dsMain.Rows.Count.ToString & " | Total Selected Objects: " & gridMain.Selected.Rows.Count.ToString
	End Sub

	Private Shared Function CloneDirEntry(ByVal source As DirectoryEntry, Optional ByVal NewPath As String = "") As DirectoryEntry
		Dim newDirectoryEntry As New DirectoryEntry

		If String.IsNullOrEmpty(NewPath) Then
			newDirectoryEntry.Path = source.Path
		ElseIf NewPath.StartsWith("LDAP://") Then
			newDirectoryEntry.Path = NewPath
		Else
			newDirectoryEntry.Path = String.Join("/", source.Path.Split("/".ToCharArray, 4), 0, 3) & "/" & NewPath
		End If

		newDirectoryEntry.AuthenticationType = source.AuthenticationType
		' Copies the private credentials field by reflection so the new entry binds as the same
		' account as the source.
		newDirectoryEntry.GetType.GetField("credentials", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(newDirectoryEntry, source.GetType.GetField("credentials", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(source), Reflection.BindingFlags.Instance, Nothing, Nothing)
		Return newDirectoryEntry
	End Function

End Class
