' Builds the main menu window of a fraction drill. A group box lists five stage titles, each with
' a row of dot marks counting how often that stage was attempted. Clicking a title sets NowStage,
' fills the shared Question list from the matching GetQues class, hides this form and shows
' FormStage modally, then redraws the marks from ChallengeTimes. Counts are loaded at first show
' from a Shift-JIS file of "stage,count" lines; the records menu can delete that file and
' result.txt and write a fresh all-zero file, while Sound and Marutsuke follow menu check marks
' and My.Settings.
Imports System.IO
Imports System.Text
Public Class FormMain
  Private Const StageCount As Integer = 5                                 'ステージの数
  Public NowStage As Integer                                              '現在のステージ
  ''' <summary>
  ''' Declared with upper bound StageCount, so it has six slots, but only indices 0 to StageCount -
  ''' 1 are created and used.
  ''' </summary>
  Private Lbl(StageCount) As Label                                        'ステージを表示するラベル
  Private LblChallengeCount(StageCount - 1) As Label                      'チャレンジした回数のマークを表示するラベル
  Private GBox As GroupBox                                                'ステージテーブルを囲うグループボックス
  ''' <summary>
  ''' Index is the stage number minus one, so ChallengeTimes(0) holds stage 1.
  ''' </summary>
  Public ChallengeTimes(StageCount - 1) As Integer                        'チャレンジした回数
  Public Sound As Boolean = True
  Public Marutsuke As Boolean = True
  Public Question As New List(Of String)                                  '問題文および答え
  Public StageTitle() As String                                           'ステージのタイトル
  ''' <summary>
  ''' Every resize puts the window back at the position stored in My.Settings.
  ''' </summary>
  Private Sub FormMain_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    Left = My.Settings.Left
    Top = My.Settings.Top
  End Sub

  Private Sub FormMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    'ステージテーブル
    GBox = New GroupBox
    Controls.Add(GBox)
    GBox.Text = "ステージ"
    GBox.Location = New Point(25, 50)
    GBox.Font = New Font("メイリオ", 10.5)
    StageTitle = {"１．分数と整数のかけ算",
                  "２．分数と整数のかけ算(初めに約分、答は分数)",
                  "３．分数と整数のかけ算(初めに約分、答は整数)",
                  "４．分数と整数のわり算",
                  "５．分数と整数のわり算(分子と整数で約分できる)"}
    Dim I As Integer
    For I = 0 To StageCount - 1
      Lbl(I) = New Label
      With Lbl(I)
        .Parent = GBox
        .AutoSize = True
        .AutoEllipsis = True
        .Text = StageTitle(I)
        ' Titles sit 40 px apart from y = 50 (50, 90, 130, 170, 210), leaving room for a mark row
        ' under each.
        .Location = New Point(25, 50 + (I * 40))
        .Name = "Label" + I.ToString
      End With
    Next

    '項目
    For I = 0 To StageCount - 1 Step 1
      LblChallengeCount(I) = New Label
      Controls.Add(LblChallengeCount(I))
      With LblChallengeCount(I)
        .Parent = GBox
        .BringToFront()
        .AutoSize = True
        ' Marks are indented 24 px from the first title (25 + 24 = 49, the 49 used in the group
        ' box width) and placed just below their own title.
        .Location = New Point(Lbl(0).Location.X + 24, Lbl(I).Location.Y + Lbl(I).Height)
      End With
    Next

    'テーブル幅を取得するため、仮に●をステージ１に表示
    For I = 1 To 20 Step 1
      LblChallengeCount(0).Text += "●"
      LblChallengeCount(0).ForeColor = Color.DodgerBlue
      If I Mod 5 = 0 Then LblChallengeCount(0).Text += " "                'キリのいい所で２マスアケる
    Next
    Dim Width As Integer = LblChallengeCount(0).Width
    ' Height is the row pitch times the stage count plus 75 for the caption and margins: 40 * 5 +
    ' 75 = 275.
    GBox.Size = New Size(49 + Width + 25, (Lbl(1).Location.Y - Lbl(0).Location.Y) * StageCount + 75)

    'フォームサイズ
    Me.ClientSize = New Size(25 + GBox.Width + 25, GBox.Location.Y + GBox.Height + 25)
    FormBorderStyle = FormBorderStyle.FixedSingle
    ' With a fixed border and MaximumSize equal to the current size, the window cannot be
    ' enlarged.
    MaximumSize = Size

    'ステージ選択ラベル
    For I = 0 To StageCount - 1
      AddHandler Lbl(I).MouseEnter, AddressOf Label_MouseEnter
    Next

    For I = 0 To StageCount - 1
      AddHandler Lbl(I).MouseLeave, AddressOf Label_MouseLeave
    Next

    For I = 0 To StageCount - 1
      AddHandler Lbl(I).Click, AddressOf StageClick
    Next

    '効果音設定
    Sound = My.Settings.Sound
    If Sound Then
      Me.正誤音STSMI.Checked = True
    End If

    Marutsuke = My.Settings.Marutsuke
    If Marutsuke Then
      Me.丸付けMTSMI.Checked = True
    End If
  End Sub

  Private Sub FormMain_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

    ' チャレンジした回数が書かれている行を取得
    If File.Exists(Application.StartupPath + "\Parts\ChallengeTimes.txt") Then
      Dim oSR As New StreamReader(Application.StartupPath + "\Parts\ChallengeTimes.txt", Encoding.GetEncoding("shift_jis"))
      Dim AllLine As New List(Of String)
      Do Until oSR.EndOfStream = True
        AllLine.Add(oSR.ReadLine)
      Loop
      oSR.Close()
      Dim StageList As New List(Of String)
      Dim TimesList As New List(Of Integer)
      For Each item As String In AllLine
        Dim Tmp() As String
        Tmp = item.Split(","c)
        StageList.Add(Tmp(0))
        TimesList.Add(CInt(Tmp(1)))
      Next

      For Each item As String In StageList
        ' The first column is the stage number; a repeated first column always resolves to its
        ' first row.
        Dim Index As Integer = Array.IndexOf(StageList.ToArray, item)
        ' For example, the line "3,7" sets ChallengeTimes(2) to 7; stages missing from the file
        ' keep their earlier value.
        ChallengeTimes(CInt(item) - 1) = TimesList(Index)
      Next item

      ' チャレンジした回数を表示
      ChallengeTimesMark()
    End If
  End Sub

  Private Sub Label_MouseEnter(sender As Object, e As System.EventArgs)
    ' Shared by all five title labels; the sender is whichever label the pointer entered.
    With DirectCast(sender, Label)
      .Cursor = System.Windows.Forms.Cursors.Hand
      .ForeColor = Color.Blue                                             '文字色を青色にする
      Dim OldFont As Font = .Font
      .Font = New Font(.Font, FontStyle.Bold)                             '太字にする
      ' The first hover finds the group box's font, which stays in use.
      If OldFont IsNot GBox.Font Then OldFont.Dispose()
    End With
  End Sub

  Private Sub Label_MouseLeave(sender As Object, e As System.EventArgs)
    With DirectCast(sender, Label)
      .ForeColor = SystemColors.ControlText                               '黒にする
      Dim OldFont As Font = .Font
      .Font = New Font(.Font, FontStyle.Regular)                          '通常にする
      If OldFont IsNot GBox.Font Then OldFont.Dispose()
    End With
  End Sub

  Private Sub StageClick(sender As Object, e As System.EventArgs)
    With DirectCast(sender, Label)
      ' The label name decides the stage; a name outside Label0 to Label4 leaves NowStage at its
      ' previous value.
      Select Case .Name
        Case "Label0"
          NowStage = 1
        Case "Label1"
          NowStage = 2
        Case "Label2"
          NowStage = 3
        Case "Label3"
          NowStage = 4
        Case "Label4"
          NowStage = 5
      End Select
    End With

    ' Each stage has its own generator class, whose ResultQuestion replaces the shared Question
    ' list before FormStage opens.
    Select Case NowStage
      Case 1
        Dim GQ As New GetQues1
        Question = GQ.ResultQuestion
      Case 2
        Dim GQ As New GetQues2
        Question = GQ.ResultQuestion
      Case 3
        Dim GQ As New GetQues3
        Question = GQ.ResultQuestion
      Case 4
        Dim GQ As New GetQues4
        Question = GQ.ResultQuestion
      Case 5
        Dim GQ As New GetQues5
        Question = GQ.ResultQuestion
    End Select
    Me.Hide()
    With My.Forms.FormStage
      ' ShowDialog blocks until the stage form closes; disposing it afterwards makes My.Forms
      ' build a new instance next time.
      .ShowDialog()
      .Dispose()
    End With
    ' Redraws the marks after the stage form closes so any change to ChallengeTimes shows up.
    ChallengeTimesMark()
  End Sub

  Private Sub ChallengeTimesMark()

    ' 一旦全てを空にする
    Dim I As Integer
    For I = 0 To StageCount - 1
      LblChallengeCount(I).Text = ""
    Next

    ' 回数をマークに変換し、表示する
    For I = 0 To StageCount - 1
      Dim Times As Integer = ChallengeTimes(I)
      ' Caps the dots at 20; for example 23 attempts draw 20 dots in four groups and then the text
      ' "23".
      If Times > 20 Then
        Times = 20
      End If

      Dim J As Integer
      For J = 1 To Times Step 1
        LblChallengeCount(I).Text += "●"
        LblChallengeCount(I).ForeColor = Color.DodgerBlue
        If J Mod 5 = 0 Then LblChallengeCount(I).Text += " "                'キリのいい所で２マスアケる
      Next

      ' 回数が２０以上であれば数字を表示
      If Times = 20 Then
        LblChallengeCount(I).Text &= CStr(ChallengeTimes(I))
      End If
    Next
  End Sub

  Private Sub 閉じるCTSMI_Click(sender As Object, e As EventArgs)
    Me.Close()
  End Sub

  Private Sub 成績RTSMI_Click(sender As Object, e As EventArgs) Handles 成績RTSMI.Click

    ' ファイルが存在しない場合は使用しないようにする
    Dim FileName As String = Application.StartupPath + "\Parts\result.txt"
    ' The history item is enabled only when the result file exists, checked each time this menu
    ' opens.
    If File.Exists(FileName) Then
      Me.今までの成績RTSMI.Enabled = True
    Else
      Me.今までの成績RTSMI.Enabled = False
    End If

    FileName = Application.StartupPath + "\Parts\ChallengeTimes.txt"
    ' Clearing is offered only when a count file exists to clear.
    If File.Exists(FileName) Then
      Me.成績のクリアCTSMI.Enabled = True
    Else
      Me.成績のクリアCTSMI.Enabled = False
    End If
  End Sub


  Private Sub 今までの成績RTSMI_Click(sender As Object, e As EventArgs) Handles 今までの成績RTSMI.Click
    With My.Forms.FormRecord
      .StartPosition = FormStartPosition.CenterScreen
      .ShowDialog(Me)
      .Dispose()
    End With
  End Sub

  Private Sub 成績のクリアCTSMI_Click(sender As Object, e As EventArgs) Handles 成績のクリアCTSMI.Click
    With My.Forms.FormConfirm
      .StartPosition = FormStartPosition.CenterParent
      .ShowDialog(Me)
      If .DialogResult = DialogResult.Yes Then
        File.Delete(Application.StartupPath + "\Parts\result.txt")                        'ファイルを消す
        File.Delete(Application.StartupPath + "\Parts\ChallengeTimes.txt")                'ファイルを消す
        'チャレンジした回数のリセット（新たなチャレンジした回数ファイルを作る）
        Dim I As Integer
        ' Writes one line per stage, "1,0" through "5,0", in the same Shift-JIS "stage,count"
        ' layout the Shown handler reads.
        Dim NewCTff As New StreamWriter(Application.StartupPath + "\Parts\ChallengeTimes.txt", False, Encoding.GetEncoding("shift_jis"))
        For I = 0 To ChallengeTimes.Length - 1
          NewCTff.WriteLine((I + 1).ToString + ",0")                                  'ファイルにチャレンジした回数を書き込む
        Next
        NewCTff.Close()
        'チャレンジした回数を全てリセット
        ReDim ChallengeTimes(StageCount - 1)
        ChallengeTimesMark()
      End If
      .Dispose()
    End With
  End Sub

  Private Sub 操作説明MTSMI_Click(sender As Object, e As EventArgs) Handles 操作説明MTSMI.Click
    ' Process.Start opens the help page in whatever program is associated with .html files.
    Process.Start(Application.StartupPath + "\Parts\操作説明書\index.html")
  End Sub

  Private Sub バージョン情報ATSMI_Click(sender As Object, e As EventArgs) Handles バージョン情報ATSMI.Click
    With My.Forms.AboutBox1
      .ShowDialog(Me)
      .Dispose()
    End With
  End Sub

  Private Sub 正誤音STSMI_Click(sender As Object, e As EventArgs) Handles 正誤音STSMI.Click
    ' The current check mark decides the new value; the field, the saved setting and the check
    ' mark are always set together.
    If Me.正誤音STSMI.Checked Then
      Sound = False
      My.Settings.Sound = False
      Me.正誤音STSMI.Checked = False
    Else
      Sound = True
      My.Settings.Sound = True
      Me.正誤音STSMI.Checked = True
    End If
  End Sub

  Private Sub 丸付けMTSMI_Click(sender As Object, e As EventArgs) Handles 丸付けMTSMI.Click
    ' Works the same way as the sound toggle, flipping Marutsuke, its setting and the check mark
    ' as one.
    If Me.丸付けMTSMI.Checked Then
      Marutsuke = False
      My.Settings.Marutsuke = False
      Me.丸付けMTSMI.Checked = False
    Else
      Marutsuke = True
      My.Settings.Marutsuke = True
      Me.丸付けMTSMI.Checked = True
    End If
  End Sub

  Private Sub 閉じるCTSMI_Click_1(sender As Object, e As EventArgs) Handles 閉じるCTSMI.Click
    Me.Close()
  End Sub
End Class
