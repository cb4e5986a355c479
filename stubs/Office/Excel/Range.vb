' Stand-in for the host's types (Microsoft.Office.Interop.Excel). (skeleton; filled by issue 4)
Namespace Microsoft.Office.Interop.Excel
    Public Class Range
    End Class
End Namespace
