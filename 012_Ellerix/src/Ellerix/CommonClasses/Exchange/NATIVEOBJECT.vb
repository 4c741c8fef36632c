Namespace Ellerix.CommonClasses.Exchange
Public Class NATIVEOBJECT
    Implements IDisposable
    Sub New(ByVal NativePointer As IntPtr)
        ' Takes over one reference from the caller without AddRef; Dispose gives that reference
        ' back.
        nativePtr = NativePointer
    End Sub

    Private nativePtr As IntPtr
    Public ReadOnly Property ComObject() As Object
        Get
            ' Do not read after Dispose, since the pointer's reference has already been released.
            Return System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(nativePtr)
        End Get
    End Property


    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                ' The flag keeps this to a single release even if Dispose is called repeatedly.
                System.Runtime.InteropServices.Marshal.Release(nativePtr)

            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
