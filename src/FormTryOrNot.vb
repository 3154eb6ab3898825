''' <summary>
''' Yes/No prompt. Load gives the buttons DialogResult Yes and No, so a ShowDialog caller can tell
''' which button closed the form.
''' </summary>
Public Class FormTryOrNot

    Private Sub BtnYes_Click(sender As Object, e As EventArgs) Handles BtnYes.Click
        Me.Close()
    End Sub

    Private Sub BtnNo_Click(sender As Object, e As EventArgs) Handles BtnNo.Click
        Me.Close()
    End Sub

    Private Sub FormTryOrNot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BtnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        BtnNo.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub
End Class
