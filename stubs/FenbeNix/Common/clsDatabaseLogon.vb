' Stand-in for the maker's framework (FenbeNix.Common): the logon component. (skeleton; filled by issue 4)
Namespace FenbeNix.Common
    Public Class clsDatabaseLogon
    End Class
End Namespace
