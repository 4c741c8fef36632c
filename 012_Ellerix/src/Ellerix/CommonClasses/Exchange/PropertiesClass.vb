' Presents one MAPI object's properties, reached through the MAPI33 library, as an enumerable and
' indexable collection. PropertiesClass keeps the native object, a tag list that
' ObjectWithProperties fills, and a table of named-property names. Its typed default indexers read
' a tag through PropertyClass and write through AddProperty and then SaveChanges. PropertyClass
' reads one value with GetProps, or wraps a value it is given, works out a display name and sorts
' the value into a coarse PropertyTypes category. PropertyEnumerator walks a copy of the tag list
' and reads each property only when Current is asked for. Multi-valued binary values skip the
' library and go through a hand-declared IMAPIProp COM interface, using buffers laid out field by
' field.
Imports System.Runtime.InteropServices
Imports MAPI33
Imports MAPI33.MapiTypes

Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' Exposes IList so callers can use For Each and an integer indexer, but most list-changing
    ''' members do nothing. The tag arrays are rebuilt after each successful write unless
    ''' PropListUpdatingSuspended is True, so a batch of writes should be bracketed by suspending
    ''' and then resuming.
    ''' </summary>
    Public Class PropertiesClass
        Implements IList

        ''' <summary>
        ''' Walks a fixed array of tags handed over by GetEnumerator, so tags added to the object
        ''' during enumeration are not seen. Each step builds a fresh PropertyClass, which makes one
        ''' GetProps call on the shared MAPI object.
        ''' </summary>
        Public Class PropertyEnumerator
            Implements IEnumerator
            Implements IDisposable

            ''' <summary>
            ''' Starts at -1, meaning before the first element, which is the state IEnumerator
            ''' requires before the first MoveNext.
            ''' </summary>
            Dim Position As Int32 = -1
            ''' <summary>
            ''' This is the caller's array, not the owner's list, so clearing or refilling allTags
            ''' on PropertiesClass does not disturb a running enumeration.
            ''' </summary>
            Dim allTags() As MAPI33.Tags
            Dim thatSession As Session
            Dim thatObject As __MAPI33__INTERNALS__.MAPIProp
            Dim theProperty As PropertyClass
            ''' <summary>
            ''' Takes the same MAPI object and session as the owning collection, so every
            ''' PropertyClass it yields reads from that object and reports results to that session's
            ''' tracker.
            ''' </summary>
            Sub New(ByVal theObject As __MAPI33__INTERNALS__.MAPIProp, ByVal sess As Session, allTags() As MAPI33.Tags)
                thatSession = sess
                thatObject = theObject
                Me.allTags = allTags
            End Sub

            ''' <summary>
            ''' Advances first and then tests, so the first call moves to index 0. With an empty tag
            ''' array, or once Position reaches the array length, no Return runs and the function
            ''' yields Boolean's default False. Calls past the end keep increasing Position, which
            ''' keeps Current throwing.
            ''' </summary>
            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                Position += 1
                If allTags.Length = 0 Then
                    'Nothing to move to next to...
                ElseIf Position < allTags.Length Then
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Has nothing of its own to release; the MAPI object it reads from is disposed through
            ''' the owning PropertiesClass in DisposeObject.
            ''' </summary>
            Public Sub Dispose() Implements System.IDisposable.Dispose

            End Sub

            ''' <summary>
            ''' Puts the cursor back before the first element, so the next MoveNext yields index 0
            ''' again and reads the property afresh.
            ''' </summary>
            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                Position = -1
            End Sub

            ''' <summary>
            ''' Builds a new PropertyClass on every read, so asking for Current twice makes two MAPI
            ''' calls and returns two different objects. If the GetProps call fails with a code
            ''' other than the tolerated ones, the PropertyClass constructor throws from here.
            ''' </summary>
            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                Get
                    ' Covers both ends: before the first MoveNext (Position -1) and after the last
                    ' one (Position equals Length). With a three-tag array, Position 3 throws
                    ' while 0 to 2 read a property.
                    If Position = -1 OrElse Not Position < allTags.Length Then
                        Throw New System.IndexOutOfRangeException("No current object yet exists")
                    End If
                    ' Keeps only the most recently built property; nothing else in the enumerator
                    ' reads this field back.
                    theProperty = New PropertyClass(thatObject, allTags(Position), thatSession)
                    Return theProperty
                End Get
            End Property

        End Class

        Partial Public Class PropertyClass
            ''' <summary>
            ''' Coarse category of a value, set by the PropertyClass constructors from the runtime
            ''' type of the MAPI value. ToString and ArrayElementType branch on it. Null is the
            ''' first member and so the default, which is what a value matching none of the TypeOf
            ''' tests is left with.
            ''' </summary>
            Public Enum PropertyTypes
                [Null]
                Array
                [String]
                [Date]
                [Numeric]
                [ByteArray]
                [Boolean]
                [IntPtr]
                [Object]
                [MapiSpecific]
                [GUID]
            End Enum
            ''' <summary>
            ''' Property type codes as they appear in the low bits of a tag. They are compared with
            ''' _tagType, which keeps the low 12 bits of the tag. Multi-valued tags carry an extra
            ''' &amp;H1000 bit, which that masking drops, so the multi-valued and single-valued
            ''' forms share one member here.
            ''' </summary>
            Enum TagTypes
                Actions = &HFE  '()            SRestriction was used to define triggers that the Rules engine will execute when the rule is processed by the rules service provider, either on the server or on the client.
                AppDate = &H7   ' double       Windows date and time format but without time zone adjustment.See MapiTypes.MapiAppTime
                Binary = &H102  '()            ByteArray.
                [Boolean] = &HB   '()            Boolean
                CLSID = &H48    ' GUID         DataGuid represents a MAPI UID (or GUID).  The size of the DataGuid is equal to sizeof(GUID).
                Currency = &H6  '(Int64)       Contains a 64-bit signed integer scaled by 10,000, to give a fixed point number with 15 digits to the left of the decimal point and 4 digits to the right.
                [Double] = &H5
                [Error] = &HA     ' Int32        32-bit Int32 value that represents an error value in a property value.
                FileEA = &H104  '()            Serialized Extended Attribute (EA) list.
                FileHandle = &H103  ' Pointer  Data contains a pointer to an open file.
                Float = &H4
                [Short] = &H2
                [Integer] = &H3                  '32-bit Int32.
                [Long] = &H14                    '64-bit Int64
                Null = &H1
                [Object] = &HD
                Restriction = &HFD  '()        SRestriction Used to define Search Folder criteria.
                [String] = &H1E                '8-bit string.
                [Date] = &H40   '              A 64-bit value.  Represents the number of 100-nanosecond intervals since January 1, 1601
                Unicode = &H1F  '              Unicode string.
                Virtual = &H105
            End Enum
            Dim _errorString As String
            Dim _errorValue As Int32
            Dim _name As String
            ''' <summary>
            ''' Full 32-bit tag as read or supplied, including the multi-valued bit; IsMultiValued
            ''' and Name work from it.
            ''' </summary>
            Dim _tag As UInt32
            Dim _tagType As TagTypes
            ''' <summary>
            ''' Raw MAPI33 value object; the typed accessors test its runtime type rather than
            ''' _valueType before unwrapping it.
            ''' </summary>
            Dim _value As Object
            Dim _valueType As PropertyTypes
            ''' <summary>
            ''' Filled lazily by SimplifiedTagNames and shared by every PropertyClass instance in
            ''' the process.
            ''' </summary>
            Private Shared _simplifiedTagNames As Dictionary(Of UInt32, String)
            Dim _isNamedProp As Boolean
            Dim _namedProp As MAPI33.MAPINAMEID
            ''' <summary>
            ''' Set only by the constructor that reads from a MAPI object; when it is Nothing,
            ''' SetProperty changes only the in-memory value.
            ''' </summary>
            Dim thatPropObject As __MAPI33__INTERNALS__.MAPIProp
            Dim thatSession As Session
            ''' <summary>
            ''' Maps each tag value to a name from MAPI33.Tags that starts with PR_, trimming a
            ''' trailing _W or _A so that both string forms show as one name. The map is built on
            ''' first use and then reused.
            ''' </summary>
            Public Shared ReadOnly Property SimplifiedTagNames As Dictionary(Of UInt32, String)
                Get
                    If _simplifiedTagNames Is Nothing Then
                        _simplifiedTagNames = New Dictionary(Of UInt32, String)
                        ' Enum.GetNames returns every declared name, including aliases that share
                        ' a value, so one tag value can be visited several times.
                        Dim protags = System.Enum.GetNames(GetType(Tags)).Where(Function(__) (__.StartsWith("PR_", StringComparison.OrdinalIgnoreCase)))
                        For Each protag In protags
                            ' A name such as PR_X_W becomes PR_X, and so does PR_X_A; the two tag
                            ' values differ, so both keys map to the same text.
                            If protag.EndsWith("_w", StringComparison.OrdinalIgnoreCase) Then
                                _simplifiedTagNames.Item(CType(System.Enum.Parse(GetType(Tags), protag, True), UInt32)) = protag.Substring(0, protag.Length - 2)
                            ElseIf protag.EndsWith("_a", StringComparison.OrdinalIgnoreCase) Then
                                _simplifiedTagNames.Item(CType(System.Enum.Parse(GetType(Tags), protag, True), UInt32)) = protag.Substring(0, protag.Length - 2)
                            Else
                                ' Item assignment overwrites instead of throwing, so for aliased
                                ' values the name visited last wins; using Add here would throw on
                                ' the first alias.
                                _simplifiedTagNames.Item(CType(System.Enum.Parse(GetType(Tags), protag, True), UInt32)) = protag
                            End If
                        Next
                    End If
                    Return _simplifiedTagNames
                End Get
            End Property
            ''' <summary>
            ''' The doubled braces are escapes. With guid G and name N the result is "{G}N"; for
            ''' numeric IDs the name part is "0x" followed by hex, such as "{G}0x8101".
            ''' </summary>
            Const NamedPropertyTemplate As String = "{{{0}}}{1}"
            ''' <summary>
            ''' Wraps a value that has already been fetched, as the named-property indexers do, so
            ''' no MAPI call is made here. thatPropObject stays Nothing, so SetProperty on such an
            ''' instance only replaces the local value. This constructor never sets
            ''' _arrayElementType.
            ''' </summary>
            Sub New(ByVal Value As MAPI33.MapiTypes.Value, ByVal namedProp As MAPI33.MAPINAMEID)
                Dim PropTag As UInt32 = Value.PropTag
                _value = Value
                _tag = PropTag
                ' A non-Nothing name marks this as a named property, which IsNamedProp reports and
                ' Name later uses to build the "{guid}name" form.
                If Not namedProp Is Nothing Then _isNamedProp = True
                _namedProp = namedProp
                ' Shifting the UInt32 left 20 bits and then right 20 keeps the low 12 bits. For
                ' &H1234101F the result is &H01F (Unicode): the property ID and the &H1000
                ' multi-valued bit are both dropped.
                _tagType = _tag << 20 >> 20
                ' Tested from the most common types down; the first match wins, and a type with no
                ' branch leaves _valueType at Null. Error values are grouped with Numeric, so
                ' IsError, not ValueType, is how callers detect them.
                If TypeOf _value Is MapiTypes.MapiString Then
                    _valueType = PropertyTypes.String
                ElseIf TypeOf _value Is MapiTypes.MapiInt32 Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiBinary Then
                    _valueType = PropertyTypes.ByteArray
                ElseIf TypeOf _value Is MapiTypes.MapiSysTime Then
                    _valueType = PropertyTypes.Date
                ElseIf TypeOf _value Is MapiTypes.MapiBoolean Then
                    _valueType = PropertyTypes.Boolean
                ElseIf TypeOf _value Is MapiTypes.MapiUnicode Then
                    _valueType = PropertyTypes.String
                ElseIf TypeOf _value Is MapiTypes.MapiActions Then
                    _valueType = PropertyTypes.MapiSpecific
                ElseIf TypeOf _value Is MapiTypes.MapiAppTime Then
                    _valueType = PropertyTypes.Date
                ElseIf TypeOf _value Is MapiTypes.MapiBinaryArray Then
                    _valueType = PropertyTypes.Array

                ElseIf TypeOf _value Is MapiTypes.MapiCurrency Then
                    _valueType = PropertyTypes.MapiSpecific
                ElseIf TypeOf _value Is MapiTypes.MapiDouble Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiDoubleArray Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiError Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiFileEa Then
                    _valueType = PropertyTypes.MapiSpecific
                ElseIf TypeOf _value Is MapiTypes.MapiFileHandle Then
                    _valueType = PropertyTypes.IntPtr
                ElseIf TypeOf _value Is MapiTypes.MapiGuid Then
                    _valueType = PropertyTypes.GUID

                ElseIf TypeOf _value Is MapiTypes.MapiGuidArray Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiInt16 Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiInt16Array Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiInt32Array Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiInt64 Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiInt64Array Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiNull Then
                    _valueType = PropertyTypes.Null
                ElseIf TypeOf _value Is MapiTypes.MapiObject Then
                    _valueType = PropertyTypes.Object
                ElseIf TypeOf _value Is MapiTypes.MapiRestriction Then
                    _valueType = PropertyTypes.MapiSpecific
                ElseIf TypeOf _value Is MapiTypes.MapiSingle Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiSingleArray Then
                    _valueType = PropertyTypes.Array

                ElseIf TypeOf _value Is MapiTypes.MapiStringArray Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiUnicodeArray Then
                    _valueType = PropertyTypes.Array
                ElseIf TypeOf _value Is MapiTypes.MapiUnspecified Then
                    _valueType = PropertyTypes.MapiSpecific
                End If
            End Sub
            ''' <summary>
            ''' True when a name was passed in, or when the tag-based constructor resolved one
            ''' through GetNamesFromIDs.
            ''' </summary>
            Public ReadOnly Property IsNamedProp As Boolean
                Get
                    Return _isNamedProp
                End Get
            End Property
            ''' <summary>
            ''' The MAPINAMEID resolved for this tag, either a string or an integer form, or Nothing
            ''' for an ordinary tag.
            ''' </summary>
            Public ReadOnly Property NamedProp As MAPI33.MAPINAMEID
                Get
                    Return _namedProp
                End Get
            End Property

            'Will try to make it look like MFCMapi
            Sub New(ByVal thePropObject As __MAPI33__INTERNALS__.MAPIProp, ByVal PropTag As MAPI33.Tags, ByVal sess As Session)
                ' Reads one tag from the MAPI object, resolves a name for it, and records the
                ' returned value and its category. Result 0 and 263040 are accepted; any other
                ' code is passed to Utility.ThrowErrorOnFail, so a failing read can throw from
                ' this constructor.
                Dim allprops() As MapiTypes.Value
                Dim res As MAPI33.Error
                res = thePropObject.GetProps(New MAPI33.Tags() {PropTag}, 0, allprops)
                thatSession = sess
                ' Every GetProps result is logged to the session's tracker when a session exists,
                ' whether or not the read succeeded.
                If Not sess Is Nothing Then sess.CallResultsTracker.AddResult(res)
                Select Case res
                    ' These two codes fall through with no action. With 263040 the single returned
                    ' value may itself be a MapiError, which IsError later reports.
                    Case 0, 263040
                    Case Else
                        ' trak stays Nothing when there is no session; ThrowErrorOnFail then
                        ' receives Nothing for the tracker.
                        Dim trak As Session.MapiCallResultsTracker
                        If Not thatSession Is Nothing Then trak = thatSession.CallResultsTracker
                        Utility.ThrowErrorOnFail(res, "Failed to get property '" & PropTag.ToString & "'.  Return code from MAPI was: " & res.ToString & "[0x" & res.ToString("X") & "]", trak)
                End Select
                _tag = PropTag
                thatPropObject = thePropObject
                ' Tags at or above &H80000000 are resolved to a name with GetNamesFromIDs; lower
                ' tags take their name from the MAPI33.Tags enum.
                If Not CUInt(PropTag) < &H80000000UI Then
                    Dim tagsout() As MAPI33.MAPINAMEID
                    Dim intags() As MAPI33.Tags
                    intags = New MAPI33.Tags() {PropTag}
                    ' The result of this lookup is logged, but a failure here leaves _name empty,
                    ' and the hex fallback below then supplies it.
                    res = thePropObject.GetNamesFromIDs(intags, Nothing, 0, tagsout)
                    If Not sess Is Nothing Then sess.CallResultsTracker.AddResult(res)
                    If res = 0 Then
                        If Not tagsout Is Nothing Then
                            ' Only the first returned entry is used, matching the single tag
                            ' passed in; a MAPINAMEID of another subtype leaves _name empty but
                            ' still marks the property as named.
                            If TypeOf tagsout(0) Is MAPINAMEIDString Then
                                _name = String.Format(NamedPropertyTemplate, DirectCast(tagsout(0), MAPINAMEIDString).guid.ToString, DirectCast(tagsout(0), MAPINAMEIDString).name)
                            ElseIf TypeOf tagsout(0) Is MAPINAMEIDInt Then
                                _name = String.Format(NamedPropertyTemplate, DirectCast(tagsout(0), MAPINAMEIDInt).guid.ToString, "0x" & DirectCast(tagsout(0), MAPINAMEIDInt).id.ToString("X"))
                            End If
                            _isNamedProp = True
                            _namedProp = tagsout(0)
                        End If
                    End If
                Else
                    ' Enum.GetName returns Nothing for a value with no member, which the empty
                    ' check below treats the same as an empty string.
                    _name = System.Enum.GetName(GetType(MAPI33.Tags), PropTag)
                End If
                If _name = "" Then
                    ' Eight-digit hex of the full tag, so tag &H3001001F becomes "3001001F" when
                    ' no name is known.
                    _name = _tag.ToString("X8")
                End If
                ' Same 12-bit masking as the other constructor, done on the incoming tag, which is
                ' the same value as _tag.
                _tagType = CUInt(PropTag) << 20 >> 20
                ' Only a single returned value is kept; if GetProps returned nothing, _value stays
                ' Nothing and _valueType stays Null.
                If Not allprops Is Nothing Then
                    If allprops.Length = 1 Then
                        _value = allprops(0)
                    End If
                End If
                ' Unlike the value constructor, array branches here also set _arrayElementType,
                ' for example MapiInt16Array gives Array with Numeric elements.
                If TypeOf _value Is MapiTypes.MapiString Then
                    _valueType = PropertyTypes.String
                ElseIf TypeOf _value Is MapiTypes.MapiInt32 Then
                    _valueType = PropertyTypes.Numeric
                ElseIf TypeOf _value Is MapiTypes.MapiBinary Then
                    _valueType = PropertyTypes.ByteArray
                ElseIf TypeOf _value Is MapiTypes.MapiSysTime Then
                    _valueType = PropertyTypes.Date
                ElseIf TypeOf _value Is MapiTypes.MapiBoolean Then
                    _valueType = PropertyTypes.Boolean
                ElseIf TypeOf _value Is MapiTypes.MapiUnicode Then
                    _valueType = PropertyTypes.String
                ElseIf TypeOf _value Is MapiTypes.MapiActions Then
                    _valueType = PropertyTypes.MapiSpecific
                ElseIf TypeOf _value Is MapiTypes.MapiAppTime Then
                    _valueType = PropertyTypes.Date
                ElseIf TypeOf _value Is MapiTypes.MapiBinaryArray Then
                    _valueType = PropertyTypes.Array
                    _arrayElementType = PropertyTypes.ByteArray
                ElseIf TypeOf _value Is MapiTypes.MapiCurrency Then
                    _valueType = PropertyTypes.MapiSpecific
                Else
                    ' This test stands apart from the ElseIf chain below, but an error value
                    ' matches none of those branches, so Numeric stays.
                    If TypeOf _value Is MapiTypes.MapiError Then
                        _valueType = PropertyTypes.Numeric
                    End If
                    If TypeOf _value Is MapiTypes.MapiDouble Then
                        _valueType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiDoubleArray Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiFileEa Then
                        _valueType = PropertyTypes.MapiSpecific
                    ElseIf TypeOf _value Is MapiTypes.MapiFileHandle Then
                        _valueType = PropertyTypes.IntPtr
                    ElseIf TypeOf _value Is MapiTypes.MapiGuid Then
                        _valueType = PropertyTypes.GUID

                    ElseIf TypeOf _value Is MapiTypes.MapiGuidArray Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.GUID
                    ElseIf TypeOf _value Is MapiTypes.MapiInt16 Then
                        _valueType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiInt16Array Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.Numeric

                    ElseIf TypeOf _value Is MapiTypes.MapiInt32Array Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiInt64 Then
                        _valueType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiInt64Array Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiNull Then
                        _valueType = PropertyTypes.Null
                    ElseIf TypeOf _value Is MapiTypes.MapiObject Then
                        _valueType = PropertyTypes.Object
                    ElseIf TypeOf _value Is MapiTypes.MapiRestriction Then
                        _valueType = PropertyTypes.MapiSpecific
                    ElseIf TypeOf _value Is MapiTypes.MapiSingle Then
                        _valueType = PropertyTypes.Numeric
                    ElseIf TypeOf _value Is MapiTypes.MapiSingleArray Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.Numeric

                    ElseIf TypeOf _value Is MapiTypes.MapiStringArray Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.String
                    ElseIf TypeOf _value Is MapiTypes.MapiUnicodeArray Then
                        _valueType = PropertyTypes.Array
                        _arrayElementType = PropertyTypes.String
                    ElseIf TypeOf _value Is MapiTypes.MapiUnspecified Then
                        _valueType = PropertyTypes.MapiSpecific
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Tests the &amp;H1000 bit of the full tag. &amp;H1234101F is multi-valued;
            ''' &amp;H1234001F is not.
            ''' </summary>
            Public ReadOnly Property IsMultiValued() As Boolean
                Get
                    Return (_tag And &H1000) = &H1000
                End Get
            End Property
            ''' <summary>
            ''' Produces display text by category. Arrays are joined only for string, Boolean, date
            ''' and integer element tags; other categories return an explanatory message instead of
            ''' throwing. An empty or missing byte array reaches no Return and so yields Nothing.
            ''' </summary>
            Public Overrides Function ToString() As String
                Select Case _valueType
                    Case PropertyTypes.Array
                        ' _tagType has the multi-valued bit masked off, so a multi-valued Unicode
                        ' tag compares equal to TagTypes.Unicode here.
                        If _tagType = TagTypes.String OrElse _tagType = TagTypes.Unicode OrElse _tagType = TagTypes.Boolean OrElse _tagType = TagTypes.Date OrElse _tagType = TagTypes.Integer Then
                            ' Accumulates into the function's own return variable. Each element is
                            ' followed by "; ", so {"a","b"} gives "a; b; " with a trailing
                            ' separator.
                            For Each sval In Value
                                ToString = ToString & sval.ToString & "; "
                            Next
                        Else
                            Return "Cannot convert array of " & _tagType.ToString & " to a string value"
                        End If
                    Case PropertyTypes.Boolean
                        Return Value
                    Case PropertyTypes.ByteArray
                        ' The length is used as a Boolean, so zero counts as false; Value is
                        ' late-bound here because it is typed Object.
                        If Not Value Is Nothing AndAlso Value.length Then
                            ' BitConverter gives dash-separated hex pairs, such as "0A-FF-10" for
                            ' three bytes.
                            Return System.BitConverter.ToString(Value)
                        Else

                        End If
                    Case PropertyTypes.Date
                        Return Value
                    Case PropertyTypes.GUID
                        Return Value
                    Case PropertyTypes.Numeric
                        Return Value
                    Case PropertyTypes.String
                        Return Value
                    ' Covers Null, Object, IntPtr and MapiSpecific, and reports the tag type
                    ' instead of a value.
                    Case Else
                        Return "Cannot convert " & _tagType.ToString & " to a string value"
                End Select
            End Function
            ''' <summary>
            ''' Name of the MAPI33.Error member for an error value. It is Nothing when the value is
            ''' not an error, or when the code has no enum member.
            ''' </summary>
            Public ReadOnly Property ErrorString As String
                Get
                    If TypeOf _value Is MapiTypes.MapiError Then
                        Return System.Enum.GetName(GetType(MAPI33.Error), (DirectCast(_value, MapiTypes.MapiError)).Value)
                    Else

                    End If
                End Get
            End Property
            ''' <summary>
            ''' Error code held by an error value; for any other value no Return runs and the result
            ''' is the enum's zero value.
            ''' </summary>
            Public ReadOnly Property ErrorValue As MAPI33.Error
                Get
                    If TypeOf _value Is MapiTypes.MapiError Then
                        Return (DirectCast(_value, MapiTypes.MapiError)).Value
                    Else

                    End If
                End Get
            End Property
            ''' <summary>
            ''' The reliable error test, because _valueType lumps errors in with Numeric.
            ''' </summary>
            Public ReadOnly Property IsError As Boolean
                Get
                    Return TypeOf _value Is MapiTypes.MapiError
                End Get
            End Property
            ''' <summary>
            ''' Filled lazily for instances built from a value: first the named form, then the Tags
            ''' enum name, then eight-digit hex. Instances from the tag-reading constructor already
            ''' have _name set.
            ''' </summary>
            Public ReadOnly Property Name As String
                Get
                    If String.IsNullOrEmpty(_name) Then
                        If Not _namedProp Is Nothing Then
                            If TypeOf _namedProp Is MAPINAMEIDString Then
                                _name = String.Format(NamedPropertyTemplate, DirectCast(_namedProp, MAPINAMEIDString).guid.ToString, DirectCast(_namedProp, MAPINAMEIDString).name)
                            ElseIf TypeOf _namedProp Is MAPINAMEIDInt Then
                                _name = String.Format(NamedPropertyTemplate, DirectCast(_namedProp, MAPINAMEIDInt).guid.ToString, "0x" & DirectCast(_namedProp, MAPINAMEIDInt).id.ToString("X"))
                            End If
                        Else
                            ' Passes the UInt32 tag to Enum.GetName for MAPI33.Tags, which returns
                            ' Nothing when no member has that value.
                            _name = System.Enum.GetName(GetType(MAPI33.Tags), _tag)
                        End If
                        If String.IsNullOrEmpty(_name) Then
                            _name = _tag.ToString("X8")
                        End If
                    End If
                    Return _name
                End Get
            End Property

            ''' <summary>
            ''' Converts the stored UInt32 back to the library enum; the value keeps the
            ''' multi-valued bit.
            ''' </summary>
            Public ReadOnly Property Tag As MAPI33.Tags
                Get
                    Return _tag
                End Get
            End Property
            ''' <summary>
            ''' Low-12-bit type code; see the masking in the constructors.
            ''' </summary>
            Public ReadOnly Property TagType As TagTypes
                Get
                    Return _tagType
                End Get
            End Property
            ''' <summary>
            ''' Text for 8-bit, Unicode and single binary values; other types give "". Binary bytes
            ''' are decoded with Encoding.Default of the running platform.
            ''' </summary>
            Public ReadOnly Property ValueAsString As String
                Get
                    If TypeOf _value Is MapiTypes.MapiString Then
                        Return Utility.GetString(_value)
                    ElseIf TypeOf _value Is MapiTypes.MapiUnicode Then
                        Return Utility.GetString(_value)
                    ElseIf TypeOf _value Is MapiTypes.MapiBinary Then
                        Return System.Text.Encoding.Default.GetString(Utility.GetBinary(_value))
                    Else
                        Return ""
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Builds an ENTRYID from a single binary value; for any other type no Return runs and
            ''' the result is Nothing.
            ''' </summary>
            Public ReadOnly Property ValueAsEntryID As ENTRYID
                Get
                    Dim isBinary As Boolean = TypeOf _value Is MapiTypes.MapiBinary
                    If isBinary Then
                        Return MAPI33.ENTRYID.Create(_value)
                    Else

                    End If
                End Get
            End Property
            ''' <summary>
            ''' Bytes of a single binary value, or Nothing for any other type.
            ''' </summary>
            Public ReadOnly Property ValueAsBinary As Byte()
                Get
                    If TypeOf _value Is MapiTypes.MapiBinary Then
                        Return Utility.GetBinary(_value)
                    End If
                End Get
            End Property
            ''' <summary>
            ''' A date only for MapiSysTime; MapiAppTime and all other types give the default Date
            ''' value.
            ''' </summary>
            Public ReadOnly Property ValueAsDate As Date
                Get
                    If TypeOf _value Is MapiTypes.MapiSysTime Then
                        Return Utility.GetDate(_value)
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Writes a new value under the same tag. When the instance came from a MAPI object,
            ''' the write goes to the object and Result receives the failure code; otherwise only
            ''' the local value is replaced. On the object path _value keeps the value read earlier,
            ''' so Value still returns that.
            ''' </summary>
            Public Function SetProperty(ByVal Value As Object, Optional ByRef Result As MapiResult = Nothing) As Boolean
                ' _value must be set, because its tag is read late-bound; an instance whose read
                ' returned no value cannot be written this way.
                Dim propValue As MapiTypes.Value = MapiTypes.Value.Create(_value.proptag, Value)
                If Not thatPropObject Is Nothing Then
                    Dim res As MapiResult = New MapiResult(MAPI33.Helpers.Property.Set(thatPropObject, propValue))
                    If res.Success Then
                        Return True
                    Else
                        Result = res
                        Return False
                    End If
                Else
                    ' Detached instances always report success, because nothing is sent to MAPI.
                    SetMapiValue(propValue)
                    Return True
                End If
            End Function
            ''' <summary>
            ''' Reads only a 32-bit integer value; 16-bit and 64-bit values give 0 here.
            ''' </summary>
            Public ReadOnly Property ValueAsInt32 As Int32
                Get
                    If TypeOf _value Is MapiTypes.MapiInt32 Then
                        Return Utility.GetInteger(_value)
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Reads only a 64-bit integer value; anything else gives 0.
            ''' </summary>
            Public ReadOnly Property ValueAsInt64 As Int64
                Get
                    If TypeOf _value Is MapiTypes.MapiInt64 Then
                        Return DirectCast(_value, MapiTypes.MapiInt64).Value
                    End If
                End Get
            End Property
            ''' <summary>
            ''' The raw value as read or set, including error and null values, for callers that need
            ''' the MAPI33 type.
            ''' </summary>
            Public ReadOnly Property MapiPropValue As MapiTypes.Value
                Get
                    Return _value
                End Get
            End Property
            ''' <summary>
            ''' Category picked by the constructor; see PropertyTypes.
            ''' </summary>
            ReadOnly Property ValueType As PropertyTypes
                Get
                    Return _valueType
                End Get
            End Property
            ''' <summary>
            ''' Set only by the tag-reading constructor and only for array values; otherwise it
            ''' stays at the enum's default, Null.
            ''' </summary>
            Private _arrayElementType As PropertyTypes
            Public ReadOnly Property ArrayElementType As PropertyTypes
                Get
                    Return _arrayElementType
                End Get
            End Property
            ''' <summary>
            ''' The plain value: the string, number, date, bytes or array the MAPI value holds;
            ''' Nothing for a missing or error value. Setting it sets the property.
            ''' </summary>
            Public Property Value As Object
                Get
                    ' Error and null values are turned into Nothing, so callers cannot tell a
                    ' missing property from an error through Value alone.
                    If _value Is Nothing OrElse TypeOf _value Is MapiTypes.MapiError OrElse TypeOf _value Is MapiTypes.MapiNull Then Return Nothing
                    ' Late-bound access to the Value member of whichever MAPI33 wrapper type is
                    ' stored.
                    Return CObj(_value).Value
                End Get
                Set(ByVal value As Object)
                    SetProperty(value)
                End Set
            End Property
            ''' <summary>
            ''' Replaces the in-memory value without any MAPI call; SetProperty uses it for
            ''' instances that have no MAPI object.
            ''' </summary>
            Friend Sub SetMapiValue(ByVal Value As MapiTypes.Value)
                _value = Value
            End Sub

        End Class
#Region "Proprierties for the remote object"
        ''' <summary>
        ''' Tags of ordinary properties from the last GetPropList or its fallback; Count and
        ''' PropTags read this array.
        ''' </summary>
        Dim _propTags() As MAPI33.Tags
        ''' <summary>
        ''' Tags of named properties, as returned by GetIDsFromNames in ObjectWithProperties; paired
        ''' index by index with propNames.
        ''' </summary>
        Dim namedTags() As MAPI33.Tags
        ''' <summary>
        ''' _propTags followed by namedTags, in that order; enumeration and the integer indexer read
        ''' from it.
        ''' </summary>
        Friend allTags As List(Of MAPI33.Tags)
        Dim propNames() As MAPINAMEID
        ''' <summary>
        ''' Maps a named tag to its name; rebuilt by ObjectWithProperties and used by the
        ''' named-property indexers to label the PropertyClass they return.
        ''' </summary>
        Friend namedPropsTable As Dictionary(Of MAPI33.Tags, MAPINAMEID)
        ''' <summary>
        ''' Decides whether the property list is requested with the &amp;H80000000 flag when
        ''' ObjectWithProperties runs again.
        ''' </summary>
        Friend storeUnicodeOK As Boolean
        ''' <summary>
        ''' Hand-declared COM view of the native object, used only for multi-valued binary reads and
        ''' writes. With InterfaceIsIUnknown the three IUnknown slots are implied, so the declared
        ''' methods must stay in this exact order to line up with the native vtable.
        ''' </summary>
        <Runtime.InteropServices.ComImport()> _
<Guid("00020303-0000-0000-C000-000000000046")> _
<System.Runtime.InteropServices.InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
        Friend Interface IMAPIProp

            ''' <summary>
            ''' PreserveSig makes each method return its HRESULT as an HResult structure instead of
            ''' throwing, so callers must check Success themselves.
            ''' </summary>
            <PreserveSig()> Function GETLASTERROR(ByVal hResult As IntPtr, ByVal ulFlags As Int32, ByVal err As IntPtr) As HResult
            <PreserveSig()> Function SaveChanges(ByVal ulFlags As UInt32) As HResult
            ''' <summary>
            ''' PropTags points to a count followed by tags; values receives a MAPI-allocated buffer
            ''' that the caller frees with MAPIFreeBuffer.
            ''' </summary>
            <PreserveSig()> Function GetProps(ByVal PropTags As IntPtr, ByVal Flags As UInt32, ByRef count As Int32, ByRef values As IntPtr) As HResult
            <PreserveSig()> Function GetPropList(ByVal Flags As UInt32, <Out()> ByRef propList As IntPtr) As HResult
            <PreserveSig()> Function OpenProperty(ByVal propTag As UInt32, <MarshalAs(UnmanagedType.LPStruct), System.Runtime.InteropServices.InAttribute()> ByVal lpInterface As System.Guid, ByVal interfaceOptions As Int32, ByVal ulFlags As UInt32, <MarshalAs(UnmanagedType.IUnknown), Out()> ByRef obj As Object) As HResult
            ''' <summary>
            ''' Takes a pointer to hand-built property values; AddProperty builds that buffer for
            ''' binary arrays.
            ''' </summary>
            <PreserveSig()> Function SetProps(ByVal valueCount As Int32, ByVal values As IntPtr, ByRef lppProblems As IntPtr) As HResult
            <PreserveSig()> Function DeleteProps(ByVal propsToDelete As IntPtr, ByRef lppProblems As IntPtr) As HResult
            <PreserveSig()> Function CopyTo(ByVal ciidExclude As Int32, <MarshalAs(UnmanagedType.LPArray), System.Runtime.InteropServices.InAttribute()> ByVal rgiidExclude() As System.Guid, ByVal lpExcludeProps As IntPtr, ByVal ParentWindowHandle As IntPtr, ByVal lpProgress As IntPtr, <MarshalAs(UnmanagedType.LPStruct), System.Runtime.InteropServices.InAttribute()> ByVal lpInterface As System.Guid, ByVal DestObj As PropertiesClass.IMAPIProp, ByVal Flags As UInt32, <System.Runtime.InteropServices.Out()> ByRef lppProblems As IntPtr) As HResult
            <PreserveSig()> Function CopyProps(ByVal IncludedProps As IntPtr, ByVal ParentWindowHandle As IntPtr, ByVal lpProgress As IntPtr, <MarshalAs(UnmanagedType.LPStruct), System.Runtime.InteropServices.InAttribute()> ByVal lpInterface As System.Guid, ByVal lpDestObj As PropertiesClass.IMAPIProp, ByVal ulFlags As UInt32, ByRef Problems As IntPtr) As HResult
            <PreserveSig()> Function GetNamesFromIDs(ByVal PropTags As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal lpGuid As System.Guid, ByVal ulFlags As UInt32, ByRef PropNames As IntPtr) As HResult
            <PreserveSig()> Function GetIDsFromNames(ByVal Name As IntPtr, ByVal ulFlags As UInt32, ByRef Tags As IntPtr) As HResult

        End Interface
#End Region
#Region "Must be kept"
#Region "Instantiate the object with an IUNKNOWN pointer"
        ''' <summary>
        ''' The library's handle to the object whose properties this collection reflects; set by
        ''' ObjectWithProperties and used by nearly every member.
        ''' </summary>
        Public thatObject As __MAPI33__INTERNALS__.MAPIProp
#End Region
        ''' <summary>
        ''' When True, AddProperty, RemoveProperty and AddProperty by name skip the list rebuild;
        ''' setting the property back to False rebuilds once.
        ''' </summary>
        Private _propListUpdatingSuspended As Boolean
        ''' <summary>
        ''' When True, AddProperty first deletes the tag, so the set writes onto an absent property.
        ''' </summary>
        Public DeletePropBeforeSet As Boolean

#End Region
#Region "SaveChanges"
        ''' <summary>
        ''' Commits pending writes with flag value 6 and reports success only for result 0. The
        ''' typed indexer setters call it after every write.
        ''' </summary>
        Function SaveChanges() As Boolean
            Dim res As MAPI33.Error = thatObject.SaveChanges(CType(6, __MAPI33__INTERNALS__.MAPIProp.FLAGS))
            If Not thatSession Is Nothing Then thatSession.CallResultsTracker.AddResult(res)
            Return res = 0
        End Function
#End Region
#Region "Dispose object"
        ''' <summary>
        ''' Disposes the library object, swallowing any error, and then fully releases the COM
        ''' wrapper. The collection is unusable afterwards.
        ''' </summary>
        Sub DisposeObject()
            If Not thatObject Is Nothing Then
                Try
                    thatObject.Dispose()
                    GC.SuppressFinalize(thatObject)
                Catch ex As Exception
                End Try
            End If
            ' FinalReleaseComObject drops every managed reference to the wrapper at once, so any
            ' other holder of iProp loses its object too.
            If Not iProp Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(iProp)
                GC.SuppressFinalize(iProp)
            End If
        End Sub
#End Region
#Region "Dispose iProp"
        ''' <summary>
        ''' Releases only the hand-declared COM view and leaves the library object alive.
        ''' </summary>
        Sub DisposeIProp()
            If Not iProp Is Nothing Then
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(iProp)
                GC.SuppressFinalize(iProp)
            End If
        End Sub
#End Region
#Region "Get IMAPIProp via IUnknown"
        ''' <summary>
        ''' Obtained once from the library object's native pointer; GetMultivaluedBinary and the
        ''' binary-array path of AddProperty depend on it.
        ''' </summary>
        Dim iProp As IMAPIProp
        ''' <summary>
        ''' Only the first call creates iProp. Later calls keep it, even for a different PropObject.
        ''' An object with no native COM object behind it (NATIVEOBJECT zero) gets no iProp.
        ''' </summary>
        Private Sub GetIProp(ByVal PropObject As __MAPI33__INTERNALS__.MAPIProp)
            If iProp Is Nothing AndAlso PropObject.NATIVEOBJECT <> IntPtr.Zero Then
                Dim p As IntPtr = PropObject.NATIVEOBJECT
                iProp = DirectCast(System.Runtime.InteropServices.Marshal.GetTypedObjectForIUnknown(p, GetType(IMAPIProp)), IMAPIProp)
                System.Runtime.InteropServices.Marshal.Release(p)
            End If
        End Sub
#End Region
#Region "Constructors"
        ''' <summary>
        ''' Session whose CallResultsTracker receives MAPI result codes; it may be Nothing, and
        ''' every logging call checks for that.
        ''' </summary>
        Dim thatSession As Session
        ''' <summary>
        ''' Chooses Unicode mode from the store support mask: the &amp;H40000 bit set, or a failed
        ''' read, means Unicode; a successful read without the bit means 8-bit. Then it builds the
        ''' tag lists and the COM view.
        ''' </summary>
        Sub New(ByVal PropObject As __MAPI33__INTERNALS__.MAPIProp, ByVal sess As Session)
            thatSession = sess
            Dim pv() As MAPI33.MapiTypes.Value
            If PropObject.GetProps(New Tags() {Tags.PR_STORE_SUPPORT_MASK}, 0, pv) = 0 Then
                ' Assumes the single returned value is a 32-bit integer; a mask of &H40001 has the
                ' bit, so the list is fetched with Unicode.
                If (DirectCast(pv(0), MapiTypes.MapiInt32).Value And &H40000) = &H40000 Then
                    ObjectWithProperties(PropObject, thatSession, True)
                    storeUnicodeOK = True
                Else
                    ObjectWithProperties(PropObject, thatSession, False)
                End If
            Else
                ' A failed read defaults to Unicode rather than to 8-bit.
                storeUnicodeOK = True
                ObjectWithProperties(PropObject, thatSession, True)
            End If
            ' ObjectWithProperties has already called GetIProp, so this second call does nothing
            ' once iProp is set.
            GetIProp(PropObject)
        End Sub
        ''' <summary>
        ''' Sets only the Unicode flag. thatObject and the tag lists stay Nothing until
        ''' ObjectWithProperties runs, so members that use them cannot be called before then.
        ''' </summary>
        Protected Friend Sub New(ByVal Unicode As Boolean)
            storeUnicodeOK = Unicode
        End Sub
#End Region
        ''' <summary>
        ''' Reads the support mask live through the Int32 indexer, which returns 0 when the property
        ''' is absent, giving False.
        ''' </summary>
        Public ReadOnly Property SupportsUnicode As Boolean
            Get
                Return (Me.Property(Int32Tags.PR_STORE_SUPPORT_MASK, 0) And &H40000) = &H40000
            End Get
        End Property
#Region "Suspend property list updating"
        ''' <summary>
        ''' Setting True only stores the flag; setting False also rebuilds the tag lists from the
        ''' object, even if the flag was already False.
        ''' </summary>
        Public Property PropListUpdatingSuspended() As Boolean
            Get
                Return _propListUpdatingSuspended
            End Get
            Set(ByVal value As Boolean)
                _propListUpdatingSuspended = value
                If Not value Then
                    ObjectWithProperties(thatObject, thatSession, storeUnicodeOK)
                End If
            End Set
        End Property
#End Region
#Region "Dynamically add property"
        ''' <summary>
        ''' Writes one value and returns False instead of throwing; the failure is kept in
        ''' LastException. Binary arrays go through the hand-built COM path and everything else
        ''' through the library's SetProps. On success the tag lists are rebuilt unless updating is
        ''' suspended.
        ''' </summary>
        Function AddProperty(ByVal value As MAPI33.MapiTypes.Value) As Boolean
            Try
                Try
                    ' The inner Try makes a failed delete non-fatal: the exception is stored, but
                    ' the set below still runs.
                    If DeletePropBeforeSet Then
                        Dim res As MAPI33.Error = MAPI33.Helpers.Property.Delete(thatObject, value.PropTag)
                        Dim trak As Session.MapiCallResultsTracker
                        If Not thatSession Is Nothing Then trak = thatSession.CallResultsTracker
                        ' Delete results 0, 2147746063 and 2147942405 are tolerated silently; any
                        ' other code throws into the inner Catch.
                        If Not res = 0 AndAlso Not res = 2147746063 AndAlso Not res = 2147942405 Then
                            Utility.ThrowErrorOnFail(res, trak)
                        End If
                    End If
                Catch ex As Exception
                    _lastException = ex

                End Try
                ' Binary arrays are written by laying out one native property value by hand and
                ' passing it to IMAPIProp.SetProps.
                If TypeOf value Is MapiBinaryArray Then
                    'Special treatment to set a MapiBinaryArray
                    Dim vb As MapiBinaryArray = CType(value, MapiBinaryArray)
                    Dim ibuff As IntPtr
                    ' Sixteen bytes of header, then eight bytes per element for its length and
                    ' pointer, then the element bytes. For two elements of 3 and 5 bytes: 16 + 8 +
                    ' 3 + 8 + 5 = 40 bytes.
                    Dim sigsize As Integer = 16
                    For Each arr In vb.Value
                        sigsize = sigsize + 8
                        If Not arr Is Nothing Then sigsize = sigsize + arr.Length
                    Next
                    Dim lRess As HResult = MAPIAllocateBuffer(sigsize, ibuff)
                    Dim offset As Integer = 0
                    ' Header layout: tag at offset 0, zero at 4, element count at 8, and at 12 the
                    ' address of the length/pointer table.
                    Marshal.WriteInt32(ibuff, CInt(vb.PropTag))
                    offset += 4
                    Marshal.WriteInt32(ibuff, offset, 0)
                    offset += 4
                    Marshal.WriteInt32(ibuff, offset, vb.Value.Length)
                    offset += 4
                    ' Addresses are written as 32-bit integers through ToInt32 and WriteInt32, so
                    ' this layout matches a 32-bit process. The table starts right after the
                    ' 16-byte header.
                    Dim baseoffset As Integer = ibuff.ToInt32 + offset + 4
                    ' Element bytes are packed after the table; in the 40-byte example, data
                    ' starts at byte 32.
                    Dim reloffset As Integer = baseoffset + vb.Value.Length * 8
                    Marshal.WriteInt32(ibuff, offset, baseoffset)
                    offset += 4
                    ' Each element gets an eight-byte entry: length, then the address of its
                    ' bytes.
                    For c As Integer = 0 To vb.Value.GetUpperBound(0)
                        ' Nothing or empty elements become a zero length and zero pointer and add
                        ' no data bytes.
                        If vb.Value(c) Is Nothing OrElse vb.Value(c).Length = 0 Then
                            Marshal.WriteInt32(ibuff, offset, 0)
                            offset += 4
                            Marshal.WriteInt32(ibuff, offset, 0)
                            offset += 4
                        Else
                            Marshal.WriteInt32(ibuff, offset, vb.Value(c).Length)
                            offset += 4
                            Marshal.WriteInt32(ibuff, offset, reloffset)
                            offset += 4
                            ' Copies the element into the packed area; reloffset then moves past
                            ' it, so the next element follows directly.
                            System.Runtime.InteropServices.Marshal.Copy(CType(vb.Value(c), Byte()), 0, New System.IntPtr(reloffset), vb.Value(c).Length)
                            reloffset += vb.Value(c).Length
                        End If
                    Next
                    ' The SetProps result is recorded, and a nonzero result is raised like a
                    ' failed call.
                    Dim lRes As HResult = iProp.SetProps(1, ibuff, Nothing)
                    If Not thatSession Is Nothing Then thatSession.CallResultsTracker.AddResult(lRes.MapiError)
                    ' The buffer is freed before the result is checked, so a failure does not
                    ' leave it allocated.
                    MAPIFreeBuffer(ibuff)
                    If Not lRes.Success Then Throw New MapiException("Exception with property: " & vb.PropTag.ToString & "[" & vb.PropTag.ToString("X") & "]", lRes.MapiError)
                Else
                    Dim problems() As MAPI33.SPropProblem
                    ' Non-binary-array values go through the library; a call failure or a problem
                    ' on the single value both throw into the outer Catch.
                    Dim res As MAPI33.Error = thatObject.SetProps(New MAPI33.MapiTypes.Value() {value}, problems)
                    Dim trak As Session.MapiCallResultsTracker
                    If Not thatSession Is Nothing Then trak = thatSession.CallResultsTracker
                    Utility.ThrowErrorOnFail(res, "Exception with property: " & value.PropTag.ToString & "[" & value.PropTag.ToString("X") & "]", trak)
                    ' Only the first problem entry is checked, since exactly one value is written;
                    ' its nonzero Scode counts as true.
                    If Not problems Is Nothing AndAlso problems(0).Scode Then
                        Utility.ThrowErrorOnFail(problems(0).Scode, "Exception with property: " & value.PropTag.ToString & "[" & value.PropTag.ToString("X") & "]", trak)

                    End If
                End If
            Catch ex As Exception
                _lastException = ex
                Return False
            End Try
            ' Rebuilding re-reads the whole tag list with several MAPI calls, which is why batch
            ' writers suspend it.
            If Not _propListUpdatingSuspended Then
                ObjectWithProperties(thatObject, thatSession, storeUnicodeOK)
            End If
            Return True

        End Function
        ''' <summary>
        ''' Set by many members in place of throwing; some members clear it before their call, but
        ''' most only overwrite it on failure.
        ''' </summary>
        Private _lastException As Exception
        ReadOnly Property LastException As Exception

            Get
                Return _lastException
            End Get
        End Property
        ''' <summary>
        ''' Lets friend code record a failure in the same slot that LastException reports.
        ''' </summary>
        Friend Sub SetLastException(ByVal ex As Exception)
            _lastException = ex
        End Sub

        ''' <summary>
        ''' Opens the property as a stream for modification. When the property does not exist, it
        ''' opens again with the create flag. It returns Nothing on failure and stores any exception
        ''' in LastException.
        ''' </summary>
        ReadOnly Property PropStream(ByVal PropID As Tags) As MapiStream
            Get
                Try
                    Dim res As MAPI33.Error
                    Dim tmp As MAPI33.IUnknown
                    ' The interface option 1 and the Modify flag are passed on the first try; only
                    ' a NotFound result leads to the create attempt.
                    res = thatObject.OpenProperty(PropID, MAPI33.IStream.IID, 1, __MAPI33__INTERNALS__.MAPIProp.FLAGS.Modify, tmp)
                    If res = MAPI33.Error.NotFound Then
                        res = thatObject.OpenProperty(PropID, MAPI33.IStream.IID, 1, __MAPI33__INTERNALS__.MAPIProp.FLAGS.Modify Or __MAPI33__INTERNALS__.MAPIProp.FLAGS.Create, tmp)
                    End If
                    If Not thatSession Is Nothing Then thatSession.CallResultsTracker.AddResult(res)
                    If res = 0 Then
                        ' The stream wrapper is built from tmp, and tmp itself is disposed when
                        ' the Using block ends.
                        Using tmp
                            Return New MapiStream(MAPI33.IStream.FromIUnknown(tmp))
                        End Using
                    End If
                Catch ex As Exception
                    _lastException = ex
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Builds a MAPI value from a plain object and tag and delegates to AddProperty(Value).
        ''' Without a MAPI object no Return runs and the result is False.
        ''' </summary>
        Function AddProperty(ByVal value As Object, ByVal prop As MAPI33.Tags) As Boolean
            If Not thatObject Is Nothing Then
                Dim srcProp As MapiTypes.Value
                srcProp = MAPI33.MapiTypes.Value.Create(prop, value)
                Return AddProperty(srcProp)
            Else
                'Unimplemented. Add property to non-initialized object
            End If
        End Function
        ''' <summary>
        ''' Writes by name through the library helper, which resolves the name to an ID. It does not
        ''' honour DeletePropBeforeSet and does not capture exceptions, so a failure inside the
        ''' helper propagates.
        ''' </summary>
        Function AddProperty(ByVal value As Object, ByVal Prop As MAPI33.MAPINAMEID) As Boolean
            Dim res As MAPI33.Error = MAPI33.Helpers.Property.Set(thatObject, Prop, MAPI33.MapiTypes.Value.Create(Prop, value))
            If res = 0 Then
                If Not _propListUpdatingSuspended Then
                    ObjectWithProperties(thatObject, thatSession, storeUnicodeOK)
                End If
                Return True
            Else
                Return False
            End If
        End Function
#End Region
#Region "Remove properties (current implementation is experimental)"
        ''' <summary>
        ''' Deletes every tag in _propTags in one call and then walks the problem entries that
        ''' DeleteProps reports. The SaveChanges parameter hides the method of the same name, hence
        ''' Me.SaveChanges() below.
        ''' </summary>
        Function RemoveAllProperties(Optional ByVal SaveChanges As Boolean = False) As Boolean
            Dim lppProblems() As MAPI33.SPropProblem
            ' Uses the last tag list; named tags are not in _propTags and so are not deleted here.
            Dim res As MAPI33.Error = thatObject.DeleteProps(PropTags, lppProblems)
            For Each prop In If(lppProblems, New MAPI33.SPropProblem() {})
                Select Case prop.Tag
                    ' Tags in these four Case lists are left as they are when they cannot be
                    ' deleted; every other tag reaches Case Else.
                    Case CType(&HE02001E, MAPI33.Tags), CType(&HE02001F, MAPI33.Tags), CType(&HE03001E, MAPI33.Tags), CType(&HE03001F, MAPI33.Tags), CType(&HE04001E, MAPI33.Tags), CType(&HE04001F, MAPI33.Tags), CType(&H6644001E, MAPI33.Tags), CType(&H6644001F, MAPI33.Tags), CType(&H6656001E, MAPI33.Tags), CType(&H6656001F, MAPI33.Tags)
                    Case CType(&HE080003, MAPI33.Tags), CType(&HE080014, MAPI33.Tags), CType(&HE170003, MAPI33.Tags), CType(&HFF40003, MAPI33.Tags), CType(&HFF70003, MAPI33.Tags), CType(&HFFE0003, MAPI33.Tags), CType(&H340D0003, MAPI33.Tags), CType(&H66390003, MAPI33.Tags), CType(&H664B0014, MAPI33.Tags), CType(&H664C0102, MAPI33.Tags), CType(&H67480014, MAPI33.Tags), CType(&H674A0014, MAPI33.Tags)
                    Case CType(&H30070040, MAPI33.Tags), CType(&H30080040, MAPI33.Tags)
                    Case CType(&HE1B000B, MAPI33.Tags), CType(&H663A000B, MAPI33.Tags), CType(&H664A000B, MAPI33.Tags)
                    Case Else
                        Try
                            ' The type comes from the low 16 bits, so the multi-valued bit stays
                            ' in: &H1234101F gives &H101F, which matches no case, and the property
                            ' is left unchanged.
                            Select Case CType(CUInt(prop.Tag) And &HFFFF, PropertiesClass.PropertyClass.TagTypes)
                                Case PropertyClass.TagTypes.[String], PropertyClass.TagTypes.Unicode
                                    ' Each of these writes can rebuild the tag lists unless
                                    ' updating is suspended, and any failure is stored in
                                    ' LastException rather than thrown.
                                    AddProperty("", prop.Tag)
                                Case PropertyClass.TagTypes.Integer
                                    AddProperty(0, prop.Tag)
                                Case PropertyClass.TagTypes.Long
                                    AddProperty(0L, prop.Tag)
                                Case PropertyClass.TagTypes.Short
                                    AddProperty(CShort(0), prop.Tag)
                                Case PropertyClass.TagTypes.[Date]
                                    ' Date.FromFileTimeUtc(0) is the zero point of the FILETIME
                                    ' scale, used here as the empty date.
                                    AddProperty(Date.FromFileTimeUtc(0), prop.Tag)
                                Case PropertyClass.TagTypes.Boolean
                                    AddProperty(False, prop.Tag)
                            End Select
                        Catch ex As Exception

                        End Try
                End Select
            Next
            ' Overwrite failures do not affect the result, which depends only on DeleteProps and,
            ' if requested, SaveChanges.
            If SaveChanges Then
                Return Me.SaveChanges() AndAlso res = 0
            End If
            Return res = 0
        End Function
        ''' <summary>
        ''' Deletes one tag and rebuilds the lists unless suspended. A nonzero result or any
        ''' exception gives False, and the exception is not recorded.
        ''' </summary>
        Function RemoveProperty(ByVal Prop As MAPI33.Tags) As Boolean
            Try
                If MAPI33.Helpers.Property.Delete(thatObject, Prop) = 0 Then
                    If Not _propListUpdatingSuspended Then
                        ObjectWithProperties(thatObject, thatSession, storeUnicodeOK)
                    End If
                    Return True
                End If
            Catch ex As Exception
            End Try
            Return False
        End Function

#End Region
#Region "IEnumerable"

        ''' <summary>
        ''' Hands the enumerator a copy of allTags, so it sees named tags too, while Count counts
        ''' only _propTags.
        ''' </summary>
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator

            Return New PropertyEnumerator(thatObject, thatSession, allTags.ToArray)
        End Function


#End Region
#Region "Must be implemented for Property enumeration"
#Region "IList"
        ''' <summary>
        ''' Accepts only MAPI33 values; it returns -1 after the write, whatever AddProperty reports,
        ''' and 0 for any other type.
        ''' </summary>
        Private Function Add(ByVal value As Object) As Integer Implements IList.Add
            If TypeOf value Is MAPI33.MapiTypes.Value Then
                AddProperty(CType(value, MAPI33.MapiTypes.Value))
                Return -1
            End If
        End Function
        Private Function Contains(ByVal value As Object) As Boolean Implements IList.Contains
        End Function
        Private Function IndexOf(ByVal value As Object) As Integer Implements IList.IndexOf
        End Function
        ''' <summary>
        ''' Clears only the in-memory array; the MAPI object keeps its properties, and allTags is
        ''' not touched.
        ''' </summary>
        Public Sub Clear() Implements IList.Clear
            _propTags = Nothing
        End Sub
        Private Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements ICollection.CopyTo
        End Sub
        Private Sub Insert(ByVal index As Integer, ByVal value As Object) Implements IList.Insert
        End Sub
        Private Sub Remove(ByVal value As Object) Implements IList.Remove
        End Sub
        Private Sub RemoveAt(ByVal index As Integer) Implements IList.RemoveAt
        End Sub
        ''' <summary>
        ''' Length of _propTags, which excludes named tags. With 10 ordinary and 2 named tags, Count
        ''' is 10 while enumeration yields 12.
        ''' </summary>
        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return _propTags.Length
            End Get
        End Property
        ''' <summary>
        ''' Delegates to the array, so the answers are those of a System.Array.
        ''' </summary>
        Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Get
                Return _propTags.IsFixedSize
            End Get
        End Property
        Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Get
                Return _propTags.IsReadOnly
            End Get
        End Property
        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return _propTags.IsSynchronized
            End Get
        End Property
        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return _propTags.SyncRoot
            End Get
        End Property
        ''' <summary>
        ''' An index greater than the count is treated as a tag value, so Item(&amp;H3001001F) reads
        ''' that tag. Smaller indexes read allTags by position. Any failure yields Nothing and sets
        ''' LastException.
        ''' </summary>
        Private Property Item(ByVal index As Integer) As Object Implements IList.Item
            Get
                Try
                    ' Because the test is greater-than, an index equal to the count falls through
                    ' to allTags, which at that position holds the first named tag, if there is
                    ' one.
                    If index > _propTags.Length Then
                        Return New PropertyClass(thatObject, CType(index, MAPI33.Tags), thatSession)
                    End If
                    Return New PropertyClass(thatObject, allTags(index), thatSession)
                Catch ex As Exception
                    _lastException = ex
                    Return Nothing
                End Try
            End Get
            Set(ByVal value As Object)
            End Set
        End Property
        ''' <summary>
        ''' Converts the tag to its UInt32 value and defers to the UInt32 overload.
        ''' </summary>
        ReadOnly Property IsNullOrEmpty(ByVal PropID As Tags) As Boolean
            Get
                Return Me.IsNullOrEmpty(CUInt(PropID))
            End Get
        End Property
        ''' <summary>
        ''' True when the tag is absent, cannot be read, has a Nothing value, or is an empty array
        ''' or empty string; otherwise no assignment runs and the result stays False. Each check
        ''' rereads the property from MAPI.
        ''' </summary>
        ReadOnly Property IsNullOrEmpty(ByVal PropID As UInt32) As Boolean
            Get
                If Not PropertyExists(CType(PropID, Tags)) Then
                    IsNullOrEmpty = True
                ElseIf Me.Property(CLng(PropID)) Is Nothing Then
                    IsNullOrEmpty = True
                ElseIf Me.Property(CLng(PropID)).Value Is Nothing Then
                    IsNullOrEmpty = True
                Else
                    Dim p As PropertyClass = Me.Property(CLng(PropID))
                    ' An array of length 0 and a string "" both count as empty; the number zero
                    ' and False do not.
                    If TypeOf p.Value Is System.Array AndAlso CType(p.Value, System.Array).Length = 0 Then
                        IsNullOrEmpty = True
                    ElseIf TypeOf p.Value Is String AndAlso String.IsNullOrEmpty(CStr(p.Value)) Then
                        IsNullOrEmpty = True
                    End If
                End If
            End Get
        End Property
#Region "GetProps()"
        ''' <summary>
        ''' Time of the last successful check for each tag; paired with the next dictionary to form
        ''' a 100-millisecond cache.
        ''' </summary>
        Private _lastCheckPropExists As New Dictionary(Of Tags, Date)
        Private _lastPropExistsResult As New Dictionary(Of Tags, Boolean)

        ''' <summary>
        ''' Reports whether a tag can be read. A result less than 100 milliseconds old is answered
        ''' from the cache; otherwise GetProps is called and the outcome is cached for results 0 and
        ''' 263040 only.
        ''' </summary>
        ReadOnly Property PropertyExists(PropTag As Tags) As Boolean


            Get
                Dim res As MAPI33.Error
                If _lastCheckPropExists.ContainsKey(PropTag) AndAlso _lastPropExistsResult.ContainsKey(PropTag) Then
                    ' Both dictionaries must hold the tag; a check made 50 ms ago returns the
                    ' stored answer without a MAPI call, while one made 150 ms ago is redone.
                    If Date.UtcNow.Subtract(_lastCheckPropExists.Item(PropTag)).TotalMilliseconds < 100 Then
                        Return _lastPropExistsResult.Item(PropTag)
                    End If
                End If
                PropertyExists = False
                _lastException = Nothing
                Try
                    Dim v() As MAPI33.MapiTypes.Value
                    Dim mapibehavior As __MAPI33__INTERNALS__.MAPIProp.FLAGS = 0
                    ' Multi-valued tags are read with the &H80000000 flag, the same flag
                    ' ObjectWithProperties uses for Unicode lists.
                    If CBool(PropTag And MAPI33.Tags.MV_FLAG) Then
                        mapibehavior = &H80000000
                    End If
                    res = thatObject.GetProps(New MAPI33.Tags() {PropTag}, mapibehavior, v)
                    If Not thatSession Is Nothing Then thatSession.CallResultsTracker.AddResult(res)
                    If res = 0 Then
                        If Not v Is Nothing AndAlso Not TypeOf v(0) Is MAPI33.MapiTypes.MapiError Then
                            Return True
                        End If
                    ElseIf res = 263040 Then
                        ' For result 263040, one error value carrying code 2147942414 is still
                        ' counted as existing; any other error value means absent.
                        If v.Length = 1 AndAlso TypeOf v(0) Is MAPI33.MapiTypes.MapiError Then
                            Dim verror As MAPI33.MapiTypes.MapiError = CType(v(0), MAPI33.MapiTypes.MapiError)
                            If verror.Value = 2147942414 Then
                                Return True
                            End If
                        End If
                    Else
                        ' Any other result records an exception and returns False without caching,
                        ' so the next call asks MAPI again.
                        Me.SetLastException(New MapiException("Last call to 'PropertyExists' returned Error: " & res.ToString & " [" & res.ToString("X") & "]", res))
                        Return False
                    End If
                Finally
                    ' Runs on every exit path, including the Return statements inside Try, so
                    ' successful and partly successful reads are cached under the tag with the
                    ' current time.
                    If res = 0 OrElse res = 263040 Then
                        _lastPropExistsResult.Item(PropTag) = PropertyExists
                        _lastCheckPropExists.Item(PropTag) = Date.UtcNow
                    End If
                End Try
                Return PropertyExists
            End Get
        End Property

        ''' <summary>
        ''' Maps the name to an ID without creating one, then checks that ID; a name unknown to the
        ''' store gives False.
        ''' </summary>
        ReadOnly Property PropertyExists(ByVal NamedProp As MAPI33.MAPINAMEID) As Boolean
            Get
                Dim ids() As MAPI33.Tags
                If thatObject.GetIDsFromNames(New MAPINAMEID() {NamedProp}, 0, ids) = 0 Then
                    Return Me.PropertyExists(CType(ids(0), Tags))
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Converts raw UInt32 tags to Tags and defers to the Tags overload.
        ''' </summary>
        ReadOnly Property Props(ByVal TagsToGet() As UInt32) As List(Of MAPI33.MapiTypes.Value)
            Get
                Dim resTags As New List(Of Tags)
                For Each t In TagsToGet

                    resTags.Add(t)
                Next
                Return Me.Props(resTags.ToArray)
            End Get
        End Property
        ''' <summary>
        ''' Reads several values in one call; an empty array is turned into Nothing, which the
        ''' fallback in ObjectWithProperties also relies on to read every property.
        ''' </summary>
        ReadOnly Property Props(ParamArray ByVal TagsToGet() As Tags) As List(Of MAPI33.MapiTypes.Value)
            Get
                Dim res As MAPI33.Error
                If TagsToGet IsNot Nothing AndAlso TagsToGet.Length = 0 Then
                    TagsToGet = Nothing
                End If
                Dim r() As MAPI33.MapiTypes.Value
                res = thatObject.GetProps(TagsToGet, 0, r)
                ' A partial result (263040) still returns the whole array, so entries can be
                ' MapiError values for tags that failed.
                If res = 0 OrElse res = 263040 Then
                    Return New List(Of MAPI33.MapiTypes.Value)(r)
                Else
                    ' Failure returns an empty list and records the error by its enum name and hex
                    ' code.
                    SetLastException(New MapiException("Failed on last call to 'Props(Tags() TagsToGet)' with error: " & [Enum].GetName(GetType(MAPI33.Error), res) & " [" & res.ToString("X") & "]", res))
                    Return New List(Of MAPI33.MapiTypes.Value)
                End If
            End Get
        End Property
#End Region

#End Region
#End Region
#Region "Added for MSDN code compatibility"

        ''' <summary>
        ''' Converts raw UInt32 tags to Tags and defers to the Unicode Tags overload.
        ''' </summary>
        ReadOnly Property UnicodeProps(ByVal TagsToGet() As UInt32) As List(Of MAPI33.MapiTypes.Value)
            Get
                Dim resTags As New List(Of Tags)
                For Each t In TagsToGet

                    resTags.Add(t)
                Next
                Return Me.UnicodeProps(resTags.ToArray)
            End Get
        End Property
        ''' <summary>
        ''' Same as Props, but requests values with the &amp;H80000000 flag; failures give an empty
        ''' list and record nothing in LastException.
        ''' </summary>
        ReadOnly Property UnicodeProps(ParamArray ByVal TagsToGet() As Tags) As List(Of MAPI33.MapiTypes.Value)
            Get
                Dim res As MAPI33.Error
                If TagsToGet IsNot Nothing AndAlso TagsToGet.Length = 0 Then
                    TagsToGet = Nothing
                End If
                Dim r() As MAPI33.MapiTypes.Value
                res = thatObject.GetProps(TagsToGet, &H80000000, r)
                If res = 0 OrElse res = 263040 Then
                    Return New List(Of MAPI33.MapiTypes.Value)(r)
                Else
                    Return New List(Of MAPI33.MapiTypes.Value)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the internal array itself, so changes a caller makes to it show up in Count and
        ''' RemoveAllProperties.
        ''' </summary>
        ReadOnly Property PropTags() As MAPI33.Tags()

            Get
                Return _propTags
            End Get


        End Property

        ''' <summary>
        ''' Names paired index by index with namedTags; filled only when ObjectWithProperties
        ''' reaches the named-property step.
        ''' </summary>
        ReadOnly Property NamedPropsTags() As MAPI33.MAPINAMEID()

            Get
                NamedPropsTags = propNames
            End Get


        End Property
        ''' <summary>
        ''' Maps a name to its numeric tag; with Create left at True the store may assign a new ID.
        ''' Any failure returns 0.
        ''' </summary>
        Function GetNamedPropID(ByVal NamedProp As MAPI33.MAPINAMEID, Optional ByVal Create As Boolean = True) As UInt32
            Dim ids() As MAPI33.Tags
            Dim res As MAPI33.Error
            ' IIf returns Object, which is converted to the flags type; False passes 0, a lookup
            ' only.
            res = thatObject.GetIDsFromNames(New MAPINAMEID() {NamedProp}, IIf(Create, __MAPI33__INTERNALS__.MAPIProp.FLAGS.Create, 0), ids)
            If res = 0 Then
                Return CUInt(ids(0))
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Maps one tag back to its name, or returns Nothing when the lookup fails.
        ''' </summary>
        Function GetNamedProp(ByVal ID As UInt32) As MAPI33.MAPINAMEID
            Dim res As MAPI33.Error
            Dim t(0) As MAPI33.Tags
            t(0) = CType(ID, MAPI33.Tags)
            Dim tout() As MAPINAMEID
            res = thatObject.GetNamesFromIDs(t, Nothing, 0, tout)
            If res = 0 Then
                Return tout(0)
            End If
        End Function
#End Region
#Region "PropertiesClass"

        ''' <summary>
        ''' Int64 tag form of the indexer; the getter narrows to Tags, and the setter writes the
        ''' value and then saves.
        ''' </summary>
        Default Public Property [Property](ByVal PropTag As Int64, Optional ByVal ThrowErrorOnFail As Boolean = False) As PropertyClass
            Get
                Return [Property](CType(PropTag, Tags), ThrowErrorOnFail)
            End Get
            Set(ByVal value As PropertyClass)
                Me.AddProperty(value.Value, value.Tag)
                Me.SaveChanges()
            End Set
        End Property
        ''' <summary>
        ''' Reads a property. If the read yields an error value or throws, and the tag is a string
        ''' type, the other string type is tried once: &amp;H3001001F is retried as &amp;H3001001E,
        ''' and &amp;H3001001E as &amp;H3001001F. With ThrowErrorOnFail False, failures return the
        ''' error PropertyClass or Nothing.
        ''' </summary>
        Default Public Property [Property](ByVal PropTag As Tags, Optional ByVal ThrowErrorOnFail As Boolean = False) As PropertyClass
            Get
                Dim _res As PropertiesClass.PropertyClass = Nothing
                Dim alternateTried As Boolean = False
                Dim caughtException As Exception = Nothing

                Do
                    Try
                        ' Each pass makes one MAPI read; at most two passes run, because
                        ' alternateTried stops a third.
                        _res = New PropertyClass(thatObject, CType(PropTag, MAPI33.Tags), thatSession)
                        If Not _res.IsError Then
                            Return _res
                        Else
                            If (((PropTag And &HFF) = Tags.PT_UNICODE) OrElse ((PropTag And &HFF) = Tags.PT_STRING8)) And Not alternateTried Then
                                'Retry the other STRING PROPERTY
                                If ((PropTag And &HFF) = Tags.PT_UNICODE) Then
                                    ' Keeps the upper 24 bits and replaces the low byte with the
                                    ' other string type.
                                    PropTag = (PropTag And Not &HFF) Or Tags.PT_STRING8
                                ElseIf ((PropTag And &HFF) = Tags.PT_STRING8) Then
                                    PropTag = (PropTag And Not &HFF) Or Tags.PT_UNICODE
                                End If
                                alternateTried = True
                                Continue Do
                            End If
                        End If
                    Catch ex As Exception
                        ' Exceptions from the constructor, such as a rejected GetProps result, get
                        ' the same single retry with the other string type.
                        If (((PropTag And &HFF) = Tags.PT_UNICODE) OrElse ((PropTag And &HFF) = Tags.PT_STRING8)) And Not alternateTried Then
                            'Retry the other STRING PROPERTY
                            If ((PropTag And &HFF) = Tags.PT_UNICODE) Then
                                PropTag = (PropTag And Not &HFF) Or Tags.PT_STRING8
                            ElseIf ((PropTag And &HFF) = Tags.PT_STRING8) Then
                                PropTag = (PropTag And Not &HFF) Or Tags.PT_UNICODE
                            End If
                            alternateTried = True
                            Continue Do
                        Else
                            If ThrowErrorOnFail Then
                                caughtException = ex
                            End If
                        End If
                    Finally
                        ' Runs on every exit from the Try, including Return and Continue Do. It
                        ' throws the caught exception, an exception for an error value, or one for
                        ' a missing result.
                        If ThrowErrorOnFail Then
                            If Not caughtException Is Nothing Then Throw caughtException
                            If Not _res Is Nothing AndAlso _res.IsError Then Throw New Exception("An error occurred obtaining the property: " & _res.ToString & ". Error: " & _res.ErrorValue.ToString & " [0x" & _res.ErrorValue.ToString("X") & "]")
                            If _res Is Nothing Then Throw New Exception("An error occurred obtaining the property: [0x" & CType(PropTag, UInt32).ToString("X8") & "] " & CType(PropTag, Tags).ToString & ".")
                        End If
                    End Try
                    Exit Do
                Loop
                Return _res
            End Get
            Set(ByVal value As PropertyClass)
                Me.AddProperty(value.Value, value.Tag)
                Me.SaveChanges()
            End Set
        End Property

        ''' <summary>
        ''' String view of a tag. If the tag is absent, the other string type is checked; if neither
        ''' exists, "" is returned. Multi-valued strings are joined with the delimiter, so {"a","b"}
        ''' gives "a|b" by default. Errors give "" and are kept in LastException.
        ''' </summary>
        Default Public Property [Property](ByVal StringProp As StringTags, Optional ByVal MultiValuedDelimeter As String = "|") As String

            Get
                Try
                    If (StringProp And Tags.PT_STRING8) = 0 AndAlso (StringProp And Tags.PT_UNICODE) = 0 Then Throw New NotStringPropertyException("The specified property tag is not a string property")
                    ' Existence checks go through the 100-millisecond cache, so a value written
                    ' moments ago may still be reported by its old state.
                    If Not PropertyExists(CType(StringProp, Tags)) Then
                        If (StringProp And &HFF) = Tags.PT_UNICODE Then
                            StringProp = (StringProp And Not &HFF) Or Tags.PT_STRING8
                        ElseIf (StringProp And &HFF) = Tags.PT_STRING8 Then
                            StringProp = (StringProp And Not &HFF) Or Tags.PT_UNICODE
                        End If
                        If Not PropertyExists(CType(StringProp, Tags)) Then

                            Return ""
                        End If
                    End If
                    Dim p As PropertyClass = [Property](CType(StringProp, Tags))
                    ' Joins only when the returned tag carries the multi-valued bit; single values
                    ' go through PropertyClass.ToString.
                    If p.IsMultiValued Then
                        Return String.Join(MultiValuedDelimeter, DirectCast(p.Value, String()))
                    Else
                        Return p.ToString
                    End If
                Catch ex As Exception
                    _lastException = ex
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                ' The setter throws for non-string tags instead of recording the error, unlike the
                ' getter.
                If (StringProp And Tags.PT_STRING8) = 0 AndAlso (StringProp And Tags.PT_UNICODE) = 0 Then Throw New NotStringPropertyException("The specified property tag is not a string property")
                ' Setting Nothing or "" does nothing at all; this setter cannot clear a property.
                If Not String.IsNullOrEmpty(value) Then
                    ' Tests the &H1000 bit of the tag to decide whether the text is split into an
                    ' array.
                    If (CInt(StringProp) And &HF000) = &H1000 Then
                        ' CChar keeps only the first character of the delimiter, so "a|b|c"
                        ' becomes {"a","b","c"}, while a delimiter of "||" splits on single "|"
                        ' too.
                        Dim vg() As String = value.Split(CChar(MultiValuedDelimeter))
                        Me.AddProperty(vg, CType(StringProp, MAPI33.Tags))
                    Else
                        Me.AddProperty(value, CType(StringProp, MAPI33.Tags))
                    End If
                    ' The save runs only when something was written, because of the empty check
                    ' above.
                    Me.SaveChanges()
                End If


            End Set
        End Property
        ''' <summary>
        ''' Property sets that the named-property indexer can address; each member maps to a set
        ''' GUID from the library or to a literal GUID below.
        ''' </summary>
        Enum PropSets
            MAPI
            PULBLIC
            RoutingEmailAddresses
            RoutingAddressType
            RoutingDisplayName
            RoutingEntryID
            RoutingSearchKey
            OutlookCommon
            OutlookContact
            OutlookJournal
            OutlookStickyNote
            OutlookTask
        End Enum

        ''' <summary>
        ''' Looks up the set's GUID and forwards to the GUID and numeric-ID indexer, so both read
        ''' and write by numeric ID only.
        ''' </summary>
        Default Public Property [Property](ByVal PropSet As PropSets, ByVal NamedPropID As Int32) As PropertyClass
            Get
                Dim s As Guid
                Select Case PropSet
                    Case PropSets.MAPI
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_MAPI)
                    Case PropSets.PULBLIC
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_PUBLIC_STRINGS)
                    Case PropSets.RoutingAddressType
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_ADDRTYPE)
                    Case PropSets.RoutingDisplayName
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_DISPLAY_NAME)
                    Case PropSets.RoutingEmailAddresses
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_EMAIL_ADDRESSES)
                    Case PropSets.RoutingEntryID
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_ENTRYID)
                    Case PropSets.RoutingSearchKey
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_SEARCH_KEY)
                    Case PropSets.OutlookCommon
                        s = New Guid("00062008-0000-0000-C000-000000000046")
                    Case PropSets.OutlookContact
                        s = New Guid("00062004-0000-0000-C000-000000000046")
                    Case PropSets.OutlookJournal
                        s = New Guid("0006200A-0000-0000-C000-000000000046")
                    Case PropSets.OutlookStickyNote
                        s = New Guid("0006200E-0000-0000-C000-000000000046")
                    Case PropSets.OutlookTask
                        s = New Guid("00062003-0000-0000-C000-000000000046")
                End Select

                ' The getter and setter repeat the same mapping; a change to one table must be
                ' made in the other.
                Return Me.Property(s, NamedPropID)
            End Get
            Set(ByVal value As PropertyClass)
                Dim s As Guid
                Select Case PropSet
                    Case PropSets.MAPI
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_MAPI)
                    Case PropSets.PULBLIC
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_PUBLIC_STRINGS)
                    Case PropSets.RoutingAddressType
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_ADDRTYPE)
                    Case PropSets.RoutingDisplayName
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_DISPLAY_NAME)
                    Case PropSets.RoutingEmailAddresses
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_EMAIL_ADDRESSES)
                    Case PropSets.RoutingEntryID
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_ENTRYID)
                    Case PropSets.RoutingSearchKey
                        s = New Guid(MAPI33.WellKnownValues.MAPINAMEIDGUIDS.PS_ROUTING_SEARCH_KEY)
                    Case PropSets.OutlookCommon
                        s = New Guid("00062008-0000-0000-C000-000000000046")
                    Case PropSets.OutlookContact
                        s = New Guid("00062004-0000-0000-C000-000000000046")
                    Case PropSets.OutlookJournal
                        s = New Guid("0006200A-0000-0000-C000-000000000046")
                    Case PropSets.OutlookStickyNote
                        s = New Guid("0006200E-0000-0000-C000-000000000046")
                    Case PropSets.OutlookTask
                        s = New Guid("00062003-0000-0000-C000-000000000046")
                End Select
                ' Goes through the GUID setter, which writes by name and then saves.
                Me.Property(s, NamedPropID) = value
            End Set
        End Property
        ''' <summary>
        ''' Reads a named property by set GUID and numeric ID through the library helper, then
        ''' labels the result from namedPropsTable when the tag is there. The returned PropertyClass
        ''' has no MAPI object, so setting its Value does not write to the store.
        ''' </summary>
        Default Public Property [Property](ByVal NamedPropSetGuid As Guid, ByVal NamedPropID As Int32) As PropertyClass
            Get
                Dim p As MAPI33.MapiTypes.Value = Nothing

                MAPI33.Helpers.Property.Get(thatObject, New MAPINAMEIDInt(NamedPropSetGuid, NamedPropID), p)
                Dim tag As MAPINAMEID = Nothing
                ' p must be set by the helper; the lookup works only when ObjectWithProperties has
                ' filled the table for this tag.
                If namedPropsTable.ContainsKey(p.PropTag) Then
                    tag = namedPropsTable(p.PropTag)
                End If
                Return New PropertyClass(p, tag)
            End Get
            Set(ByVal value As PropertyClass)
                Dim p As MAPI33.MapiTypes.Value
                ' Builds the value straight from the name, and AddProperty then writes it through
                ' the library.
                p = MAPI33.MapiTypes.Value.Create(New MAPINAMEIDInt(NamedPropSetGuid, NamedPropID), value.Value)
                Me.AddProperty(p)
                Me.SaveChanges()
            End Set
        End Property
        Default Public Property [Property](ByVal NamedPropSetGuid As Guid, ByVal NamedPropID As String) As PropertyClass
            Get

                Dim p As MAPI33.MapiTypes.Value = Nothing
                MAPI33.Helpers.Property.Get(thatObject, New MAPINAMEIDString(NamedPropSetGuid, NamedPropID), p)
                Dim tag As MAPINAMEID = Nothing
                If namedPropsTable.ContainsKey(p.PropTag) Then
                    tag = namedPropsTable(p.PropTag)
                End If
                Return New PropertyClass(p, tag)
            End Get
            Set(ByVal value As PropertyClass)
                Dim p As MAPI33.MapiTypes.Value
                p = MAPI33.MapiTypes.Value.Create(New MAPINAMEIDString(NamedPropSetGuid, NamedPropID), value.Value)
                Me.AddProperty(p)
                Me.SaveChanges()
            End Set
        End Property

        ''' <summary>
        ''' Int32 view of a tag, with an optional element index for multi-valued tags. Absent tags
        ''' read as 0. The setter rewrites the whole array for multi-valued tags and always saves.
        ''' </summary>
        Default Public Property [Property](ByVal IntegerProp As Int32Tags, Optional ByVal MultiValuedIndex As Int32 = 0) As Int32
            Get
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (IntegerProp And (Int32Tags.PT_Long Or Int32Tags.PT_Integer)) <> (Int32Tags.PT_Long Or Int32Tags.PT_Integer) Then Throw New NotInt32PropertyException("The specified property tag is not an Int32 property")
                ' Absence is decided through the cached existence check, so 0 can mean either that
                ' the value is 0 or that the property does not exist.
                If Not PropertyExists(CType(IntegerProp, Tags)) Then Return 0
                Dim p As PropertiesClass.PropertyClass = [Property](CType(IntegerProp, Tags))
                If p Is Nothing Then Return 0
                With p
                    If .IsMultiValued Then
                        ' Indexing goes past the end of the array when MultiValuedIndex is too
                        ' large, and the resulting error reaches the caller.
                        Return CInt(.Value(MultiValuedIndex))
                    Else
                        Return CType(.Value, Int32)
                    End If
                End With
            End Get
            Set(ByVal value As Int32)
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (IntegerProp And (Int32Tags.PT_Long Or Int32Tags.PT_Integer)) <> (Int32Tags.PT_Long Or Int32Tags.PT_Integer) Then Throw New NotInt32PropertyException("The specified property tag is not an Int32 property")
                ' Existing multi-valued values are read, changed at one index and written back
                ' whole; absent or single-valued tags are written as a plain Int32.
                If PropertyExists(CType(IntegerProp, Tags)) Then
                    With [Property](CType(IntegerProp, Tags))
                        If .IsMultiValued Then
                            ' Assigns into the array that .Value returned, and the next line
                            ' passes .Value again as the array to write.
                            .Value(MultiValuedIndex) = value
                            Me.AddProperty(.Value, CType(IntegerProp, MAPI33.Tags))
                        Else
                            Me.AddProperty(value, CType(IntegerProp, MAPI33.Tags))
                        End If
                    End With
                Else
                    Me.AddProperty(value, CType(IntegerProp, MAPI33.Tags))
                End If
                ' Every setter call commits immediately, so setting several elements in a row
                ' means one save per element.
                Me.SaveChanges()
            End Set
        End Property
        ''' <summary>
        ''' Int64 counterpart of the Int32 indexer, with the same absent-gives-0 and
        ''' rewrite-then-save rules.
        ''' </summary>
        Default Public Property [Property](ByVal LongProp As Int64Tags, Optional ByVal MultiValuedIndex As Int32 = 0) As Int64


            Get
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (LongProp And Int64Tags.PT_I8) <> (Int64Tags.PT_I8) Then Throw New NotInt64PropertyException("The specified property tag is not an Int64 property")
                If Not PropertyExists(CType(LongProp, Tags)) Then Return 0
                Dim p As PropertiesClass.PropertyClass = [Property](CType(LongProp, Tags))
                If p.IsMultiValued Then
                    Return p.Value(MultiValuedIndex)
                Else
                    Return p.Value
                End If

            End Get
            Set(ByVal value As Int64)
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (LongProp And Int64Tags.PT_I8) <> (Int64Tags.PT_I8) Then Throw New NotInt64PropertyException("The specified property tag is not an Int64 property")
                If PropertyExists(CType(LongProp, Tags)) Then
                    With [Property](CType(LongProp, Tags))
                        If .IsMultiValued Then
                            .Value(MultiValuedIndex) = value
                            Me.AddProperty(.Value, CType(LongProp, MAPI33.Tags))
                        Else
                            Me.AddProperty(value, CType(LongProp, MAPI33.Tags))
                        End If
                    End With
                Else
                    Me.AddProperty(value, CType(LongProp, MAPI33.Tags))
                End If
                Me.SaveChanges()
            End Set
        End Property
        ''' <summary>
        ''' Date view of a tag; an absent tag returns Nothing, which for Date is the default value,
        ''' not an error.
        ''' </summary>
        Default Public Property [Property](ByVal DateProp As DateTags, Optional ByVal MultiValuedIndex As Int32 = 0) As Date
            Get
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (DateProp And DateTags.PR_Date) <> DateTags.PR_Date Then Throw New NotDatePropertyException("The specified property tag is not a date property")
                If PropertyExists(CType(DateProp, Tags)) Then
                    Dim p As PropertiesClass.PropertyClass = [Property](CType(DateProp, Tags))
                    If p.IsMultiValued Then
                        Return CType(p.Value(MultiValuedIndex), Date)
                    Else
                        Return p.Value
                    End If
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Date)
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (DateProp And DateTags.PR_Date) <> DateTags.PR_Date Then Throw New NotDatePropertyException("The specified property tag is not a date property")
                If PropertyExists(CType(DateProp, Tags)) Then
                    With [Property](CType(DateProp, Tags))
                        If .IsMultiValued Then
                            .Value(MultiValuedIndex) = value
                            Me.AddProperty(.Value, CType(DateProp, MAPI33.Tags))
                        Else
                            Me.AddProperty(value, CType(DateProp, MAPI33.Tags))
                        End If
                    End With
                Else
                    Me.AddProperty(value, CType(DateProp, MAPI33.Tags))
                End If
                Me.SaveChanges()
            End Set
        End Property
        ''' <summary>
        ''' Boolean view of a tag; absent reads as False. The type check masks with both the Boolean
        ''' and Error type codes and requires the Boolean pattern alone.
        ''' </summary>
        Default Public Property [Property](ByVal BooleanProp As BooleanTags, Optional ByVal MultiValuedIndex As Int32 = 0) As Boolean

            Get
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (BooleanProp And (BooleanTags.PT_Boolean Or BooleanTags.PT_Error)) <> BooleanTags.PT_Boolean Then Throw New NotBooleanPropertyException("The specified property tag is not a boolean property")
                If PropertyExists(CType(BooleanProp, Tags)) Then
                    Dim p As PropertiesClass.PropertyClass = [Property](CType(BooleanProp, Tags))
                    If p.IsMultiValued Then
                        Return p.Value(MultiValuedIndex)
                    Else
                        Return p.Value
                    End If
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (BooleanProp And (BooleanTags.PT_Boolean Or BooleanTags.PT_Error)) <> BooleanTags.PT_Boolean Then Throw New NotBooleanPropertyException("The specified property tag is not a boolean property")
                If PropertyExists(CType(BooleanProp, Tags)) Then
                    With [Property](CType(BooleanProp, Tags))
                        If .IsMultiValued Then
                            .Value(MultiValuedIndex) = value
                            Me.AddProperty(.Value, CType(BooleanProp, MAPI33.Tags))
                        Else
                            Me.AddProperty(value, CType(BooleanProp, MAPI33.Tags))
                        End If
                    End With
                Else
                    Me.AddProperty(value, CType(BooleanProp, MAPI33.Tags))
                End If
                Me.SaveChanges()
            End Set
        End Property
        ''' <summary>
        ''' Reads one multi-valued binary tag through the hand-declared COM interface and copies
        ''' each element into a managed array. Nothing or empty elements come back as Nothing. It
        ''' returns Nothing when the call fails or returns no values, and it needs iProp to be set.
        ''' </summary>
        Private Function GetMultivaluedBinary(ByVal BinaryProp As BinaryTags) As Byte()()
            ' Eight bytes for a tag array holding one tag: a count of 1 at offset 0 and the tag at
            ' offset 4.
            Dim ib As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
            Dim pProps As IntPtr
            Dim propCount As Integer
            Try
                System.Runtime.InteropServices.Marshal.WriteInt32(ib, 0, 1)
                System.Runtime.InteropServices.Marshal.WriteInt32(ib, 4, CInt(BinaryProp))
                ' GetProps fills propCount and a MAPI-allocated buffer pProps, which the Finally
                ' block frees.
                If iProp.GetProps(ib, 0, propCount, pProps).Success Then
                    Dim l As New List(Of Byte())
                    If pProps.ToInt32 <> 0 AndAlso propCount Then
                        Dim offset As Integer = 0
                        ' Reads the returned value with the same layout AddProperty writes: tag at
                        ' 0, element count at 8 and the table address at 12, with addresses held
                        ' as 32-bit values.
                        Dim PropTag As Integer = Marshal.ReadInt32(pProps)
                        offset = 8
                        Dim set_count As Integer = Marshal.ReadInt32(pProps, offset)
                        offset = offset + 4
                        Dim startOfStruct As IntPtr = Marshal.ReadIntPtr(pProps, offset)
                        For i As Integer = 0 To set_count - 1
                            ' Each eight-byte entry is a length, then an address, so element i is
                            ' at i * 8 and its pointer at i * 8 + 4.
                            Dim cbbin As Integer = Marshal.ReadInt32(startOfStruct, i * 8)
                            Dim lpbin As IntPtr = Marshal.ReadIntPtr(startOfStruct, i * 8 + 4)
                            ' A zero length or zero pointer keeps the position as Nothing, so
                            ' indexes still line up with the stored array.
                            If cbbin = 0 OrElse lpbin.ToInt32 = 0 Then
                                l.Add(Nothing)
                            Else
                                Dim results(cbbin - 1) As Byte
                                System.Runtime.InteropServices.Marshal.Copy(lpbin, results, 0, cbbin)
                                l.Add(results)
                            End If
                        Next
                        Return l.ToArray
                    End If
                End If
            Catch ex As Exception
                Throw
            Finally
                ' Both buffers are released on every exit path, including after the Return above.
                Runtime.InteropServices.Marshal.FreeHGlobal(ib)
                MAPIFreeBuffer(pProps)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' MAPI's own allocator pair; buffers from MAPIAllocateBuffer or from MAPI calls are
        ''' released with MAPIFreeBuffer.
        ''' </summary>
        Private Declare Function MAPIFreeBuffer Lib "mapi32" (ByVal ptr As IntPtr) As HResult
        Private Declare Function MAPIAllocateBuffer Lib "mapi32" (ByVal size As Integer, ByRef ptr As IntPtr) As HResult

        ''' <summary>
        ''' ENTRYID view of a binary tag. Multi-valued tags are read through GetMultivaluedBinary
        ''' and then indexed; an index past the end gives Nothing. Failures give Nothing and are
        ''' kept in LastException.
        ''' </summary>
        Default Public Property [Property](ByVal EntryIDProp As EntryIDTags, Optional ByVal MultiValuedIndex As Int32 = 0) As MAPI33.ENTRYID
            Get

                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (EntryIDProp And &H102) <> &H102 Then Throw New NotBinaryPropertyException("The specified property tag is not a binary property")
                _lastException = Nothing
                Try
                    ' Multi-valued tags skip the existence check and go straight to the COM read;
                    ' a Nothing result reaches no Return and so gives Nothing.
                    If (CUInt(EntryIDProp) And &H1000) = &H1000 Then
                        Dim mb As Byte()() = GetMultivaluedBinary(CType(EntryIDProp, BinaryTags))
                        If Not mb Is Nothing Then
                            If MultiValuedIndex < mb.Length Then
                                Return MAPI33.ENTRYID.Create(mb(MultiValuedIndex))
                            Else
                                Return Nothing
                            End If
                        End If
                    ElseIf PropertyExists(CType(EntryIDProp, Tags)) Then
                        ' Single-valued reads build the ENTRYID from the raw bytes returned by
                        ' Value.
                        With [Property](CType(EntryIDProp, Tags))
                            Return MAPI33.ENTRYID.Create(.Value)
                        End With
                    Else
                        Return Nothing
                    End If
                Catch ex As Exception
                    _lastException = ex
                    Return Nothing
                End Try
            End Get
            Set(ByVal value As MAPI33.ENTRYID)

                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (EntryIDProp And &H102) <> &H102 Then Throw New NotBinaryPropertyException("The specified property tag is not a binary property")
                ' The multi-valued setter rebuilds the whole array, widening it as needed, and
                ' writes it through the binary-array path of AddProperty.
                If (CUInt(EntryIDProp) And &H1000) = &H1000 Then
                    Dim mb As Byte()() = GetMultivaluedBinary(CType(EntryIDProp, BinaryTags))
                    If Not mb Is Nothing Then
                        ' Growing case: with 2 stored elements and index 4, 4 - (2 - 1) = 3 empty
                        ' slots are added, giving 5 slots numbered 0 to 4.
                        If Not MultiValuedIndex < mb.Length Then
                            Dim l As New List(Of Byte())(mb)
                            l.AddRange(Array.CreateInstance(GetType(Byte()), MultiValuedIndex - (l.Count - 1)))
                            ' The ENTRYID is turned into bytes by wrapping it in a MapiBinary and
                            ' taking its Value; the tag used for the wrapper is not written.
                            l(MultiValuedIndex) = (New MapiTypes.MapiBinary(MAPI33.Tags.PR_ENTRYID, value)).Value
                            Dim mbina As New MapiTypes.MapiBinaryArray(CType(EntryIDProp, MAPI33.Tags), l.ToArray)
                            AddProperty(mbina)
                        Else
                            ' When the index is within range, that one element is replaced and the
                            ' rest of the array is written back as read.
                            mb(MultiValuedIndex) = (New MapiTypes.MapiBinary(MAPI33.Tags.PR_ENTRYID, value)).Value
                            Dim mbina As New MapiTypes.MapiBinaryArray(CType(EntryIDProp, MAPI33.Tags), mb)
                            AddProperty(mbina)
                        End If
                    Else
                        ' No existing array: one is created with index + 1 slots, all Nothing
                        ' except the target, and those Nothing slots are written as zero-length
                        ' entries.
                        Dim l As New List(Of Byte())
                        l.AddRange(Array.CreateInstance(GetType(Byte()), MultiValuedIndex + 1))
                        l(MultiValuedIndex) = (New MapiTypes.MapiBinary(MAPI33.Tags.PR_ENTRYID, value)).Value
                        Dim mbina As New MapiTypes.MapiBinaryArray(CType(EntryIDProp, MAPI33.Tags), l.ToArray)
                        AddProperty(mbina)
                    End If
                Else
                    ' Single-valued tags are written as one MapiBinary through the library path.
                    AddProperty(New MapiTypes.MapiBinary(CType(EntryIDProp, MAPI33.Tags), value))
                End If
                ' The save runs even when AddProperty returned False.
                SaveChanges()

            End Set
        End Property
        ''' <summary>
        ''' Byte-array view of a binary tag; absent tags and read errors give an empty array rather
        ''' than Nothing.
        ''' </summary>
        Default Public Property [Property](ByVal BinaryProp As BinaryTags, Optional ByVal MultiValuedIndex As Int32 = 0) As Byte()


            Get
                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (BinaryProp And &H102) <> &H102 Then Throw New NotBinaryPropertyException("The specified property tag is not a binary property")
                Try
                    If PropertyExists(CType(BinaryProp, Tags)) Then
                        With [Property](CType(BinaryProp, Tags))
                            If .IsMultiValued Then
                                Return .Value(MultiValuedIndex)
                            Else
                                Return .Value
                            End If

                        End With
                    Else
                        ' Array.CreateInstance with length 0 gives a zero-length Byte array, which
                        ' IsNullOrEmpty also counts as empty.
                        Return Array.CreateInstance(GetType(Byte), 0)
                    End If
                Catch ex As Exception
                    _lastException = ex
                    Return Array.CreateInstance(GetType(Byte), 0)
                End Try
            End Get
            Set(ByVal value As Byte())

                If MultiValuedIndex < 0 Then Throw New IndexOutOfRangeException("The array index cannot be less than zero")
                If (BinaryProp And &H102) <> &H102 Then Throw New NotBinaryPropertyException("The specified property tag is not a binary property")
                If PropertyExists(CType(BinaryProp, Tags)) Then
                    With [Property](CType(BinaryProp, Tags))
                        If .IsMultiValued Then
                            .Value(MultiValuedIndex) = value
                            Me.AddProperty(.Value, CType(BinaryProp, MAPI33.Tags))
                        Else
                            Me.AddProperty(value, CType(BinaryProp, MAPI33.Tags))
                        End If
                    End With
                Else
                    Me.AddProperty(value, CType(BinaryProp, MAPI33.Tags))
                End If
                Me.SaveChanges()

            End Set
        End Property
#End Region
#Region "Windows MAPI original M$ code added to compile here. Implementation of the added properties for collections"
#Region "AddProperty Interop"
        ''' <summary>
        ''' Wraps the raw HRESULT returned by the PreserveSig methods of IMAPIProp; it is also the
        ''' return type of the MAPI buffer functions.
        ''' </summary>
        Public Structure HResult
            Private _result As Int32
            ReadOnly Property Success As Boolean
                Get
                    ' Only exactly 0 counts as success, so positive codes are reported as failures
                    ' by this structure.
                    Return _result = 0
                End Get
            End Property
            ReadOnly Property MapiError As MAPI33.Error
                Get
                    ' Reinterprets the signed bits as unsigned before mapping to MAPI33.Error:
                    ' Int32 -1 becomes 4294967295.
                    Return System.Enum.ToObject(GetType(MAPI33.Error), BitConverter.ToUInt32(BitConverter.GetBytes(_result), 0))
                End Get
            End Property
            ReadOnly Property MapiErrorString As String
                Get
                    Return System.Enum.ToObject(GetType(MAPI33.Error), BitConverter.ToUInt32(BitConverter.GetBytes(_result), 0)).ToString
                End Get
            End Property
            ReadOnly Property Exception As Exception
                Get
                    ' Uses the framework's HRESULT-to-exception mapping for the stored code.
                    Return Marshal.GetExceptionForHR(_result)
                End Get
            End Property
        End Structure
#End Region
#End Region
#Region "ComplexObjectAPI. This is a redefinition"
        ''' <summary>
        ''' Adds no members; because it derives from MapiNull, PropertyClass sorts such a value into
        ''' the Null category and Value returns Nothing for it.
        ''' </summary>
        Public Class MapiStreamRequired
            Inherits MAPI33.MapiTypes.MapiNull
        End Class
        ''' <summary>
        ''' Sets the tag lists from values that have already been fetched, skipping the MAPI list
        ''' calls. Duplicate tags are dropped. allTags must already exist, and named tags are not
        ''' added.
        ''' </summary>
        Protected Friend Sub SetPropListFromProps(ByVal props() As MAPI33.MapiTypes.Value)
            ' Distinct keeps the first occurrence of each tag, in input order.
            _propTags = props.Select(Function(__) __.PropTag).Distinct.ToArray

            allTags.Clear()
            allTags.AddRange(_propTags)
        End Sub
        ''' <summary>
        ''' Binds the collection to a MAPI object and rebuilds its tag lists. Ordinary tags come
        ''' from GetPropList, with fallbacks. Named tags and their names are added only for objects
        ''' that are not folders and whose list call succeeded. Every path that changes properties
        ''' calls this again to refresh.
        ''' </summary>
        Protected Friend Sub ObjectWithProperties(ByVal theObject As __MAPI33__INTERNALS__.MAPIProp, ByVal sess As Session, Optional ByVal UseUnicode As Boolean = True, Optional ByVal objectType As MAPI33.WellKnownValues.PR_OBJECT_TYPE = 0)
            thatSession = sess
            thatObject = theObject
            ' GetIProp keeps an existing iProp, so rebinding to a different object leaves the COM
            ' view on the first one.
            GetIProp(theObject)
            ' Existing containers are cleared in place rather than replaced, so outside holders of
            ' namedPropsTable or allTags see the refreshed contents.
            If namedPropsTable IsNot Nothing Then
                namedPropsTable.Clear()
            Else
                namedPropsTable = New Dictionary(Of MAPI33.Tags, MAPINAMEID)
            End If
            If allTags IsNot Nothing Then
                allTags.Clear()
            Else
                allTags = New List(Of MAPI33.Tags)
            End If
            ' Ensures a non-Nothing array before GetPropList overwrites it.
            If _propTags Is Nothing Then
                _propTags = New MAPI33.Tags() {}
            End If
            Dim mapibehavior As __MAPI33__INTERNALS__.MAPIProp.FLAGS = 0
            ' With Unicode on, the list is requested with the &H80000000 flag.
            If UseUnicode Then
                mapibehavior = mapibehavior Or CType(&H80000000, __MAPI33__INTERNALS__.MAPIProp.FLAGS)
            End If
            Dim propListSupported As Boolean = False
            ' A non-zero objectType decides the folder case without a MAPI call; otherwise
            ' PR_OBJECT_TYPE is read, and a failed read counts as not a folder.
            If objectType Then
                propListSupported = objectType = MAPI33.WellKnownValues.PR_OBJECT_TYPE.MAPI_FOLDER
            Else
                Dim x() As MAPI33.MapiTypes.Value
                If theObject.GetProps(New MAPI33.Tags() {MAPI33.Tags.PR_OBJECT_TYPE}, 0, x) = 0 Then
                    If (Not x Is Nothing AndAlso x.Length = 1) AndAlso Utility.GetInteger(x(0)) = MAPI33.WellKnownValues.PR_OBJECT_TYPE.MAPI_FOLDER Then
                        propListSupported = True
                    End If
                End If
            End If
            ' Allows up to four GetPropList calls for result 2147746565: three retries, each after
            ' a 100 ms pause.
            Dim tries As Int32 = 4
Retry:
            ' GetPropList writes the tag array straight into _propTags.
            Dim res As MapiResult = New MapiResult(thatObject.GetPropList(mapibehavior, Me._propTags))
            ' For this code, every property value is read instead, and the tags are taken from
            ' those values, without removing duplicates.
            If res.ResultCode = 2147746078 Then
                Dim x() As MapiTypes.Value
                res = New MapiResult(thatObject.GetProps(Nothing, mapibehavior, x))

                If res.Success Then
                    Me._propTags = x.Select(Function(__) __.PropTag).ToArray
                End If
            ElseIf res.ResultCode = 2147746565 OrElse res.ResultCode = 2147746063 Then
                ' Only code 2147746565 is retried; 2147746063 goes straight to the fixed list
                ' below.
                If res.ResultCode = 2147746565 Then 'For Folder objects
                    Threading.Thread.Sleep(100)
                    tries -= 1
                    If tries > 0 Then
                        GoTo Retry
                    End If
                End If

                'Common collections
                'If unicode is OK or not, is unknown because we cannot call for Props()
                If UseUnicode Then
                    ' Fallback list of common tags in Unicode form; the 8-bit list below has two
                    ' literal tags in place of the first two.
                    Me._propTags = New MAPI33.Tags() {MAPI33.Tags.PR_DISPLAY_NAME_W, MAPI33.Tags.PR_COMMENT_W, MAPI33.Tags.PR_ENTRYID, MAPI33.Tags.PR_PARENT_ENTRYID, MAPI33.Tags.PR_RIGHTS, MAPI33.Tags.PR_OBJECT_TYPE, MAPI33.Tags.PR_FOLDER_TYPE, MAPI33.Tags.PR_LAST_MODIFICATION_TIME, MAPI33.Tags.PR_CREATION_TIME}
                Else
                    Me._propTags = New MAPI33.Tags() {CType(&H3001001E, MAPI33.Tags), CType(&H3004001E, MAPI33.Tags), MAPI33.Tags.PR_ENTRYID, MAPI33.Tags.PR_PARENT_ENTRYID, MAPI33.Tags.PR_RIGHTS, MAPI33.Tags.PR_OBJECT_TYPE, MAPI33.Tags.PR_FOLDER_TYPE, MAPI33.Tags.PR_LAST_MODIFICATION_TIME, MAPI33.Tags.PR_CREATION_TIME}
                End If
            End If
            ' The two codes that lead to the fixed list are not logged; every other result,
            ' including success, is.
            If Not sess Is Nothing AndAlso Not res.ResultCode = 2147746063 AndAlso Not res.ResultCode = 2147746565 Then sess.CallResultsTracker.AddResult(res.ResultCode)
            ' Appended to allTags after the Clear above, so allTags starts with exactly the
            ' ordinary tags.
            allTags.AddRange(Me._propTags)
            ' Folders and failed list calls stop here, so they get no named tags and
            ' namedPropsTable stays empty.
            If propListSupported Then
                Return
            ElseIf Not res.Success Then
                Return
            End If
            ' Passing Nothing for the names asks for every named-property ID the object knows; the
            ' results are appended after the ordinary tags.
            res = New MapiResult(thatObject.GetIDsFromNames(Nothing, 0, Me.namedTags))
            If Not sess Is Nothing AndAlso Not res.ResultCode = 2147746050 AndAlso Not res.ResultCode = 2147746063 AndAlso Not res.ResultCode = 2147500033 Then sess.CallResultsTracker.AddResult(res.ResultCode)
            If res.Success Then
                allTags.AddRange(Me.namedTags)
            End If
            ' No named tags means no name lookup, which leaves propNames from any earlier call in
            ' place.
            If namedTags Is Nothing OrElse namedTags.Length = 0 Then
                Return
            End If
            Try
                Dim g As New Guid()
                ' Resolves every named ID to its name in one call; the result array runs parallel
                ' to namedTags.
                res = New MapiResult(thatObject.GetNamesFromIDs(Me.namedTags, g, 0, Me.propNames))
                If Not sess Is Nothing AndAlso Not res.ResultCode = 2147746050 AndAlso Not res.ResultCode = 2147746063 AndAlso Not res.ResultCode = 2147500033 Then sess.CallResultsTracker.AddResult(res.ResultCode)
                If res.Success Then
                    If Not Me.propNames Is Nothing AndAlso Me.propNames.Length <> 0 Then
                        Dim i As Int32 = 0
                        ' Walks both arrays by the same index, so propNames(i) names namedTags(i);
                        ' Nothing entries are skipped.
                        While i <= Me.propNames.Length - 1
                            If Not Me.propNames(i) Is Nothing Then
                                ' Dictionary.Add throws on a duplicate tag; the Catch then stores
                                ' the exception, and the names after it are not added.
                                namedPropsTable.Add(Me.namedTags(i), Me.propNames(i))
                            End If
                            i += 1
                        End While
                    End If
                End If
            Catch ex As Exception
                SetLastException(ex)
            End Try
        End Sub
#End Region

    End Class
End Namespace
