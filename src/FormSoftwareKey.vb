''' <summary>
''' The number pad of FormStage: a digit key appends its digit to the clicked answer box, 消す clears
''' it and 閉じる closes the pad.
''' </summary>
Public Class FormSoftwareKey
    Inherits Form

    ''' <summary>
    ''' The label the keys write to: the answer box FormStage.TargetLabelEx.
    ''' </summary>
    Protected Overridable Function Target() As Label
        Return FormStage.TargetLabelEx
    End Function

    Private Sub FormSoftwareKey_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Font = New Font("メイリオ", 12)
        Text = "数字"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ClientSize = New Size(190, 170)

        'キーを並べる
        Dim KeyText() As String = {"7", "8", "9", "4", "5", "6", "1", "2", "3", "0", "消す", "閉じる"}
        For I As Integer = 0 To KeyText.Length - 1
            Dim Key As New Button
            Controls.Add(Key)
            With Key
                .Size = New Size(60, 40)
                .Location = New Point(5 + (I Mod 3) * 60, 5 + (I \ 3) * 40)
                .Text = KeyText(I)
            End With
            AddHandler Key.Click, AddressOf KeyClick
        Next
    End Sub

    Private Sub KeyClick(sender As Object, e As EventArgs)
        Dim Key As String = DirectCast(sender, Button).Text
        Select Case Key
            Case "消す"
                Target.Text = ""
            Case "閉じる"
                Close()
            Case Else
                Target.Text &= Key
        End Select
    End Sub
End Class
