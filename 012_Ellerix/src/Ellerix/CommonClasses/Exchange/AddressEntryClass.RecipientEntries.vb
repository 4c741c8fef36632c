' Two AddressEntryClass subclasses that only forward to base constructors. UnknownRecipientEntry
' can also start from a raw MAPIProp: GetPropsFromMapiProp asks it for its properties and hands
' the array on. If the call fails, an empty array is used. If it throws, the object is disposed,
' because the constructor passes True, and the exception is rethrown.
Imports MAPI33, MAPI33.MapiTypes
Imports System.Runtime.CompilerServices

Namespace Ellerix.CommonClasses.Exchange
    Public Class RecipientEntry
        Inherits AddressEntryClass

        Public Sub New(ByVal Props As MAPI33.MapiTypes.Value())
            MyBase.New(Props)
        End Sub

        Public Sub New(ByVal MapiRecipient As MAPI33.IMailUser, ByVal sess As Session, Optional ByVal DisposeOnError As Boolean = False)
            MyBase.New(MapiRecipient, sess, DisposeOnError)

        End Sub
    End Class
    Public Class UnknownRecipientEntry
        Inherits AddressEntryClass

        Public Sub New(ByVal Props As Value())
            MyBase.New(Props)
        End Sub

        Public Sub New(ByVal props As __MAPI33__INTERNALS__.MAPIProp)
            MyBase.New(GetPropsFromMapiProp(props, True))
        End Sub

        Private Shared Function GetPropsFromMapiProp(ByVal props As __MAPI33__INTERNALS__.MAPIProp, Optional ByVal DisposeOnError As Boolean = False) As MAPI33.MapiTypes.Value()
            Try
                Dim pv As MAPI33.MapiTypes.Value() = Nothing

                If props.GetProps(Nothing, Nothing, pv) = MAPI33.Error.Success Then Return pv

            Catch ex As Exception
                If DisposeOnError Then CType(props, __MAPI33__INTERNALS__.Unknown).Dispose()
                Throw
            End Try

            ' Reached only when GetProps returns a non-success code; the bound of -1 gives a
            ' zero-length array.
            Return New MAPI33.MapiTypes.Value(-1) {}
        End Function

    End Class

End Namespace
