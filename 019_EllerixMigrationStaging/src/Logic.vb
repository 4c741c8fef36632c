Imports System.DirectoryServices
Imports System.Security.Principal
Imports System.Text.RegularExpressions
Imports Ellerix.Migration.Staging.Logic.JobInstanceLog
Imports LinkAttrib = Ellerix.Migration.Staging.iBase.LinkAttrib

Partial Public Class Logic

  ''' <summary>
  ''' Separator used by ParseScriptParams when all values of a multi-valued property replace one
  ''' token (PropertyIndex "-1"); the values "a" and "b" become "a|b".
  ''' </summary>
  Public Shared ReadOnly JoinDelimiter = "|"


#Region "Helper Methods"

  ''' <summary>
  ''' Finds the user in the target based on its GUID
  ''' </summary>
  ''' <param name="Gc">Global catalogue on the target forest</param>
  ''' <param name="SourceDeGuid">The source AD-DE account's GUID</param>
  ''' <param name="LinkAttribute">The linking attribute</param>
  ''' <param name="TargetInfo">The NetCred of the target forest</param>
  ''' <returns>DirectoryEntry or Nothing</returns>
  Public Shared Function FindMatchBasedOnGUIDActive(Gc As DirectoryEntry, SourceDeGuid As String, LinkAttribute As iBase.LinkAttrib, _
                                                          TargetInfo As NetCredential, options As options) As DirectoryEntry
    If Gc Is Nothing OrElse String.IsNullOrEmpty(SourceDeGuid) Then Throw New ArgumentException("Arguments cannot be null or empty")
    ' The value searched for is the source GUID with "Migrating:" before it, so the GUID "abc"
    ' only matches a link attribute that holds "Migrating:abc".
    Dim filterFormat As String = ("Migrating:" + SourceDeGuid)
    ' Element 0 is the value and element 1 is the attribute name. The name is CustomLinkAttribute
    ' when the option is Custom, otherwise the enum member's name.
    Dim objArray As String() = {filterFormat, IIf(options.LinkAttribute = LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(LinkAttrib), options.LinkAttribute))}
    ' The filter matches any user, contact, group or public folder whose attribute {1} equals {0}.
    Dim Filter As String = String.Format("(|(&(objectCategory=person)(objectClass=user)({1}={0}))(&(objectCategory=person)(objectClass=contact)({1}={0}))(&(objectCategory=group)({1}={0}))(&(objectCategory=publicFolder)({1}={0})))", objArray)
    ' Only distinguishedName is asked for. That DN is then used to bind through the target server
    ' named in TargetInfo, not through the catalogue.
    Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, Gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
    If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
    Dim SrColl As SearchResultCollection = Searcher.FindAll
    ' No match is not an error; Nothing tells the caller that no linked target object exists.
    If SrColl.Count = 0 Then Return Nothing
    If SrColl.Count = 1 Then
      Try
        Dim exOut As Exception = Nothing
        Dim de As DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" + TargetInfo.ServerName + ":" + TargetInfo.LdapPort.ToString + "/" + LDAP.Common.GetSRStringProp(SrColl.Item(0), My.Resources.Strings.DistinguishedName, vbCr, False), TargetInfo.Domain, TargetInfo.Username, TargetInfo.Password, False, False, exOut)
        If de IsNot Nothing Then
          Return de
        Else
          ' Throwing exOut inside the Try sends it to the Catch below, so every bind failure
          ' reaches the caller wrapped in the same message.
          Throw exOut
        End If
      Catch ex As Exception
        Throw New Exception("Error binding to target linked object. The error was: " & ex.ToString)
      End Try
    End If
    ' Several matches make the link ambiguous, so the method throws rather than picking one.
    If SrColl.Count > 1 Then
      Throw New Exception("Error, more than one object in the target forest contains the source user GUID Migrating:" & SourceDeGuid & " in the link attribute " & IIf(options.LinkAttribute = LinkAttrib.Custom, options.CustomLinkAttribute, System.Enum.GetName(GetType(LinkAttrib), options.LinkAttribute)))
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns the folder of the running assembly with a trailing backslash, for example
  ''' "C:\App\bin\Debug\".
  ''' </summary>
  Public Shared Function getMMMAppPath() As String
    Return IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\"
  End Function


  ''' <summary>
  ''' Reads ScriptParameters.xml and returns only the enabled parameter entries. Returns Nothing
  ''' when the file does not exist, or when loading or reading any element fails.
  ''' </summary>
  Public Shared Function ScriptParameters() As ParametersCollection
    Dim col As New ParametersCollection
    Try
      Dim s_scriptXMLFolder As String = Logic.getMMMAppPath()
      ' The XML is expected above the bin folder: "C:\App\bin\Debug\" becomes "C:\App". Without
      ' bin, only the trailing backslash is dropped, so "C:\App\" becomes "C:\App".
      If s_scriptXMLFolder.IndexOf("bin") <> -1 Then
        s_scriptXMLFolder = s_scriptXMLFolder.Substring(0, s_scriptXMLFolder.IndexOf("\bin"))
      Else
        s_scriptXMLFolder = s_scriptXMLFolder.Substring(0, s_scriptXMLFolder.LastIndexOf("\"))
      End If
      s_scriptXMLFolder = s_scriptXMLFolder & "\ScriptParameters.xml"
      Dim param As ScriptParameter
      Dim doc As New Xml.XmlDocument
      If System.IO.File.Exists(s_scriptXMLFolder) Then
        doc.Load(s_scriptXMLFolder)
        Dim elemList As Xml.XmlNodeList = doc.DocumentElement.GetElementsByTagName("parameter")
        Dim _id As String
        Dim _prefix As String
        Dim _suffix As String
        Dim _desc As String
        Dim _name As String
        Dim _enabled As Boolean
        Dim _ReplacementParameter As String = String.Empty
        Dim _PropIndex As String = String.Empty
        ' Every parameter element needs the Name, Enabled, ReplacementParameter and PropertyIndex
        ' attributes, plus description and id children, with Prefix and Suffix on id. They are
        ' read before Enabled is tested, so a disabled entry that lacks one still makes the whole
        ' call return Nothing.
        For i As Int32 = 0 To elemList.Count - 1 Step 1
          param = New ScriptParameter
          _desc = elemList(i).Item("description").InnerText
          _name = elemList(i).Attributes("Name").Value
          _enabled = CBool(elemList(i).Attributes("Enabled").Value)
          _ReplacementParameter = elemList(i).Attributes("ReplacementParameter").Value
          _PropIndex = elemList(i).Attributes("PropertyIndex").Value
          _prefix = elemList(i).Item("id").Attributes("Prefix").Value
          _id = elemList(i).Item("id").InnerText
          _suffix = elemList(i).Item("id").Attributes("Suffix").Value
          If _enabled Then
            param.Id = _id
            ' FormattedId is the token searched for in script argument strings. Prefix "%", id
            ' "S1" and suffix "%" give "%S1%".
            param.FormattedId = _prefix & _id & _suffix
            param.Name = _name
            param.Description = _desc
            param.Enabled = _enabled
            param.ReplacementParameter = _ReplacementParameter
            param.Prefix = _prefix
            param.Suffix = _suffix
            param.PropertyIndex = _PropIndex
            col.Add(param)
          End If
        Next
        Return col
      End If
    Catch ex As Exception
      ' Any failure while reading yields Nothing; the caller gets no exception.
      Return Nothing
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Replaces each enabled parameter token found in Path with a property value read from the source
  ''' or target directory object, and returns the rewritten string.
  ''' </summary>
  Public Shared Function ParseScriptParams(Path As String, selection As ScriptDirectoryObejcts, Mode As ScriptMode) As String
    Dim newpath As String = Path
    Dim col As ParametersCollection
    Try
      col = Logic.ScriptParameters
    Catch ex As Exception
      Return String.Empty
    End Try
    ' If ScriptParameters returned Nothing, the For Each over Nothing throws, and the Catch at the
    ' end returns Path unchanged.
    Try
      For Each param As ScriptParameter In col
        ' The presence test ignores case, but String.Replace below is case-sensitive. A token is
        ' therefore replaced only where its case matches FormattedId exactly.
        If param.Enabled AndAlso Path.ToUpper.Contains(param.FormattedId.ToUpper) Then
          ' The first letter of the parameter's Name chooses the object: S for source, T for
          ' target. Names starting with any other letter are skipped.
          Select Case param.Name.Substring(0, 1).ToUpper
            Case "S" ' Source object
              ' Source values are filled in only for the pre-script and the post-script, never for
              ' the post-job script, and only when a source object was given.
              If (Mode = ScriptMode.Precript OrElse Mode = ScriptMode.PostScript) AndAlso selection.Source IsNot Nothing Then
                ' RefreshCache reloads the property cache from the directory, so the values
                ' substituted are the ones currently stored.
                selection.Source.RefreshCache()
                Dim propstring As String = String.Empty
                Try
                  ' For a multi-valued property, PropertyIndex "-1" joins every value with
                  ' JoinDelimiter. Any other index picks one value, and an index above the value
                  ' count gives an empty string.
                  If selection.Source.Properties(param.ReplacementParameter).Count > 1 Then
                    If param.PropertyIndex = "-1" Then
                      propstring = Join(selection.Source.Properties(param.ReplacementParameter).Value, JoinDelimiter)
                      newpath = newpath.Replace(param.FormattedId, propstring)
                    Else
                      ' With three values, index 4 is caught here and gives an empty string. Index
                      ' 3 passes this test, fails in Item, and the Catch below also removes the
                      ' token.
                      If CInt(param.PropertyIndex) > selection.Source.Properties(param.ReplacementParameter).Count Then
                        newpath = newpath.Replace(param.FormattedId, String.Empty)
                      Else
                        propstring = selection.Source.Properties(param.ReplacementParameter).Item(param.PropertyIndex)
                        newpath = newpath.Replace(param.FormattedId, propstring)
                      End If
                    End If
                  Else
                    ' One value, or none, goes through here. A missing or empty property makes
                    ' indexing throw, and the Catch removes the token.
                    propstring = selection.Source.Properties(param.ReplacementParameter)(0)
                    newpath = newpath.Replace(param.FormattedId, propstring)
                  End If
                Catch ex As Exception
                  ' Any failure reading the property removes the token, so the raw placeholder is
                  ' never passed to the script.
                  newpath = newpath.Replace(param.FormattedId, String.Empty)
                End Try
              End If
            Case "T"
              ' Target values are filled in only for the post-script and the post-job script,
              ' never for the pre-script.
              If Mode = ScriptMode.PostScript OrElse Mode = ScriptMode.PostjobScript Then
                If selection.target IsNot Nothing Then
                  selection.target.RefreshCache()
                  Try
                    Dim propstring As String
                    ' The target uses the same value-count and PropertyIndex rules as the source
                    ' branch above.
                    If selection.target.Properties(param.ReplacementParameter).Count > 1 Then
                      If param.PropertyIndex = "-1" Then
                        propstring = Join(selection.target.Properties(param.ReplacementParameter).Value, JoinDelimiter)
                        newpath = newpath.Replace(param.FormattedId, propstring)
                      Else
                        If CInt(param.PropertyIndex) > selection.target.Properties(param.ReplacementParameter).Count Then
                          newpath = newpath.Replace(param.FormattedId, String.Empty)
                        Else
                          propstring = selection.target.Properties(param.ReplacementParameter).Item(param.PropertyIndex)
                          newpath = newpath.Replace(param.FormattedId, propstring)
                        End If
                      End If
                    Else
                      propstring = selection.target.Properties(param.ReplacementParameter)(0)
                      newpath = newpath.Replace(param.FormattedId, propstring)
                    End If
                  Catch ex As Exception
                    newpath = newpath.Replace(param.FormattedId, String.Empty)
                  End Try
                End If
              End If
          End Select
        End If
      Next
    Catch ex As Exception
      ' On an unexpected failure, the tokens replaced so far stay replaced and the rest stay as
      ' written.
      Return newpath
    End Try
    Return newpath
  End Function


  ''' <summary>
  ''' Starts the script configured for the given mode, with arguments built by ParseScriptParams
  ''' from DirObjects. Returns False when the options or objects are missing, or when no script is
  ''' set or enabled for the mode, and True once the script has started (and ended, if waiting is
  ''' on).
  ''' </summary>
  Public Shared Function RunScript(DirObjects As Logic.ScriptDirectoryObejcts, MigOptions As options, mode As ScriptMode) As Boolean
    If MigOptions Is Nothing OrElse DirObjects Is Nothing Then Return False
    Dim psInfo As ProcessStartInfo = Nothing
    Dim waitForScript As Boolean = False
    ' The three branches differ only in which script settings they read from the options:
    ' PostScript, FinalizationScript or PreScript.
    Select Case mode
      Case ScriptMode.PostScript
        Try
          If MigOptions.PostScript IsNot Nothing AndAlso MigOptions.PostScript.RunScript Then
            psInfo = New ProcessStartInfo
            psInfo.ErrorDialog = False
            psInfo.Arguments = Logic.ParseScriptParams(MigOptions.PostScript.ScriptParameters, DirObjects, mode)
            psInfo.UseShellExecute = True
            psInfo.FileName = MigOptions.PostScript.ScriptFile
            waitForScript = MigOptions.PostScript.WaitForScript
          End If
        Catch ex As Exception
          psInfo = Nothing
          Throw ex
        End Try
      Case ScriptMode.PostjobScript
        Try
          If MigOptions.FinalizationScript IsNot Nothing AndAlso MigOptions.FinalizationScript.RunScript Then
            psInfo = New ProcessStartInfo
            psInfo.ErrorDialog = False
            psInfo.Arguments = Logic.ParseScriptParams(MigOptions.FinalizationScript.ScriptParameters, DirObjects, mode)
            psInfo.UseShellExecute = True
            psInfo.FileName = MigOptions.FinalizationScript.ScriptFile
            waitForScript = MigOptions.FinalizationScript.WaitForScript
          End If
        Catch ex As Exception
          psInfo = Nothing
          Throw ex
        End Try
      Case ScriptMode.Precript
        Try
          If MigOptions.PreScript IsNot Nothing AndAlso MigOptions.PreScript.RunScript Then
            psInfo = New ProcessStartInfo
            psInfo.ErrorDialog = False
            psInfo.Arguments = Logic.ParseScriptParams(MigOptions.PreScript.ScriptParameters, DirObjects, mode)
            psInfo.UseShellExecute = True
            psInfo.FileName = MigOptions.PreScript.ScriptFile
            waitForScript = MigOptions.PreScript.WaitForScript
          End If
        Catch ex As Exception
          psInfo = Nothing
          Throw ex
        End Try
    End Select
    ' psInfo is still Nothing when the mode's script settings are absent or their RunScript flag
    ' is off.
    If psInfo Is Nothing Then Return False
    psInfo.WindowStyle = ProcessWindowStyle.Minimized
    If psInfo IsNot Nothing Then
      Try
        ' The full command line, with tokens already replaced, is logged before the start.
        LogEvent(System.Enum.GetName(GetType(Logic.ScriptMode), mode) + " is starting as follows: " + psInfo.FileName + " " + psInfo.Arguments, MigOptions.LogInfo, False, False, ConsoleColor.DarkYellow)
        ' With UseShellExecute set, ScriptFile can be any file the shell can open, not only an
        ' executable.
        Dim proc = Process.Start(psInfo)
        ' Without waiting, the process is left running and True is returned at once.
        If waitForScript Then
          ' Waits in 30-second slices and logs "still executing" after each one. A script that
          ' ends within 10 seconds still logs that message once before the loop exits.
          While Not proc.HasExited
            proc.WaitForExit(30000)
            LogEvent(System.Enum.GetName(GetType(Logic.ScriptMode), mode) & " is still executing. ", MigOptions.LogInfo, False, False, ConsoleColor.DarkYellow)
          End While
          ' Errors while logging completion or closing the process handle are ignored, so a
          ' finished script still counts as run.
          Try
            LogEvent(System.Enum.GetName(GetType(Logic.ScriptMode), mode) + " Completed", MigOptions.LogInfo, False, False, ConsoleColor.DarkYellow)
            proc.Close()
          Catch ex As Exception
          End Try
        End If
      Catch ex As Exception
        ' Failures while logging or starting the process reach the caller.
        Throw ex
      End Try
    End If
    Return True
  End Function

  ''' <summary>
  ''' Turns a GUID string into the escaped byte form that LDAP filters use for objectGUID. Each of
  ''' the 16 bytes from ToByteArray becomes a backslash plus two lowercase hex digits, and the first
  ''' three groups come out byte-reversed: "00112233-4455-6677-8899-aabbccddeeff" gives
  ''' "\33\22\11\00\55\44\77\66\88\99\aa\bb\cc\dd\ee\ff". A malformed GUID string makes the Guid
  ''' constructor throw.
  ''' </summary>
  Public Shared Function ConvertGuidToOctectString(objectGuid As String) As String
    ' Convert an object GUID to octet format
    Dim guid As New Guid(objectGuid)
    Dim byteGuid As Byte() = guid.ToByteArray()
    Dim queryGuid As [String] = ""
    For Each bGuid As Byte In byteGuid
      queryGuid += "\" & bGuid.ToString("x2")
    Next
    Return queryGuid
  End Function

  ''' <summary>
  ''' Works like FindMatchBasedOnGUIDActive, but the raw SourceDeGuid, with no "Migrating:" prefix,
  ''' is matched in the attribute the caller names.
  ''' </summary>
  Public Shared Function FindMatchBasedOnGUID(Gc As DirectoryEntry, SourceDeGuid As String, LinkAttribute As String, TargetInfo As NetCredential) As DirectoryEntry
    If Gc Is Nothing OrElse String.IsNullOrEmpty(SourceDeGuid) Then Throw New ArgumentException("Arguments cannot be null or empty")
    Dim objArray As String() = {SourceDeGuid, LinkAttribute}
    Dim Filter As String = String.Format("(|(&(objectCategory=person)(objectClass=user)({1}={0}))(&(objectCategory=person)(objectClass=contact)({1}={0}))(&(objectCategory=group)({1}={0}))(&(objectCategory=publicFolder)({1}={0})))", objArray)
    Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, Gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
    If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
    Dim SrColl As SearchResultCollection = Searcher.FindAll
    If SrColl.Count = 0 Then Return Nothing
    If SrColl.Count = 1 Then
      Try
        Dim exOut As Exception = Nothing
        Dim de As DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" + TargetInfo.ServerName + ":" + TargetInfo.LdapPort.ToString + "/" + LDAP.Common.GetSRStringProp(SrColl.Item(0), My.Resources.Strings.DistinguishedName, vbCr, False), TargetInfo.Domain, TargetInfo.Username, TargetInfo.Password, False, False, exOut)
        If de IsNot Nothing Then
          Return de
        Else
          Throw exOut
        End If
      Catch ex As Exception
        Throw New Exception("Error binding to target linked object. The error was: " & ex.ToString)
      End Try
    End If
    If SrColl.Count > 1 Then
      ' More than one match is treated as an ambiguous link and throws.
      Throw New Exception("Error, more than one object in the target forest contains the source user GUID " & SourceDeGuid & " in the link attribute " & LinkAttribute)
    End If
    Return Nothing
  End Function


  ''' <summary>
  ''' Replaces each character outside the allowed set, and a dot at the start or end, with
  ''' defaultChar. The lazy +? replaces characters one by one, so "john  smith." with "_" gives
  ''' "john__smith_". Input over 64 characters returns Nothing and sets onError; on success onError
  ''' keeps whatever the caller passed in.
  ''' </summary>
  Public Shared Function CleanMailAlias(inputStr As String, defaultChar As String, Optional ByRef onError As String = Nothing) As String
    Dim Pattern As String = "(?:(?:[^A-Za-z_0-9!#$%&'*+.\-/=?^_`{|}~¡-ÿ])+?)|^\.|\.$"
    If inputStr.Length > 64 Then
      onError = "Mail Alias is more than 64 characters"
      Return Nothing
    End If
    ' With defaultChar empty, the disallowed characters and edge dots are removed instead of
    ' replaced.
    Return Regex.Replace(inputStr, Pattern, defaultChar, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
  End Function


  ''' <summary>
  ''' Returns True when any user, contact, group or public folder under gc has a mailNickname equal
  ''' to Value, and False when none does.
  ''' </summary>
  Public Shared Function IsDupeMailNickName(gc As DirectoryEntry, Value As String) As Boolean
    If gc Is Nothing Then Throw New ArgumentException("Arguments cannot be null")
    If String.IsNullOrEmpty(Value) Then Throw New Exception("The mailNickname to check is empty")
    Dim objArray As String() = {Value, Guid.NewGuid.ToString, System.Enum.GetName(GetType(LinkAttrib), LinkAttrib.extensionAttribute15)}
    ' Only {0}, the nickname, appears in the filter.
    Dim Filter As String = String.Format("(|(&(objectCategory=person)(objectClass=user)(mailnickname={0}))(&(objectCategory=person)(objectClass=contact)(mailnickname={0}))(&(objectCategory=group)(mailnickname={0}))(&(objectCategory=publicFolder)(mailnickname={0})))", objArray)
    Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(False, gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
    If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
    Dim Res As SearchResultCollection = Searcher.FindAll
    If Res.Count <> 0 Then Return True
    Return False
  End Function

  ''' <summary>
  ''' Checks whether the source object's mailNickname is already used. Returns False for no match,
  ''' and True with the match's DN in DupeUser for exactly one match. Throws for several matches.
  ''' </summary>
  Public Shared Function DoCheckForDupeMailNickname(SourceDe As DirectoryEntry, SourceDeGuid As String, gc As DirectoryEntry, Optional ByRef DupeUser As String = "", Optional SearchIngSameForest As Boolean = False) As Boolean
    If gc Is Nothing OrElse SourceDe Is Nothing Then Throw New ArgumentException("Arguments cannot be null")
    ' The source must carry mailNickname, since that value is what gets searched for.
    If Not SourceDe.Properties.Contains("mailNickname") Then
      Throw New Exception("The object does not contain a mailNickname")
    End If
    Dim mailNickName As String = LDAP.Common.GetProp(SourceDe, "mailNickname", False).ToString
    Dim Filter As String = String.Format("(|(&(objectCategory=person)(objectClass=user)(mailnickname={0}))(&(objectCategory=person)(objectClass=contact)(mailnickname={0}))(&(objectCategory=group)(mailnickname={0}))(&(objectCategory=publicFolder)(mailnickname={0})))", mailNickName)
    ' When searching the source's own forest, the source object is excluded by objectGUID so it
    ' does not report itself as a duplicate.
    Dim FilterTemplate As String = "(&{0}(!objectGUID={1}))"
    If SearchIngSameForest Then
      ' The result has the form "(&(|...)(!objectGUID=\xx\xx...))", using the escaped byte form
      ' from ConvertGuidToOctectString.
      Filter = String.Format(FilterTemplate, Filter, ConvertGuidToOctectString(SourceDe.Guid.ToString))
    End If
    Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
    If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
    Dim Res As SearchResultCollection = Searcher.FindAll
    If Res.Count = 0 Then Return False
    If Res.Count = 1 Then
      DupeUser = LDAP.Common.GetSRStringProp(Res.Item(0), My.Resources.Strings.DistinguishedName, vbCr, False)
      Return True
    End If
    Throw New Exception("The search in the target forest for objects with a mailNickname of '" + mailNickName + "' resulted in more than one object matching! This must be corrected.")
  End Function

  ''' <summary>
  ''' Checks whether a sAMAccountName is taken, with the same results as the mailNickname check. In
  ''' the same-forest mode the value searched for is the source's mailNickname instead, and the
  ''' source itself is excluded.
  ''' </summary>
  Public Shared Function DoCheckForDupeSamAccountName(SourceDe As DirectoryEntry, gc As DirectoryEntry, CAOptions As options, Optional ByRef DupeUser As String = "", Optional SearchIngSameForestUsingMailNickName As Boolean = False) As Boolean
    If gc Is Nothing OrElse SourceDe Is Nothing Then Throw New ArgumentException("Arguments cannot be null")
    ' The sAMAccountName precondition applies only outside the mailNickname mode, because that
    ' mode never reads sAMAccountName.
    If Not SourceDe.Properties.Contains(My.Resources.Strings.SamAccountName) And Not SearchIngSameForestUsingMailNickName Then Throw New Exception("The object does not contain a sAMAccountName")
    Dim samac As String = String.Empty
    If Not SearchIngSameForestUsingMailNickName Then
      ' The name checked is the one DoGetPrePostSamAccountName builds from the options and group
      ' mode, which can differ from the source's stored value.
      samac = DoGetPrePostSamAccountName(CAOptions, SourceDe, CAOptions.IsGroupMode)
    Else
      samac = LDAP.Common.GetProp(SourceDe, "mailNickname", False).ToString
    End If
    Dim objArray As String() = {samac}
    Dim Filter As String = String.Format("(|(&(objectCategory=person)(objectClass=user)(sAMAccountName={0}))(&(objectCategory=person)(objectClass=contact)(sAMAccountName={0}))(&(objectCategory=group)(sAMAccountName={0}))(&(objectCategory=publicFolder)(sAMAccountName={0})))", objArray)
    Dim FilterTemplate As String = "(&{0}(!objectGUID={1}))"
    If SearchIngSameForestUsingMailNickName Then
      Filter = String.Format(FilterTemplate, Filter, ConvertGuidToOctectString(SourceDe.Guid.ToString))
    End If
    Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
    If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
    Dim Res As SearchResultCollection = Searcher.FindAll
    If Res.Count = 0 Then Return False
    If Res.Count = 1 Then
      DupeUser = LDAP.Common.GetSRStringProp(Res.Item(0), My.Resources.Strings.DistinguishedName, vbCr, False)
      Return True
    End If
    Throw New Exception("The search in the target forest for objects with a sAMAccountName of '" + samac + "' resulted in more than one object matching! This must be corrected.")
  End Function

  ''' <summary>
  ''' Searches for each X500 or SMTP proxy address of the source and stops at the first one that is
  ''' already in use. Returns True with that object's DN in DupeUser, or False when no address
  ''' matches.
  ''' </summary>
  Public Shared Function DoCheckForDupeProxyAddresses(SourceDe As DirectoryEntry, gc As DirectoryEntry, Optional ByRef DupeUser As String = "", Optional SearchInSameForest As Boolean = False, Optional AdditionalAddressToSearch As String = "") As Boolean

    If gc Is Nothing OrElse SourceDe Is Nothing Then Throw New ArgumentException("Arguments cannot be null")
    If Not SourceDe.Properties.Contains(My.Resources.Strings.ProxyAddresses) Then Throw New Exception("The object does not contain any proxyAddresses")

    ' AdditionalAddressToSearch is passed to the helper that builds the address list.
    Dim SecondaryAddresses() As String = LDAP.Utilities.GetProxyAddressesFromDirEntry(SourceDe, False, AdditionalAddressToSearch)
    If SecondaryAddresses Is Nothing Then
      Throw New Exception("Could not locate the email addresses")
    End If

    ' An empty address list means nothing to check, so the result is False without any search.
    If SecondaryAddresses.Count = 0 Then Return False

    Dim FilterTemplate As String = "(|(&(objectCategory=person)(objectClass=user){0})(&(objectCategory=person)(objectClass=contact){0})(&(objectCategory=group){0})(&(objectCategory=publicFolder){0}))"
    Dim FilterTemplateSameF As String = "(&{0}(!objectGUID={1}))"

    ' process associated addresses
    For Each addr As String In SecondaryAddresses
      ' Only addresses starting with "x5" or the Smtp resource prefix are searched; all other
      ' address types are skipped.
      If Not String.IsNullOrEmpty(addr) AndAlso addr.StartsWith("x5", StringComparison.CurrentCultureIgnoreCase) OrElse addr.StartsWith(My.Resources.Strings.Smtp, StringComparison.CurrentCultureIgnoreCase) Then
        If addr.Contains(":") AndAlso Not String.IsNullOrEmpty(addr.Split(":"c)(1)) Then
          ' The full prefixed address is escaped with EscapeFilterValue before it goes into the
          ' filter.
          Dim objArray As String() = {"(proxyAddresses=" + LDAP.Common.EscapeFilterValue(addr) + ")"}
          Dim Filter As String = String.Format(FilterTemplate, objArray)
          If SearchInSameForest Then
            ' In the same-forest mode the source object is excluded by its GUID, as in the other
            ' duplicate checks.
            Filter = String.Format(FilterTemplateSameF, Filter, ConvertGuidToOctectString(SourceDe.Guid.ToString))
          End If
          Dim Searcher As DirectorySearcher = LDAP.Common.CreateDirectorySearcher(True, gc, System.DirectoryServices.SearchScope.Subtree, Filter, New String() {My.Resources.Strings.DistinguishedName})
          If Searcher Is Nothing Then Throw New Exception("The Search object could not be established")
          Try
            Dim Res As SearchResultCollection = Searcher.FindAll
            If Res.Count = 0 Then
              ' No match for this address moves on to the next one.
              Continue For
            Else
              If Res.Count = 1 Then
                DupeUser = LDAP.Common.GetSRStringProp(Res.Item(0), My.Resources.Strings.DistinguishedName, vbCr, False)
                ' The first duplicate found ends the loop, so any later addresses are not checked.
                Return True
              Else
                ' One address held by several objects throws instead of returning one of them.
                Throw New Exception("The search in the target forest for objects with a proxyAddresses address of '" + addr + "' resulted in more than one object matching! This must be corrected.")
              End If
            End If
          Catch ex As Exception
            Throw ex
          End Try
        End If
        Continue For
      End If
      Continue For
    Next
    Return False
  End Function

  ''' <summary>
  ''' Returns the SID of the entry, or Nothing when the entry or its SID bytes are missing.
  ''' </summary>
  Public Shared Function GetSidFromDirectoryEntry(entry As DirectoryEntry, Optional is55Source As Boolean = False) As SecurityIdentifier
    Dim returnValue As SecurityIdentifier = Nothing
    Dim secId As SecurityIdentifier = Nothing
    If entry IsNot Nothing Then
      Dim sidBytes As New List(Of Byte)
      ' When is55Source is set, Assoc-NT-Account is read, and its bytes are treated as ASCII hex
      ' digit pairs: the characters "0","1","0","5" become SID bytes 0x01 and 0x05.
      If is55Source Then
        Dim fsidBytes As Byte() = LDAP.Common.GetBinaryProp(entry, "Assoc-NT-Account", True)
        If fsidBytes.Length > 0 Then
          For i As Int32 = 0 To fsidBytes.Length - 1 Step 2
            sidBytes.Add(Byte.Parse(Chr(fsidBytes(i)) & Chr(fsidBytes(i + 1)), Globalization.NumberStyles.HexNumber))
          Next
        End If
      Else
        ' Otherwise the objectSid bytes are used as they are.
        For Each b As Byte In LDAP.Common.GetBinaryProp(entry, "objectSid", True)
          sidBytes.Add(b)
        Next
      End If
      If sidBytes.Count > 0 Then
        ' The SecurityIdentifier constructor throws when the bytes do not form a valid SID.
        secId = New SecurityIdentifier(sidBytes.ToArray, 0)
      End If
      returnValue = secId
    End If
    Return returnValue
  End Function


  ''' <summary>
  ''' Gives the account name of the entry's SID in "DOMAIN\name" form. Returns an empty string when
  ''' the entry is Nothing, has no SID, or the name cannot be translated.
  ''' </summary>
  Public Shared Function GetTrusteFromDirectoryEntry(de As DirectoryEntry, Optional Is55Source As Boolean = False, Optional Err As String = "") As String
    Dim Trustee As String = String.Empty
    If de IsNot Nothing Then
      Dim sid As SecurityIdentifier = GetSidFromDirectoryEntry(de, Is55Source)
      If sid Is Nothing Then
        Trustee = ""
      Else
        Try
          ' Translate throws when the SID cannot be mapped to an account from this machine; the
          ' Catch then makes the result an empty string.
          Trustee = sid.Translate(GetType(System.Security.Principal.NTAccount)).Value
        Catch ex As Exception
          Err = ex.ToString : Trustee = ""
        End Try
      End If
    End If
    Return Trustee
  End Function

#End Region

End Class
