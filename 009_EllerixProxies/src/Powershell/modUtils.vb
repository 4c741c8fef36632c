Namespace Powershell
''' <summary>Indicates the type of Authentication to be used when performing remote queries against a PowerShell Proxy.</summary>
''' <remarks>"NegotiateWithImplicitcredential" indicates that the host machine's user credentials should be sent, freely and without request).
'''  This is most commonly use for Kerberos single-signon from a domain-attached workstation.  Be very careful about using this type, as 
''' it sends the current user's credentials without asking.
''' </remarks>
Public Module modUtils

    ''' <summary>
    ''' Members are listed out of numeric order. Each explicit value, not its position, decides what
    ''' an Integer cast produces, so the numbers must stay as they are.
    ''' </summary>
    Public Enum PowershellAuthTypes
        [Default] = 0
        Basic = 1
        Credssp = 4
        Digest = 5
        Kerberos = 6
        Negotiate = 2
        NegotiateWithImplicitCredential = 3
    End Enum
End Module
End Namespace
