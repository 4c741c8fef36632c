' The parts of the typed DataSet DsMigrationDB that its table slices use and no slice holds: the
' row, row-change event and handler types of the eight tables, the MigrationConsolesRowChanging
' event, and the column set-up of ConsoleMessages and OrgToConsole.
Namespace WsAzure

    Partial Public Class DsMigrationDB

        Partial Public Class MigrationConsolesDataTable
            Public Event MigrationConsolesRowChanging As MigrationConsolesRowChangeEventHandler
        End Class

        Partial Public Class ConsoleMessagesDataTable

            Friend Sub InitVars()
                Me.columnID = MyBase.Columns("ID")
                Me.columnOrgGUID = MyBase.Columns("OrgGUID")
                Me.columnMessage = MyBase.Columns("Message")
                Me.columnIsHardStopMessage = MyBase.Columns("IsHardStopMessage")
                Me.columnIsMessageHTML = MyBase.Columns("IsMessageHTML")
                Me.columnMessageDateTime = MyBase.Columns("MessageDateTime")
                Me.columnSubject = MyBase.Columns("Subject")
                Me.columnHasExpiration = MyBase.Columns("HasExpiration")
                Me.columnExpirationDate = MyBase.Columns("ExpirationDate")
                Me.columnFrom = MyBase.Columns("From")
            End Sub

            Private Sub InitClass()
                Me.columnID = New System.Data.DataColumn("ID", GetType(Integer), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnID)
                Me.columnOrgGUID = New System.Data.DataColumn("OrgGUID", GetType(System.Guid), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnOrgGUID)
                Me.columnMessage = New System.Data.DataColumn("Message", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMessage)
                Me.columnIsHardStopMessage = New System.Data.DataColumn("IsHardStopMessage", GetType(Boolean), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIsHardStopMessage)
                Me.columnIsMessageHTML = New System.Data.DataColumn("IsMessageHTML", GetType(Boolean), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnIsMessageHTML)
                Me.columnMessageDateTime = New System.Data.DataColumn("MessageDateTime", GetType(Date), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnMessageDateTime)
                Me.columnSubject = New System.Data.DataColumn("Subject", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnSubject)
                Me.columnHasExpiration = New System.Data.DataColumn("HasExpiration", GetType(Boolean), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnHasExpiration)
                Me.columnExpirationDate = New System.Data.DataColumn("ExpirationDate", GetType(Date), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnExpirationDate)
                Me.columnFrom = New System.Data.DataColumn("From", GetType(String), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnFrom)
            End Sub

        End Class

        Partial Public Class OrgToConsoleDataTable

            Friend Sub InitVars()
                Me.columnID = MyBase.Columns("ID")
                Me.columnOrgID = MyBase.Columns("OrgID")
                Me.columnConsoleID = MyBase.Columns("ConsoleID")
            End Sub

            Private Sub InitClass()
                Me.columnID = New System.Data.DataColumn("ID", GetType(Integer), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnID)
                Me.columnOrgID = New System.Data.DataColumn("OrgID", GetType(System.Guid), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnOrgID)
                Me.columnConsoleID = New System.Data.DataColumn("ConsoleID", GetType(System.Guid), Nothing, System.Data.MappingType.Element)
                MyBase.Columns.Add(Me.columnConsoleID)
            End Sub

        End Class

        Public Delegate Sub MigrationConsolesRowChangeEventHandler(ByVal sender As Object, ByVal e As MigrationConsolesRowChangeEvent)

        Partial Public Class MigrationConsolesRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class MigrationConsolesRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As MigrationConsolesRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As MigrationConsolesRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As MigrationConsolesRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub ExchangeOrgsRowChangeEventHandler(ByVal sender As Object, ByVal e As ExchangeOrgsRowChangeEvent)

        Partial Public Class ExchangeOrgsRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class ExchangeOrgsRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As ExchangeOrgsRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As ExchangeOrgsRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As ExchangeOrgsRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub MigrationBatchesRowChangeEventHandler(ByVal sender As Object, ByVal e As MigrationBatchesRowChangeEvent)

        Partial Public Class MigrationBatchesRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class MigrationBatchesRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As MigrationBatchesRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As MigrationBatchesRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As MigrationBatchesRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub MigrationUsersRowChangeEventHandler(ByVal sender As Object, ByVal e As MigrationUsersRowChangeEvent)

        Partial Public Class MigrationUsersRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class MigrationUsersRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As MigrationUsersRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As MigrationUsersRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As MigrationUsersRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub MetricsRowChangeEventHandler(ByVal sender As Object, ByVal e As MetricsRowChangeEvent)

        Partial Public Class MetricsRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class MetricsRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As MetricsRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As MetricsRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As MetricsRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub ConsoleMessagesRowChangeEventHandler(ByVal sender As Object, ByVal e As ConsoleMessagesRowChangeEvent)

        Partial Public Class ConsoleMessagesRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class ConsoleMessagesRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As ConsoleMessagesRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As ConsoleMessagesRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As ConsoleMessagesRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub LicenseTransfersRowChangeEventHandler(ByVal sender As Object, ByVal e As LicenseTransfersRowChangeEvent)

        Partial Public Class LicenseTransfersRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class LicenseTransfersRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As LicenseTransfersRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As LicenseTransfersRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As LicenseTransfersRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

        Public Delegate Sub OrgToConsoleRowChangeEventHandler(ByVal sender As Object, ByVal e As OrgToConsoleRowChangeEvent)

        Partial Public Class OrgToConsoleRow
            Inherits System.Data.DataRow

            Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
                MyBase.New(rb)
            End Sub
        End Class

        Public Class OrgToConsoleRowChangeEvent
            Inherits System.EventArgs

            Private ReadOnly eventRow As OrgToConsoleRow
            Private ReadOnly eventAction As System.Data.DataRowAction

            Public Sub New(ByVal row As OrgToConsoleRow, ByVal action As System.Data.DataRowAction)
                Me.eventRow = row
                Me.eventAction = action
            End Sub

            Public ReadOnly Property Row() As OrgToConsoleRow
                Get
                    Return Me.eventRow
                End Get
            End Property

            Public ReadOnly Property Action() As System.Data.DataRowAction
                Get
                    Return Me.eventAction
                End Get
            End Property
        End Class

    End Class

End Namespace
