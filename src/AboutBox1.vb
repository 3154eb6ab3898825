''' <summary>
''' バージョン情報: the program's title and version from My.Application.Info; OK closes it.
''' </summary>
Public Class AboutBox1
    Inherits Form

    Friend LblTitle As New Label
    Friend LblVersion As New Label
    Friend BtnOK As New Button

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Font = New Font("メイリオ", 10.5)
        Text = "バージョン情報"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 140)

        With LblTitle
            .AutoSize = True
            .Location = New Point(20, 20)
            .Text = My.Application.Info.Title
        End With
        With LblVersion
            .AutoSize = True
            .Location = New Point(20, 50)
            .Text = "バージョン " & My.Application.Info.Version.ToString
        End With
        With BtnOK
            .Size = New Size(90, 33)
            ' OK is placed 110 px from the right and 45 px from the bottom of the 360×140 client
            ' area set above, so it lands at (250, 95); ClientSize must be set before this line.
            .Location = New Point(ClientSize.Width - 110, ClientSize.Height - 45)
            .Text = "OK"
            ' The DialogResult sets the form's result and closes the box when it is shown as a
            ' dialog, so OK needs no Click handler; AcceptButton lets Enter do the same.
            .DialogResult = DialogResult.OK
        End With
        Controls.AddRange({LblTitle, LblVersion, BtnOK})
        AcceptButton = BtnOK
    End Sub
End Class
