Imports System.DirectoryServices


Namespace Directory
    ''' <summary>
    ''' Distinguished Name parser interface.
    ''' </summary>
    Public Interface IDistinguishedNameParser
        ''' <summary>
        ''' Parses a Distinguished Name.
        ''' </summary>
        ''' <param name="input">The input Distinguished Name.</param>
        ''' <returns>A list of RDNs on success, otherwise the original (invalid format?) name.</returns>
        Function ParseDn(ByVal input As String) As List(Of Rdn)

        ''' <summary>
        ''' Parses a Relative Distinguished Name.
        ''' </summary>
        ''' <param name="input">The input Relative Distinguished Name.</param>
        ''' <returns>A list of RdnComponent objects on success, otherwise the original (invalid format?) name.</returns>
        Function ParseRdn(ByVal input As String) As List(Of RdnComponent)


    End Interface

    ''' <summary>
    ''' To distinguish between string-encoded and hex-encoded values in a Relative Distinguished Name.
    ''' </summary>
    Public Enum RdnValueType
        ''' <summary>
        ''' StringEncoded is 0, so a default RdnValueType value means string-encoded.
        ''' </summary>
        StringEncoded
        ''' <summary>
        ''' Marks a value written as '#' followed by pairs of hex digits rather than as a string.
        ''' </summary>
        HexEncoded
    End Enum


End Namespace
