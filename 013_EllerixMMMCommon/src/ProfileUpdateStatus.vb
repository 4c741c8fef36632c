' Profile update outcomes: None 0, Success 1, Failed 2, All 99.
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Microsoft.VisualBasic

Public Enum ProfileUpdateStatus
    None
    Success
    Failed
    All = 99
End Enum
