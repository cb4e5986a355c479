' Stand-in for the maker's framework (FenbeNix.Net): date helpers.
Imports System.Globalization

Namespace FenbeNix.Net

    Public Module ssDatesAndTimes

        Private ReadOnly mstrDateFormats() As String = {"dd/MM/yyyy", "d/M/yyyy", "dd/MM/yy", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "dd/MM/yyyy HH:mm:ss"}

        ''' <summary>A Date, or text as the forms keep it ("dd/MM/yyyy", else the current culture), as a Date.</summary>
        Private Function ToDate(objDate As Object) As Date
            If TypeOf objDate Is Date Then Return CDate(objDate)
            Dim dtValue As Date
            If Date.TryParseExact(CStr(objDate).Trim, mstrDateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then Return dtValue
            Return CDate(objDate)
        End Function

        Public Function ssFirstOfThisMonth(dt As Date) As Date
            Return New Date(dt.Year, dt.Month, 1)
        End Function

        ''' <summary>Start of the day as 'yyyy-MM-dd HH:mm:ss', which SQL Server and PostgreSQL both read unambiguously.</summary>
        Public Function ssSQLDateString(objDate As Object) As String
            Return ToDate(objDate).Date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The last second of the day (23:59:59), same form as ssSQLDateString.</summary>
        Public Function ssSQLDateString2359(objDate As Object) As String
            Return ToDate(objDate).Date.AddSeconds(86399).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Public Function ssTomorrow() As Date
            Return Date.Today.AddDays(1)
        End Function

    End Module

End Namespace
