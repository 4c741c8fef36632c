Imports System.IO
Imports System.Runtime.InteropServices


Namespace ЛИСЭНСЬ
''' <summary>
''' Base Class for all mailslot implementations
''' </summary>
''' <remarks>Contains common properties and code for reading/writing mailslots</remarks>
Public MustInherit Class MailSlotBase
    ''' <summary>
    ''' Holds the Win32 handle for the open Mailslot
    ''' </summary>
    ''' <remarks>Shared access by derived classes for read/write operations</remarks>
    Protected hMailslot As IntPtr

    ''' <summary>
    ''' <list type="table">
    ''' <listheader><term>Method</term><description>Description</description></listheader>
    ''' <item>
    ''' <term>Constructor</term>
    ''' <description>Creates/open an existing mailslot and specifies whether or not
    ''' this instance should be configured to read data or not</description></item>
    ''' </list>
    ''' </summary>
    ''' <param name="Name">The name of the mailslot to create</param>
    ''' <param name="MaxMessageSize">The maximum message size for this mailslot</param>
    ''' <param name="CreateReader">True to create and mark an instance as a 
    ''' <see cref="MailSlotServer">server</see> that will read data from a mailslot; 
    ''' false to create an instance that will be used to write data to the mailslot</param>
    ''' <exception cref="SlotNameException">If the name of the mailslot is null or empty</exception>
    Public Sub New(ByVal Name As String, ByVal MaxMessageSize As Integer, ByVal CreateReader As Boolean)
        ' Checked before any Win32 call, so a missing name fails without opening a handle.
        If Name Is Nothing OrElse Name.Length = 0 Then Throw New SlotNameException("Slot names cannot be null or empty")

        If CreateReader Then
            ' Reads on a slot created here use the WaitForever timeout, so they block until a
            ' message arrives.
            hMailslot = API.CreateMailslot(Name, MaxMessageSize, API.READ_TIMEOUT.WaitForever, IntPtr.Zero)

            ' A result of -1 marks failure. The last Win32 error is turned into an exception so
            ' the constructor does not finish with that handle.
            If hMailslot = New IntPtr(-1) Then
                Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())
            End If
        Else
            ' If we reach here then we want to create a client to write messages to a mailslot
            hMailslot = API.CreateFile(Name, _
                                    FileAccess.Write, _
                                    FileShare.ReadWrite, _
                                    IntPtr.Zero, _
                                    FileMode.Open, _
                                    FileAttributes.Normal, _
                                    0)

            If hMailslot = New IntPtr(-1) Then
                Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error())
            End If
        End If

        ' Keep the name and maximum message size for this mailslot reader/writer
        _name = Name
        ' For a writer this is only the value passed in, not the limit the reader set when
        ' creating the slot.
        _maxMessageSize = MaxMessageSize

    End Sub

    ''' <summary>
    ''' Returns the maximum message size for this mailslot
    ''' </summary>
    Public ReadOnly Property MaxMessageSize() As Integer
        Get
            Return _maxMessageSize
        End Get
    End Property
    Private _maxMessageSize As Integer

    ''' <summary>
    ''' Returns the name associated with this mailslot
    ''' </summary>
    Private ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property
    Private _name As String

    ''' <summary>
    ''' Closes this reader's or writer's handle; the instance cannot be used afterwards.
    ''' </summary>
    Public Sub CloseMailSlot()
        API.CloseHandle(hMailslot)
    End Sub

    ''' <summary>
    ''' Shared and handle-based, so it can query any open slot handle. Returns Nothing when
    ''' GetMailslotInfo fails, so callers must check before reading fields.
    ''' </summary>
    Friend Shared ReadOnly Property MailSlotInfo(ByVal MailSlot As IntPtr) As MailSlotInfoClass
        Get
            Dim MaxMessageSize, NextSize, MessageCount, ReadTimeout As Integer

            If API.GetMailslotInfo(MailSlot, _
                                   MaxMessageSize, NextSize, MessageCount, _
                                   ReadTimeout) Then
                Return New MailSlotInfoClass(MaxMessageSize, _
                                             NextSize, _
                                             MessageCount, _
                                             ReadTimeout)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Immutable snapshot; the counts can change as soon as it is returned.
    ''' </summary>
    Friend Class MailSlotInfoClass

        Public ReadOnly MaxMessageSize As Integer
        Public ReadOnly NextSize As Integer
        Public ReadOnly MessageCount As Integer
        Public ReadOnly ReadTimeout As Integer

        Public Sub New(ByVal maxMessageSize As Integer, _
                       ByVal nextSize As Integer, _
                       ByVal messageCount As Integer, _
                       ByVal readTimeout As Integer)
            Me.MaxMessageSize = maxMessageSize
            Me.NextSize = nextSize
            Me.MessageCount = messageCount
            Me.ReadTimeout = readTimeout

        End Sub

    End Class


End Class

<Serializable()> _
Public Class SlotNameException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

End Namespace
