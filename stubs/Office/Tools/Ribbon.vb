' Stand-in for the host's types (Microsoft.Office.Tools.Ribbon, the VSTO runtime): ribbon, ribbon collection and button, with the events the host raises.
Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs

        Public Sub New(control As Object)
            Me.Control = control
        End Sub

        Public ReadOnly Property Control As Object
    End Class

    Public Class RibbonBase
        Inherits System.ComponentModel.Component

        Public Event Load(sender As Object, e As RibbonUIEventArgs)

        ''' <summary>Called by the host when the ribbon is loaded.</summary>
        Public Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs())
        End Sub
    End Class

    Public Class RibbonCollectionBase
    End Class

    Public Class RibbonButton

        Private mstrLabel As String = ""
        Private mblnEnabled As Boolean = True
        Private mblnVisible As Boolean = True

        Public Event Click(sender As Object, e As RibbonControlEventArgs)
        ''' <summary>Raised when Label, Enabled or Visible change, so the host can redraw the button.</summary>
        Public Event Changed As EventHandler

        Public Property Name As String = ""
        Public Property ScreenTip As String = ""

        Public Property Label As String
            Get
                Return mstrLabel
            End Get
            Set(value As String)
                mstrLabel = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(value As Boolean)
                mblnEnabled = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mblnVisible
            End Get
            Set(value As Boolean)
                mblnVisible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>What a click on the ribbon does: raises Click.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub

    End Class

End Namespace
