''' <summary>
''' Shown by Form1 while the program stops; it closes itself after a second so the exit goes on.
''' </summary>
Public Class Form3

    Private Sub Form3_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Close()
    End Sub

End Class
