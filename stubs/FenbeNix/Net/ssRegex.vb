' Stand-in for the maker's framework (FenbeNix.Net): regular-expression checks.
Imports System.Text.RegularExpressions

Namespace FenbeNix.Net

    Public Module ssRegex

        Private Const mcstrEmail As String = "[A-Za-z0-9._%+'-]+@[A-Za-z0-9-]+(\.[A-Za-z0-9-]+)*\.[A-Za-z]{2,}"

        ''' <summary>Anchored pattern matching one e-mail address (blnAllowBlank: an empty string matches too).</summary>
        Public Function ssEmailOne(blnAllowBlank As Boolean) As String
            Return If(blnAllowBlank, "^(" & mcstrEmail & ")?$", "^" & mcstrEmail & "$")
        End Function

        ''' <summary>Mode 1: one address; any other mode: a list of addresses separated by ";" or ",".
        ''' blnAllowBlank: an empty string passes.</summary>
        Public Function ssRegexTestEmailAddress(strEmail As String, intMode As Integer, blnAllowBlank As Boolean) As Boolean
            Dim strText As String = If(strEmail, "").Trim
            If strText = "" Then Return blnAllowBlank
            Dim strAddresses() As String = If(intMode = 1, {strText}, strText.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries))
            Return strAddresses.Length > 0 AndAlso strAddresses.All(Function(s) Regex.IsMatch(s.Trim, ssEmailOne(False)))
        End Function

    End Module

End Namespace
