Imports System.ComponentModel

Namespace Global.Ellerix.CommonClasses

    ''' <summary>
    ''' Holds the designer's settings for an assembly compiled at run time (Imports, AssemblyInfo,
    ''' SourceCode, References, the file to write). The source for the Exchange 2007 management
    ''' assembly is not in this code base, so nothing is compiled.
    ''' </summary>
    Public Class RuntimeCodeExecutionManager
        Inherits Component

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AssemblyFileNameAndPath As String
        Public Property AssemblyInfo As String
        Public Property CreateAssemblyFile As Boolean
        Public Property [Imports] As String
        Public Property References As String

        Public Property SourceCode As String
    End Class

End Namespace
