' Wraps the attachments of one MAPI message as an IList keyed by attachment numbers, not
' positions. The constructor reads the PR_ATTACH_NUM column of the message's attachment table into
' an array once. Count, enumeration and Add work from that array, while Item, RemoveAt, Clear and
' Remove hand attachment numbers straight to the message. AttachmentEnumerator walks the array and
' opens an AttachmentClass for each number on demand, optionally skipping attachments MAPI no
' longer finds. AttachmentClass holds one opened attachment and reads its data and names through
' the inherited PropertiesClass indexer.
Option Explicit On

Imports System.IO
Imports System.IO.Path
Imports Microsoft.Win32
Imports MAPI33
Imports MAPI33.WellKnownValues
Imports System.Data.Common
Imports System.Runtime.InteropServices
Imports Ellerix.CommonClasses.Exchange

Namespace Ellerix.CommonClasses.Exchange

	Public Class AttachmentsClass
		Implements IList
        Private _attachmentTable As DataTable
        ''' <summary>
        ''' Attachment numbers in table order. It starts as an empty array so Count and enumeration
        ''' work even when the table cannot be read, and Add replaces it with a longer copy.
        ''' </summary>
        Private attachmentNums() As Int32 = New Int32() {}

		Private thatMessage As MessagesClass.MessageClass

        ''' <summary>
        ''' Handed to each enumerator; when True, attachments that MAPI reports as not found are
        ''' skipped instead of thrown.
        ''' </summary>
        Private _suppressNotFoundErrors As Boolean

        Public Sub New(ByVal theMessage As MessagesClass.MessageClass, Optional ByVal SuppressNotFoundErrors As Boolean = False)
            thatMessage = theMessage
            _suppressNotFoundErrors = SuppressNotFoundErrors
            Dim retVal As [Error]
            Dim thisAttachment As IMAPITable
            retVal = thatMessage.thisMessage.GetAttachmentTable(0, thisAttachment)
            ' attachmentNums stays empty when the table cannot be opened; MoveNext also allows
            ' for Nothing.
            If retVal = 0 AndAlso Not thisAttachment Is Nothing Then
                ' Using releases the table as soon as the numbers are copied out, so no table
                ' stays open on the message.
                Using thisAttachment
                    attachmentNums = Utility.GetListFromTable(Of Int32)(thisAttachment, Int32Tags.PR_ATTACH_NUM, Nothing, 200, Nothing)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' One opened attachment of the message. The wrapped IAttachment is released only by
        ''' Dispose, so every instance handed out must be disposed by its receiver.
        ''' </summary>
        Public Class AttachmentClass
            Inherits PropertiesClass
            Implements IDisposable

            Private thatMessage As MessagesClass.MessageClass
            Private thisAttachment As IAttachment

            Public Sub New(ByVal theMessage As MessagesClass.MessageClass, ByVal AttachmentNum As UInt32)
                MyBase.New(theMessage.thatStore.Unicode)
                thatMessage = theMessage
                thatMessage.thisMessage.OpenAttach(AttachmentNum, Nothing, Message.FLAGS.MAPI_MODIFY Or Message.FLAGS.MAPI_BEST_ACCESS, thisAttachment)
                ' Suppressing the wrapper's finalizer leaves its release to Dispose below, so the
                ' garbage collector does not close the attachment while this object still reads
                ' from it.
                GC.SuppressFinalize(thisAttachment)

                ObjectWithProperties(thisAttachment, theMessage.thatStore.Session, theMessage.thatStore.Unicode, CType(0, PR_OBJECT_TYPE))
            End Sub

            ''' <summary>
            ''' After this the inherited indexer can no longer read from the attachment, which is
            ''' why Remove reads the number first.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                thisAttachment.Dispose()
                GC.SuppressFinalize(Me)
            End Sub

            Public ReadOnly Property AttachmentData() As Stream
                Get
                    ' PR_ATTACH_DATA_BIN
                    Dim theValue = Me(&H37010102L, False)

                    ' The whole property value must already be a Byte array in memory; it is
                    ' wrapped as a non-writable stream, and any other value type makes the
                    ' conversion throw.
                    Return New MemoryStream(CType(theValue.Value, Byte()), False)
                End Get
            End Property

            Public ReadOnly Property FileName() As String
                Get
                    ' The second indexer argument is "|", a character that cannot occur in a
                    ' Windows file name, so it cannot be mistaken for a real name.
                    Return Me(StringTags.PR_ATTACH_FILENAME_W, "|")
                End Get
            End Property

            Public ReadOnly Property LongFilename() As String
                Get
                    Return Me(StringTags.PR_ATTACH_LONG_FILENAME_W, "|")
                End Get
            End Property

            Public ReadOnly Property Number() As Int32
                Get
                    Return Me(Int32Tags.PR_ATTACH_NUM, 0)
                End Get
            End Property

        End Class

        Public Class AttachmentEnumerator
            Implements IEnumerator
            Implements IDisposable

            ''' <summary>
            ''' -1 means before the first element, so MoveNext must run before Current is read.
            ''' </summary>
            Private Position As Int32 = -1
            Private thisAttachment As AttachmentClass

            Private thoseAttachments As AttachmentsClass

            Private _suppressNotFoundErrors As Boolean

            Public Sub New(Attachments As AttachmentsClass, Optional ByVal SuppressNotFoundErrors As Boolean = False)
                _suppressNotFoundErrors = SuppressNotFoundErrors
                thoseAttachments = Attachments
            End Sub

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                Position += 1
                ' Position keeps growing past the end. With three numbers, the third call gives
                ' Position 2 and True; the fourth gives Position 3 and the default False.
                If thoseAttachments.attachmentNums IsNot Nothing AndAlso thoseAttachments.attachmentNums.Length <> 0 AndAlso Position < thoseAttachments.attachmentNums.Length Then
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Nothing to release, because the attachments handed out by Current belong to the
            ''' caller.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub

            Public Sub Reset() Implements IEnumerator.Reset
                Position = -1
            End Sub

            Public ReadOnly Property Current() As Object Implements IEnumerator.Current
                Get
                    ' The loop only repeats when a not-found error is suppressed. For example,
                    ' with numbers {0, 3, 4} and number 3 missing, MoveNext moves to Position 2
                    ' and number 4 is opened instead. The advanced position stays, so the next
                    ' MoveNext continues after 4.
                    Do
                        Try
                            If Position = -1 OrElse _
                               Position >= thoseAttachments.attachmentNums.Length Then
                                ' Thrown inside the Try; it is not a MapiException, so it reaches
                                ' the caller unchanged.
                                Throw New IndexOutOfRangeException("No current object yet exists")
                            End If
                            ' Each read opens a new attachment object, so reading Current twice
                            ' gives two objects, both for the caller to dispose.
                            thisAttachment = New AttachmentClass(thoseAttachments.thatMessage, CUInt(thoseAttachments.attachmentNums(Position)))
                            Return thisAttachment
                        Catch mex As MapiException
                            ' MAPI_E_NOT_FOUND
                            If Not (_suppressNotFoundErrors AndAlso mex.ErrorCode = MAPI33.Error.NotFound) Then
                                Throw
                            ElseIf MoveNext Then
                                Continue Do
                            End If
                            ' Reached when the missing attachment was the last one. Current then
                            ' yields Nothing, which a For Each loop passes to its body.
                            Exit Do
                        Catch ex As Exception
                            Throw
                        End Try
                    Loop
                    Return Nothing
                End Get
            End Property

        End Class

		''' <summary>
		''' Attaches a file (given by its path) to the message by value, under its file name; the
		''' attachment is saved with the message. Returns the attachment number.
		''' </summary>
		Public Function Add(ByVal value As Object) As Int32 Implements IList.Add
			Dim path As String = CStr(value)
			Dim num As Int32
			Dim attach As IAttachment = Nothing
			' CreateAttach fills num with the new attachment's number and attach with the open
			' attachment.
			Utility.ThrowErrorOnFail(thatMessage.thisMessage.CreateAttach(Nothing, 0, num, attach), "Failed to create the attachment.", Nothing)
			Using attach
				Dim props As New List(Of MapiTypes.Value)
				' Attach method 1 stores the file bytes inside the attachment itself, matching the
				' by-value summary.
				props.Add(MapiTypes.Value.Create(CType(Int32Tags.PR_ATTACH_METHOD, Tags), 1))
				props.Add(MapiTypes.Value.Create(CType(StringTags.PR_ATTACH_FILENAME_W, Tags), GetFileName(path)))
				props.Add(MapiTypes.Value.Create(CType(StringTags.PR_ATTACH_LONG_FILENAME_W, Tags), GetFileName(path)))
				' The whole file is read into memory at once and stored as one binary property.
				props.Add(MapiTypes.Value.Create(CType(BinaryTags.PR_ATTACH_DATA_BIN, Tags), File.ReadAllBytes(path)))
				Utility.ThrowErrorOnFail(attach.SetProps(props.ToArray, Nothing), "Failed to set the attachment's properties.", Nothing)
				Utility.ThrowErrorOnFail(attach.SaveChanges(0), "Failed to save the attachment.", Nothing)
			End Using
			' The new number is appended so that Count and any enumerator include the new
			' attachment. Enumerators read the field on each call, so ones already running see it
			' too.
			Dim nums As New List(Of Int32)
			If attachmentNums IsNot Nothing Then nums.AddRange(attachmentNums)
			nums.Add(num)
			attachmentNums = nums.ToArray
			Return num
		End Function

		Public Function Contains(ByVal value As Object) As Boolean Implements IList.Contains

		End Function

		Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return New AttachmentEnumerator(Me, _suppressNotFoundErrors)
		End Function

		Public Function IndexOf(ByVal value As Object) As Int32 Implements IList.IndexOf

		End Function

		Public Sub Clear() Implements IList.Clear
            ' Numbers are deleted from highest to lowest; for example, {0, 2, 5} gives
            ' RemoveAt(5), RemoveAt(2), RemoveAt(0). The first failure stops the loop and leaves
            ' the rest in place.
            For Each num As Int32 In attachmentNums.OrderByDescending(Function(n) n)
                RemoveAt(num)
            Next
		End Sub

		Public Sub CopyTo(ByVal array As System.Array, ByVal index As Int32) Implements System.Collections.ICollection.CopyTo
		End Sub

		Public Sub Insert(ByVal index As Int32, ByVal value As Object) Implements IList.Insert

		End Sub

		Public Sub Remove(ByVal value As Object) Implements IList.Remove
			' Values of any other type are ignored without error.
			If TypeOf value Is AttachmentClass Then
				Try
                    ' The number is read before disposing, because the attachment is closed
                    ' afterwards. Any error here, including from the delete, is passed to the caller.
                    Dim i As Int32 = CType(value, AttachmentClass)(Int32Tags.PR_ATTACH_NUM, 0)
                    value.dispose()
					RemoveAt(i)
                Catch ex As Exception
                    Throw
				End Try
			End If
		End Sub

		''' <summary>
		''' index is an attachment number handed straight to DeleteAttach, not a position in this
		''' list. Failures, whether thrown or returned, are reported to the caller as exceptions.
		''' </summary>
		Public Sub RemoveAt(ByVal index As Int32) Implements IList.RemoveAt
			Try
				If thatMessage.thisMessage.DeleteAttach(CUInt(index), IntPtr.Zero, Nothing, 0) <> 0 Then
                    Throw New InvalidOperationException("DeleteAttach failed for attachment " & index.ToString())
                End If
            Catch ex As Exception
                Throw
			End Try
		End Sub

        Public Sub RemoveRange(ByVal indexes As Int32())
            ' Numbers are deleted in the order given; a failure stops the loop, and earlier
            ' deletions stay done.
            For Each idx As Int32 In indexes
                RemoveAt(idx)
            Next
        End Sub

        Public ReadOnly Property AttachmentTable() As DataTable
            Get
                Return _attachmentTable
            End Get
        End Property

        Public ReadOnly Property Count() As Int32 Implements System.Collections.ICollection.Count
            Get
                ' Length of the cached number array, not a fresh count from the message.
                Return attachmentNums.Length
            End Get
        End Property

        Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
            Get

            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
            Get
                ' Arrays always report False here.
                Return attachmentNums.IsReadOnly
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                ' Arrays always report False here.
                Return attachmentNums.IsSynchronized
            End Get
        End Property

        Public Default Property Item(ByVal index As Int32) As Object Implements System.Collections.IList.Item
            Get
                ' index is an attachment number, as in RemoveAt. Each read opens a new
                ' AttachmentClass that the caller must dispose.
                Return New AttachmentClass(thatMessage, CUInt(index))
            End Get
            Set(ByVal Value As Object)

            End Set
        End Property

        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                ' Returns the array itself. Add swaps in a new array, so the object returned here
                ' changes after each Add.
                Return attachmentNums.SyncRoot
            End Get
        End Property

    End Class

End Namespace
