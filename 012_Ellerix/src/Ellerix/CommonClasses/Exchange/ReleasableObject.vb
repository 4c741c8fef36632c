' Holds a MAPI33 Unknown handed in by same-assembly code and disposes it when Release is called.
Namespace Ellerix.CommonClasses.Exchange
    Public Class ReleasableObject
        Private _obj As __MAPI33__INTERNALS__.Unknown
        Friend Sub New(ByVal obj As __MAPI33__INTERNALS__.Unknown)
            _obj = obj
        End Sub
        Public Sub Release()
            _obj.Dispose()
        End Sub
    End Class
End Namespace
