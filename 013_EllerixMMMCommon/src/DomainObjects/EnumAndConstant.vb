' Serializable UI option enums where NotSet is -1; CopySource is 1 in UIOptionsSet but 0 in
' UISizeLimitOption.
Namespace DomainObjects

    <Serializable()> Public Enum UIOptionsSet
        NotSet = -1
        CopySource = 1
        DontChange = 0
        EnableonTarget = 2
        DisableOnTarget = 3

    End Enum

    <Serializable()> Public Enum UISizeLimitOption
        NotSet = -1
        CopySource = 0
        UseExchangeDefault = 1
        SpecifyValue = 2
    End Enum
End Namespace
