' Models PowerShell commands as a name plus a case-insensitive dictionary of named arguments, and
' turns them into text. CmdletArg holds one name/value pair and converts implicitly from small
' arrays and lists. CmdletArgs collects those pairs, CmdLet joins a name with its CmdletArgs, and
' CmdLets groups several commands with a flag that chooses pipe or semicolon separators. A command
' renders either as a readable line with quoted values and masked password-named values
' (ToString), or as a Script whose text names session variables that hold each value (ToScript).
' In both renderings a Nothing value becomes a bare -Name switch, except that ToString drops
' password-named ones.
Imports System.Text

Namespace Powershell


    '''<summary>
    ''' One PowerShell command.
    ''' </summary>
    Public Class CmdLet

        'Name of the cmdlet
        Public Name As String
        'Combination of Parameters and Values
        Public Arguments As CmdletArgs

        ''' <summary>
        ''' Leaves Arguments as Nothing, which ToString and ToScript check for; being private, it
        ''' can only be called from inside the class.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(name As String, arguments As CmdletArgs)
            Me.Name = name
            Me.Arguments = arguments
        End Sub

        ''' <summary>
        ''' With no arguments this gives an empty but non-Nothing dictionary; two names equal when
        ''' case is ignored make the CmdletArgs constructor throw.
        ''' </summary>
        Public Sub New(name As String, ParamArray arguments As CmdletArg())
            Me.New(name, New CmdletArgs(arguments))
        End Sub

        ''' <summary>
        ''' Adds a non-valued argument (a switch).
        ''' </summary>
        ''' <param name="name"></param>
        Public Sub AddSwitch(name As String)

            ' Stored as Nothing so both renderers write it as -name with no value; Dictionary.Add
            ' throws ArgumentException if the name, ignoring case, is already present.
            Arguments.Add(name, Nothing)
        End Sub

        ''' <summary>
        ''' Adds a named argument with a value.
        ''' </summary>
        ''' <param name="name"></param>
        Public Sub AddArgument(name As String, value As Object)

            ' Same duplicate rule as AddSwitch; the default Argument property is the way to
            ' overwrite an existing value.
            Arguments.Add(name, value)
        End Sub

        ''' <summary>
        ''' Gets or sets a named argument of this command.
        ''' </summary>
        Default Public Property Argument(name As String) As Object
            Get
                If Arguments.ContainsKey(name) Then
                    ' The cast selects Dictionary's own Object indexer, because CmdletArgs'
                    ' default Item with the same String parameter returns a CmdletArg wrapper
                    ' instead. A missing name returns Nothing, which looks the same as a switch.
                    Return DirectCast(Arguments, Dictionary(Of String, Object))(name)
                Else
                    Return Nothing
                End If
            End Get

            Set(value As Object)

                ' An existing value is replaced and a new one is added otherwise, so unlike
                ' AddArgument this does not throw on a repeated name.
                If Arguments.ContainsKey(name) Then
                    DirectCast(Arguments, Dictionary(Of String, Object))(name) = value
                Else
                    DirectCast(Arguments, Dictionary(Of String, Object)).Add(name, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Creates a line of powershell code that will execute this command.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String

            ' Builds Name, a space, then each argument as -Key, its rendered value and a trailing
            ' space, in the dictionary's enumeration order; e.g. "Get-Item" with Path="C:\x" and
            ' Force=Nothing gives "Get-Item -Path 'C:\x' -Force ".
            Dim line As New StringBuilder()
            line.Append(Name)
            line.Append(" ")

            If Me.Arguments IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, Object) In Me.Arguments

                    ' Any key containing "password" in any case is masked: its value is replaced
                    ' by as many bullets as its text has characters, e.g. "abc" becomes "•••", and
                    ' a Nothing value drops the argument entirely.
                    If kvp.Key.IndexOf("password", StringComparison.OrdinalIgnoreCase) >= 0 Then
                        If kvp.Value IsNot Nothing Then
                            line.Append("-").Append(kvp.Key).Append(" " & New String("•"c, kvp.Value.ToString().Length) & " ")
                        End If

                    ElseIf kvp.Value IsNot Nothing Then

                        ' Strings are IEnumerable of Char, so they are excluded here and quoted
                        ' whole rather than written as an array of characters.
                        If TypeOf kvp.Value Is IEnumerable AndAlso TypeOf kvp.Value IsNot String Then

                            line.Append("-").Append(kvp.Key).Append(" @(")

                            ' Items become a comma-separated @() literal; each is single-quoted
                            ' unless its text holds an apostrophe, then double-quoted, e.g.
                            ' {"a","b's"} gives @('a',"b's").
                            Dim first As Boolean = True
                            For Each val As Object In CType(kvp.Value, IEnumerable)
                                If Not first Then line.Append(",")
                                first = False
                                If val.ToString().Contains("'") Then
                                    line.Append("""" & val.ToString() & """")
                                Else
                                    line.Append("'" & val.ToString() & "'")
                                End If
                            Next

                            line.Append(") ")

                        ElseIf TypeOf kvp.Value Is Boolean Then

                            ' Boolean.ToString gives True or False, so this writes $True or
                            ' $False, the PowerShell automatic variables.
                            line.Append("-").Append(kvp.Key).Append(" $").Append(kvp.Value.ToString()).Append(" ")

                        ElseIf kvp.Value.ToString().Contains("'") Then

                            ' Text containing an apostrophe would end a single-quoted string
                            ' early, so it is wrapped in double quotes instead.
                            line.Append("-").Append(kvp.Key).Append(" """).Append(kvp.Value.ToString()).Append(""" ")

                        Else

                            line.Append("-").Append(kvp.Key).Append(" '").Append(kvp.Value.ToString()).Append("' ")
                        End If

                    Else

                        line.Append("-").Append(kvp.Key).Append(" ")
                    End If
                Next
            End If

            Return line.ToString()
        End Function

        ''' <summary>
        ''' Creates the same command as a script that reads each valued argument from a session
        ''' variable of its own (-Name:$variable), so no value is quoted into the text. A Nothing
        ''' value is still written as a bare switch.
        ''' </summary>
        Public Function ToScript() As Script

            ' Each valued argument becomes a ScriptVars entry and the text only names its
            ' variable, e.g. "Set-Foo" with Path="x" and Force=Nothing gives "Set-Foo
            ' -Path:$arg0_<guid> -Force".
            Dim result As New Script()
            Dim line As New StringBuilder(Name)

            If Me.Arguments IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, Object) In Me.Arguments
                    If kvp.Value Is Nothing Then
                        line.Append(" -").Append(kvp.Key)
                    Else
                        ' The prefix counts variables already added, so valued arguments get arg0,
                        ' arg1 and so on while switches are skipped; the "N" GUID adds 32 hex
                        ' digits without dashes, making each name unique.
                        Dim varName As String = "arg" & result.ScriptVars.Count & "_" & Guid.NewGuid().ToString("N")
                        result.ScriptVars.Add(varName, kvp.Value)
                        ' The -Name:$var colon form binds the value directly to the parameter,
                        ' which also works for switch parameters given a Boolean.
                        line.Append(" -").Append(kvp.Key).Append(":$").Append(varName)
                    End If
                Next
            End If

            result.ScriptText = line.ToString()
            Return result
        End Function

        ''' <summary>
        ''' Lets an array literal stand for a command: {name} or {name, {{param, value}, {switch}}}.
        ''' Nothing, an empty array and any array longer than two elements yield Nothing, the last
        ''' because no branch matches and the operator ends without a Return.
        ''' </summary>
        Public Shared Widening Operator CType(valueAs1or2ElementArray As Array) As CmdLet

            If valueAs1or2ElementArray Is Nothing Then
                Return Nothing
            ElseIf valueAs1or2ElementArray.Length = 0 Then
                Return Nothing
            ElseIf valueAs1or2ElementArray.Length = 1 Then
                If TypeOf valueAs1or2ElementArray(0) Is String Then
                    ' Calls the ParamArray constructor with no arguments, so the command gets an
                    ' empty argument dictionary.
                    Return New CmdLet(valueAs1or2ElementArray(0).ToString())
                Else
                    Throw New ArgumentException("The first element of the implicit convertable array is not a string.")
                End If
            ElseIf valueAs1or2ElementArray.Length = 2 Then
                If TypeOf valueAs1or2ElementArray(0) Is String Then
                    If TypeOf valueAs1or2ElementArray(1) Is Array Then
                        Dim args As Array = CType(valueAs1or2ElementArray(1), Array)
                        If args.Length = 0 Then
                            Return New CmdLet(valueAs1or2ElementArray(0).ToString())
                        Else
                            ' Only the first entry is checked for being an array; every entry is
                            ' then cast to Object() and through CmdletArg's Object() conversion,
                            ' so a later non-array entry throws InvalidCastException.
                            If TypeOf args(0) Is Array Then
                                Dim parameters As New List(Of CmdletArg)
                                For Each arg As Object In args
                                    parameters.Add(CType(arg, Object()))
                                Next
                                Return New CmdLet(valueAs1or2ElementArray(0).ToString(),
                                  parameters.ToArray())
                            Else
                                Throw New ArgumentException("The second element of the implicit convertable array is not an array of parameters.")
                            End If
                        End If
                    Else
                        Throw New ArgumentException("The second element of the implicit convertable array is not an array of parameters.")
                    End If
                Else
                    Throw New ArgumentException("The first element of the implicit convertable array is not a string.")
                End If
            End If
        End Operator
    End Class

    ''' <summary>
    ''' Represents a dictionary of command-line arguments for calling a CmdLet.
    ''' </summary>
    Public Class CmdletArgs
        Inherits Dictionary(Of String, Object)

        ''' <summary>
        ''' Keys compare ordinally ignoring case, so "Path" and "path" are one parameter, as
        ''' PowerShell treats them.
        ''' </summary>
        Public Sub New()
            'Allow case insensitive parameter names.
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>
        ''' Each entry must be non-Nothing since its Name is read directly, and two names equal
        ''' ignoring case throw ArgumentException from Dictionary.Add.
        ''' </summary>
        Public Sub New(args As IEnumerable(Of CmdletArg))
            'Allow case insensitive parameter names.
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            For Each arg As CmdletArg In args
                Add(arg.Name, arg.Value)
            Next
        End Sub

        Private Shadows Sub Add(name As String, value As Object)
            MyBase.Add(name, value)
        End Sub

        ''' <summary>
        ''' Behaves as Dictionary.Add, so a repeated name throws; the one-argument overload stores
        ''' Nothing to make a switch.
        ''' </summary>
        Public Sub AddArg(name As String, value As Object)
            MyBase.Add(name, value)
        End Sub

        Public Sub AddArg(name As String)
            MyBase.Add(name, Nothing)
        End Sub

        ''' <summary>
        ''' The getter wraps the stored value with the name passed in, and a missing name throws
        ''' KeyNotFoundException from the base indexer. The setter stores under the CmdletArg's own
        ''' Name and adds it if absent.
        ''' </summary>
        Default Public Overloads Property Item(name As String) As CmdletArg
            Get
                Return New CmdletArg(name, MyBase.Item(name))
            End Get
            Set(value As CmdletArg)
                MyBase.Item(value.Name) = value.Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Represents a parameter passed to a cmdlet.
    ''' </summary>
    Public Class CmdletArg
        ''' <summary>
        ''' Private, so every CmdletArg built from outside the class goes through a constructor that
        ''' takes a name.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public Sub New(name As String)
            Me.New(name, Nothing)
        End Sub

        Public Name As String
        Public Value As Object

        ''' <summary>
        ''' A Nothing CmdletArg throws NullReferenceException here when its Name is read.
        ''' </summary>
        Public Shared Narrowing Operator CType(value As CmdletArg) As KeyValuePair(Of String, Object)
            Return New KeyValuePair(Of String, Object)(value.Name, value.Value)
        End Operator

        ''' <summary>
        ''' Lets entries enumerated from a CmdletArgs convert straight to CmdletArg.
        ''' </summary>
        Public Shared Widening Operator CType(value As KeyValuePair(Of String, Object)) As CmdletArg

            Return New CmdletArg(value.Key, value.Value)
        End Operator


        ''' <summary>
        ''' The array and list conversions share one rule: Nothing or empty gives Nothing, one
        ''' element gives a switch with that name, and two or more use the first two as name and
        ''' value and ignore the rest; e.g. {"Path","C:\x"} gives Path=C:\x.
        ''' </summary>
        Public Shared Widening Operator CType(value As String()) As CmdletArg

            If value Is Nothing Then
                Return Nothing
            End If

            If value.Length = 0 Then
                Return Nothing
            End If

            If value.Length = 1 Then
                Return New CmdletArg(value(0))
            End If

            Return New CmdletArg(value(0), value(1))
        End Operator

        ''' <summary>
        ''' The name is taken with ToString, so a non-string first element is accepted but a Nothing
        ''' one throws NullReferenceException; the value keeps its type, which ToString and ToScript
        ''' later branch on.
        ''' </summary>
        Public Shared Widening Operator CType(value As Object()) As CmdletArg

            If value Is Nothing Then
                Return Nothing
            End If

            If value.Length = 0 Then
                Return Nothing
            End If

            If value.Length = 1 Then
                Return New CmdletArg(value(0).ToString())
            End If

            Return New CmdletArg(value(0).ToString(), value(1))
        End Operator

        ''' <summary>
        ''' List counterpart of the String() conversion, with the same count rules.
        ''' </summary>
        Public Shared Widening Operator CType(value As List(Of String)) As CmdletArg

            If value Is Nothing Then
                Return Nothing
            End If

            If value.Count = 0 Then
                Return Nothing
            End If

            If value.Count = 1 Then
                Return New CmdletArg(value.First())
            End If

            Return New CmdletArg(value(0), value(1))
        End Operator

        ''' <summary>
        ''' List counterpart of the Object() conversion, taking the name with ToString.
        ''' </summary>
        Public Shared Widening Operator CType(value As List(Of Object)) As CmdletArg

            If value Is Nothing Then
                Return Nothing
            End If

            If value.Count = 0 Then
                Return Nothing
            End If

            If value.Count = 1 Then
                Return New CmdletArg(value(0).ToString())
            End If

            Return New CmdletArg(value(0).ToString(), value(1))
        End Operator

        ''' <summary>
        ''' ArrayList counterpart of the Object() conversion, with the same count rules.
        ''' </summary>
        Public Shared Widening Operator CType(value As ArrayList) As CmdletArg

            If value Is Nothing Then
                Return Nothing
            End If

            If value.Count = 0 Then
                Return Nothing
            End If

            If value.Count = 1 Then
                Return New CmdletArg(value(0).ToString())
            End If

            Return New CmdletArg(value(0).ToString(), value(1))
        End Operator
    End Class

    ''' <summary>
    ''' Builds one script out of one or more CmdLet objects.
    ''' </summary>
    Public Class CmdLets
        Inherits List(Of CmdLet)

        ''' <summary>
        ''' Private, so code outside the class must choose PipeCommands through the other
        ''' constructor.
        ''' </summary>
        Private Sub New()

        End Sub

        Public Sub New(PipeCommandsTogether As Boolean)
            Me.PipeCommands = PipeCommandsTogether
        End Sub

        Private Shadows Sub Add(cmdlet As CmdLet)
            MyBase.Add(cmdlet)
        End Sub

        Public Sub AddCmdlet(cmdLet As CmdLet)
            ' Inside the class Me.Add resolves to the private shadowing Add, which forwards to
            ' List.Add.
            Me.Add(cmdLet)
        End Sub

        ''' <summary>
        ''' Adds cmdlet to the script.
        ''' </summary>
        ''' <param name="name"></param>
        ''' <param name="args"></param>
        Public Sub AddCmdlet(name As String, args As CmdletArgs)
            MyBase.Add(New CmdLet(name, args))
        End Sub

        ''' <summary>
        ''' Adds cmdlet to the script.
        ''' </summary>
        ''' <param name="name"></param>
        Public Sub AddCmdlet(name As String)
            ' Passing an empty CmdletArg array picks the ParamArray constructor, giving an empty,
            ' non-Nothing argument dictionary.
            MyBase.Add(New CmdLet(name, New CmdletArg() {}))
        End Sub

        ''' <summary>
        ''' Produces a readable summary: count, pipe mode, then every command's ToString followed by
        ''' "|" or ";", including after the last, e.g. two piped commands give "Get-Process
        ''' |Sort-Object |".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim result As New StringBuilder()
            result.AppendLine("Command Count: " & Count)
            result.AppendLine("Call as piped commands: " & PipeCommands.ToString())
            result.Append("CmdLets as script: ")
            For Each cmdlet As CmdLet In Me
                result.Append(cmdlet.ToString())
                If PipeCommands Then
                    result.Append("|")
                Else
                    result.Append(";")
                End If
            Next
            result.AppendLine()
            Return result.ToString()
        End Function

        ' PipeCommands - Defines the way CmdLets in this collection will be treated: as piped commands or sequential scripting 
        Public PipeCommands As Boolean
    End Class
End Namespace
