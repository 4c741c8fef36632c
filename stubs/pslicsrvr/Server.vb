' Stand-in for the licence server pslicsrvr.exe, which holds the licence store that
' ЛИСЭНСЬ.Components (014 _______/Components.vb) reads and writes over mailslots. It always refuses:
' every "get.<name>:<reply slot>" is answered with "<name>=" (an empty value) on
' \\.\mailslot\<reply slot>, every "set." is dropped and nothing is stored. It serves
' \\.\mailslot\pslicsvr until it is ended; a second one finds the slot taken and ends at once.
Imports pslicsrvr.ЛИСЭНСЬ

Module Server

    Sub Main()
        Dim requests As MailSlotReader
        Try
            requests = New MailSlotReader(New SlotName("pslicsvr"))
        Catch ex As Exception
            Return
        End Try
        Do
            For Each request As String In requests.GetString()
                Answer(request)
            Next
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Sub Answer(ByVal request As String)
        Dim separator = request.LastIndexOf(":"c)
        If Not request.StartsWith("get.", StringComparison.OrdinalIgnoreCase) OrElse separator < 4 OrElse separator = request.Length - 1 Then Return

        Dim reply As MailSlotWriter
        Try
            reply = New MailSlotWriter(New SlotName(request.Substring(separator + 1)))
        Catch ex As Exception
            Return
        End Try
        reply.WriteData(request.Substring(4, separator - 4) & "=")
        reply.CloseMailSlot()
    End Sub

End Module
