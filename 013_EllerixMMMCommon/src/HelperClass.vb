Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

''' <summary>
''' The registry settings helpers of the solution settings library (ObtainAppSetting,
''' PersistAppSetting, AppSettingType), with the binary serialization of the domain objects and
''' the event log lock.
''' </summary>
Public Class HelperClass
    Inherits Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings.Utility

    Public Shared Function Serialize(ByVal obj As Object) As Byte()
        Using stream As New MemoryStream
            Call New BinaryFormatter().Serialize(stream, obj)
            Return stream.ToArray
        End Using
    End Function

    Public Shared Function DESerialize(ByVal data As Byte()) As Object
        Using stream As New MemoryStream(data)
            Return New BinaryFormatter().Deserialize(stream)
        End Using
    End Function

    ''' <summary>
    ''' Serialized bytes travel as Base64 text (settings, strings); ConvertToByteArray reverses it.
    ''' </summary>
    Public Shared Function ByteArrayToString(ByVal data As Byte()) As String
        Return Convert.ToBase64String(data)
    End Function

    Public Shared Function ConvertToByteArray(ByVal data As String) As Byte()
        Return Convert.FromBase64String(data)
    End Function

    Public Shared Sub SerializeToFile(ByVal obj As Object, ByVal file As String)
        Using stream As New FileStream(file, FileMode.Create, FileAccess.Write)
            Call New BinaryFormatter().Serialize(stream, obj)
        End Using
    End Sub

    Public Shared Function DeSerializeFromFile(ByVal file As String) As Object
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Return New BinaryFormatter().Deserialize(stream)
        End Using
    End Function

    ''' <summary>
    ''' Waits for the machine-wide event log mutex and returns it owned; the caller closes it.
    ''' </summary>
    Public Shared Function ObtainEventLogMutex() As Mutex
        Dim m As New Mutex(False, "Ellerix.EventLog")
        Try
            m.WaitOne()
        Catch ex As AbandonedMutexException
            'the mutex is still owned by this thread
        End Try
        Return m
    End Function
End Class
