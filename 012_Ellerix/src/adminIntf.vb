Imports System.Runtime.InteropServices


''' <summary>
''' This IID must match IID_IMsgServiceAdmin2_STR in GuidStrings.vb. A different value makes the typed
''' cast in the constructor fail.
''' </summary>
<ComImport()> _
<Guid("00020387-0000-0000-c000-000000000046")> _
<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IMsgServiceAdmin2
    ''' <summary>
    ''' PreserveSig hands back the raw HRESULT instead of throwing, so CreateMsgServiceEx checks it
    ''' against zero itself.
    ''' </summary>
    <PreserveSig()> _
    Function CreateMsgServiceEx(<MarshalAs(UnmanagedType.LPStr)> ByVal ServiceName As String _
    , <MarshalAs(UnmanagedType.LPStr)> ByVal DisplayName As String _
    , ByVal UIParam As IntPtr _
    , ByVal Flags As UInt32 _
    , ByVal svcIDptr As IntPtr) As Int32
End Interface

Public Class MessageServiceAdmin2
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Private admin2 As IMsgServiceAdmin2

    Public Sub New(ByVal IMsgSvcAdmin As IntPtr)
        If IMsgSvcAdmin = IntPtr.Zero Then
            Throw New NullReferenceException("The IMsgSvcAdmin parameter is unitialized and equates to IntPtr.Zero")
        Else
            Dim mUnk As Object = Marshal.GetObjectForIUnknown(IMsgSvcAdmin)
            admin2 = CType(Marshal.GetTypedObjectForIUnknown(IMsgSvcAdmin, GetType(IMsgServiceAdmin2)), IMsgServiceAdmin2)
        End If
    End Sub

    Public Sub New(ByVal IMsgSvcAdmin As MAPI33.IMsgServiceAdmin)
        Me.New(DirectCast(IMsgSvcAdmin, __MAPI33__INTERNALS__.Unknown).NATIVEOBJECT)
    End Sub

    Public Function CreateMsgServiceEx(ByVal ServiceName As String, ByVal DisplayName As String, ByVal UIParam As IntPtr, ByVal Flags As UInt32) As Guid
        Dim hResult As Int64
        Dim newGUID As Guid = Guid.Empty
        Dim dataPtr As New IntPtr(0)

        ' Sixteen bytes hold the Guid of the new service, which the call writes back. The buffer
        ' is freed on both the success and the failure path.
        dataPtr = Marshal.AllocHGlobal(16)


        hResult = admin2.CreateMsgServiceEx(ServiceName, DisplayName, UIParam, Flags, dataPtr)

        If hResult = 0 Then
            newGUID = CType(Marshal.PtrToStructure(dataPtr, GetType(Guid)), Guid)
            Marshal.FreeHGlobal(dataPtr)
            CreateMsgServiceEx = newGUID
        Else
            Marshal.FreeHGlobal(dataPtr)
            ' This throws for a failing HRESULT, so the function returns a value only on success.
            Marshal.ThrowExceptionForHR(CType(hResult, Integer))
        End If

    End Function



    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' disposedValue keeps this COM reference from being released twice.
            Marshal.ReleaseComObject(admin2)

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
