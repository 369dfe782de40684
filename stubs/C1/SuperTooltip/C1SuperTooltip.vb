' Stand-in for the C1 tooltip component (C1.Win.C1SuperTooltip.C1SuperTooltip).

Namespace C1.Win.C1SuperTooltip

    ''' <summary>A tooltip component of a form's container (no tip is given to it by the callers).</summary>
    Public Class C1SuperTooltip
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property Font As Font = SystemFonts.DefaultFont
        Public Property RightToLeft As RightToLeft = RightToLeft.No
    End Class

End Namespace
