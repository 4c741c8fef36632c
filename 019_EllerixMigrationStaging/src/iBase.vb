' Declares what each worker object exposes: source and target directory bindings, credentials,
' property and link-attribute settings, and Exchange organization info. DoWork runs the work and
' returns a Status, which carries an ErrStatus code, a reason text and related distinguished
' names. Nested enums hold the choices that implementers and callers share.
Imports System.DirectoryServices
Public Interface iBase
    Inherits IDisposable
    ''' <summary>
    ''' Both optional flags default to False when omitted.
    ''' </summary>
    Function DoWork(Optional ByVal NewObjectPassTwo As Boolean = False, Optional ByVal DoRenesting As Boolean = False) As Status

    ReadOnly Property BaseDirObject As DirectoryEntry
    ReadOnly Property TagretDirObject As DirectoryEntry
    ReadOnly Property SourceGC As DirectoryEntry
    ReadOnly Property TargetGC As DirectoryEntry
    ReadOnly Property TargetObjectTypeToCreate As ObjectType
    ReadOnly Property SourceDircetory As NetCredential
    ReadOnly Property TargetDirectory As NetCredential
    ReadOnly Property PropsCollection As PropsCollection
    ReadOnly Property UseLinkAttribute As Boolean
    ReadOnly Property LinkAttribute As LinkAttrib
    ReadOnly Property Options As options
    ReadOnly Property PropStats As List(Of Synch_PropertyStatus)
    ReadOnly Property TargetExchangeOrg As EXOrgInfo
    ReadOnly Property SourceExchangeOrg As EXOrgInfo
    Class Status
        Public ReasonCode As ErrStatus
        Private _Reason As String
        ''' <summary>
        ''' With CleanUpForLogs True, carriage returns, line feeds and tabs become spaces so the
        ''' reason stays on one line. A CR LF pair becomes two spaces because CR is replaced before
        ''' the CrLf pattern is tried.
        ''' </summary>
        Public Property Reason(Optional ByVal CleanUpForLogs As Boolean = False) As String
            Get

                If Not CleanUpForLogs Then
                    Return _Reason
                Else
                    ' Null or empty reasons are returned unchanged, because Replace cannot be
                    ' called on Nothing.
                    If String.IsNullOrEmpty(_Reason) Then Return _Reason
                    Return _Reason.Replace(vbCr, " ").Replace(vbCrLf, " ").Replace(vbTab, " ").Replace(vbLf, " ")
                End If
            End Get
            Set(value As String)
                _Reason = value
            End Set
        End Property
        Public SourceDN As String
        Public DupeDN As String
        Public Sub New(ByVal Code As ErrStatus, Optional ByVal ReasonString As String = "", Optional ByVal DupeDN As String = "")
            ReasonCode = Code
            _Reason = ReasonString
            ' Me is needed because the DupeDN parameter hides the field. SourceDN is not set here
            ' and stays Nothing until assigned.
            Me.DupeDN = DupeDN
        End Sub
    End Class
    ''' <summary>
    ''' Values are explicit and not in declaration order, so a new member needs an unused number.
    ''' None is 0, the default of an unset variable.
    ''' </summary>
    <Serializable()>
    Enum FilterSearchType
        MailboxEnabledUser = 1
        MailEnabledContact = 2
        MailEnabledGroup = 3
        MailEnabledPublicFolder = 4
        None = 0
        Custom = 5
        MailEnabledUser = 6
    End Enum
    Enum ObjectType
        MailboxEnabledUser = 1
        MailboxEnabledUserLinked = 5
        MailEnabledUser = 2
        MailEnabledContact = 3
        MailEnabledGroup = 4
        None = 0
    End Enum
    ''' <summary>
    ''' Exchange55 takes 4 here, while the Exchange enum below leaves 4 unused, so not every member
    ''' converts between the two by number.
    ''' </summary>
    Enum ExchangeVersion
        Exchange2000 = 1
        Exchange2003 = 2
        Exchange2007 = 3
        Exchange55 = 4
        Exchange2010 = 5
        None = 0
    End Enum

    Enum Exchange
        Exchange2000 = 1
        Exchange2003 = 2
        Exchange2007 = 3
        Exchange2010 = 5
        Exchange2013 = 6
        Exchange2016 = 7
        Exchange2019 = 8
        Unknown = 0
    End Enum

    Enum ExchangeOperatingMode
        ExchangeNativeMode = 0
        ExchangeMixedMode = 2
        ExchangePure55 = 1
        ExchangeModeUnknown = 55
    End Enum
    Enum ErrStatus
        Completed = 1
        None = 0
        CompletedWithErrors = 2
        Failed = 3
        Provisioned = 4
        MigratingSkip = 5
        FailedDupeCheck = 6
        Skipped = 7
    End Enum
    Enum LogLevel
        Low = 0
        Medium = 1
        High = 2
    End Enum


    ''' <summary>
    ''' Members 1 to 15 equal their suffix, for example extensionAttribute7 is 7. Custom (222) and
    ''' None (0) lie outside the named range 1 to 27.
    ''' </summary>
    Enum LinkAttrib
        extensionAttribute1 = 1
        extensionAttribute2 = 2
        extensionAttribute3 = 3
        extensionAttribute4 = 4
        extensionAttribute5 = 5
        extensionAttribute6 = 6
        extensionAttribute7 = 7
        extensionAttribute8 = 8
        extensionAttribute9 = 9
        extensionAttribute10 = 10
        extensionAttribute11 = 11
        extensionAttribute12 = 12
        extensionAttribute13 = 13
        extensionAttribute14 = 14
        extensionAttribute15 = 15
        ''' <summary>
        ''' Further attributes the agreement wizard offers, each named as the attribute itself.
        ''' </summary>
        Department = 16
        MailNickName = 17
        EmployeeNumber = 18
        Comment = 19
        c = 20
        cn = 21
        l = 22
        DisplayName = 23
        mail = 24
        MsDSCloudExtensionAttribute1 = 25
        physicalDeliveryOfficeName = 26
        sn = 27
        Custom = 222
        None = 0
    End Enum
End Interface
