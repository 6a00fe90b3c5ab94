' Places the form at the bottom-right corner of the primary screen's working area when it loads,
' and closes it from its exit button.
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Public Class Form_Qr
    Private Sub Form_Qr_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim x As Integer = Screen.PrimaryScreen.WorkingArea.Width - Me.Width
        Dim y As Integer = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        Me.Location = New Point(x, y)
    End Sub
    Private Sub Btn_Exit_Click(sender As Object, e As EventArgs) Handles Btn_Exit.Click
        Me.Close()

    End Sub
End Class
