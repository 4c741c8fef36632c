' Adds to the partial FrmWiz form a set of control fields, a small enum for telling a source side
' from a target side, and a nested exception type that carries fixed user-facing error texts. The
' control fields are declared WithEvents, so any method bound to them with a Handles clause is
' attached when a field is assigned and moved when it is reassigned. The exception class keeps its
' messages as shared read-only values. A caller picks one, fills any {0} placeholder with
' String.Format, and passes the text to one of its constructors.
Option Strict On
Option Explicit On
Imports Logic
Imports System.IO
Imports SynchConfig.UIUtilities
Imports UI.Helper.CEM
Imports Logic.Dirsync
Imports System.Data.OleDb
Imports UI.Logging

Partial Class FrmWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend fields like these can be reached from any code in the same assembly, while the
    ''' Private ones further down are visible only inside FrmWiz.
    ''' </summary>
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chkWaitForPreScripting As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CmdShowPostParameters As System.Windows.Forms.Button
    Friend WithEvents CmdBrowseForPostScript As System.Windows.Forms.Button
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents chkWaitforPostScript As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CmdBrowseForPostJobScript As System.Windows.Forms.Button
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents chkWaitforPostJobScript As System.Windows.Forms.CheckBox
    Friend WithEvents lblversion As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents ChkSourceGroupIsAuth As System.Windows.Forms.CheckBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents ChkUseUSNBasedTracking As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Private WithEvents fields still fire Handles methods of this form, but other classes cannot
    ''' reach the control directly.
    ''' </summary>
    Private WithEvents lblsourceChecks As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTargetChecks As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTestQuery As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnSelectSourceCreds As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnSelectTargetCreds As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents txtPreScriptParameters As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtPostScriptParameters As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents KryptonLabel7 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtPostJobScriptParameters As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents txtoffice365Password As TextBox
    Friend WithEvents txtOffice365UserName As TextBox
    Friend WithEvents UltraLabel58 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel54 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel53 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents LinkLabel4 As LinkLabel
    ''' <summary>
    ''' Declared WithEvents like the controls, so events it raises reach Handles methods of this
    ''' form once the field holds an instance.
    ''' </summary>
    Friend WithEvents Ex2007MgmtRuntimeCodeExecutionManager As Ellerix.CommonClasses.RuntimeCodeExecutionManager

    ''' <summary>
    ''' Source is 1 and Target follows implicitly as 2. A FromLocation variable that was never set
    ''' holds 0, which matches neither member, so code comparing against these values should not
    ''' assume one of them is always present.
    ''' </summary>
    Private Enum FromLocation
        Source = 1
        Target
    End Enum


    ''' <summary>
    ''' Derives from ApplicationException and pairs a set of shared message texts with the standard
    ''' exception constructors, so callers can throw it with one of these texts or with any other
    ''' string.
    ''' </summary>
    Public Class MmmException
        Inherits ApplicationException

        ''' <summary>
        ''' Shared ReadOnly values are set once when the type is first used and are the same for
        ''' every instance. Because this one is typed Object, Option Strict On requires an explicit
        ''' conversion such as CStr before it can be passed to New(message As String) or to
        ''' String.Format as the format argument.
        ''' </summary>
        Public Shared ReadOnly UnableToFindAssociatedApplication As Object = "Application is unable to find the associated application with this file, please provide it manually"

        ''' <summary>
        ''' Takes the user name in {0}. For example, String.Format(CStr(UserAlreadyExistInTarget),
        ''' "user1") puts user1 in quotes at the start. The trailing NewLine lets several such
        ''' messages be joined one after another.
        ''' </summary>
        Public Shared ReadOnly UserAlreadyExistInTarget As Object = "'{0}' already exist in the target directory." & _
                                                          "To automatically match the user with target user, use the auto scan feature." & _
                                                          Environment.NewLine

        ''' <summary>
        ''' Same pattern as the message above, for dry-run objects: {0} takes the name, and the text
        ''' ends in a line break so it can be appended to others.
        ''' </summary>
        Public Shared ReadOnly UserAlreadyExistInTargetDryRun As Object = "Dry Run user '{0}' already exist in the target directory. Please remove the target Dry Run object prior to creating a new one." & _
                                                                 Environment.NewLine

        Public Shared ReadOnly ServerUnwillingToProcessRequest As Object = "Application is unable to create the user at specified container due to some security restrictions" _
                                                                  & Environment.NewLine & "Please select any other container and try again"

        ''' <summary>
        ''' Typed String, unlike most messages here, so it can be handed to a constructor without
        ''' conversion.
        ''' </summary>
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
        ''' The object name filled into {0} appears on its own line after the explanation, because
        ''' NewLine comes before the placeholder.
        ''' </summary>
        Public Shared ReadOnly ReferralNotFound As Object = "Unable to locate the following object on the server, object might exist on other domain" & _
                                                   Environment.NewLine & "{0}"

        Public Shared ReadOnly FileCreationFailed As String = "File creation failed: Invalid file/path or make sure you have rights to the given file/path"

        Public Shared ReadOnly FileNotFound As String = "File not found: Make sure the file exists at the given path"

        Public Shared ReadOnly FileUnauthorizedAccess As String = "Unable to read from specified file"

        Public Shared ReadOnly FilePathTooLong As String = "Provided file path is too long"

        ''' <summary>
        ''' {0} takes the name of whatever was left unset. For example, formatting it with "Server"
        ''' yields "Server was not set to any valid value".
        ''' </summary>
        Public Shared ReadOnly NullReference As Object = "{0} was not set to any valid value"

        ''' <summary>
        ''' Leaves the message to the base class default; use it only when no specific text applies.
        ''' </summary>
        Sub New()
        End Sub

        Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Keeps the original exception as InnerException, so the low-level cause survives while
        ''' users see the friendly message.
        ''' </summary>
        Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub


        ''' <summary>
        ''' Standard serialization constructor. The runtime calls it to rebuild the exception from
        ''' serialized data, and the base restores the message and inner exception.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Class
