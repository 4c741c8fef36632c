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
        Dim simplified As SimplifiedException
        Dim fi As FieldInfo
        Dim i As Integer
        Dim j As Integer

        If ex Is Nothing Then
            Return Nothing
        End If


        simplified = New SimplifiedException(ex.Message, ex.InnerException)


        ' StackTrace has no setter, so the private field behind it is written by reflection. The
        ' copy then reports, for example, "Original Exception of type 'System.IO.IOException': "
        ' followed by the original trace.
        fi = GetType(Exception).GetField("_stacktracestring", BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or _
                                                        BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
        fi.SetValue(simplified, "Original Exception of type '" + ex.[GetType]().FullName + "': " + ex.StackTrace)

        simplified.Source = ex.Source
        ' Only the text of the target method is kept; TargetSite is also skipped among the
        ' properties below.
        If Not ex.TargetSite Is Nothing Then
            simplified.TargetSiteMethodName = ex.TargetSite.ToString
        End If


        ' Public instance fields of simple types only, each wrapped by
        ' TypelessObject.CreateFromObject. Properties below are stored unwrapped and replace a
        ' field entry of the same name.
        Dim exFields As FieldInfo() = ex.[GetType]().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
        For i = 0 To exFields.Length - 1
            fi = exFields(i)
            If TypelessObject.IsTypePrimativeType(fi.FieldType) Then
                simplified.AdditionalProperties(fi.Name) = TypelessObject.CreateFromObject(fi.GetValue(ex))
            End If
        Next

        Dim exProps As PropertyInfo() = ex.[GetType]().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
        For j = 0 To exProps.Length - 1
            Dim pi As PropertyInfo = exProps(j)
            ' Indexed properties need arguments to read and are skipped; Data and TargetSite are
            ' left out by name.
            If pi.CanRead AndAlso pi.GetIndexParameters().Length = 0 AndAlso pi.Name <> "Data" AndAlso pi.Name <> "TargetSite" Then
                If TypelessObject.IsTypePrimativeType(pi.PropertyType) Then
                    simplified.AdditionalProperties(pi.Name) = pi.GetValue(ex, Nothing)
                End If

                ' An ErrorRecord is kept as its text plus flattened entries. These keys always
                ' start with "ErrorRecord." whatever the property is called, so a second such
                ' property replaces the first one's entries.
                If pi.PropertyType Is GetType(ErrorRecord) Then
                    'Special handling for error record...
                    Dim errRec As ErrorRecord
                    errRec = CType(pi.GetValue(ex, Nothing), ErrorRecord)
                    simplified.AdditionalProperties(pi.Name) = errRec.ToString
                    If Not errRec.CategoryInfo Is Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Activity") = errRec.CategoryInfo.Activity
                        ' The category enum is stored as its name text.
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Category") = errRec.CategoryInfo.Category.ToString
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Reason") = errRec.CategoryInfo.Reason
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.TargetName") = errRec.CategoryInfo.TargetName
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.TargetType") = errRec.CategoryInfo.TargetType
                    End If
                    If Not errRec.ErrorDetails Is Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.ErrorDetails.Message") = errRec.ErrorDetails.Message
                        simplified.AdditionalProperties("ErrorRecord.ErrorDetails.RecommendedAction") = errRec.ErrorDetails.RecommendedAction
                    End If
                    If Not errRec.Exception Is Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.Exception") = errRec.Exception.ToString
                    End If
                    simplified.AdditionalProperties("ErrorRecord.FullyQualifiedErrorId") = errRec.FullyQualifiedErrorId
                    If Not errRec.InvocationInfo Is Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo") = errRec.InvocationInfo.ToString
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.CommandOrigin") = errRec.InvocationInfo.CommandOrigin.ToString
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.ExpectingInput") = errRec.InvocationInfo.ExpectingInput
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.HistoryId") = errRec.InvocationInfo.HistoryId
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.InvocationName") = errRec.InvocationInfo.InvocationName
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.Line") = errRec.InvocationInfo.Line
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.OffsetInLine") = errRec.InvocationInfo.OffsetInLine
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.PipelineLength") = errRec.InvocationInfo.PipelineLength
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.PipelinePosition") = errRec.InvocationInfo.PipelinePosition
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.PositionMessage") = errRec.InvocationInfo.PositionMessage
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.ScriptLineNumber") = errRec.InvocationInfo.ScriptLineNumber
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.ScriptName") = errRec.InvocationInfo.ScriptName
                    End If
                End If
            End If
        Next
        Return simplified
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
