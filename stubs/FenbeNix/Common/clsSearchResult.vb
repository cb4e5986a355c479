' Stand-in for the maker's framework (FenbeNix.Common): the row chosen in a search list.
Namespace FenbeNix.Common

    Public Class clsSearchResult
        ''' <summary>First column of the chosen row.</summary>
        Public strCode As String = ""
        ''' <summary>Second column of the chosen row ("" when there is none).</summary>
        Public strDescription As String = ""
    End Class

End Namespace
