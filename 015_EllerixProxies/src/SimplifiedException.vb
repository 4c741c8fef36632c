Imports System.ComponentModel
Imports System.Reflection
Imports System.Management.Automation


''' <summary>
''' Carries a SimplifiedException as a TypelessObject; Message and ToString are taken from it.
''' </summary>
Public Class TypelessException
    Inherits TypelessObject

    Dim _ex As SimplifiedException

    Private Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal ex As SimplifiedException)
        MyBase.New()
        _ex = ex
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Return _ex.Message
        End Get
    End Property


    Public ReadOnly Property Exception() As SimplifiedException
        Get
            Return _ex
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _ex.ToString()
    End Function

End Class

''' <summary>
''' Copy of an exception that keeps only text and simple values: message, source, stack text, target
''' method name and a table of extra properties.
''' </summary>
Public Class SimplifiedException
    Inherits Exception

    Private _targetSiteMethodName As String

    Private _exceptionProperties As Hashtable

    Private Sub New()
        MyBase.New()
        _exceptionProperties = New Hashtable
    End Sub

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
        _exceptionProperties = New Hashtable
    End Sub

    ''' <summary>
    ''' The inner exception is converted as well, so every level of the chain is a
    ''' SimplifiedException; a missing inner exception stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Message As String, ByVal InnerException As Exception)
        MyBase.New(Message, CreateFromException(InnerException))
        _exceptionProperties = New Hashtable
    End Sub

    Public Property TargetSiteMethodName() As String
        Get
            Return _targetSiteMethodName
        End Get
        Set(ByVal value As String)
            _targetSiteMethodName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for Nothing. The constructor call below recurses, copying the whole
    ''' inner-exception chain.
    ''' </summary>
    Public Shared Function CreateFromException(ByVal ex As Exception) As SimplifiedException
        Dim p As SimplifiedException
        Dim fi As FieldInfo
        Dim i As Integer
        Dim j As Integer

        If ex Is Nothing Then
            Return Nothing
        End If


        p = New SimplifiedException(ex.Message, ex.InnerException)


        ' StackTrace has no setter, so the private field behind it is written by reflection. The
        ' copy then reports, for example, "Original Exception of type 'System.IO.IOException': "
        ' followed by the original trace.
        fi = GetType(Exception).GetField("_stacktracestring", BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or _
                                                        BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
        fi.SetValue(p, "Original Exception of type '" + ex.[GetType]().FullName + "': " + ex.StackTrace)

        p.Source = ex.Source
        ' Only the text of the target method is kept; TargetSite is also skipped among the
        ' properties below.
        If Not ex.TargetSite Is Nothing Then
            p.TargetSiteMethodName = ex.TargetSite.ToString
        End If


        ' Public instance fields of simple types only, each wrapped by
        ' TypelessObject.CreateFromObject. Properties below are stored unwrapped and replace a
        ' field entry of the same name.
        Dim exFields As FieldInfo() = ex.[GetType]().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
        For i = 0 To exFields.Length - 1
            fi = exFields(i)
            If TypelessObject.IsTypePrimativeType(fi.FieldType) Then
                p.AdditionalProperties(fi.Name) = TypelessObject.CreateFromObject(fi.GetValue(ex))
            End If
        Next

        Dim exProps As PropertyInfo() = ex.[GetType]().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
        For j = 0 To exProps.Length - 1
            Dim pi As PropertyInfo = exProps(j)
            ' Indexed properties need arguments to read and are skipped; Data and TargetSite are
            ' left out by name.
            If pi.CanRead AndAlso pi.GetIndexParameters().Length = 0 AndAlso pi.Name <> "Data" AndAlso pi.Name <> "TargetSite" Then
                If TypelessObject.IsTypePrimativeType(pi.PropertyType) Then
                    p.AdditionalProperties(pi.Name) = pi.GetValue(ex, Nothing)
                End If

                ' An ErrorRecord is kept as its text plus flattened entries. These keys always
                ' start with "ErrorRecord." whatever the property is called, so a second such
                ' property replaces the first one's entries.
                If pi.PropertyType Is GetType(ErrorRecord) Then
                    'Special handling for error record...
                    Dim rd As ErrorRecord
                    rd = CType(pi.GetValue(ex, Nothing), ErrorRecord)
                    p.AdditionalProperties(pi.Name) = rd.ToString
                    If Not rd.CategoryInfo Is Nothing Then
                        p.AdditionalProperties("ErrorRecord.CategoryInfo.Activity") = rd.CategoryInfo.Activity
                        ' The category enum is stored as its name text.
                        p.AdditionalProperties("ErrorRecord.CategoryInfo.Category") = rd.CategoryInfo.Category.ToString
                        p.AdditionalProperties("ErrorRecord.CategoryInfo.Reason") = rd.CategoryInfo.Reason
                        p.AdditionalProperties("ErrorRecord.CategoryInfo.TargetName") = rd.CategoryInfo.TargetName
                        p.AdditionalProperties("ErrorRecord.CategoryInfo.TargetType") = rd.CategoryInfo.TargetType
                    End If
                    If Not rd.ErrorDetails Is Nothing Then
                        p.AdditionalProperties("ErrorRecord.ErrorDetails.Message") = rd.ErrorDetails.Message
                        p.AdditionalProperties("ErrorRecord.ErrorDetails.RecommendedAction") = rd.ErrorDetails.RecommendedAction
                    End If
                    If Not rd.Exception Is Nothing Then
                        p.AdditionalProperties("ErrorRecord.Exception") = rd.Exception.ToString
                    End If
                    p.AdditionalProperties("ErrorRecord.FullyQualifiedErrorId") = rd.FullyQualifiedErrorId
                    If Not rd.InvocationInfo Is Nothing Then
                        p.AdditionalProperties("ErrorRecord.InvocationInfo") = rd.InvocationInfo.ToString
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.CommandOrigin") = rd.InvocationInfo.CommandOrigin.ToString
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.ExpectingInput") = rd.InvocationInfo.ExpectingInput
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.HistoryId") = rd.InvocationInfo.HistoryId
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.InvocationName") = rd.InvocationInfo.InvocationName
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.Line") = rd.InvocationInfo.Line
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.OffsetInLine") = rd.InvocationInfo.OffsetInLine
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.PipelineLength") = rd.InvocationInfo.PipelineLength
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.PipelinePosition") = rd.InvocationInfo.PipelinePosition
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.PositionMessage") = rd.InvocationInfo.PositionMessage
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.ScriptLineNumber") = rd.InvocationInfo.ScriptLineNumber
                        p.AdditionalProperties("ErrorRecord.InvocationInfo.ScriptName") = rd.InvocationInfo.ScriptName
                    End If
                End If
            End If
        Next
        Return p
    End Function

    Public Property AdditionalProperties() As Hashtable
        Get
            Return _exceptionProperties
        End Get
        Set(ByVal value As Hashtable)
            _exceptionProperties = value
        End Set
    End Property

End Class
