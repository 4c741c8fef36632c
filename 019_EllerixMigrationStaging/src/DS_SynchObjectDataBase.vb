''' <summary>
''' Typed DataSet behind an agreement's users.data: one Ts_SynchDatabase row per synchronised
''' source object, keyed by its source GUID. Written by the engine, read by the reports.
''' </summary>
Partial Public Class DS_SynchObjectDataBase
    Inherits Global.System.Data.DataSet

    Private tableTs_SynchDatabase As Ts_SynchDatabaseDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "DS_SynchObjectDataBase"
        Me.Namespace = "http://tempuri.org/DS_SynchObjectDataBase.xsd"
        Me.tableTs_SynchDatabase = New Ts_SynchDatabaseDataTable()
        MyBase.Tables.Add(Me.tableTs_SynchDatabase)
    End Sub

    Public ReadOnly Property Ts_SynchDatabase() As Ts_SynchDatabaseDataTable
        Get
            Return Me.tableTs_SynchDatabase
        End Get
    End Property

    Partial Public Class Ts_SynchDatabaseDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("Ts_SynchDatabase")
            Me.Columns.Add("SourceGUID", GetType(Guid))
            Me.Columns.Add("TargetGUID", GetType(Guid))
            Me.Columns.Add("DisplayName", GetType(String))
            Me.Columns.Add("SourceDistinguishedName", GetType(String))
            Me.Columns.Add("TargetDistinguishedName", GetType(String))
            Me.Columns.Add("LastUpdated", GetType(DateTime))
            Me.Columns.Add("IsStale", GetType(Boolean))
            Me.Columns.Add("StaleCount", GetType(Integer))
            Me.Columns.Add("uSNChanged", GetType(Long))
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New Ts_SynchDatabaseRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(Ts_SynchDatabaseRow)
        End Function
    End Class

    Partial Public Class Ts_SynchDatabaseRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property SourceGUID() As Guid
            Get
                Return CType(Me("SourceGUID"), Guid)
            End Get
            Set(ByVal value As Guid)
                Me("SourceGUID") = value
            End Set
        End Property

        Public Property TargetGUID() As Guid
            Get
                Return CType(Me("TargetGUID"), Guid)
            End Get
            Set(ByVal value As Guid)
                Me("TargetGUID") = value
            End Set
        End Property

        Public Property DisplayName() As String
            Get
                Return CType(Me("DisplayName"), String)
            End Get
            Set(ByVal value As String)
                Me("DisplayName") = value
            End Set
        End Property

        Public Property SourceDistinguishedName() As String
            Get
                Return CType(Me("SourceDistinguishedName"), String)
            End Get
            Set(ByVal value As String)
                Me("SourceDistinguishedName") = value
            End Set
        End Property

        Public Property TargetDistinguishedName() As String
            Get
                Return CType(Me("TargetDistinguishedName"), String)
            End Get
            Set(ByVal value As String)
                Me("TargetDistinguishedName") = value
            End Set
        End Property

        Public Property LastUpdated() As DateTime
            Get
                Return CType(Me("LastUpdated"), DateTime)
            End Get
            Set(ByVal value As DateTime)
                Me("LastUpdated") = value
            End Set
        End Property

        Public Property IsStale() As Boolean
            Get
                Return CType(Me("IsStale"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("IsStale") = value
            End Set
        End Property

        Public Property StaleCount() As Integer
            Get
                Return CType(Me("StaleCount"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("StaleCount") = value
            End Set
        End Property

        Public Property uSNChanged() As Long
            Get
                Return CType(Me("uSNChanged"), Long)
            End Get
            Set(ByVal value As Long)
                Me("uSNChanged") = value
            End Set
        End Property
    End Class

End Class
