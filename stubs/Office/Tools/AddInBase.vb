' Stand-in for the host's types (Microsoft.Office.Tools, the VSTO runtime): the add-in base class the host starts and stops.
Namespace Microsoft.Office.Tools

    Public MustInherit Class AddInBase

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        ''' <summary>Called by the host once the ribbons are loaded.</summary>
        Public Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Called by the host when it closes.</summary>
        Public Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The add-in's ribbons; the host shows their buttons.</summary>
        Public Overridable Function CreateRibbonObjects() As Ribbon.RibbonBase()
            Return New Ribbon.RibbonBase() {}
        End Function

    End Class

End Namespace
