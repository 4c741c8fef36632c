Imports System.IO
Imports System.Net
Imports System.Xml.Linq
Imports Microsoft.Win32

Namespace Global

    ''' <summary>
    ''' Outlook Autodiscover (POX) over HTTP: fetches the XML for a mailbox and reads the values the
    ''' profile and system mailbox code need from it. Results that start with "ERROR" are errors.
    ''' </summary>
    Public Class AutoDiscoverUtils

        Private Const RequestSchema As String = "http://schemas.microsoft.com/exchange/autodiscover/outlook/requestschema/2006"
        Private Const ResponseSchema As String = "http://schemas.microsoft.com/exchange/autodiscover/outlook/responseschema/2006a"

        ''' <summary>
        ''' The modern-auth token cache, called late bound. Nothing in this code base sets it; the
        ''' Office 365 modern-auth branch of 012's Profile that calls it needs Outlook 15 or later.
        ''' </summary>
        Public Shared RC As Object

        ''' <summary>
        ''' Outlook's executable as registered under App Paths, with its file version. Without
        ''' Outlook the version is 0.0.
        ''' </summary>
        Public Class OutlookExecutable
            Public ReadOnly Path As String
            Public ReadOnly Version As Version

            Friend Sub New()
                Version = New Version(0, 0)
                Try
                    Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE")
                        If key IsNot Nothing Then Path = CStr(key.GetValue(""))
                    End Using
                Catch ex As Exception
                End Try
                If Not String.IsNullOrEmpty(Path) AndAlso File.Exists(Path) Then
                    Dim fvi = FileVersionInfo.GetVersionInfo(Path)
                    Version = New Version(fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart, fvi.FilePrivatePart)
                End If
            End Sub
        End Class

        Private Shared _outlookExe As OutlookExecutable

        Public Shared ReadOnly Property OutlookExe As OutlookExecutable
            Get
                If _outlookExe Is Nothing Then _outlookExe = New OutlookExecutable
                Return _outlookExe
            End Get
        End Property

        ''' <summary>
        ''' MAPI over HTTP came with Outlook 2013 SP1 (15.0.4569).
        ''' </summary>
        Public Shared Function OutlookSupportsMapiHttp() As Boolean
            Return OutlookExe.Version >= New Version(15, 0, 4569)
        End Function

        ''' <summary>
        ''' Posts an Autodiscover request for an SMTP address (or an X500 legacy DN) to a host name or
        ''' URL and returns the response XML. Redirects by address or URL are followed; LastRedirect
        ''' is the address or URL of the previous hop, so a redirect back to it ends the chain.
        ''' </summary>
        Public Shared Function GetAutodiscoverXML(ByVal SmtpOrX500 As String, ByVal HostOrUrl As String, ByVal Credentials As NetworkCredential, ByVal UseMapiHttp As Boolean, ByVal LastRedirect As String) As String
            Dim url As String = HostOrUrl
            If Not url.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then url = "https://" & url & "/autodiscover/autodiscover.xml"

            Dim request As New XDocument(
                New XElement(XName.Get("Autodiscover", RequestSchema),
                    New XElement(XName.Get("Request", RequestSchema),
                        New XElement(XName.Get(If(SmtpOrX500.StartsWith("/"), "LegacyDN", "EMailAddress"), RequestSchema), SmtpOrX500),
                        New XElement(XName.Get("AcceptableResponseSchema", RequestSchema), ResponseSchema))))
            Dim response As String
            Try
                Dim web = DirectCast(WebRequest.Create(url), HttpWebRequest)
                web.Method = "POST"
                web.ContentType = "text/xml; charset=utf-8"
                web.AllowAutoRedirect = False
                If Credentials IsNot Nothing Then web.Credentials = Credentials Else web.UseDefaultCredentials = True
                If UseMapiHttp Then web.Headers.Add("X-MapiHttpCapability", "1")
                Dim body = Text.Encoding.UTF8.GetBytes(request.ToString(SaveOptions.DisableFormatting))
                Using stream = web.GetRequestStream()
                    stream.Write(body, 0, body.Length)
                End Using
                Using answer = DirectCast(web.GetResponse(), HttpWebResponse), reader As New StreamReader(answer.GetResponseStream())
                    response = reader.ReadToEnd()
                End Using
            Catch ex As Exception
                Return "ERROR: " & ex.Message
            End Try

            Dim account As XElement
            Try
                Dim doc = XDocument.Parse(response)
                Dim err = doc.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "Error")
                If err IsNot Nothing Then Return "ERROR: " & ChildValue(err, "Message") & " (" & ChildValue(err, "ErrorCode") & ")"
                account = doc.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "Account")
            Catch ex As Exception
                Return "ERROR: " & ex.Message
            End Try
            If account IsNot Nothing Then
                Select Case ChildValue(account, "Action").ToLower
                    Case "redirectaddr"
                        Dim address = ChildValue(account, "RedirectAddr")
                        If address.Equals(LastRedirect, StringComparison.OrdinalIgnoreCase) Then Return "ERROR: Autodiscover redirects in a loop to " & address
                        Return GetAutodiscoverXML(address, HostOrUrl, Credentials, UseMapiHttp, SmtpOrX500)
                    Case "redirecturl"
                        Dim target = ChildValue(account, "RedirectUrl")
                        If target.Equals(LastRedirect, StringComparison.OrdinalIgnoreCase) Then Return "ERROR: Autodiscover redirects in a loop to " & target
                        Return GetAutodiscoverXML(SmtpOrX500, target, Credentials, UseMapiHttp, url)
                End Select
            End If
            Return response
        End Function

        Public Shared Function ExchangeSupportsMapiHttp(ByVal ADXml As String) As Boolean
            Return Protocol(ADXml, "mapiHttp") IsNot Nothing
        End Function

        Public Shared Function InteralMailStoreMapiHttpUrlFromADXml(ByVal ADXml As String, ByVal HostServer As String) As String
            Return MapiHttpUrl(ADXml, "InternalUrl", HostServer)
        End Function

        Public Shared Function ExternalMailStoreMapiHttpUrlFromADXml(ByVal ADXml As String, ByVal HostServer As String) As String
            Return MapiHttpUrl(ADXml, "ExternalUrl", HostServer)
        End Function

        Public Shared Function MSOnlineFromADXml(ByVal ADXml As String) As Boolean
            Return ChildValue(Element(ADXml, "Account"), "MicrosoftOnline").Equals("True", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Shared Function LegacyDNFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Element(ADXml, "User"), "LegacyDN")
        End Function

        Public Shared Function EmailAddressFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Element(ADXml, "User"), "AutoDiscoverSMTPAddress")
        End Function

        Public Shared Function ServerFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXCH"), "Server")
        End Function

        Public Shared Function ServerDNFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXCH"), "ServerDN")
        End Function

        Public Shared Function ServerExprFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXPR"), "Server")
        End Function

        ''' <summary>
        ''' Outlook Anywhere is preferred when the EXPR protocol asks for an exclusive connection, or
        ''' when it is the only RPC protocol offered.
        ''' </summary>
        Public Shared Function OutlookAnywherePreferredFromADXml(ByVal ADXml As String) As Boolean
            Dim expr = Protocol(ADXml, "EXPR")
            If expr Is Nothing Then Return False
            Return ChildValue(expr, "ServerExclusiveConnect").Equals("On", StringComparison.OrdinalIgnoreCase) OrElse Protocol(ADXml, "EXCH") Is Nothing
        End Function

        Public Shared Function OutlookAnywhereEXCHAuthPkgFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXCH"), "AuthPackage")
        End Function

        Public Shared Function OutlookAnywhereEXPRAuthModeFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXPR"), "AuthPackage")
        End Function

        ''' <summary>
        ''' The EXPR certificate principal name, "msstd:" prefix included, as Outlook stores it.
        ''' </summary>
        Public Shared Function OutlookAnywhereCertificatePrincipalNameFromADXml(ByVal ADXml As String) As String
            Return ChildValue(Protocol(ADXml, "EXPR"), "CertPrincipalName")
        End Function

        Public Shared Function OutlookAnywhereUseSSLADXml(ByVal ADXml As String) As Boolean
            Return Not ChildValue(Protocol(ADXml, "EXPR"), "SSL").Equals("Off", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The MAPI/HTTP mail store URL; a host server given replaces the URL's host.
        ''' </summary>
        Private Shared Function MapiHttpUrl(ByVal ADXml As String, ByVal UrlName As String, ByVal HostServer As String) As String
            Dim store = Protocol(ADXml, "mapiHttp")?.Elements.FirstOrDefault(Function(e) e.Name.LocalName = "MailStore")
            Dim url = ChildValue(store, UrlName)
            If url = "" OrElse String.IsNullOrEmpty(HostServer) Then Return url
            Dim builder As New UriBuilder(url)
            builder.Host = HostServer
            Return builder.Uri.ToString
        End Function

        ''' <summary>
        ''' The Protocol element of a type, given as a Type child (EXCH, EXPR, WEB) or attribute
        ''' (mapiHttp).
        ''' </summary>
        Private Shared Function Protocol(ByVal ADXml As String, ByVal ProtocolType As String) As XElement
            Dim doc = Parse(ADXml)
            If doc Is Nothing Then Return Nothing
            Return doc.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "Protocol" AndAlso
                (ProtocolType.Equals(CStr(e.Attribute("Type")), StringComparison.OrdinalIgnoreCase) OrElse
                 ProtocolType.Equals(ChildValue(e, "Type"), StringComparison.OrdinalIgnoreCase)))
        End Function

        Private Shared Function Element(ByVal ADXml As String, ByVal LocalName As String) As XElement
            Dim doc = Parse(ADXml)
            If doc Is Nothing Then Return Nothing
            Return doc.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = LocalName)
        End Function

        Private Shared Function ChildValue(ByVal parent As XElement, ByVal LocalName As String) As String
            If parent Is Nothing Then Return ""
            Dim child = parent.Elements.FirstOrDefault(Function(e) e.Name.LocalName = LocalName)
            Return If(child Is Nothing, "", child.Value.Trim)
        End Function

        Private Shared Function Parse(ByVal ADXml As String) As XDocument
            If String.IsNullOrEmpty(ADXml) OrElse ADXml.StartsWith("ERROR") Then Return Nothing
            Try
                Return XDocument.Parse(ADXml)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
