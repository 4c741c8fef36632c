Imports System.Text

Namespace Ellerix.CommonClasses.Exchange.Sync

    ''' <summary>A table of the sync database: its columns, constraints and indexes, and the SQL that
    ''' creates them.</summary>
    Public Class TableDef
        Public ReadOnly Property Name As String
        Public ReadOnly Property Database As String
        Public ReadOnly Columns As New TableColumns
        Public ReadOnly Constraints As New List(Of TableConstraint)
        Public ReadOnly Indexes As Indexes

        Public Sub New(ByVal Name As String, Optional ByVal Database As String = "")
            Me.Name = Name
            Me.Database = Database
            Indexes = New Indexes(Me)
        End Sub

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder("CREATE TABLE ")
            If Not String.IsNullOrEmpty(Database) Then sb.Append(Database).Append(".")
            sb.Append("[").Append(Name).Append("] (").Append(Columns.ToString)
            For Each c In Constraints
                sb.Append(",").Append(c.ToString)
            Next
            sb.Append(");").AppendLine()
            sb.Append(Indexes.ToString(Me))
            Return sb.ToString
        End Function
    End Class

End Namespace
