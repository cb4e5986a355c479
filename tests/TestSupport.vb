Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The database side for tests: the admin login of db/dbside.sh and clean tables.</summary>
Public Module TestDb

    Public ReadOnly Server As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("TDSPORT"), "51433")
    Public Const Database As String = "purchasing"
    Public ReadOnly AdminConnectString As String = "Server=" & Server & ";Database=" & Database & ";User ID=fenbenix;Password=fenbenix"

    ''' <summary>Runs SQL as the admin; values go in as @p0, @p1 ...</summary>
    Public Function Scalar(strSQL As String, ParamArray objValues() As Object) As Object
        Using con As New SqlConnection(AdminConnectString), com As New SqlCommand(strSQL, con)
            For intIndex As Integer = 0 To objValues.Length - 1
                com.Parameters.AddWithValue("@p" & intIndex, If(objValues(intIndex), DBNull.Value))
            Next
            con.Open()
            Return com.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Empties every table of the purchasing schema.</summary>
    Public Sub ClearTables()
        Dim strTables As String = CStr(Scalar("SELECT string_agg(table_schema || '.' || table_name, ', ') FROM information_schema.tables WHERE table_schema IN ('dsdba', 'sqsdba') AND table_type = 'BASE TABLE'"))
        Scalar("TRUNCATE " & strTables)
    End Sub

    ''' <summary>A SQL login that may use the purchasing tables.</summary>
    Public Sub EnsureLogin(strName As String, strPassword As String)
        If CInt(Scalar("SELECT COUNT(*) FROM pg_roles WHERE rolname = @p0", strName)) = 0 Then
            Scalar("CREATE ROLE """ & strName & """ LOGIN PASSWORD '" & strPassword & "' IN ROLE purchasing_users")
        Else
            Scalar("ALTER ROLE """ & strName & """ PASSWORD '" & strPassword & "'")
        End If
    End Sub

End Module

''' <summary>
''' Starts the add-in as the host does, on a fresh Excel stand-in, with its registry keys pointed at
''' a fresh place, and stored logon values for the given user.
''' </summary>
Public Module TestAddIn

    Public Function StartAddIn(strUserName As String, blnExistingUser As Boolean) As ThisAddIn
        Dim cAddIn As New ThisAddIn(New Excel.Application)
        cAddIn.OnStartup()
        Dim strKey As String = "Software\FenbeNixTests\" & Guid.NewGuid.ToString("N")
        gstrSystemKeys(0) = strKey & "\Logon"
        gstrSystemKeys(2) = strKey & "\Forms"
        gstrSystemKeys(7) = strKey & "\Options"
        With gcRWUO
            .ServerName = Server
            .DatabaseName = Database
            .UserName = strUserName
            .ExistingUser = blnExistingUser
        End With
        Return cAddIn
    End Function

End Module

''' <summary>
''' Answers the modal dialogs a test's call opens (message boxes, forms shown with ShowDialog),
''' from a timer that keeps firing inside the modal loop. Each answer is tried in turn on the
''' next modal form that appears; the texts of the message boxes seen are kept.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Private WithEvents mTimer As New Timer With {.Interval = 100}
    Private ReadOnly mAnswers As New Queue(Of Func(Of Form, Boolean))
    Private ReadOnly mHandled As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(ParamArray answers() As Func(Of Form, Boolean))
        For Each answer In answers
            mAnswers.Enqueue(answer)
        Next
        mTimer.Start()
    End Sub

    ''' <summary>An answer that closes the next dialog with the given result.</summary>
    Public Shared Function Press(result As DialogResult) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   frm.DialogResult = result
                   Return True
               End Function
    End Function

    ''' <summary>Runs an action once, after the current modal work has settled.</summary>
    Public Shared Sub Later(action As Action, Optional intMilliseconds As Integer = 300)
        Dim tmr As New Timer With {.Interval = intMilliseconds}
        AddHandler tmr.Tick, Sub()
                                 tmr.Stop()
                                 tmr.Dispose()
                                 action()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in a private field).</summary>
    Public Shared Function MessageText(frm As Form) As String
        Dim fld As FieldInfo = frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fld Is Nothing, frm.Text, CStr(fld.GetValue(frm)))
    End Function

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If frm.Modal AndAlso frm.Visible AndAlso Not mHandled.Contains(frm) Then
                mHandled.Add(frm)
                If frm.GetType.Name = "MessageBoxForm" Then Messages.Add(MessageText(frm))
                If mAnswers.Count > 0 AndAlso mAnswers.Peek()(frm) Then
                    mAnswers.Dequeue()
                Else
                    frm.DialogResult = DialogResult.Cancel
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Stop()
        mTimer.Dispose()
    End Sub

End Class
