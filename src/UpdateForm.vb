''' <summary>
''' On the first timer tick after loading, disables the timer, runs the whole install on the UI
''' thread, then exits the application.
''' </summary>
Public Class UpdateForm
    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Timer.Enabled = False
        Dim instalador As InstalarClass = New InstalarClass()
        instalador.Instalar()
        Application.Exit()
    End Sub
    Private Sub UpdateForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer.Enabled = True
    End Sub
End Class
