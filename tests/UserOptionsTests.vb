''' <summary>The user-options job: what SaveToRegistry writes, LoadFromRegistry reads back.</summary>
<TestFixture>
Public Class UserOptionsTests

    ''' <summary>
    ''' Each test gets new Logon and Options keys under a random GUID path and its own log file in
    ''' the temp folder. Values and errors from other tests or runs therefore cannot be read back.
    ''' Backslashes become underscores so the key path can serve as a file name.
    ''' </summary>
    <SetUp>
    Public Sub UseFreshKeys()
        Dim strKey As String = "Software\FenbeNixTests\" & Guid.NewGuid.ToString("N")
        gstrSystemKeys(0) = strKey & "\Logon"
        gstrSystemKeys(7) = strKey & "\Options"
        gstrErrorLogFile = Path.Combine(Path.GetTempPath, strKey.Replace("\", "_") & ".log")
    End Sub

    <Test>
    Public Sub SavedOptionsComeBackInAFreshObject()
        ' The values are saved from one object and read into a new one, so the asserts check a
        ' real round trip through the registry.
        Dim cOptions As New clsUserOptions With {
            .ServerName = "127.0.0.1,51433", .DatabaseName = "purchasing", .UserName = "ANNE",
            .ExistingUser = True, .ZoomPort = 120, .MyRequisitionerName = "Anne Smith",
            .LastPersonalRequisitionRef = 42, .ShowACinAccountCombos = True, .MyLocation = "MAIN"}
        cOptions.SaveToRegistry()

        Dim cLoaded As New clsUserOptions
        cLoaded.LoadFromRegistry()
        Assert.That(cLoaded.ServerName, [Is].EqualTo("127.0.0.1,51433"))
        Assert.That(cLoaded.UserName, [Is].EqualTo("ANNE"))
        Assert.That(cLoaded.ExistingUser, [Is].True)
        Assert.That(cLoaded.ZoomPort, [Is].EqualTo(120))
        Assert.That(cLoaded.MyRequisitionerName, [Is].EqualTo("Anne Smith"))
        Assert.That(cLoaded.LastPersonalRequisitionRef, [Is].EqualTo(42))
        Assert.That(cLoaded.ShowACinAccountCombos, [Is].True)
        Assert.That(cLoaded.MyLocation, [Is].EqualTo("MAIN"))
    End Sub

    <Test>
    Public Sub ABadBooleanStopsTheLoadAndIsLogged()
        ssWriteKeyInHKCU(gstrSystemKeys(0), "UserName", "ANNE")
        ' "maybe" is not a boolean. The test expects UserName, read before it, to load, while My
        ' Trader Name in the Options key stays unread and an error is logged.
        ssWriteKeyInHKCU(gstrSystemKeys(0), "Existing User", "maybe")
        ssWriteKeyInHKCU(gstrSystemKeys(7), "My Trader Name", "Anne Smith")

        Dim cLoaded As New clsUserOptions
        cLoaded.LoadFromRegistry()
        Assert.That(cLoaded.UserName, [Is].EqualTo("ANNE"))
        Assert.That(cLoaded.MyRequisitionerName, [Is].Null, "reads after the bad value are skipped")
        Assert.That(File.ReadAllText(gstrErrorLogFile), Does.Contain("Error in clsUserOptions.Retrieve"))
    End Sub

    <Test>
    Public Sub ClearResetsAndSaves()
        Dim cOptions As New clsUserOptions With {.UserName = "ANNE", .ZoomPort = 150}
        cOptions.SaveToRegistry()
        ' Clear both resets and saves: a fresh load then gives an empty UserName, ZoomPort 100
        ' instead of the saved 150, and NewWB "Y".
        cOptions.Clear()
        Assert.That(cOptions.UserName, [Is].EqualTo(""))

        Dim cLoaded As New clsUserOptions
        cLoaded.LoadFromRegistry()
        Assert.That(cLoaded.UserName, [Is].EqualTo(""))
        Assert.That(cLoaded.ZoomPort, [Is].EqualTo(100))
        Assert.That(cLoaded.NewWB, [Is].EqualTo("Y"))
    End Sub

End Class
