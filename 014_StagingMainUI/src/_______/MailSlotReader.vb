' Receives messages from a Windows mailslot, either by polling on demand or from a background
' thread that raises events. MailSlotInfo reports how many messages wait and the size of the next
' one, and each read loop reads one message and then asks again until the count is zero. GetData
' and GetString return everything waiting at the moment of the call, which is how Components
' collects server replies. Start instead launches ReadSlot, which keeps polling and hands each
' message to the DataArrived or DataStringArrived event.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Runtime.InteropServices
Namespace ЛИСЭНСЬ
    Public Class MailSlotReader
        Inherits MailSlotBase

        Public Event DataArrived(ByVal Data() As Byte)
        Public Event DataStringArrived(ByVal Data As String)


        Private _name As SlotName
        Public ReadOnly Property Name() As SlotName
            Get
                Return _name
            End Get
        End Property
        Private _returnDataAsString As Boolean
        Private _waitForDataMilliseconds As Integer
        Private slot As FileStream
        Private thReadSlot As Thread
        Private readEvent As ManualResetEvent
        ''' <summary>
        ''' Defaults are a maximum message size of 0 and a 100 ms pause between polls of the
        ''' background reader.
        ''' </summary>
        Public Sub New(ByVal Name As SlotName)
            Me.New(Name, 0, 100)
        End Sub
        Public Sub New(ByVal Name As SlotName, ByVal MaxMessageSize As Integer)
            Me.New(Name, MaxMessageSize, 100)
        End Sub
        Public Sub New(ByVal Name As SlotName, ByVal MaxMessageSize As Integer, ByVal WaitForDataMilliseconds As Integer)
            MyBase.New(Name.ToString(), MaxMessageSize, True)
            _name = Name
            _waitForDataMilliseconds = WaitForDataMilliseconds
            d_DataArrivedDelegate = New DataArrivedEventDelegate(AddressOf DataArrived_Event)
        End Sub
        Private d_DataArrivedDelegate As DataArrivedEventDelegate

        Public Property ReturnDataAsString() As Boolean
            Get
                Return _returnDataAsString
            End Get
            Set(ByVal value As Boolean)
                _returnDataAsString = value
            End Set
        End Property


        Public ReadOnly Property WaitForDataMilliseconds() As Integer
            Get
                Return _waitForDataMilliseconds
            End Get
        End Property

        ''' <summary>
        ''' Each message is read into unmanaged memory sized from NextSize and then copied into an
        ''' array cut to the byte count actually read, so a 12-byte message yields a 12-element
        ''' array; an empty slot gives an empty array.
        ''' </summary>
        Public Function GetData() As Byte()()
            Dim res As New List(Of Byte())

            Dim info As MailSlotInfoClass = MailSlotInfo(hMailslot)
            Dim pbuff As IntPtr, numread As Integer
            If (info.MessageCount = 0) Then Return New Byte()() {}

            Do While (info.MessageCount <> 0)

                If (info.NextSize >= 0) Then

                    pbuff = Marshal.AllocHGlobal(info.NextSize)

                    Dim data() As Byte

                    API.ReadFile(hMailslot, pbuff, info.NextSize, numread, Nothing)

                    ReDim data((numread - 1))

                    Marshal.Copy(pbuff, data, 0, numread)

                    Marshal.FreeHGlobal(pbuff)

                    info = MailSlotInfo(hMailslot)

                    res.Add(data)

                End If

            Loop
            Return res.ToArray
        End Function
        ''' <summary>
        ''' Same drain as GetData, but each message is read straight into a StringBuilder whose
        ''' length is then set to the count ReadFile reports.
        ''' </summary>
        Public Function GetString() As String()
            Dim res As New List(Of String)
            Dim strData As StringBuilder
            Dim info As MailSlotInfoClass = MailSlotInfo(hMailslot)
            Dim numRead As Integer
            If (info.MessageCount = 0) Then Return New String() {}
            Do While (info.MessageCount <> 0)

                If (info.NextSize >= 0) Then
                    strData = New StringBuilder(info.NextSize)
                    API.ReadFile(hMailslot, strData, info.NextSize, numRead, Nothing)
                    info = MailSlotInfo(hMailslot)
                    strData.Length = numRead
                    res.Add(strData.ToString)
                End If
            Loop

            Return res.ToArray
        End Function
        Public Sub Start()
            thReadSlot = New Thread(AddressOf ReadSlot)
            thReadSlot.Name = "readslot"
            ' A background thread does not keep the process alive when the application exits.
            thReadSlot.IsBackground = True
            thReadSlot.Start()
        End Sub
        ''' <summary>
        ''' True once Start has been called; Stop does not reset it.
        ''' </summary>
        Public ReadOnly Property Started() As Boolean
            Get
                Return thReadSlot IsNot Nothing
            End Get
        End Property
        Public Sub [Stop]()
            thReadSlot.Abort()
        End Sub
        Private Sub ReadSlot()
            Dim pbuff As IntPtr
            Dim info As MailSlotInfoClass
            Dim numRead As Integer
            Do While (True)
                info = MailSlotInfo(hMailslot)
                If (info.MessageCount <> 0) Then

                    Do While (info.MessageCount <> 0)

                        If (info.NextSize >= 0) Then

                            pbuff = Marshal.AllocHGlobal(info.NextSize)

                            Dim data() As Byte

                            API.ReadFile(hMailslot, pbuff, info.NextSize, numRead, Nothing)

                            ReDim data((numRead - 1))

                            Marshal.Copy(pbuff, data, 0, numRead)

                            Marshal.FreeHGlobal(pbuff)

                            ' BeginInvoke runs the event on a thread-pool thread, so the loop goes
                            ' on reading without waiting for handlers, and handlers for
                            ' consecutive messages may run at the same time and out of order.
                            d_DataArrivedDelegate.BeginInvoke(data, Nothing, Nothing)

                            info = MailSlotInfo(hMailslot)

                        End If

                    Loop

                Else
                    ' The poll interval applies only when the slot is empty; while messages keep
                    ' arriving they are read back to back.
                    Thread.Sleep(_waitForDataMilliseconds)
                End If

            Loop

        End Sub

        Private Delegate Sub DataArrivedEventDelegate(ByVal b() As Byte)
        Private Sub DataArrived_Event(ByVal b() As Byte)
            ' With ReturnDataAsString set, the bytes are decoded as UTF-16 and raised as text.
            If _returnDataAsString Then
                RaiseEvent DataStringArrived(Encoding.Unicode.GetString(b))
            Else
                RaiseEvent DataArrived(b)
            End If
        End Sub
    End Class

End Namespace
