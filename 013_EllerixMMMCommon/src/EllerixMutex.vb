' Wraps a named system mutex so that a Using block holds it. The constructor opens or creates the
' mutex and blocks until this thread owns it, and Dispose releases and closes it. An
' AbandonedMutexException from the wait is caught because the thread still gains ownership. Errors
' during release are ignored, and a second Dispose does nothing.
Imports System.Threading

Public Class EllerixMutex
    Implements IDisposable

    Private disposedValue As Boolean = False
    Private m As Mutex

    Public Sub New(Name As String)
        Try
            m = New Mutex(False, Name)
            If m IsNot Nothing Then
                m.WaitOne()
            End If
        Catch ex As AbandonedMutexException
            'the mutex is still owned by this thread
        End Try
    End Sub

    Public ReadOnly Property ActualMutex As Mutex
        Get
            Return m
        End Get
    End Property

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            disposedValue = True
            If disposing Then
                If m IsNot Nothing Then
                    Try
                        m.ReleaseMutex()
                        m.Close()
                        m = Nothing
                    Catch
                    End Try
                End If
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
