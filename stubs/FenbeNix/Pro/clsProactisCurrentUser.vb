' Stand-in for the maker's framework (FenbeNix.Pro): session rows. (skeleton; filled by issue 4)
Namespace FenbeNix.Pro
    Public Class clsProactisCurrentUser
    End Class
End Namespace
