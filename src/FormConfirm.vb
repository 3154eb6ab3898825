''' <summary>
''' 成績のクリア: asks whether to clear the records; はい gives DialogResult Yes, いいえ No.
''' </summary>
Public Class FormConfirm
    Inherits FormTryOrNot

    Private Sub FormConfirm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LblMsg.Text = "今までの成績を" & vbCrLf & "クリアしますか？"
        'FormStage gives FormTryOrNot the same size before it shows it.
        Size = New Size(315, 200)
    End Sub
End Class
