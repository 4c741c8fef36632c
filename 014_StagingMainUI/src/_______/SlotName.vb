' Holds a mailslot name and server and formats them into the Windows path \\server\mailslot\name
' used to create or open the slot.
Namespace ЛИСЭНСЬ
    Public Class SlotName
        Private _name As String
        Private _server As String
        Private _slotPattern As String = "\\{0}\mailslot\{1}"
        Public Sub New(ByVal name As String, ByVal server As String)
            ' An empty name is rejected, while an empty server falls back to ".", the local
            ' machine, so SlotName("x") and SlotName("x", "") both format as \\.\mailslot\x.
            If (name Is Nothing OrElse name.Length = 0) Then Throw New SlotNameException("Slot Names cannot be null or empty")
            _name = name
            If (server Is Nothing OrElse server = String.Empty) Then
                _server = "."
            Else
                _server = server
            End If

        End Sub

        Public Sub New(ByVal name As String)
            If (name Is Nothing OrElse name.Length = 0) Then Throw New SlotNameException("Slot Names cannot be null or empty")
            _name = name
            _server = "."

        End Sub


        Public Overrides Function ToString() As String
            Return String.Format(_slotPattern, _server, _name)
        End Function


        Public ReadOnly Property Server() As String
            Get
                Return _server
            End Get
        End Property

        ''' <summary>
        ''' Name returns the bare name, which Components sends to the server as its reply address,
        ''' while ToString gives the full path.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' Lets a bare name stand for the local slot of that name wherever a SlotName is taken.
        ''' </summary>
        Public Shared Widening Operator CType(ByVal name As String) As SlotName
            Return New SlotName(name)
        End Operator
    End Class
End Namespace
