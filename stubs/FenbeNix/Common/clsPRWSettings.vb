' Stand-in for the maker's framework (FenbeNix.Common): wizard settings row. (skeleton; filled by issue 4)
Namespace FenbeNix.Common
    Public Class clsPRWSettings
    End Class
End Namespace
