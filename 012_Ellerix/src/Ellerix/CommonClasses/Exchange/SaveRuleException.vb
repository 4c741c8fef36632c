' Declares a serializable exception type for rule-saving errors, with the usual Exception
' constructors all passing straight through to the base class.
Imports Microsoft.Win32
Imports System.Data.Linq.Mapping
Imports System.Windows.Forms
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Namespace Ellerix.CommonClasses.Exchange
#Region " Error Classes "
    ''' <summary>
    ''' Serializable works together with the protected SerializationInfo constructor, so instances
    ''' can be serialized and rebuilt.
    ''' </summary>
    <Serializable> _
    Public Class SaveRuleException
        Inherits Exception
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
        ''' <summary>
        ''' Deserialization calls this constructor to restore the message and inner exception.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
#End Region

End Namespace
