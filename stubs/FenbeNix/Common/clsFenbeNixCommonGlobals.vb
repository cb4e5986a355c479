' Stand-in for the maker's framework (FenbeNix.Common): globals shared with the add-in.
Namespace FenbeNix.Common

    Public Module clsFenbeNixCommonGlobals

        ''' <summary>Registry paths under HKCU: (0) logon, (2) per-form keys, (7) user options. Filled by the add-in's start.</summary>
        Public gstrSystemKeys(7) As String
        Public gcSS As New clsSystemSettings

    End Module

    ''' <summary>System-wide settings read at logon.</summary>
    Public Class clsSystemSettings
        Public Property DreamIsPSF As Boolean
        Public Property LongDepartment As Boolean
    End Class

End Namespace
