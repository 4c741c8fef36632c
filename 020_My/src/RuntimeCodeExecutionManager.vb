Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.IO

Namespace Global.Ellerix.CommonClasses

    ''' <summary>
    ''' Compiles Visual Basic source held in its properties into an assembly at run time: the
    ''' Imports (one namespace a line), the AssemblyInfo attributes and the SourceCode, against the
    ''' References (one assembly name a line). With CreateAssemblyFile set, the assembly is written
    ''' to AssemblyFileNameAndPath (beside the program when relative) as soon as SourceCode is given.
    ''' </summary>
    Public Class RuntimeCodeExecutionManager
        Inherits Component

        Private _sourceCode As String

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AssemblyFileNameAndPath As String
        Public Property AssemblyInfo As String
        Public Property CreateAssemblyFile As Boolean
        Public Property [Imports] As String
        Public Property References As String

        Public Property SourceCode As String
            Get
                Return _sourceCode
            End Get
            Set(ByVal value As String)
                _sourceCode = value
                If CreateAssemblyFile AndAlso Not String.IsNullOrEmpty(value) Then CompileAssemblyFile()
            End Set
        End Property

        Private Sub CompileAssemblyFile()
            Dim Source As New System.Text.StringBuilder
            For Each Name As String In If([Imports], String.Empty).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Source.AppendLine("Imports " & Name)
            Next
            Source.AppendLine(AssemblyInfo)
            Source.AppendLine(SourceCode)
            Dim Parameters As New CompilerParameters With {.OutputAssembly = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, AssemblyFileNameAndPath)}
            For Each Name As String In If(References, String.Empty).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Parameters.ReferencedAssemblies.Add(Name & ".dll")
            Next
            Using Provider As New VBCodeProvider
                Provider.CompileAssemblyFromSource(Parameters, Source.ToString)
            End Using
        End Sub
    End Class

End Namespace
