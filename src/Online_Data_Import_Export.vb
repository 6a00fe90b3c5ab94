Partial Public Class Online_Data_Import_Export
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtDbId As System.Windows.Forms.TextBox

    Dim dbid As Integer
    Private Sub TxtDbId_Leave(sender As Object, e As EventArgs) Handles TxtDbId.Leave
        ' CInt throws on empty, non-numeric or out-of-range text, and rounds decimals.
        dbid = CInt(TxtDbId.Text)
    End Sub
End Class
