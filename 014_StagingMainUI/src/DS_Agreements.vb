''' <summary>
''' Typed DataSet behind the agreements inventory report: one Tbl_Agreements row per agreement
''' folder, filled by FrmMainUI.DoTreeView from each options.dat. ID numbers the rows.
''' </summary>
Partial Public Class DS_Agreements
    Inherits Global.System.Data.DataSet

    Private tableTbl_Agreements As Tbl_AgreementsDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "DS_Agreements"
        Me.tableTbl_Agreements = New Tbl_AgreementsDataTable()
        MyBase.Tables.Add(Me.tableTbl_Agreements)
    End Sub

    Public ReadOnly Property Tbl_Agreements() As Tbl_AgreementsDataTable
        Get
            Return Me.tableTbl_Agreements
        End Get
    End Property

    Partial Public Class Tbl_AgreementsDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("Tbl_Agreements")
            With Me.Columns.Add("ID", GetType(Integer))
                .AutoIncrement = True
                .AutoIncrementSeed = 1
            End With
            Me.Columns.Add("Name", GetType(String))
            Me.Columns.Add("AgreementType", GetType(String))
            Me.Columns.Add("TargetObjectType", GetType(String))
            Me.Columns.Add("AgreementRootPath", GetType(String))
            Me.Columns.Add("OptionsPath", GetType(String))
            Me.Columns.Add("SchemaPropsPath", GetType(String))
            Me.Columns.Add("LogsPath", GetType(String))
            Me.Columns.Add("Host", GetType(String))
            Me.Columns.Add("Description", GetType(String))
            Me.Columns.Add("SourceDCName", GetType(String))
            Me.Columns.Add("TargetDCName", GetType(String))
            Me.Columns.Add("HasRun", GetType(Boolean))
            Me.Columns.Add("LastRun", GetType(DateTime))
            Me.Columns.Add("WhenCreated", GetType(DateTime))
            Me.Columns.Add("WhenLastModifyed", GetType(DateTime))
            Me.Columns.Add("TotalProcessed", GetType(Integer))
            Me.Columns.Add("TotalCompleted", GetType(Integer))
            Me.Columns.Add("TotalFailed", GetType(Integer))
            Me.Columns.Add("TotalSkipped", GetType(Integer))
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New Tbl_AgreementsRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(Tbl_AgreementsRow)
        End Function
    End Class

    Partial Public Class Tbl_AgreementsRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property Name() As String
            Get
                Return CType(Me("Name"), String)
            End Get
            Set(ByVal value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property AgreementType() As String
            Get
                Return CType(Me("AgreementType"), String)
            End Get
            Set(ByVal value As String)
                Me("AgreementType") = value
            End Set
        End Property

        Public Property TargetObjectType() As String
            Get
                Return CType(Me("TargetObjectType"), String)
            End Get
            Set(ByVal value As String)
                Me("TargetObjectType") = value
            End Set
        End Property

        Public Property AgreementRootPath() As String
            Get
                Return CType(Me("AgreementRootPath"), String)
            End Get
            Set(ByVal value As String)
                Me("AgreementRootPath") = value
            End Set
        End Property

        Public Property OptionsPath() As String
            Get
                Return CType(Me("OptionsPath"), String)
            End Get
            Set(ByVal value As String)
                Me("OptionsPath") = value
            End Set
        End Property

        Public Property SchemaPropsPath() As String
            Get
                Return CType(Me("SchemaPropsPath"), String)
            End Get
            Set(ByVal value As String)
                Me("SchemaPropsPath") = value
            End Set
        End Property

        Public Property LogsPath() As String
            Get
                Return CType(Me("LogsPath"), String)
            End Get
            Set(ByVal value As String)
                Me("LogsPath") = value
            End Set
        End Property

        Public Property Host() As String
            Get
                Return CType(Me("Host"), String)
            End Get
            Set(ByVal value As String)
                Me("Host") = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return CType(Me("Description"), String)
            End Get
            Set(ByVal value As String)
                Me("Description") = value
            End Set
        End Property

        Public Property SourceDCName() As String
            Get
                Return CType(Me("SourceDCName"), String)
            End Get
            Set(ByVal value As String)
                Me("SourceDCName") = value
            End Set
        End Property

        Public Property TargetDCName() As String
            Get
                Return CType(Me("TargetDCName"), String)
            End Get
            Set(ByVal value As String)
                Me("TargetDCName") = value
            End Set
        End Property

        Public Property HasRun() As Boolean
            Get
                Return CType(Me("HasRun"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("HasRun") = value
            End Set
        End Property

        Public Property LastRun() As DateTime
            Get
                Return CType(Me("LastRun"), DateTime)
            End Get
            Set(ByVal value As DateTime)
                Me("LastRun") = value
            End Set
        End Property

        Public Property WhenCreated() As DateTime
            Get
                Return CType(Me("WhenCreated"), DateTime)
            End Get
            Set(ByVal value As DateTime)
                Me("WhenCreated") = value
            End Set
        End Property

        Public Property WhenLastModifyed() As DateTime
            Get
                Return CType(Me("WhenLastModifyed"), DateTime)
            End Get
            Set(ByVal value As DateTime)
                Me("WhenLastModifyed") = value
            End Set
        End Property

        Public Property TotalProcessed() As Integer
            Get
                Return CType(Me("TotalProcessed"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TotalProcessed") = value
            End Set
        End Property

        Public Property TotalCompleted() As Integer
            Get
                Return CType(Me("TotalCompleted"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TotalCompleted") = value
            End Set
        End Property

        Public Property TotalFailed() As Integer
            Get
                Return CType(Me("TotalFailed"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TotalFailed") = value
            End Set
        End Property

        Public Property TotalSkipped() As Integer
            Get
                Return CType(Me("TotalSkipped"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TotalSkipped") = value
            End Set
        End Property

    End Class

End Class
