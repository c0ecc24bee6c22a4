''' <summary>
''' Form whose only code runs KillTheForm each time Timer1 ticks.
''' </summary>
Friend Class Form10
    Inherits System.Windows.Forms.Form

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        Call KillTheForm()

    End Sub

End Class
