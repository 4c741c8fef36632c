' Stand-in for the cloud web service "WSMigration" (SOAP 1.1, namespace http://tempuri.org/) that the
' licence wizard's client (004 WsMigration.WSMigration) and the engine's client (WsAzure.IWSMigration,
' 014/017) call. It listens on http://127.0.0.1:<port>/ (any path; port from App.config or the first
' argument) and answers the operations those programs call:
'   ServiceReady                      - true while it runs;
'   SendEmail, SendEmailwithAttachment - the mail is written to <program folder>\mail\: one .eml file
'                                        per mail (headers, blank line, body), the attachment beside it;
'   DoSaveLicenseTransfer, CheckForPendingLicenseRequest, DeleteLicenseRequest - licence transfers kept
'                                        as files in <program folder>\transfers\ and handed back by
'                                        e-mail address and password (plain storage, not the licence store).
' Any other operation gets a SOAP fault.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Module Service

    Private Const SoapNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const ServiceNamespace As String = "http://tempuri.org/"
    Private Const MetricsNamespace As String = "http://schemas.datacontract.org/2004/07/ps.Migration.Cloud.Metrics"

    Private ReadOnly MailFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mail")
    Private ReadOnly TransferFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "transfers")

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), System.Configuration.ConfigurationManager.AppSettings("Port"))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Cloud service stand-in listening on http://127.0.0.1:" & port & "/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim reply As String
            Try
                reply = Answer(context.Request)
                context.Response.StatusCode = 200
            Catch ex As Exception
                reply = Envelope("<s:Fault><faultcode>s:Client</faultcode><faultstring>" & Escape(ex.Message) & "</faultstring></s:Fault>")
                context.Response.StatusCode = 500
            End Try
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply)
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>Reads the operation element of the SOAP body and returns the reply envelope.</summary>
    Private Function Answer(ByVal request As HttpListenerRequest) As String
        Dim document As New XmlDocument
        document.Load(request.InputStream)
        Dim names As New XmlNamespaceManager(document.NameTable)
        names.AddNamespace("s", SoapNamespace)
        Dim operation = TryCast(document.SelectSingleNode("/s:Envelope/s:Body/*", names), XmlElement)
        If operation Is Nothing Then Throw New InvalidDataException("No SOAP body.")
        Console.WriteLine(Now.ToString("s") & " " & operation.LocalName)

        Select Case operation.LocalName
            Case "ServiceReady"
                Return Response(operation, "<ServiceReadyResult>true</ServiceReadyResult>")
            Case "SendEmail", "SendEmailwithAttachment"
                WriteMail(operation)
                Return Response(operation, "")
            Case "DoSaveLicenseTransfer"
                Directory.CreateDirectory(TransferFolder)
                Dim transfer As New StringBuilder("<LicenseTransfer xmlns=""" & MetricsNamespace & """>")
                transfer.Append("<Count>0</Count>")
                transfer.Append(Field("Description", Value(operation, "Description")))
                transfer.Append(Field("EmailAddress", Value(operation, "emailaddress")))
                transfer.Append(Field("FromHost", Value(operation, "HostName")))
                transfer.Append(Field("MAC_ID", Value(operation, "MacID")))
                transfer.Append(Field("Password", Value(operation, "password")))
                transfer.Append(Field("PayLoad", Value(operation, "data")))
                transfer.Append(Field("RequestDate", XmlConvert.ToString(Now, XmlDateTimeSerializationMode.Local)))
                transfer.Append(Field("Type", ""))
                transfer.Append("</LicenseTransfer>")
                File.WriteAllText(Path.Combine(TransferFolder, Guid.NewGuid.ToString & ".xml"), transfer.ToString)
                Return Response(operation, "<DoSaveLicenseTransferResult>true</DoSaveLicenseTransferResult>")
            Case "CheckForPendingLicenseRequest"
                Dim found As New StringBuilder
                For Each stored As XmlElement In StoredTransfers(Value(operation, "EmailAddress"), Value(operation, "UserPassword")).Values
                    found.Append(stored.OuterXml)
                Next
                Return Response(operation, "<CheckForPendingLicenseRequestResult>" & found.ToString & "</CheckForPendingLicenseRequestResult>")
            Case "DeleteLicenseRequest"
                Dim deleted As Boolean = False
                Dim li = ChildElement(operation, "Li")
                If li IsNot Nothing Then
                    For Each stored In StoredTransfers(Value(li, "EmailAddress"), Value(li, "Password"))
                        If Value(stored.Value, "MAC_ID") = Value(li, "MAC_ID") AndAlso Value(stored.Value, "PayLoad") = Value(li, "PayLoad") Then
                            File.Delete(stored.Key)
                            deleted = True
                        End If
                    Next
                End If
                Return Response(operation, "<DeleteLicenseRequestResult>" & XmlConvert.ToString(deleted) & "</DeleteLicenseRequestResult>")
            Case Else
                Throw New NotSupportedException("The operation " & operation.LocalName & " is not served here.")
        End Select
    End Function

    ''' <summary>Writes one mail as mail\&lt;time&gt;-&lt;id&gt;.eml, its attachment beside it.</summary>
    Private Sub WriteMail(ByVal operation As XmlElement)
        Directory.CreateDirectory(MailFolder)
        Dim baseName As String = Path.Combine(MailFolder, Now.ToString("yyyyMMdd-HHmmss") & "-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Dim headers As New List(Of String)
        headers.Add("To: " & String.Join(", ", Values(operation, "Tolist")))
        headers.Add("Cc: " & String.Join(", ", Values(operation, "CcList")))
        headers.Add("Bcc: " & String.Join(", ", Values(operation, "BccList")))
        headers.Add("Subject: " & If(Value(operation, "Subject"), Value(operation, "subject")))
        headers.Add("Content-Type: " & If(Value(operation, "IsHTML") = "true", "text/html", "text/plain") & "; charset=utf-8")
        Dim attachment As String = Value(operation, "Attachment")
        If Not String.IsNullOrEmpty(attachment) Then
            Dim attachmentFile As String = baseName & "-" & Path.GetFileName(If(Value(operation, "AttachmentName"), "attachment"))
            File.WriteAllBytes(attachmentFile, Convert.FromBase64String(attachment))
            headers.Add("X-Attachment: " & Path.GetFileName(attachmentFile))
        End If
        Dim mail As String = String.Join(vbCrLf, headers) & vbCrLf & vbCrLf & Value(operation, "Message")
        File.WriteAllText(baseName & ".eml", mail)
    End Sub

    ''' <summary>The stored transfers, by file, whose address and password match.</summary>
    Private Function StoredTransfers(ByVal email As String, ByVal password As String) As Dictionary(Of String, XmlElement)
        Dim found As New Dictionary(Of String, XmlElement)
        If Not Directory.Exists(TransferFolder) Then Return found
        For Each file As String In Directory.GetFiles(TransferFolder, "*.xml")
            Dim stored As New XmlDocument
            stored.Load(file)
            If String.Equals(Value(stored.DocumentElement, "EmailAddress"), email, StringComparison.OrdinalIgnoreCase) AndAlso Value(stored.DocumentElement, "Password") = password Then
                found.Add(file, stored.DocumentElement)
            End If
        Next
        Return found
    End Function

    Private Function ChildElement(ByVal parent As XmlElement, ByVal name As String) As XmlElement
        For Each child As XmlNode In parent.ChildNodes
            If child.NodeType = XmlNodeType.Element AndAlso child.LocalName = name Then Return DirectCast(child, XmlElement)
        Next
        Return Nothing
    End Function

    ''' <summary>The text of a child element, or Nothing when it is absent or nil.</summary>
    Private Function Value(ByVal parent As XmlElement, ByVal name As String) As String
        Dim child = ChildElement(parent, name)
        If child Is Nothing OrElse child.GetAttribute("nil", "http://www.w3.org/2001/XMLSchema-instance") = "true" Then Return Nothing
        Return child.InnerText
    End Function

    ''' <summary>
    ''' The items of a string array, sent either as one element holding an element per item or as
    ''' one element per item.
    ''' </summary>
    Private Function Values(ByVal parent As XmlElement, ByVal name As String) As String()
        Dim list As New List(Of String)
        For Each child As XmlNode In parent.ChildNodes
            If child.NodeType <> XmlNodeType.Element OrElse child.LocalName <> name Then Continue For
            Dim items = child.SelectNodes("*")
            If items.Count = 0 AndAlso child.InnerText.Length > 0 Then list.Add(child.InnerText)
            For Each item As XmlNode In items
                list.Add(item.InnerText)
            Next
        Next
        Return list.ToArray
    End Function

    Private Function Field(ByVal name As String, ByVal text As String) As String
        Return "<" & name & ">" & Escape(text) & "</" & name & ">"
    End Function

    Private Function Escape(ByVal text As String) As String
        Return System.Security.SecurityElement.Escape(If(text, ""))
    End Function

    Private Function Response(ByVal operation As XmlElement, ByVal content As String) As String
        Return Envelope("<" & operation.LocalName & "Response xmlns=""" & ServiceNamespace & """>" & content & "</" & operation.LocalName & "Response>")
    End Function

    Private Function Envelope(ByVal body As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><s:Envelope xmlns:s=""" & SoapNamespace & """><s:Body>" & body & "</s:Body></s:Envelope>"
    End Function

End Module
