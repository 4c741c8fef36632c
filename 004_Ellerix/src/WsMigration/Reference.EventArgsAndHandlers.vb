' Result carriers and callback signatures for the asynchronous calls of a SOAP web service client.
' Each CompletedEventArgs class keeps the raw Object array that a completed call hands over. The
' AsyncCompletedEventArgs base keeps the error, the cancel flag and the caller's state token.
' Every result property first calls RaiseExceptionIfNecessary and only then casts a fixed slot of
' that array, so a failed or cancelled call throws when read instead of yielding a value. The
' delegates give the handler shape for each completion event; three of them take the plain
' AsyncCompletedEventArgs, so those handlers get Error, Cancelled and UserState but no result
' value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WsMigration
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class GetConsoleMessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reply values in the order the service response lists them; slot 0 holds the
        ''' ConsoleMessage array. The array reference is kept as passed, so it is shared with
        ''' whoever built it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly creates these; the caller supplies the reply
        ''' values, the exception (Nothing on success), the cancel flag and the state object given
        ''' when the call began.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores exception, cancelled and userState, which back Error,
            ' Cancelled, UserState and the check made by RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ConsoleMessage()
            Get
                ' Throws a TargetInvocationException wrapping Error when an error is set, or an
                ' InvalidOperationException when the call was cancelled. This makes the cast below
                ' run only for a completed call, so a handler that reads Result without checking
                ' Error first gets an exception.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off the cast is checked at run time; a slot holding Nothing
                ' gives Nothing, while a results array that is empty or Nothing fails here with an
                ' index or null-reference exception.
                Return CType(Me.results(0),ConsoleMessage())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class GetAllConsolesGUIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other result classes: the base keeps the outcome, this class
        ''' keeps the reply values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 is a single String, not an array; CType of Nothing to String gives
                ' Nothing, so handlers must allow for it.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class ServiceReadyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two slots are read here: 0 is the Boolean answer and 1 is its presence flag.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property ServiceReadyResult() As Boolean
            Get
                ' Runs before either slot is touched, so a faulted call reports its own exception
                ' rather than whatever the cast would hit.
                Me.RaiseExceptionIfNecessary
                ' CType(Nothing, Boolean) yields False, so a missing slot-0 value reads the same
                ' as a real False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ServiceReadyResultSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 follows the XmlSerializer Specified convention: it says whether the
                ' Boolean in slot 0 was present in the reply. For example, results {False, False}
                ' gives ServiceReadyResult False and ServiceReadyResultSpecified False, so that
                ' False carries no answer; {False, True} means the service really answered False.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class DoSaveLicenseTransferCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The results array must hold at least two entries, since both properties of this class
        ''' index it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property DoSaveLicenseTransferResult() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Same pair layout as ServiceReadyCompletedEventArgs: slot 0 is the value, slot 1
                ' the presence flag.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property DoSaveLicenseTransferResultSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' False here means slot 0 holds no value sent by the service, so check this before
                ' acting on DoSaveLicenseTransferResult.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class CheckForPendingLicenseRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LicenseTransfer()
            Get
                ' The same error and cancel check guards this array result.
                Me.RaiseExceptionIfNecessary
                ' If slot 0 holds Nothing the cast returns Nothing, so handlers have to allow for
                ' Nothing as well as an empty array.
                Return CType(Me.results(0),LicenseTransfer())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Partial Class DeleteLicenseRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property DeleteLicenseRequestResult() As Boolean
            Get
                ' Checking first means a failed or cancelled delete surfaces its own exception
                ' instead of a cast error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property DeleteLicenseRequestResultSpecified() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The presence flag for DeleteLicenseRequestResult; with results {True, True} the
                ' delete result is True and was reported by the service.
                Return CType(Me.results(1),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetAllMigrationConsolesCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllMigrationConsolesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetAllMigrationUsersCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllMigrationUsersCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetBatchesByTargetOrgCompletedEventHandler(ByVal sender As Object, ByVal e As GetBatchesByTargetOrgCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetMigrationBatchCompletedEventHandler(ByVal sender As Object, ByVal e As GetMigrationBatchCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub UpdateMigrationBatchStatsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateMigrationBatchStatsCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub UpdateUserStatusCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateUserStatusCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub Generic_ReadOperationCompletedEventHandler(ByVal sender As Object, ByVal e As Generic_ReadOperationCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub Generic_WriteOperationCompletedEventHandler(ByVal sender As Object, ByVal e As Generic_WriteOperationCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SendEmailwithAttachmentCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SendEmailCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SaveConsoleDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveConsoleDataCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SaveExchangeOrgDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveExchangeOrgDataCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SaveExchangeOrgData1CompletedEventHandler(ByVal sender As Object, ByVal e As SaveExchangeOrgData1CompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SaveMigrationBatchDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveMigrationBatchDataCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SaveMetricsDataCompletedEventHandler(ByVal sender As Object, ByVal e As SaveMetricsDataCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CheckForPendingLicenseRequestCompletedEventHandler(ByVal sender As Object, ByVal e As CheckForPendingLicenseRequestCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetConsoleMessagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetConsoleMessagesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SetConsoleMessageCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetAllConsolesGUIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllConsolesGUIDCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub ServiceReadyCompletedEventHandler(ByVal sender As Object, ByVal e As ServiceReadyCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub DoSaveLicenseTransferCompletedEventHandler(ByVal sender As Object, ByVal e As DoSaveLicenseTransferCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub DeleteLicenseRequestCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteLicenseRequestCompletedEventArgs)
    
End Namespace
