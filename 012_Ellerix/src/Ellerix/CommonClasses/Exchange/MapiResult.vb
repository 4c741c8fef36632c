Namespace Ellerix.CommonClasses.Exchange

    ''' <summary>
    ''' The outcome of a MAPI call: the result code, whether it succeeded, and the exception that
    ''' tells of a failure.
    ''' </summary>
    Public Class MapiResult
        Private _resultCode As MAPI33.Error
        Private _success As Boolean
        Private _resultException As MapiException

        Public Sub New()
            _success = True
        End Sub

        Public Sub New(ByVal hr As MAPI33.Error)
            Me.New(hr, "MAPI returned " & hr.ToString & " [0x" & hr.ToString("X") & "]")
        End Sub

        Public Sub New(ByVal hr As MAPI33.Error, ByVal message As String)
            _resultCode = hr
            _success = Utility.Success(hr)
            If Not _success Then _resultException = New MapiException(message, hr)
        End Sub

        Public Sub New(ByVal success As Boolean, ByVal ex As Exception)
            _success = success
            If ex IsNot Nothing Then
                _resultException = If(TryCast(ex, MapiException), New MapiException(ex.Message, ex, CUInt(MAPI33.Error.CallFailed)))
                _resultCode = CType(_resultException.ErrorCode, MAPI33.Error)
            End If
        End Sub

        Public ReadOnly Property Success As Boolean
            Get
                Return _success
            End Get
        End Property

        Public ReadOnly Property ResultCode As MAPI33.Error
            Get
                Return _resultCode
            End Get
        End Property

        Public ReadOnly Property ResultException As MapiException
            Get
                Return _resultException
            End Get
        End Property
    End Class

    ''' <summary>An error MAPI reported, with its code.</summary>
    <Serializable()> Public Class MapiException
        Inherits Exception
        Private _errorCode As UInteger

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

        Public Sub New(ByVal message As String, ByVal errorCode As UInteger)
            MyBase.New(message)
            _errorCode = errorCode
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception, ByVal errorCode As UInteger)
            MyBase.New(message, inner)
            _errorCode = errorCode
        End Sub

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public ReadOnly Property ErrorCode As UInteger
            Get
                Return _errorCode
            End Get
        End Property
    End Class

End Namespace
