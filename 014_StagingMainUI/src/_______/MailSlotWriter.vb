' Sends messages to a Windows mailslot, as text or as raw bytes, and can probe whether a slot of a
' given name is already present. Components uses the text overload for its requests to the server.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Namespace ЛИСЭНСЬ
    Public Class MailSlotWriter
        Inherits MailSlotBase

        Public Event DataWritten(ByVal TotalBytesWrote As Integer)
        Public Event WriteError(ByVal Ex As Exception)
        Private slot As FileStream

        Private _name As SlotName
        Private thWriteData As Thread
        Private dataBuffer As Byte()
        Public Sub New(ByVal Name As SlotName, Optional ByVal MaxMessageSize As Integer = 0)
            MyBase.New(Name.ToString, MaxMessageSize, False)
            _name = Name
        End Sub
        ''' <summary>
        ''' Probes by trying to create a slot with this name. Creation failing with an invalid
        ''' handle of -1 is taken to mean one already exists, and any other cause of failure reads
        ''' the same way. Success means none did, and the temporary slot is closed at once.
        ''' </summary>
        Public ReadOnly Property SlotExists() As Boolean
            Get
                Dim h As IntPtr = API.CreateMailslot(_name.ToString(), MaxMessageSize, API.READ_TIMEOUT.WaitForever, IntPtr.Zero)
                If (h.ToInt64 = -1) Then Return True
                API.CloseHandle(h)
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The same probe for a slot given by name, without opening a writer to it.
        ''' </summary>
        Public Shared ReadOnly Property SlotExists(ByVal Name As SlotName) As Boolean
            Get
                Dim h As IntPtr = API.CreateMailslot(Name.ToString(), 0, API.READ_TIMEOUT.WaitForever, IntPtr.Zero)
                If (h.ToInt64 = -1) Then Return True
                API.CloseHandle(h)
                Return False
            End Get
        End Property

        Public ReadOnly Property Name() As SlotName
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Wraps the text in a StringBuilder for the native call and returns only whether it
        ''' succeeded; SuppressExceptions is not used here, and no event is raised.
        ''' </summary>
        Public Function WriteData(ByVal Data As String, Optional ByVal SuppressExceptions As Boolean = False) As Boolean
            Dim sb As New System.Text.StringBuilder(Data), numwrote As Int32

            Return API.WriteFile(hMailslot, sb, sb.Length, numwrote, Nothing)
        End Function

        ''' <summary>
        ''' Null or empty data returns False without writing. The bytes are copied to unmanaged
        ''' memory for WriteFile, and success raises DataWritten with the bytes written. Failure
        ''' throws from the last Win32 error unless SuppressExceptions is set, in which case it
        ''' returns False.
        ''' </summary>
        Public Function WriteData(ByVal Data() As Byte, Optional ByVal SuppressExceptions As Boolean = False) As Boolean
            If Data Is Nothing OrElse Data.Length = 0 Then Return False
            Dim hB As IntPtr
            Try
                hB = Marshal.AllocHGlobal(Data.Length)
                Dim nw As Int32

                Marshal.Copy(Data, 0, hB, Data.Length)

                If (API.WriteFile(hMailslot, hB, Data.Length, nw, Nothing)) Then
                    Marshal.FreeHGlobal(hB)
                    RaiseEvent DataWritten(nw)
                    Return True
                Else
                    Marshal.FreeHGlobal(hB)
                    If (SuppressExceptions = False) Then
                        Marshal.ThrowExceptionForHR(Marshal.GetHRForLastWin32Error)
                    End If
                    Return False
                End If
            Catch ex As Exception
                If Not hB.Equals(IntPtr.Zero) Then Marshal.FreeHGlobal(hB)
                If SuppressExceptions = False Then Throw ex
            End Try
        End Function
    End Class

End Namespace
