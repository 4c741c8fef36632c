' Defines the application's own exception type, derived from ApplicationException, along with
' shared read-only message texts that callers pass to its constructors.
' NativeMethods.FindExecutable, for example, uses UnableToFindAssociatedApplication this way. The
' constructors only forward to the base class, so the exception carries just a message, an
' optional inner exception and its serialized state. Some messages contain a {0} placeholder,
' which the caller fills with String.Format before constructing the exception.
Imports System.Runtime.Serialization


Namespace ExceptionHandling
    Public Class MmmException
        Inherits ApplicationException

        ''' <summary>
        ''' Many message fields are typed As Object rather than String. Passing one to the String
        ''' message constructor relies on Visual Basic's implicit conversion, which gives the same
        ''' text.
        ''' </summary>
        Public Shared ReadOnly UnableToFindAssociatedApplication As Object = "Application is unable to find the associated application with this file, please provide it manually"

        ''' <summary>
        ''' The {0} receives the user name: String.Format(UserAlreadyExistInTarget, "user1") gives
        ''' "'user1' already exist in the target directory..." followed by a line break.
        ''' </summary>
        Public Shared ReadOnly UserAlreadyExistInTarget As Object = "'{0}' already exist in the target directory.To automatically match the user with target user, use the auto scan feature." & Environment.NewLine & ""
        Public Shared ReadOnly UserAlreadyExistInTargetDryRun As Object = "Dry Run user '{0}' already exist in the target directory. Please remove the target Dry Run object prior to creating a new one." & Environment.NewLine & ""
        Public Shared ReadOnly UserAlreadyExistInTargetItraOrg As Object = "ItraOrg PlaceHolder user '{0}' already exist in the target directory. Please remove the target placeholder object prior to creating a new one. Note: This should only be done if you understand the impact!" & Environment.NewLine & ""
        Public Shared ReadOnly ServerUnwillingToProcessRequest As Object = "Application is unable to create the user at specified container due to some security restrictions" + Environment.NewLine + "Please select any other container and try again"
        Public Shared ReadOnly ConnectionFailed As String = "Connection to database failed: Make sure the database file exists or connection string is valid"
        Public Shared ReadOnly GenericError As String = "An error occurred in application"
        Public Shared ReadOnly BindingToadFailed As Object = "Could not bind to the directory using the provided credentials or server you provided.  Please try again"
        Public Shared ReadOnly SearchToadFailed As Object = "The Search failed. Please check your search syntax"
        Public Shared ReadOnly UnableToUpdate As Object = "An error occurred while updating"
        Public Shared ReadOnly ParametersMissing As Object = "Missing required parameters"
        Public Shared ReadOnly ConnectionDirectoryObjectFailed As Object = "Could not connect to directory object"
        Public Shared ReadOnly InvalidDirectoryEntry As Object = "Directory Entry is not valid"
        Public Shared ReadOnly InvalidAdsPath As Object = "AdsPath must include a server name and ldap port number"
        Public Shared ReadOnly UnableToReadDirectoryProperties As Object = "Cannot read directory properties. Make sure the object exisits and that you have permission to access"
        Public Shared ReadOnly FailedToSetGroupProperties As Object = "An error occurred while setting group property"
        Public Shared ReadOnly TargetContainerMissing As Object = "You must specify a target container in order to create a group"
        Public Shared ReadOnly DirectoryObjectNothing As Object = "Directory Object cannot be nothing"
        Public Shared ReadOnly ExchangeNotExist As Object = "Exchange server does not exist in target active directory"
        ''' <summary>
        ''' The {0} here sits on its own line after the explanation, so the missing object's name
        ''' appears below it.
        ''' </summary>
        Public Shared ReadOnly ReferralNotFound As Object = "Unable to locate the following object on the server, object might exist on other domain" & Environment.NewLine & "{0}"
        Public Shared ReadOnly FileCreationFailed As String = "File creation failed: Invalid file/path or make sure you have rights to the given file/path"
        Public Shared ReadOnly FileNotFound As String = "File not found: Make sure the file exists at the given path"
        Public Shared ReadOnly FileUnauthorizedAccess As String = "Unable to read from specified file"
        Public Shared ReadOnly FilePathTooLong As String = "Provided file path is too long"
        ''' <summary>
        ''' The {0} takes the name of the unset item, giving for instance "Connection was not set to
        ''' any valid value".
        ''' </summary>
        Public Shared ReadOnly NullReference As Object = "{0} was not set to any valid value"

        ''' <summary>
        ''' The three public constructors mirror those of ApplicationException, so the message and
        ''' inner exception are stored exactly as the base class stores them.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        ''' <summary>
        ''' Lets the exception be rebuilt from SerializationInfo when it is deserialized; this is
        ''' why System.Runtime.Serialization is imported.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
