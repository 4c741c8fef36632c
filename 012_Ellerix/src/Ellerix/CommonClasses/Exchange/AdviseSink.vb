' Receives MAPI notifications through IMAPIAdviseSink.OnNotify and re-publishes each one as a
' typed .NET event carrying that notification's fields. The constructor flag decides, for the
' object's whole life, whether events are raised directly on the thread that calls OnNotify or
' handed to private delegates through BeginInvoke. In the threaded case each delegate points at a
' private method whose only job is to raise the matching event, so both paths end in the same
' public events. Object notifications get a NotificationTypes value looked up by the name of the
' MAPI event type.
Imports MAPI33

Namespace Ellerix.CommonClasses.Exchange
''' <summary>
''' A listener subscribes to the public events and then passes this sink to MAPI's advise
''' registration, which calls OnNotify with batches of notifications.
''' </summary>
Public Class AdviseSink
    Implements IMAPIAdviseSink
    Implements IDisposable


#Region "Events"

#Region "Event Delegates (for threaded callbacks)"
    ''' <summary>
    ''' Each delegate mirrors the signature of the public event with the same name, so BeginInvoke
    ''' can forward the same argument list unchanged.
    ''' </summary>
    Private Delegate Sub D_CriticalNotification(ByVal EntryID As ENTRYID, ByVal ErrorValue As MAPIERROR, ByVal SCode As Integer)
    Private Delegate Sub D_ExtendedNotification(ByVal EventValue As UInteger, ByVal EventParameters() As Byte)
    Private Delegate Sub D_NewMailNotification(ByVal EntryID As ENTRYID, ByVal MessageClass As String, ByVal MessageFlags As WellKnownValues.PR_MESSAGE_FLAGS, ByVal ParentID As ENTRYID)
    Private Delegate Sub D_ObjectNotification(ByVal NotificationType As NotificationTypes, ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
    Private Delegate Sub D_SearchCompleteNotification(ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
    Private Delegate Sub D_StatusObjectModified(ByVal EntryID As ENTRYID, ByVal Values() As MapiTypes.Value)
    Private Delegate Sub D_TableModified(ByVal Index As UInteger, ByVal Prior As UInteger, ByVal Result As MAPI33.Error, ByVal Row As UInteger, ByVal TableEvent As MapiNotifications.TableModified.EventType)
#End Region

    ''' <summary>
    ''' Handlers run on the OnNotify caller's thread in direct mode, or on a thread-pool thread in
    ''' threaded mode, so handler code must not assume either thread.
    ''' </summary>
    Public Event CriticalNotification(ByVal EntryID As ENTRYID, ByVal ErrorValue As MAPIERROR, ByVal SCode As Integer)
    Public Event ExtendedNotification(ByVal EventValue As UInteger, ByVal EventParameters() As Byte)
    Public Event NewMailNotification(ByVal EntryID As ENTRYID, ByVal MessageClass As String, ByVal MessageFlags As WellKnownValues.PR_MESSAGE_FLAGS, ByVal ParentID As ENTRYID)
    Public Event ObjectNotification(ByVal NotificationType As NotificationTypes, ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
    Public Event SearchCompleteNotification(ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
    Public Event StatusObjectModified(ByVal EntryID As ENTRYID, ByVal Values() As MapiTypes.Value)
    Public Event TableModified(ByVal Index As UInteger, ByVal Prior As UInteger, ByVal Result As MAPI33.Error, ByVal Row As UInteger, ByVal TableEvent As MapiNotifications.TableModified.EventType)

#End Region


#Region "Private attributes"
    ''' <summary>
    ''' These fields stay Nothing unless threaded callbacks were requested; OnNotify only touches
    ''' them when useThreadedEvents is True.
    ''' </summary>
    Private dCriticalNotification As D_CriticalNotification
    Private dExtendedNotification As D_ExtendedNotification
    Private dNewMailNotification As D_NewMailNotification
    Private dObjectNotification As D_ObjectNotification
    Private dSearchCompleteNotification As D_SearchCompleteNotification
    Private dStatusObjectModified As D_StatusObjectModified
    Private dTableModified As D_TableModified
    ''' <summary>
    ''' Set once in the constructor and never changed, so the delegates and this flag always agree.
    ''' </summary>
    Private useThreadedEvents As Boolean
#End Region

    Sub New(Optional ByVal UseThreadedEventCallbacks As Boolean = False)
        Me.useThreadedEvents = UseThreadedEventCallbacks
        ' Binding the delegates only here keeps non-threaded instances free of delegate objects
        ' they would never invoke.
        If UseThreadedEventCallbacks Then
            Me.dCriticalNotification = AddressOf _CriticalNotification
            Me.dExtendedNotification = AddressOf _ExtendedNotification
            Me.dNewMailNotification = AddressOf _NewMailNotification
            Me.dObjectNotification = AddressOf _ObjectNotification
            Me.dSearchCompleteNotification = AddressOf _SearchCompleteNotification
            Me.dStatusObjectModified = AddressOf _StatusObjectModified
            Me.dTableModified = AddressOf _TableModified
        End If
    End Sub

    ''' <summary>
    ''' Member names must match the text of the MAPI object event type, because Enum.Parse in
    ''' OnNotify converts by name, ignoring case.
    ''' </summary>
    Enum NotificationTypes
        CriticalError
        Extended
        NewMail
        [Object]
        ObjectCopied
        ObjectCreated
        ObjectDeleted
        ObjectModified
        ObjectMoved
        SearchComplete
        StatusObjectModified
        TableModified
    End Enum

    ''' <summary>
    ''' Walks the batch in order and dispatches each notification by its runtime type; types that
    ''' match no branch raise nothing.
    ''' </summary>
    Function OnNotify(ByVal Notifications() As MapiNotifications.NOTIFICATION) As MAPI33.Error Implements IMAPIAdviseSink.OnNotify
        For Each Notification In Notifications
            If TypeOf Notification Is MapiNotifications.CriticalError Then
                With DirectCast(Notification, MapiNotifications.CriticalError)
                    If useThreadedEvents Then
                        ' BeginInvoke queues the call and returns at once with no callback and no
                        ' EndInvoke, so handlers may run in a different order than the
                        ' notifications arrived, and exceptions in them do not reach OnNotify.
                        Me.dCriticalNotification.BeginInvoke(.EntryID, .MAPIError, .SCode, Nothing, Nothing)
                    Else
                        ' Direct mode raises synchronously, so MAPI's call into OnNotify waits
                        ' until every handler has returned.
                        RaiseEvent CriticalNotification(.EntryID, .MAPIError, .SCode)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.Extended Then
                With DirectCast(Notification, MapiNotifications.Extended)
                    If useThreadedEvents Then
                        Me.dExtendedNotification.BeginInvoke(.Event, .EventParameters, Nothing, Nothing)
                    Else
                        RaiseEvent ExtendedNotification(.Event, .EventParameters)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.NewMail Then
                With DirectCast(Notification, MapiNotifications.NewMail)
                    If useThreadedEvents Then
                        Me.dNewMailNotification.BeginInvoke(.EntryID, .MessageClass, .MessageFlags, .ParentID, Nothing, Nothing)
                    Else
                        RaiseEvent NewMailNotification(.EntryID, .MessageClass, .MessageFlags, .ParentID)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.SearchComplete Then
                ' SearchComplete is tested ahead of the general Object branch so it is routed to
                ' its own event; its fields are read through the Object type, and it carries no
                ' event-type value.
                With DirectCast(Notification, MapiNotifications.Object)
                    If useThreadedEvents Then
                        Me.dSearchCompleteNotification.BeginInvoke(.EntryID, .ObjType, .OldID, .OldParentID, .ParentID, .Tags, Nothing, Nothing)
                    Else
                        RaiseEvent SearchCompleteNotification(.EntryID, .ObjType, .OldID, .OldParentID, .ParentID, .Tags)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.TableModified Then
                ' Also checked before the Object branch, so table changes never reach
                ' ObjectNotification.
                With DirectCast(Notification, MapiNotifications.TableModified)
                    If useThreadedEvents Then
                        ' Index, Prior and Row are wrapped values; .value unwraps each to the
                        ' UInteger the event declares.
                        Me.dTableModified.BeginInvoke(.Index.value, .Prior.value, .Result, .Row.value, .TableEvent, Nothing, Nothing)
                    Else
                        RaiseEvent TableModified(.Index.value, .Prior.value, .Result, .Row.value, .TableEvent)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.Object Then
                With DirectCast(Notification, MapiNotifications.Object)
                    If useThreadedEvents Then
                        ' The notification's EventType is converted to NotificationTypes by name,
                        ' for example an EventType whose text is "ObjectCreated" becomes
                        ' NotificationTypes.ObjectCreated; a name with no matching member makes
                        ' Enum.Parse throw ArgumentException, which in this branch escapes
                        ' OnNotify before the remaining notifications in the batch are processed.
                        Me.dObjectNotification.BeginInvoke( _
                            [Enum].Parse(GetType(NotificationTypes), .EventType.ToString, True), _
                            .EntryID, .ObjType, .OldID, .OldParentID, .ParentID, .Tags, Nothing, Nothing)
                    Else
                        RaiseEvent ObjectNotification( _
                            [Enum].Parse(GetType(NotificationTypes), .EventType.ToString, True), _
                            .EntryID, .ObjType, .OldID, .OldParentID, .ParentID, .Tags)
                    End If
                End With
            ElseIf TypeOf Notification Is MapiNotifications.StatusObjectModified Then
            End If
        Next
    End Function

#Region "Private Methods"
    ''' <summary>
    ''' Target of dCriticalNotification; runs on the thread BeginInvoke chose and simply raises the
    ''' public event there. The following private methods follow the same pattern for their events.
    ''' </summary>
    Private Sub _CriticalNotification(ByVal EntryID As ENTRYID, ByVal ErrorValue As MAPIERROR, ByVal SCode As Integer)
        RaiseEvent CriticalNotification(EntryID, ErrorValue, SCode)
    End Sub

    Private Sub _ExtendedNotification(ByVal EventValue As UInteger, ByVal EventParameters() As Byte)
        RaiseEvent ExtendedNotification(EventValue, EventParameters)
    End Sub

    Private Sub _NewMailNotification(ByVal EntryID As ENTRYID, ByVal MessageClass As String, ByVal MessageFlags As WellKnownValues.PR_MESSAGE_FLAGS, ByVal ParentID As ENTRYID)
        RaiseEvent NewMailNotification(EntryID, MessageClass, MessageFlags, ParentID)
    End Sub

    Private Sub _ObjectNotification(ByVal NotificationType As NotificationTypes, ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
        RaiseEvent ObjectNotification(NotificationType, EntryID, ObjectType, OldID, OldParentID, ParentID, Tags)
    End Sub

    Private Sub _SearchCompleteNotification(ByVal EntryID As ENTRYID, ByVal ObjectType As MAPI.TYPE, ByVal OldID As ENTRYID, ByVal OldParentID As ENTRYID, ByVal ParentID As ENTRYID, ByVal Tags() As Tags)
        RaiseEvent SearchCompleteNotification(EntryID, ObjectType, OldID, OldParentID, ParentID, Tags)
    End Sub

    Private Sub _StatusObjectModified(ByVal EntryID As ENTRYID, ByVal Values() As MapiTypes.Value)
        RaiseEvent StatusObjectModified(EntryID, Values)
    End Sub

    Private Sub _TableModified(ByVal Index As UInteger, ByVal Prior As UInteger, ByVal Result As MAPI33.Error, ByVal Row As UInteger, ByVal TableEvent As MapiNotifications.TableModified.EventType)
        RaiseEvent TableModified(Index, Prior, Result, Row, TableEvent)
    End Sub

#End Region


#Region " IDisposable Support "
    ''' <summary>
    ''' Once True, later Dispose calls skip the guarded block; the flag is set again at the end
    ''' regardless.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing branch is where managed resources held by the sink would be released;
        ' nothing is released there now.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Calls the shared routine with disposing True, then tells the garbage collector it need
        ' not run a finalizer for this instance.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
End Namespace
