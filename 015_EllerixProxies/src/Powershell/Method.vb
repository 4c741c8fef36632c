Namespace Powershell

    ''' <summary>
    ''' One call sent to the proxy over its mailslot. The proxy answers with a [Return] whose
    ''' OriginalMethodID is this MethodID, written to the mailslot named after CallerID.
    ''' </summary>
    Public Class Method

        Public Enum Methods
            SetProxyConfig
            ClientConnect
            ClientDisconnect
            CheckForMSOLSession
            CheckForExchangePSSession
            ConnectMSOnline
            DisconnectMSOnline
            ConnectOffice365Powershell
            ConnectExchangePowershell
            DisconnectExchangePowershell
            RunMSOnlinePowershellScript
            RunMSOnlinePowershellCmdlet
            RunMSOnlinePowershellCmdlets
            RunExchangePowershellScript
            RunExchangePowershellCmdlet
            RunExchangePowershellCmdlets
            SetVariable
            GetVariable
            ClearVariables
            ClearVariable
            RemoveVariable
            RestartProxy
            ShutdownProxy
            ConnectToMSOLProxy
        End Enum

        Private _methodType As Methods
        Private _methodID As Guid
        Private _callerID As Guid
        Private _callerPID As Integer
        Private _sessionID As Guid
        Private _immediateExecution As Boolean
        Private _methodParameters As New Dictionary(Of String, Object)

        ''' <summary>
        ''' Used to create a new instance after being deserialized.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' CallerID names the mailslot the answer goes to. Immediate methods run on the proxy's
        ''' reading thread instead of one of its method queues.
        ''' </summary>
        Public Sub New(ByVal methodType As Methods, ByVal callerID As Guid, ByVal immediateExecution As Boolean)
            _methodType = methodType
            _methodID = Guid.NewGuid()
            _callerID = callerID
            _callerPID = Process.GetCurrentProcess().Id
            _immediateExecution = immediateExecution
        End Sub

        Public ReadOnly Property MethodType As Methods
            Get
                Return _methodType
            End Get
        End Property

        Public ReadOnly Property MethodID As Guid
            Get
                Return _methodID
            End Get
        End Property

        Public ReadOnly Property CallerID As Guid
            Get
                Return _callerID
            End Get
        End Property

        Public ReadOnly Property CallerPID As Integer
            Get
                Return _callerPID
            End Get
        End Property

        Public Property SessionID As Guid
            Get
                Return _sessionID
            End Get
            Set(ByVal value As Guid)
                _sessionID = value
            End Set
        End Property

        Public ReadOnly Property ImmediateExecution As Boolean
            Get
                Return _immediateExecution
            End Get
        End Property

        Public ReadOnly Property MethodParameters As Dictionary(Of String, Object)
            Get
                Return _methodParameters
            End Get
        End Property

        Public Shared Widening Operator CType(ByVal value As Method) As Byte()
            Return FZ.Freeze(value, False, Nothing).ToArray
        End Operator
    End Class
End Namespace
