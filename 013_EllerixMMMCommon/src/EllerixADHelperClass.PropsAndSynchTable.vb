' Reads Active Directory attributes from a DirectoryEntry into typed values, dumps a whole entry
' as a diagnostic string, and manages a DataSet "synch table" that maps source objects to target
' objects and is stored as XML. GetProp is the core reader: it makes sure the attribute is in the
' entry's property cache and returns the raw value, Nothing or an empty array. The Boolean, Int32,
' string, binary and NetBIOS getters convert that result and fall back to defaults. For the synch
' table, MakeSynchTable builds the schema, SaveSynchTable and LoadSynchTable write and read it
' while holding an EllerixMutex of the same name, and FindMatchInDS looks up a single row. The
' remaining helpers rewrite strings: DN to X.500, mail alias cleanup and site DN extraction.
Imports System.Data
Imports System.Text
Imports System.DirectoryServices
Imports Ellerix.MMMCommon.DomainObjects
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Runtime.CompilerServices
Imports Infragistics.Win.UltraWinTree

Partial Public Class EllerixADHelperClass

    ''' <summary>
    ''' Copies a binary attribute into a new Byte array. A missing attribute, an empty value or a
    ''' value whose first element is not a Byte gives an empty array by default, or Nothing when
    ''' ReturnEmptyArrayOnFail is False. For example, a two-byte value {&amp;H0A, &amp;HFF} comes
    ''' back as a separate two-element array.
    ''' </summary>
    Public Shared Function GetBinaryProp(ByVal DE As DirectoryEntry,
                                         ByVal PropName As String,
                                         Optional ByVal ReturnEmptyArrayOnFail As Boolean = True) As Byte()
        Dim result = GetProp(DE, PropName, False)

        ' Only element 0 is type-checked. A missing attribute arrives as Nothing, which is not an
        ' Array, so it goes straight to the fallback branch.
        If TypeOf result Is Array AndAlso result.length > 0 AndAlso TypeOf result(0) Is Byte Then
            Dim bin(result.length - 1) As Byte
            For idx As Integer = 0 To result.Length - 1
                bin(idx) = CByte(result(idx))
            Next

            Return bin
        Else
            If ReturnEmptyArrayOnFail Then
                Return New Byte() {}
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the raw cached value of one attribute. It throws ArgumentNullException when DE is
    ''' Nothing or PropName is empty. Read failures are swallowed and come back like a missing
    ''' attribute, so a caller can't tell "absent" from "error".
    ''' </summary>
    Public Shared Function GetProp(ByVal DE As DirectoryEntry,
                                   ByVal PropName As String,
                                   Optional ByVal AlwaysReturnAsArray As Boolean = False) As Object
        If DE Is Nothing Then Throw New ArgumentNullException("DE parameter is null")
        If String.IsNullOrEmpty(PropName) Then Throw New ArgumentNullException("PropName parameter is null or empty.")

        Dim ret As Object
        Try
            ' Loads only the named attribute when it is not yet cached, so attributes that the
            ' default cache load leaves out can still be read.
            If Not DE.Properties.Contains(PropName) Then DE.RefreshCache(New String() {PropName})
        Catch ex As Exception
            If DebugSetForAD Then WriteAppLog(ex.ToString, EventLogEntryType.Warning, 406)
            ' Falls back to a full cache reload. This call sits inside the Catch block, so if it
            ' throws as well, the exception reaches the caller.
            DE.RefreshCache()
        End Try

        Try
            If DE.Properties.Contains(PropName) Then
                ' PropertyValueCollection.Value gives Nothing for no values, the single object for
                ' one value, and an Object array for several values.
                ret = DE.Properties(PropName).Value

                'special case, ensure ret will always be an array, even if only one value was requested.
                If AlwaysReturnAsArray Then
                    ' Wraps a scalar so callers can always iterate; for example, "a@b" becomes
                    ' {"a@b"}. A Byte() value is already an Array, so it is returned as-is and not
                    ' wrapped.
                    If Not TypeOf ret Is Array Then ret = New Object() {ret}
                End If
            Else
                If AlwaysReturnAsArray Then
                    ' A missing attribute becomes a zero-length Object array in array mode, so For
                    ' Each loops in callers run zero times instead of failing on Nothing.
                    ret = Array.CreateInstance(GetType(Object), 0)
                Else
                    ret = Nothing
                End If
            End If
        Catch ex As Exception
            ' Logs only when DebugSetForAD is set. It then tries a full refresh, ignores any
            ' failure of that refresh, and returns the same empty result as a missing attribute.
            If DebugSetForAD Then WriteAppLog(ex.ToString, EventLogEntryType.Warning, 406)
            'possiblity DE is having an issue and needs to have it's cache updated. Try to do it.
            Try
                DE.RefreshCache()
            Catch
            End Try

            If AlwaysReturnAsArray Then
                ret = Array.CreateInstance(GetType(Object), 0)
            Else
                ret = Nothing
            End If
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Only a boxed Boolean counts as a value. A missing attribute, a string such as "TRUE" or a
    ''' multi-valued array all give False.
    ''' </summary>
    Public Shared Function GetBooleanProp(ByVal DE As DirectoryEntry,
                                          ByVal PropName As String) As Boolean
        Dim result = GetProp(DE, PropName, False)

        If TypeOf result Is Boolean Then
            Return CBool(result)
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Accepts a boxed Int32 or a string that parses as Int32. For example, "42" gives 42, while
    ''' "abc", an Int64 value, an array or a missing attribute give 0, so 0 also means "no usable
    ''' value".
    ''' </summary>
    Public Shared Function GetInt32Prop(ByVal DE As DirectoryEntry, ByVal PropName As String) As Int32
        Dim result = GetProp(DE, PropName, False)
        Dim ret As Int32

        If TypeOf result Is Int32 Then
            ret = CInt(result)
        ElseIf TypeOf result Is String Then
            If Not Int32.TryParse(CStr(result), ret) Then
                ret = 0
            Else
            End If
        Else
            ret = 0
        End If

        Return ret
    End Function


    ''' <summary>
    ''' Returns the site name for the specified computer
    ''' </summary>
    Public Shared Function GetSiteName(ByVal ComputerName As String) As String
        ' Treats a return code of 0 from DsGetSiteName as success and reads the name from the
        ' StringBuilder; any other code gives "".
        Dim siteName As New StringBuilder
        If DsGetSiteName(ComputerName, siteName) = 0 Then
            Return siteName.ToString
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Joins the values of a multi-valued string attribute with MultiValueDelimiter, which defaults
    ''' to vbCr. For example, {"a","b"} gives "a" &amp; vbCr &amp; "b". A single string is returned
    ''' unchanged, and arrays of other types or a missing attribute give "".
    ''' </summary>
    Public Shared Function GetStringProp(ByVal DE As DirectoryEntry,
                                         ByVal PropName As String,
                                         Optional ByVal MultiValueDelimiter As String = vbCr) As String
        Dim result = GetProp(DE, PropName, False)


        If TypeOf result Is Array Then
            ' Only the first element's type is checked; the For Each below then casts every
            ' element to String.
            If result.length > 0 AndAlso TypeOf result(0) Is String Then
                Dim sb As New StringBuilder
                For Each s As String In result
                    sb.Append(s).Append(MultiValueDelimiter)
                Next
                ' The array has at least one element here, so at least one delimiter was appended,
                ' and removing the last one stays within the builder's length.
                sb.Remove(sb.Length - MultiValueDelimiter.Length, MultiValueDelimiter.Length)
                Return sb.ToString
            Else
                Return ""
            End If
        ElseIf TypeOf result Is String Then
            Return CStr(result)
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Joins the values of the network address attribute with vbCr, splits them again and returns
    ''' the text after the first "netbios:" entry. For example, {"ncacn_ip_tcp:host1",
    ''' "netbios:HOST1"} gives "HOST1". When no entry has that prefix, this overload returns the
    ''' whole joined string.
    ''' </summary>
    Public Shared Function GetNetbiosNameFromNetworkAddressProp(ByVal DE As DirectoryEntry,
                                                                Optional ByVal Is55 As Boolean = False) As String
        Dim networkAddress = GetStringProp(DE, CStr(IIf(Is55, "network-address", "networkaddress")), vbCr)
        If networkAddress = "" Then Return ""
        For Each na As String In networkAddress.Split(New Char() {vbCr})
            If na.StartsWith("netbios:", StringComparison.OrdinalIgnoreCase) Then
                ' Splitting into at most 2 parts keeps any later colons in the returned name.
                Dim temp = na.Split(":".ToCharArray, 2)
                Return temp(1)
            End If
        Next

        'weird, but return this anyway
        Return networkAddress
    End Function


    ''' <summary>
    ''' Parses the same way as the DirectoryEntry overload but reads from a SearchResult, and it
    ''' returns String.Empty when no "netbios:" entry exists.
    ''' </summary>
    Public Shared Function GetNetbiosNameFromNetworkAddressProp(ByVal SR As System.DirectoryServices.SearchResult,
                                                                Optional ByVal Is55 As Boolean = False) As String
        Dim networkAddress = GetSRStringProp(SR, CStr(IIf(Is55, "network-address", "networkaddress")), vbCr)
        If networkAddress = String.Empty Then Return String.Empty
        For Each na As String In networkAddress.Split(New Char() {vbCr})
            If na.StartsWith("netbios:", StringComparison.OrdinalIgnoreCase) Then
                Dim temp = na.Split(":".ToCharArray, 2)
                Return temp(1)
            End If
        Next

        Return String.Empty
    End Function


    ''' <summary>
    ''' Writes the synch table to path only when the DataSet contains the match table. A Nothing
    ''' DataSet is silently ignored, and a DataSet without that table throws SyntaxErrorException.
    ''' </summary>
    Public Shared Sub SaveSynchTable(ByRef Data As DataSet,
                                     ByVal path As String)
        If Data IsNot Nothing Then
            If Data.Tables.Contains(EnumAndConstant.MatchUsersDataSetName) Then
                ' Takes a EllerixMutex with the same name LoadSynchTable uses, around the delete
                ' and the rewrite.
                Dim handle As New EllerixMutex(EnumAndConstant.MatchUsersDataSetName)
                Try
                    ' The file is deleted and then rewritten with the inline XSD schema, so
                    ' LoadSynchTable can restore column types such as the DateTime LastUpdated
                    ' column when it reads in Auto mode.
                    If IO.File.Exists(path) Then IO.File.Delete(path)
                    Data.WriteXml(path, XmlWriteMode.WriteSchema)
                Finally
                    ' Dispose runs in Finally, so the handle is disposed even when the delete or
                    ' the write throws.
                    handle.Dispose()
                End Try
            Else
                Throw New SyntaxErrorException("The dataset is not in the correct format for use.")
            End If
        End If
    End Sub


    'findmatchind's is in this file because it is tightly tied to synch tables and this is the sole location where a synch table is loaded.
    Public Shared Function FindMatchInDS(ByVal ds As DataSet, ByVal SourceVersion As MigrationType.ExchangeVersion, ByVal SourceGuidOrDN As String, ByVal TargetOrgExGuid As String) As DataRow
        ' Returns the single row that matches the source and belongs to the given target org, or
        ' Nothing otherwise. An empty table, a missing table or a missing key all return Nothing.
        If ds Is Nothing Then Return Nothing
        ' In VB, comparing Nothing with String.Empty using = is True, so a Nothing key also
        ' returns here.
        If SourceGuidOrDN = String.Empty Then Return Nothing
        If Not ds.Tables.Contains(EnumAndConstant.MatchUsersDataSetName) Then Return Nothing
        If ds.Tables(EnumAndConstant.MatchUsersDataSetName).Rows.Count = 0 Then Return Nothing

        Try
            Dim fe() As DataRow

            'exchange 5.5 mode
            If SourceVersion = MigrationType.ExchangeVersion.Exchange55 Then
                ' For the Exchange55 source version the key is the source DN; for all other
                ' versions it is the source GUID. Single quotes are doubled so the key stays one
                ' filter literal; for example, O'Neil becomes 'O''Neil'.
                fe = ds.Tables(EnumAndConstant.MatchUsersDataSetName).Select("SourceDistinguishedName = '" & SourceGuidOrDN.Replace("'", "''") & "'")
            Else
                fe = ds.Tables(EnumAndConstant.MatchUsersDataSetName).Select("SourceGUID = '" & SourceGuidOrDN.Replace("'", "''") & "'")
            End If

            ' Only exactly one matching row is accepted. MakeSynchTable allows duplicate keys, and
            ' two or more matches are treated the same as no match.
            If fe IsNot Nothing Then

                'The match must be for the right source and the target org guid must match the target org.

                If fe.GetLength(0) = 1 Then


                    ' A row whose TargetORGGUID is null never matches. Otherwise the stored org
                    ' GUID must equal TargetOrgExGuid.
                    If IsDBNull(fe(0).Item("TargetORGGUID")) Then
                        Return Nothing
                    ElseIf fe(0).Item("TargetORGGUID") = TargetOrgExGuid Then
                        Return fe(0)
                    Else
                        Return Nothing
                    End If

                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any exception, for example from evaluating the filter, is reported the same way as
            ' "no match".
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Reads the synch table XML while holding the same named mutex that SaveSynchTable uses. It
    ''' throws FileNotFoundException when the file is absent and SyntaxErrorException when the file
    ''' has no match table. The function name doubles as the result variable.
    ''' </summary>
    Public Shared Function LoadSynchTable(ByVal Path As String) As DataSet
        If System.IO.File.Exists(Path) Then
            LoadSynchTable = New DataSet
            Dim handle As New EllerixMutex(EnumAndConstant.MatchUsersDataSetName)
            Try
                ' Auto mode applies the inline schema that SaveSynchTable writes, so column types
                ' are restored rather than inferred as strings.
                LoadSynchTable.ReadXml(Path, XmlReadMode.Auto)
            Finally
                handle.Dispose()
            End Try

            ' The format check runs after the mutex is released, because it only inspects the
            ' in-memory DataSet.
            If LoadSynchTable.Tables.Contains(EnumAndConstant.MatchUsersDataSetName) = False Then
                LoadSynchTable = Nothing
                Throw New SyntaxErrorException("The dataset " & Path & " is not in the correct format for use.")
            End If
        Else
            Throw New IO.FileNotFoundException("The file " & Path & " was not found")
        End If

    End Function

    ''' <summary>
    ''' Creates the match table schema in Ds and creates Ds when it is Nothing; ByRef lets the
    ''' caller receive the new DataSet. An existing table is kept unless ForceRebuild is True, in
    ''' which case the table and all its rows are dropped and rebuilt empty.
    ''' </summary>
    Public Shared Sub MakeSynchTable(ByRef Ds As DataSet, ByVal DataSetName As String, Optional ByVal ForceRebuild As Boolean = False)
        If Ds Is Nothing Then
            Ds = New DataSet
        End If

        If Ds.Tables.Contains(EnumAndConstant.MatchUsersDataSetName) Then
            If ForceRebuild Then
                Ds.Tables.Remove(EnumAndConstant.MatchUsersDataSetName)
            Else
                'already done, and reload was not forced.
                Exit Sub
            End If
        End If

        ' The DataSet name becomes the root element name when the DataSet is written as XML. For
        ' example, "C:\data\match.xml" gives "match".
        Ds.DataSetName = IO.Path.GetFileNameWithoutExtension(DataSetName)

        'Set a table for this synch table's configuration
        Dim dt As DataTable = Ds.Tables.Add(EnumAndConstant.MatchUsersDataSetName)
        ' The invariant culture keeps string comparison and sorting in this table independent of
        ' the machine's regional settings.
        dt.Locale = Globalization.CultureInfo.InvariantCulture

        ' These column names must match the ones FindMatchInDS filters and reads: SourceGUID,
        ' SourceDistinguishedName and TargetORGGUID.
        dt.Columns.Add("SourceGUID", System.Type.GetType("System.String"))
        dt.Columns.Add("TargetGUID", System.Type.GetType("System.String"))

        dt.Columns.Add("SourceOrgGUID", System.Type.GetType("System.String"))
        dt.Columns.Add("TargetORGGUID", System.Type.GetType("System.String"))

        dt.Columns.Add("DisplayName", System.Type.GetType("System.String"))

        dt.Columns.Add("SourceDistinguishedName", System.Type.GetType("System.String"))
        dt.Columns.Add("TargetDistinguishedName", System.Type.GetType("System.String"))

        dt.Columns.Add("LastUpdated", System.Type.GetType("System.DateTime"))

        ' No column is unique or auto-incremented and all allow nulls, so duplicate and partly
        ' filled rows can be added.
        For Each dc As DataColumn In Ds.Tables(EnumAndConstant.MatchUsersDataSetName).Columns
            dc.Unique = False
            dc.AllowDBNull = True
            dc.AutoIncrement = False
        Next
    End Sub

    ''' <summary>
    '''   Convert a DN to an X500.
    ''' </summary>
    Public Shared Function DNtoX500(ByVal DN As String) As String

        ' Each match of rxDN is inserted at the front of the builder, which reverses the order.
        ' Matches A, B, C in DN order produce "/C/B/A", putting the rightmost and broadest DN part
        ' first.
        Dim x As New StringBuilder

        Dim part As Match
        For Each part In rxDN.Matches(DN)
            ' Splitting at the first "=" only keeps any "=" inside the value. Trim(Chr(34)) then
            ' removes the surrounding double quotes at both ends.
            If part.Value.EndsWith(Chr(34)) Then
                'this check is required because X.500 separates OU parts with commas (XHQ,XONE)
                'but cn values may contain commas. in AD, we find this:
                'CN="Smith, John",OU=Sales,O=MyCompany
                'which should become /OU=Sales/CN=Smith, John for X.500
                'if we also placed quotes around the cn value it would look all weird in Outlook etc.

                Dim s As String() = part.Value.Split("=".ToCharArray(), 2)
                x.Insert(0, "/" & s(0) & "=" & s(1).Trim(Chr(34)))
            Else
                x.Insert(0, "/" & part.Value)
            End If
        Next
        Return x.ToString
    End Function

    'takes a mail alias and strip the nonvalid character out of it
    Public Shared Function CleanMailAlias(ByVal inputStr As String,
                                          Optional ByRef onError As String = Nothing) As String
        ' inputStr must not be Nothing. An alias longer than 64 characters sets onError and
        ' returns Nothing; otherwise onError is left unchanged.
        If inputStr.Length > 64 Then
            onError = "Mail Alias is more than 64 characters"
            Return Nothing
        End If

        ' There are three alternatives: any character outside the allowed set (letters, digits,
        ' the listed punctuation, and ChrW(161) through ChrW(255)), a leading dot, and a trailing
        ' dot. ChrW(36) is "$" and ChrW(39) is an apostrophe. The lazy +? matches one character at
        ' a time, so each disallowed character is replaced on its own; with "_" as the
        ' replacement, "a  b" becomes "a__b".
        Dim pattern As String = "(?:" &
            "(?:[^A-Za-z_0-9!#" & ChrW(36) & "%&" & ChrW(39) & "*+.\-/=?^_`{|}~" & ChrW(161) & "-" & ChrW(255) & "])+?" &
            ")" &
            "|" &
            ("^\.") &
            "|" &
            ("\." & ChrW(36) & "")
        ' The replacement text is read from the DefaultReplaceCharForMailAlias app setting on
        ' every call.
        Dim replaceChar As String = HelperClass.ObtainAppSetting("DefaultReplaceCharForMailAlias", HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")

        Return Regex.Replace(inputStr, pattern, replaceChar, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End Function


    'Support function to dump the directory entry trace for Support purpose or debug purpose
    Public Shared Function DirPropsToEventString(ByVal DE As DirectoryEntry) As String

        ' Builds a readable dump of every cached attribute, one block per attribute, sorted by
        ' upper-cased name and framed by 80-character "=" lines.
        Dim work As New StringBuilder
        Try
            ' A full cache reload makes PropertyNames list all loaded attributes; a failure is
            ' ignored and whatever is already cached gets dumped.
            DE.RefreshCache()
        Catch ex As Exception
        End Try


        Dim Properties As New Generic.List(Of String)
        For Each a As String In DE.Properties.PropertyNames()
            Properties.Add(a.ToUpper)
        Next

        ' PROXYADDRESSES is always listed, so its absence shows up as "<not set>" instead of being
        ' left out.
        If Properties.Contains("PROXYADDRESSES") Then
        Else
            Properties.Add("PROXYADDRESSES")
        End If

        Properties.Sort()

        For Each strProperty As String In Properties
            Dim results As Object

            Try
                results = GetProp(DE, strProperty, False)

                If results Is Nothing Then
                    work.AppendLine().AppendLine().Append(strProperty & ": <not set>")
                Else
                    ' Arrays split three ways: a one-element array is formatted by its single
                    ' element, an empty array prints "<not set>", and a longer array is enumerated
                    ' value by value.
                    If TypeOf results Is Array Then        'multi value property
                        If CType(results, Array).Length = 1 Then
                            'actually, this is another case where I could see trouble in this function. Only the first value in the array results is converted based on it's type.
                            work.AppendLine.AppendLine.Append(strProperty & ": ")
                            If TypeOf results(0) Is DateTime Then
                                'honour the setting for DateTime
                                Try
                                    work.Append(CDate(results(0)).ToString("f"))
                                Catch ex As Exception
                                    work.Append("<property type, " & TypeName(results(0)) & ", not representable as string>")
                                End Try

                            ElseIf TypeOf results(0) Is ValueType Then
                                'collapse any array handling to avoid redundancy
                                Try
                                    ' Continuation lines are padded with spaces to the width of
                                    ' the name so the colons line up. For example, "COUNT" gives "
                                    ' : 3".
                                    work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & results(0).ToString)
                                Catch ex As Exception
                                    work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & "<property type, " & TypeName(results(0)) & ", is not representable as string")
                                End Try
                            ElseIf TypeOf results(0) Is String Then
                                'still have a problem making these turn out right
                                Try
                                    work.Append(results)
                                Catch ex As Exception
                                    work.Append("<property type, " & TypeName(results(0)) & ", not representable as string>")
                                End Try

                            ElseIf TypeOf results(0) Is Int32 OrElse
                                    TypeOf results(0) Is Int64 OrElse
                                    TypeOf results(0) Is Single OrElse
                                    TypeOf results(0) Is Double OrElse
                                    TypeOf results(0) Is Int16 OrElse
                                    TypeOf results(0) Is UInt32 OrElse
                                    TypeOf results(0) Is UInt64 OrElse
                                    TypeOf results(0) Is UInt16 OrElse
                                    TypeOf results(0) Is Byte OrElse
                                    TypeOf results(0) Is SByte Then
                                Try
                                    work.Append(results(0).ToString)
                                Catch ex As Exception
                                    work.Append("<property type, " & TypeName(results(0)) & ", not representable as string>")
                                End Try
                            ElseIf results(0) Is Nothing Then
                                work.Append("<not set>")
                            Else
                                work.Append("<property type, " & TypeName(results(0)) & ", not representable as string>")
                            End If
                        Else
                            If CType(results, Array).Length = 0 Then
                                work.Append("<not set>")
                            Else
                                ' Each value of a multi-valued attribute is written after the
                                ' "NAME:..." header, on its own indented line when a line break is
                                ' appended.
                                work.AppendLine().AppendLine().Append(strProperty & ":...")
                                For Each value As Object In results
                                    If TypeOf value Is DateTime Then
                                        'honour the setting for DateTime
                                        Try
                                            work.Append(CDate(value).ToString("f"))
                                        Catch ex As Exception
                                            work.Append("<property type, " & TypeName(value) & ", not representable as string>")
                                        End Try

                                    ElseIf TypeOf value Is Byte Then
                                        ' Bytes are written as two-digit hex followed by a comma
                                        ' with no line break, so a binary value {&H0A, &HFF}
                                        ' prints as "0A,FF,". This branch is checked before the
                                        ' ValueType branch, so bytes never reach it.
                                        work.Append(CType(value, Byte).ToString("X2") & ",")
                                    ElseIf TypeOf value Is ValueType Then
                                        'collapse any array handling to avoid redundancy
                                        Try
                                            work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & value.ToString)
                                        Catch ex As Exception
                                            work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & "<property type, " & TypeName(value) & ", not representable as string")
                                        End Try
                                    ElseIf TypeOf value Is String Then
                                        'still have a problem making these turn out right
                                        Try
                                            work.AppendLine().Append(New String(" "c, strProperty.Length) + ": " + CType(value, String))
                                        Catch ex As Exception
                                            work.Append("<property type, " & TypeName(value) & ", not representable as string>")
                                        End Try

                                    ElseIf TypeOf value Is Int32 OrElse
                                            TypeOf value Is Int64 OrElse
                                            TypeOf value Is Single OrElse
                                            TypeOf value Is Double OrElse
                                            TypeOf value Is Int16 OrElse
                                            TypeOf value Is UInt32 OrElse
                                            TypeOf value Is UInt64 OrElse
                                            TypeOf value Is UInt16 Then
                                        Try
                                            work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & value.ToString)
                                        Catch ex As Exception
                                            work.Append("<property type, " & TypeName(value) & ", not representable as string>")
                                        End Try
                                    ElseIf value Is Nothing Then
                                        work.Append("<not set>")
                                    Else
                                        Try
                                            work.AppendLine().Append(New String(" "c, strProperty.Length) & ": " & "<property type not representable as string>")
                                        Catch ex As Exception
                                            work.Append("<property type, " & TypeName(value) & ", not representable as string>")
                                        End Try
                                    End If
                                Next
                            End If
                        End If


                    Else    'single value prop, if a multi value prop can only return 1 value, it won't hit this part of the if
                        ' A single value goes on the same line as its name, for example "COUNT:
                        ' 3".
                        work.AppendLine().Append(strProperty & ": ")
                        If TypeOf results Is DateTime Then
                            'honour the setting for DateTime
                            Try
                                work.Append(CDate(results).ToString("f"))
                            Catch ex As Exception
                                work.Append("<property type, " & TypeName(results) & ", not representable as string>")
                            End Try

                        ElseIf TypeOf results Is ValueType Then
                            'collapse any array handling to avoid redundancy
                            Try
                                work.Append(results.ToString)
                            Catch ex As Exception
                                work.Append("<property type, " & TypeName(results) & ", not representable as string")
                            End Try
                        ElseIf TypeOf results Is String Then
                            'still have a problem making these turn out right
                            work.Append(results)
                        ElseIf TypeOf results Is Int32 OrElse
                                TypeOf results Is Int64 OrElse
                                TypeOf results Is Single OrElse
                                TypeOf results Is Double OrElse
                                TypeOf results Is Int16 OrElse
                                TypeOf results Is UInt32 OrElse
                                TypeOf results Is UInt64 OrElse
                                TypeOf results Is UInt16 OrElse
                                TypeOf results Is Byte OrElse
                                TypeOf results Is SByte Then
                            Try
                                work.Append(results.ToString)
                            Catch ex As Exception
                                work.Append("<property type, " & TypeName(results) & ", not representable as string>")
                            End Try
                        ElseIf results Is Nothing Then
                            work.Append("<not set>")
                        Else
                            Try
                                work.Append("<property type not representable as string>")
                            Catch ex As Exception
                                work.Append("<property type, " & TypeName(results) & ", not representable as string>")
                            End Try
                        End If
                    End If
                End If

            Catch ex As Exception
                ' A failure on one attribute is recorded in the dump and the loop continues with
                ' the next name.
                work.AppendLine().AppendLine().Append(strProperty & ": <unable to get value>")
            End Try
        Next

        ' AppendLine writes Environment.NewLine, which is vbCrLf on Windows, so this replacement
        ' puts a tab after every line break and indents the body between the two banner lines.
        Return New String("="c, 80) & vbCrLf & work.ToString.Replace(vbCrLf, vbCrLf & vbTab) & vbCrLf & New String("="c, 80)
    End Function


    ''' <summary>
    ''' Extracts the "ou=...,o=..." tail at the end of a DN, lowercased and trimmed, or returns ""
    ''' when there is no match. For example, "cn=Bob,ou=Sales,o=Org" gives "ou=sales,o=org".
    ''' </summary>
    Public Shared Function GetSiteDn(dn As String) As String
        ' The class [ -ÿ] covers the characters from space through U+00FF, commas included. Site
        ' is lazy and the pattern is anchored at the end, so Site stops at the first ",o=" after
        ' the leftmost "ou=" that can lead to a match, and org takes everything after it.
        Dim siteRx As String = "ou=(?<Site>[ -ÿ]+?),o=(?<org>[ -ÿ]+)$"
        Dim opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Dim Site As New StringBuilder
        Dim regexMatch As Match = Regex.Match(dn, siteRx, opts)
        If (regexMatch.Success = True) Then
            Site.Append("ou=") _
                .Append(regexMatch.Groups("Site").Value.ToLower.Trim) _
                .Append(",o=") _
                .Append(regexMatch.Groups("org").Value.ToLower.Trim())
        End If

        Return Site.ToString
    End Function
End Class
