' Stand-in for the maker's framework (FenbeNix.Common): the logged-on user's group (type of clsDatabaseLogon.FenbeNixUserGroup; name invented).
Namespace FenbeNix.Common

    ''' <summary>The logged-on user's group row of DSDBA.USERGROUPS.</summary>
    Public Class clsFenbeNixUserGroup
        Public Property UserGroup As String = ""
        ''' <summary>"Y" = read-only group (GROUP_IS_READ_ONLY).</summary>
        Public Property GroupIsReadOnly As String = ""
    End Class

End Namespace
