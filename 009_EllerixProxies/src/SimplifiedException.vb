Imports System.Reflection

''' <summary>Represents a simple exception, but in a typless subtype.</summary>
''' <remarks>This class is used to quickly identify exceptions which can then be
''' translated into typeless exceptions (TypelessException) with simplified access to
''' AdditionalProperties via Get/Set from a simple hashtable.
''' This class should reduce the Exception.Data properties access and population entirely.  Instead use AdditionalProperties.Add or [key].
''' <example>Simple Usage: SimplifiedException.AdditionalProperties("hello") = "world"</example>
''' </remarks>
Public Class SimplifiedException
    Inherits Exception

    Private _targetSiteMethodName As String
    Private _exceptionProperties As New Hashtable

    ''' <summary>Overload to allow removal of "abstract" exception from being thrown as a foundation.</summary>
    Private Sub New()
    End Sub

    ''' <summary>Creates a simplified exception, which can later be expanded into a TypelessException.</summary>
    ''' <param name="Message">Message for the exception.</param>
    Public Sub New(Message As String)
        MyBase.New(Message)
    End Sub

    ''' <summary>Creates a simplified exception, which can later be expanded into a TypelessException.</summary>
    ''' <param name="Message">Message for the exception.</param>
    ''' <param name="InnerException">The original exception which spawned this SimplifiedException.  Call CreateFromException(x) for auto-compression.</param>
    Public Sub New(Message As String, InnerException As Exception)
        ' The inner exception goes through CreateFromException, which calls this constructor
        ' again. A three-level chain therefore becomes three nested SimplifiedExceptions, and a
        ' Nothing inner stays Nothing.
        MyBase.New(Message, SimplifiedException.CreateFromException(InnerException))
    End Sub

    ''' <summary>Represents the name of the method which generated the exception.</summary>
    Public Property TargetSiteMethodName() As String
        Get
            Return _targetSiteMethodName
        End Get
        Set(value As String)
            _targetSiteMethodName = value
        End Set
    End Property

    ''' <summary>Creates a SimplifiedException from a raw Exception by performing a 'spanning' constructor similair to CType(o,String) Method.</summary>
    ''' <param name="ex">The source exception which you want copied.</param>
    ''' <remarks>
    ''' Be Aware - The SimplifiedException does not hold any reference to the source Exception. Use the translator on the source exception to modify 
    ''' the resulting exception.
    ''' </remarks>
    ''' <returns>A newly instantiated SimplifiedException which represents the internal source of the source exception.</returns>
    Public Shared Function CreateFromException(ex As [Exception]) As SimplifiedException

        If ex Is Nothing Then
            Return Nothing
        End If

        ' This recurses down the whole InnerException chain before any of this exception's own
        ' details are copied.
        Dim simplified As New SimplifiedException(ex.Message, ex.InnerException)
        ' REF: http://www.codeproject.com/KB/aspnet/AspNet2Exceptions.aspx
        ' Bypass the full-trust issue by prepending this as a custom exception.
        GetType([Exception]).GetField("_stacktracestring", BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy).SetValue(simplified, "Original Exception of type '" + ex.[GetType]().FullName + "': " + ex.StackTrace)


        simplified.Source = ex.Source()

        If ex.TargetSite IsNot Nothing Then
            ' TargetSite is Nothing for an exception that was never thrown. Only the method's text
            ' is kept, not the MethodBase.
            simplified.TargetSiteMethodName = ex.TargetSite.ToString()
        End If

        ' Get Object Variables
        For Each fi As FieldInfo In ex.[GetType]().GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
            ' Field values are wrapped with TypelessObject.CreateFromObject, while property values
            ' further down are stored raw.
            If TypelessObject.IsTypePrimativeType(fi.FieldType) Then
                simplified.AdditionalProperties(fi.Name) = TypelessObject.CreateFromObject(fi.GetValue(ex))
            End If
        Next

        ' Get local variables, as they're often populated by the internal exception.
        For Each pi As PropertyInfo In ex.[GetType]().GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.FlattenHierarchy)
            ' Write-only and indexed properties are skipped, because GetValue with no index
            ' arguments cannot read them. Data is skipped because AdditionalProperties replaces
            ' it, and TargetSite is skipped because it is handled above.
            If pi.CanRead AndAlso pi.GetIndexParameters().Length = 0 AndAlso pi.Name <> "Data" AndAlso pi.Name <> "TargetSite" Then


                ' Get primative variables, if there are any, and add them to the additional properties.
                If TypelessObject.IsTypePrimativeType(pi.PropertyType) Then
                    ' Hashtable assignment replaces an existing key, so a property overwrites a
                    ' public field of the same name.
                    simplified.AdditionalProperties(pi.Name) = pi.GetValue(ex, Nothing)
                End If

                ' If the variable's value belongs to the error record
                If pi.PropertyType Is GetType(System.Management.Automation.ErrorRecord) Then
                    Dim errRec As System.Management.Automation.ErrorRecord = pi.GetValue(ex, Nothing)

                    simplified.AdditionalProperties(pi.Name) = errRec.ToString()

                    If errRec.CategoryInfo IsNot Nothing Then
                        ' The keys are fixed dotted strings that do not include pi.Name, so a
                        ' second ErrorRecord property overwrites the first one's entries.
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Activity") = errRec.CategoryInfo.Activity
                        ' The category enum is stored by name, for example "InvalidOperation".
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Category") = errRec.CategoryInfo.Category.ToString()
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.Reason") = errRec.CategoryInfo.Reason
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.TargetName") = errRec.CategoryInfo.TargetName
                        simplified.AdditionalProperties("ErrorRecord.CategoryInfo.TargetType") = errRec.CategoryInfo.TargetType
                    End If
                    If errRec.ErrorDetails IsNot Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.ErrorDetails.Message") = errRec.ErrorDetails.Message
                        simplified.AdditionalProperties("ErrorRecord.ErrorDetails.RecommendedAction") = errRec.ErrorDetails.RecommendedAction
                    End If

                    ' Prevent circular reference issue
                    If errRec.Exception IsNot Nothing Then
                        ' Only the exception's text is kept, so the table holds no exception
                        ' objects.
                        simplified.AdditionalProperties("ErrorRecord.Exception") = errRec.Exception.ToString()
                    End If
                    ' This key is written even when the parts above are Nothing.
                    simplified.AdditionalProperties("ErrorRecord.FullyQualifiedErrorId") = errRec.FullyQualifiedErrorId
                    If errRec.InvocationInfo IsNot Nothing Then
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo") = errRec.InvocationInfo.ToString()
                        ' CommandOrigin is stored as its enum name. The other InvocationInfo
                        ' entries keep their raw values, such as Boolean and Int64.
                        simplified.AdditionalProperties("ErrorRecord.InvocationInfo.CommandOrigin") = errRec.InvocationInfo.CommandOrigin.ToString()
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

        ' The result holds no reference to ex, so later changes to ex are not reflected.
        Return simplified
    End Function

    ''' <summary>Retrieves or sets the hashtable used to store 'alternate' exception properties.  This replaces 'Data'</summary>
    Public Property AdditionalProperties() As Hashtable
        Get
            Return _exceptionProperties
        End Get
        Set(value As Hashtable)
            ' The setter swaps out the whole table, which drops every entry gathered so far.
            _exceptionProperties = value
        End Set
    End Property

End Class
