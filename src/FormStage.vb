' Runs one stage of fraction drills and judges each step of the working. Load copies the stage
' number and question list from FormMain, and each press of the question button lays out the next
' question as plain labels. HowToCalc supplies one expected answer string and one advice line per
' phase. Each press of the next button adds a row that starts with "=" and holds empty LabelEx
' boxes, sized from that phase's expected answer. Judge rebuilds an answer string from the box
' names and compares it with the expected one. A correct step freezes the row and marks any pair
' that can be reduced, and the last correct step of the last question records the score to files.
' The shared fields NextXL, YL, Phase and QNmbr carry the layout position and progress between
' these handlers, so the order is question, then next and judge repeated until the last phase.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class FormStage

#Region "プロパティ"
    ''' <summary>
    ''' Stage number counted from 1, as StageTitle(NowStage - 1) shows; values 1 to 5 select the
    ''' layout, the answer format and the question area size.
    ''' </summary>
    Private NowStage As Integer
    ''' <summary>
    ''' Assigned from FormMain.Question in Load; SetQuestion reads entry QNmbr - 1 as the formula
    ''' for the current question.
    ''' </summary>
    Private Question As List(Of String)
    Private Answer As New List(Of String)
    ''' <summary>
    ''' Counts from 1 for the current question; ResetStage sets it to 0, and SetQuestion increments
    ''' it before reading Question(QNmbr - 1).
    ''' </summary>
    Private QNmbr As Integer
    ''' <summary>
    ''' Set to Question.Count in Load; Judge ends the stage when QNmbr reaches this value and the
    ''' last phase is correct.
    ''' </summary>
    Private LastQuestionNmbr As Integer
    ''' <summary>
    ''' Incremented on each press of the judge button, correct or not; together with
    ''' IncorrectAnsCount it gives the final score.
    ''' </summary>
    Private AnsCount As Integer
    ''' <summary>
    ''' Incremented only on wrong judgements, so correct answers = AnsCount - IncorrectAnsCount;
    ''' with 12 judgements and 3 wrong the score is 100 * 9 \ 12 = 75.
    ''' </summary>
    Private IncorrectAnsCount As Integer
    Private History As New List(Of String)
    Private HistoryPaintData As New List(Of String)
    ''' <summary>
    ''' Drawing data for the advice pane: each string is one line of "#"-separated segments, and
    ''' each segment holds "@"-separated fields read by PicAdvice_Paint as text (0), colour marker
    ''' (2), x (3) and y (4).
    ''' </summary>
    Private AdvicePaintData As New List(Of String)
    ''' <summary>
    ''' One advice string per phase as returned by HowToCalc, indexed by Phase - 1 when the next
    ''' button is pressed.
    ''' </summary>
    Private Advice As New List(Of String)
    ''' <summary>
    ''' Advice lines revealed so far, each prefixed with its phase marker; the whole list is rebuilt
    ''' into AdvicePaintData after each addition.
    ''' </summary>
    Private ThisAdvice As New List(Of String)
    ''' <summary>
    ''' Expected answer string per phase, in the same textual format Judge builds from the boxes;
    ''' its Count becomes LastPhase.
    ''' </summary>
    Private RightAnswer As New List(Of String)
#End Region

#Region "定数"
    ''' <summary>
    ''' Single-character colour markers matched against field 2 of a paint segment; a segment with
    ''' any other marker is drawn in black.
    ''' </summary>
    Private Const Blk As String = "ð"
    Private Const Gry As String = "ñ"
    Private Const Blu As String = "ò"
    Private Const Red As String = "ó"
    Private Const Grn As String = "ô"
    Private Const Yel As String = "õ"
#End Region

#Region "パーツサイズ"
    Private NextXL As Integer '次に配置するパーツのX座標
    Private YL As Integer '次に配置するパーツのY座標
    ''' <summary>
    ''' Box widths by digit count: one digit uses WS, two digits WW and three digits WT, and FormSet
    ''' also sizes the question area in multiples of WS.
    ''' </summary>
    Public WS As Integer = 28 '七・八の幅
    Public WW As Integer = 42 '二七・二八の幅
    Public WT As Integer = 52 '三七・三八の幅
    ''' <summary>
    ''' Every number box is HS tall; fraction parts are shifted by HS \ 2 = 20 above and below the
    ''' row line YL.
    ''' </summary>
    Private HS As Integer = 40 '七・八の３高さ
    Private WA As Integer = 24 '記号の幅
    Private HA As Integer = 40 '記号の高さ
#End Region

#Region "文字種"
    ''' <summary>
    ''' NFnt draws the digits in number boxes and SFnt draws the ×, ÷ and = signs.
    ''' </summary>
    Private NFnt As New Font("メイリオ", 15) '数字の文字種指定
    Private SFnt As New Font("メイリオ", 16) '記号の文字種指定
#End Region

#Region "アドバイス欄"
    ''' <summary>
    ''' LFU and LFH are added only as padding in GetWorldHeight.
    ''' </summary>
    Private Const LFU As Single = 22 '上段描画フォントサイズ
    Private Const LFH As Single = 11 '下段描画フォントサイズ
    ''' <summary>
    ''' Advice pane height minus content height; negative only when the content overflows, and then
    ''' the most the view may shift upward.
    ''' </summary>
    Private MaxOY As Single
    ''' <summary>
    ''' Vertical drawing offset for the advice pane, between MaxOY and 0; Paint applies it only when
    ''' negative.
    ''' </summary>
    Private OY As Single
    ''' <summary>
    ''' Scratch value for the scroll bar position while a mouse wheel step is clamped.
    ''' </summary>
    Private MouseValue As Integer
#End Region

#Region "解答欄"
    ''' <summary>
    ''' 0 while only the question row is shown; each press of the next button increments it, and
    ''' Judge reads RightAnswer(Phase - 1).
    ''' </summary>
    Private Phase As Integer
    ''' <summary>
    ''' After a correct non-final step, Judge sets NextXL back to this so the next row's "=" lines
    ''' up under the current one.
    ''' </summary>
    Private EqXL As Integer '= のパーツ位置X座標
    ''' <summary>
    ''' Equals RightAnswer.Count for the current question.
    ''' </summary>
    Private LastPhase As Integer '最終段階の番号
    ''' <summary>
    ''' Public so the key pad form can reach the box that was clicked; set just before
    ''' FormSoftwareKey is shown.
    ''' </summary>
    Public TargetLabelEx As LabelEx
    ''' <summary>
    ''' Counterpart of TargetLabelEx for plain labels marked as reducible, set just before FormSK2
    ''' is shown.
    ''' </summary>
    Public TargetLabel As Label
    Private RowMovementAmount As Integer = 82 '次の行への移動量
    Private UpperMargin As Integer = 30 '問題エリアの上余白
#End Region


#Region "初期化処理"
    ''' <summary>
    ''' Stage and questions must be read before FormSet, because FormSet sizes the question area by
    ''' NowStage; ResetStage then starts the blinking prompt.
    ''' </summary>
    Private Sub FormStage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        NowStage = FormMain.NowStage
        Question = FormMain.Question
        Reset()
        Text = FormMain.StageTitle(NowStage - 1)
        FormSet()
        ResetStage()
        AcceptButton = BtnJudge
        ' The count is appended to the title only when its digits do not already appear in it;
        ' with 10 questions, a title containing "10" is left unchanged.
        LastQuestionNmbr = Question.Count
        If Text.IndexOf(LastQuestionNmbr.ToString) = -1 Then
            Text = Text & "［" & LastQuestionNmbr.ToString & " 問］"
        End If
    End Sub
#End Region

#Region "幅計算"
    ''' <summary>
    ''' Returns a pixel width for a formula by turning it into tokens S, W and T for one-, two- and
    ''' three-digit numbers and summing WS, WW, WT and WA for signs. Each fraction is first replaced
    ''' by only its longer side, because numerator and denominator are stacked. For "3/14×2" the
    ''' fraction becomes "14", then "W", the 2 becomes "S", and "W×S" gives 42 + 24 + 28 = 94.
    ''' </summary>
    Private Function fWidth(Formula As String) As Integer
        'Formula "式文字列"
        'Return 幅（幅半角１1、半角数字１０、半角数字２０、全角ー３０、半角記号ー４０、半角符号４０（方程式含む））
        Console.WriteLine("Formula=" & Formula)

        ' Esp matches any non-digit and marks where a plain numerator or denominator ends; T, W
        ' and S match three, two and one digits.
        Dim Esp As Regex = New Regex("[^\d]")
        Dim T As Regex = New Regex("[\d][\d][\d]")
        Dim W As Regex = New Regex("[\d][\d]")
        Dim S As Regex = New Regex("[\d]") '半角縦幅

        Dim Capture As String = "" '取り出し文字列
        Dim WBef As String = "" '改変後「前」
        Dim WAft As String = "" '改変後「後」
        Dim WCal As String = "" '改変計算
        Dim BracketTop As Integer = 0 '括弧範囲先頭文字位置
        Dim BracketEnd As Integer = 0 '括弧範囲末尾文字位置(終端文字の次の位置)
        Dim DenoTop As Integer = 0
        Dim DenoEnd As Integer = 0

        Dim Bef As String '変更前分子
        Dim Aft As String '変更前分母
        Dim WeBef As String '変更後分子
        Dim WeAft As String '変更後分母
        Dim WeHig As String '変更後場合比較
        Dim WeSw As Boolean
        Dim WeMaB As Match
        Dim WeMaW As Match
        Dim WeMaS As Match

        Dim Tar As String 'ターゲット文字列
        Dim Sw As Boolean
        Dim MaT As Match
        Dim MaW As Match
        Dim MaS As Match

        ' BracketEnd is both the search start and, inside the loop, the index of the "/" found;
        ' after each replacement it moves past the rewritten part so the next "/" is found to the
        ' right.
        While Formula.IndexOf("/", BracketEnd) <> -1

            BracketEnd = Formula.IndexOf("/", BracketEnd)

            ' A "]" before "/" means the bracketed form "[a×b]/[c]"; for "[3×4]/[12]" Bef is
            ' "3×4", Aft is "12", and the longer Bef becomes "S×S", worth 28 + 24 + 28 = 80.
            If Formula.Substring(BracketEnd - 1, 1) = "]" Then
                BracketTop = Formula.LastIndexOf("[", BracketEnd - 1)

                DenoEnd = Formula.IndexOf("]", BracketEnd + 1)
                Bef = Formula.Substring(BracketTop + 1, BracketEnd - BracketTop - 2)
                Aft = Formula.Substring(BracketEnd + 2, DenoEnd - BracketEnd - 2)

                WBef = Formula.Substring(0, BracketTop)
                WAft = Formula.Substring(DenoEnd + 1)

                WeHig = ""
                ' On equal lengths the denominator is kept; either side then has the same token
                ' width.
                If Bef.Length > Aft.Length Then
                    WeHig = Bef
                Else
                    WeHig = Aft
                End If
                ' Longest runs are tried first so a shorter pattern cannot consume part of a
                ' longer number; Replace changes every occurrence of the matched digits, which is
                ' harmless because equal digit strings get the same token.
                While S.IsMatch(WeHig)
                    'ここから置換
                    WeSw = True
                    If WeSw = T.IsMatch(WeHig) Then
                        WeMaB = T.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaB.Value, "T")
                    ElseIf WeSw = W.IsMatch(WeHig) Then
                        WeMaW = W.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaW.Value, "W")
                    ElseIf WeSw = S.IsMatch(WeHig) Then
                        WeMaS = S.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaS.Value, "S")
                    End If
                End While

                Formula = WBef & WeHig & WAft
                BracketEnd = (WBef & WeHig).Length
            Else
                'ターゲットの始まり
                BracketTop = BracketEnd - 1
                ' Walks left over digits to find where the numerator begins, stopping at index 0
                ' or at the first non-digit.
                While BracketTop <> 0 AndAlso Not Esp.IsMatch(Formula.Substring(BracketTop, 1))
                    BracketTop -= 1
                End While

                'ターゲットの終わり
                DenoTop = BracketEnd + 1
                While DenoTop <> Formula.Length AndAlso Not Esp.IsMatch(Formula.Substring(DenoTop, 1))
                    DenoTop += 1
                End While

                ' When the walk reached index 0, that character belongs to the numerator;
                ' otherwise the non-digit at BracketTop is kept in WBef. For "2&3/4" BracketTop
                ' stops on "&", so Bef is "3" and WBef is "2&".
                If BracketTop = 0 Then
                    Bef = Formula.Substring(0, BracketEnd - BracketTop)
                Else
                    Bef = Formula.Substring(BracketTop + 1, BracketEnd - BracketTop - 1)
                End If
                ' DenoTop stops on the first non-digit or at the end, so Aft is the digit run
                ' after "/"; for "3/14×2" it is "14".
                Aft = Formula.Substring(BracketEnd + 1, DenoTop - BracketEnd - 1)
                If BracketTop = 0 Then
                    WBef = ""
                Else
                    WBef = Formula.Substring(0, BracketTop + 1)
                End If
                WAft = Formula.Substring(DenoTop)

                WeHig = ""
                If Bef.Length > Aft.Length Then
                    WeHig = Bef
                Else
                    WeHig = Aft
                End If
                While S.IsMatch(WeHig)
                    'ここから置換
                    WeSw = True
                    If WeSw = T.IsMatch(WeHig) Then
                        WeMaB = T.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaB.Value, "T")
                    ElseIf WeSw = W.IsMatch(WeHig) Then
                        WeMaW = W.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaW.Value, "W")
                    ElseIf WeSw = S.IsMatch(WeHig) Then
                        WeMaS = S.Match(WeHig)
                        WeHig = WeHig.Replace(WeMaS.Value, "S")
                    End If
                End While

                Formula = WBef & WeHig & WAft
                BracketEnd = (WBef & WeHig).Length

            End If

        End While

        ' "&" joins the whole part of a mixed number to its fraction and has no width; "2&S"
        ' becomes "2S" and then "SS", 56 px.
        Formula = Formula.Replace("&", "")

        While S.IsMatch(Formula)
            'ここから置換
            Sw = True
            If Sw = T.IsMatch(Formula) Then
                MaT = T.Match(Formula)
                Formula = Formula.Replace(MaT.Value, "T")
            ElseIf Sw = W.IsMatch(Formula) Then
                MaW = W.Match(Formula)
                Formula = Formula.Replace(MaW.Value, "W")
            ElseIf Sw = S.IsMatch(Formula) Then
                MaS = S.Match(Formula)
                Formula = Formula.Replace(MaS.Value, "S")
            End If

        End While

        Console.WriteLine("変換=" & Formula)


        fWidth = 0
        ' Only token letters and the listed signs add width; brackets and any other characters add
        ' nothing.
        For Each c As String In Formula

            Select Case c

                Case "S"
                    fWidth = fWidth + WS

                Case "W"
                    fWidth = fWidth + WW

                Case "T"
                    fWidth = fWidth + WT

                Case "×", "÷", "= ", "+", "-"
                    fWidth = fWidth + WA
            End Select
        Next

        Console.WriteLine("式幅=" & fWidth)
        Return fWidth

    End Function
#End Region

#Region "親フォームとの位置合わせ"
    ''' <summary>
    ''' Keeps this form's top-left corner on FormMain's, including after FormSet changes ClientSize.
    ''' </summary>
    Private Sub FormStage_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Left = FormMain.Left
        Top = FormMain.Top
    End Sub
#End Region

#Region "リセット処理"

    ''' <summary>
    ''' Returns the question area and advice pane to an empty state; used by ResetStage and at the
    ''' start of each question.
    ''' </summary>
    Private Sub ResetControls()
        BtnQuestion.Enabled = True
        BtnQuestion.Select()
        BtnNext.Enabled = False
        BtnJudge.Enabled = False

        '問題画像の開放
        If PicQuestionArea.Image IsNot Nothing Then
            ' Removes the circle image shown after a finished question, so the next question's
            ' labels are not drawn under it.
            PicQuestionArea.Image = Nothing
        End If

        '問題エリア上のラベルを消す
        Dim DiscardControls As New List(Of Label)
        ' Labels are collected first and disposed afterwards, because disposing a child control
        ' removes it from PicQuestionArea.Controls while it is being enumerated.
        For Each CT As Control In PicQuestionArea.Controls
            If TypeOf CT Is Label AndAlso CT.Name IsNot LblBlink Then
                DiscardControls.Add(DirectCast(CT, Label))
            End If
        Next
        For Each CT As Label In DiscardControls
            CT.Dispose()
        Next

        'アドバイスの履歴や描画データを削除
        Advice = New List(Of String)
        ThisAdvice = New List(Of String)
        AdvicePaintData = New List(Of String)
        OY = 0
        ' A positive MaxOY means no scrolling until SetVSBAdvice recalculates it from the new
        ' content.
        MaxOY = PicAdvice.Height
        PicAdvice.Invalidate()
        VSBAdvice.Value = 0
        VSBAdvice.Enabled = False
    End Sub

    ''' <summary>
    ''' Starts the one-second blink of the prompt, which SetQuestion stops; QNmbr = 0 makes the
    ''' first question shown Question(0).
    ''' </summary>
    Public Sub ResetStage()
        ResetControls()
        Timer.Interval = 1000
        AddHandler Timer.Tick, AddressOf Timer_Tick
        Timer.Start()

        QNmbr = 0
        LblProgress.Text = ""
        Phase = 0
    End Sub

    ''' <summary>
    ''' Each tick toggles the prompt between empty and its message, so it blinks at one-second
    ''' intervals.
    ''' </summary>
    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        If LblBlink.Text <> "" Then
            LblBlink.Text = ""
        Else
            LblBlink.Text = "「問題」ボタンを" & vbCrLf & "クリックしてください。"
        End If
    End Sub

#End Region

#Region "フォームパーツ設定"
    ''' <summary>
    ''' Lays the form out from fixed margins: a row of three buttons, the question area below it,
    ''' the progress label over its top-right corner, the advice pane to its right at the same
    ''' height with the scroll bar inside its right edge, and a client size that wraps them with the
    ''' same margins.
    ''' </summary>
    Private Sub FormSet()

        Dim LeftMargin As Integer = 25
        Dim TopMargin As Integer = 25

        'ボタン
        Dim BtnSize = New Size(90, 33)
        BtnQuestion.Size = BtnSize
        BtnNext.Size = BtnSize
        BtnJudge.Size = BtnSize

        BtnQuestion.Location = New Point(LeftMargin, TopMargin)
        BtnNext.Location = New Point(BtnQuestion.Location.X + BtnQuestion.Width + 20, BtnQuestion.Location.Y)
        BtnJudge.Location = New Point(BtnNext.Location.X + BtnNext.Width + 20, BtnNext.Location.Y)

        '問題エリア
        Dim QWidth As Integer
        Dim QHeight As Integer
        ' Stage 2 gives 28 * 10 = 280 wide and 30 * 2 + 82 * 3 = 306 high; stage 3 uses 3.5 rows,
        ' 60 + 287 = 347 high. A stage outside 1 to 5 leaves both sizes at 0.
        Select Case NowStage
            Case 1, 4
                QWidth = WS * 9
                QHeight = UpperMargin * 2 + RowMovementAmount * 2
            Case 2
                QWidth = WS * 10
                QHeight = UpperMargin * 2 + RowMovementAmount * 3
            Case 3
                QWidth = WS * 11
                QHeight = CInt(UpperMargin * 2 + RowMovementAmount * 3.5)
            Case 5
                QWidth = WS * 11
                QHeight = UpperMargin * 2 + RowMovementAmount * 3
        End Select

        PicQuestionArea.BackColor = SystemColors.Window
        PicQuestionArea.Location = New Point(BtnQuestion.Location.X, BtnQuestion.Location.Y + BtnQuestion.Height + 24)
        PicQuestionArea.Size = New Size(QWidth, QHeight)
        PicQuestionArea.BorderStyle = BorderStyle.FixedSingle

        LblProgress.AutoSize = False
        LblProgress.Size = New Size(40, 16)
        LblProgress.Location = New Point(PicQuestionArea.Location.X + PicQuestionArea.Width - LblProgress.Width, PicQuestionArea.Location.Y - LblProgress.Height)
        LblProgress.BringToFront()

        'アドバイス描画エリア
        LblAdvice.Location = New Point(PicQuestionArea.Location.X + PicQuestionArea.Width + 10, PicQuestionArea.Location.Y - LblAdvice.Height)
        PicAdvice.Location = New Point(LblAdvice.Location.X, LblAdvice.Location.Y + LblAdvice.Height)
        PicAdvice.Size = New Size(400, PicQuestionArea.Height)
        PicAdvice.BackColor = SystemColors.Window
        PicAdvice.BorderStyle = BorderStyle.FixedSingle

        ' The scroll bar is inset 1 px from the pane's border on the top, bottom and right.
        VSBAdvice.Location = New Point(PicAdvice.Location.X + PicAdvice.Width - VSBAdvice.Width - 1, PicAdvice.Location.Y + 1)
        VSBAdvice.Size = New Size(VSBAdvice.Width, PicAdvice.Height - 2)
        VSBAdvice.Enabled = False

        ' Width and height end one margin past the advice pane, so the pane's right and bottom
        ' edges decide the window size.
        Me.ClientSize = New Size(PicAdvice.Location.X + PicAdvice.Width + LeftMargin, PicAdvice.Location.Y + PicAdvice.Height + TopMargin)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle

        With LblBlink
            .AutoSize = False
            .Width = 190
            .Height = 50
            .Font = New Font("メイリオ", 12)
            .Text = "「問題」ボタンを" & vbCrLf & "クリックしてください。"
            .BackColor = SystemColors.Window
            .ForeColor = Color.Blue
            .Location = New Point(PicQuestionArea.Location.X + 10, PicQuestionArea.Location.Y + 20)
        End With

    End Sub
#End Region

#Region "ラベルがクリックされた時の処理"
    ''' <summary>
    ''' Attached by BtnNext_Click to each editable box; it records the box in TargetLabelEx and
    ''' opens the key pad modally just to the right of it.
    ''' </summary>
    Private Sub LblExMouseClick(sender As Object, e As MouseEventArgs)
        Dim Lbl As LabelEx = DirectCast(sender, LabelEx)
        TargetLabelEx = Lbl
        With FormSoftwareKey
            Dim LblLocation = Me.PointToScreen(Lbl.Location)
            .StartPosition = FormStartPosition.Manual
            ' The label's location is relative to PicQuestionArea, so the area's own offset is
            ' added to the converted point to place the dialog beside the box.
            .Left = PicQuestionArea.Location.X + LblLocation.X + Lbl.Width
            .Top = PicQuestionArea.Location.Y + LblLocation.Y + 1
            .ShowDialog()
            ' Disposing after ShowDialog returns makes the next use of the default form instance
            ' create a fresh one.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Same as LblExMouseClick, but for frozen labels tagged "CanBeReduced"; the clicked label goes
    ''' to TargetLabel and FormSK2 opens beside it.
    ''' </summary>
    Private Sub LblMouseClick(sender As Object, e As MouseEventArgs)
        Dim Lbl As Label = DirectCast(sender, Label)
        TargetLabel = Lbl

        With FormSK2
            Dim LblLocation = Me.PointToScreen(Lbl.Location)
            .StartPosition = FormStartPosition.Manual
            .Left = PicQuestionArea.Location.X + LblLocation.X + Lbl.Width
            .Top = PicQuestionArea.Location.Y + LblLocation.Y + 1
            .ShowDialog()
            .Dispose()
        End With
    End Sub
#End Region

#Region "イベント処理"
#Region "問題の表示処理"
    ''' <summary>
    ''' Advances to the next question and draws it. HowToCalc supplies the advice lines and the
    ''' expected answer per phase, and LastPhase is the number of answers. Stages 1 to 3 use
    ''' "fraction×integer" and stages 4 and 5 "fraction÷integer". The drawn LabelEx boxes are then
    ''' turned into plain labels, so the question row cannot be edited.
    ''' </summary>
    Private Sub SetQuestion(sender As Object, e As EventArgs) Handles BtnQuestion.Click

        QNmbr += 1
        Phase = 0

        LblBlink.Visible = False
        Timer.Stop()

        ' ResetControls re-enables the question button, so it is disabled again below until the
        ' last phase of this question is judged correct.
        ResetControls()

        BtnQuestion.Enabled = False
        BtnNext.Enabled = True
        BtnNext.Select()

        Dim Formula As String = Question(QNmbr - 1)
        Dim Calc As New HowToCalc(Formula)

        Advice = Calc.ResultAdvice()
        RightAnswer = Calc.ResultRightAnswer()
        LastPhase = RightAnswer.Count
        ' Each question starts at x = 10 and y = UpperMargin, the first row; Judge moves YL down
        ' by RowMovementAmount for each further row.
        NextXL = 10
        YL = UpperMargin

        LblProgress.Text = QNmbr.ToString & "問目"

        Select Case NowStage
            Case 1, 2, 3
                SetFractionMultInteger(Formula, YL)
            Case 4, 5
                SetFractionDivInteger(Formula, YL)
        End Select

        DiscardLabelEx()

    End Sub
#End Region

#Region "ボタン「次に進む」が押された時のイベント処理"
    ''' <summary>
    ''' Adds the next working row. It borders the labels marked reducible in the last judgement,
    ''' places an "=" and lays out boxes shaped like RightAnswer(Phase - 1). It then empties the
    ''' boxes, so the expected answer fixes only the number and width of the boxes, and shows the
    ''' next advice line.
    ''' </summary>
    Private Sub BtnNext_Click(sender As Object, e As EventArgs) Handles BtnNext.Click

        Dim Labels As New List(Of LabelEx)
        Dim TextLabels As New List(Of Label)

        '約分できるパーツに枠を付ける
        For Each ct As Control In PicQuestionArea.Controls
            If TypeOf ct Is Label AndAlso DirectCast(ct, Label).Tag Is "CanBeReduced" Then
                DirectCast(ct, Label).BorderStyle = BorderStyle.FixedSingle
            End If
        Next

        Phase += 1
        BtnNext.Enabled = False
        BtnJudge.Enabled = True
        BtnJudge.Select()

        '=を作って配置
        Dim Eq As New Label
        PicQuestionArea.Controls.Add(Eq)
        '='の位置記録
        EqXL = NextXL

        With Eq
            .AutoSize = False
            .Size = New Size(WA, HA)
            .Location = New Point(NextXL + 1, YL)
            ' The "=" label is placed behind any control it overlaps.
            .SendToBack()
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt
            .Text = "="
            .Tag = "Equal"
        End With
        ' The row continues 2 px after the "=".
        NextXL += (WA + 2)

        Dim Formula As String = RightAnswer(Phase - 1)

        '表示指定
        Select Case NowStage
            Case 1
                Select Case Phase
                    Case 1
                        SetMultNumeOverDeno(Formula, YL)
                    Case 2
                        SetFraction(Formula, YL, "")
                End Select

            Case 2
                Select Case Phase
                    Case 1
                        SetMultNumeOverDeno(Formula, YL)
                    Case 2
                        SetMultNumeOverDeno(Formula, YL)
                    Case 3
                        SetFraction(Formula, YL, "")
                End Select


            Case 3
                Select Case Phase
                    Case 1
                        SetMultNumeOverDeno(Formula, YL)
                    Case 2
                        SetMultNumeOverDeno(Formula, YL)
                    Case 3, 4
                        SetFraction(Formula, YL, "")
                End Select


            Case 4, 5
                Select Case Phase
                    Case 1
                        SetNumeOverMultDeno(Formula, YL)
                    Case 2, 3
                        If Phase = LastPhase Then
                            SetFraction(Formula, YL, "")
                        Else
                            SetNumeOverMultDeno(Formula, YL)
                        End If
                End Select

        End Select

        ' After DiscardLabelEx, the only LabelEx controls left are the boxes just added, so only
        ' the current row gets the key pad handler.
        For Each Ct As Control In PicQuestionArea.Controls
            If TypeOf Ct Is LabelEx Then
                Labels.Add(DirectCast(Ct, LabelEx))
            End If
        Next

        For Each Lbl As LabelEx In Labels
            AddHandler Lbl.MouseClick, AddressOf LblExMouseClick
        Next

        For Each ct As Control In PicQuestionArea.Controls
            If TypeOf ct Is Label Then
                TextLabels.Add(DirectCast(ct, Label))
            End If
        Next

        ' Labels marked reducible get a handler that opens FormSK2; DiscardLabelEx removes it when
        ' the row is frozen again.
        For Each Label As Label In TextLabels
            If Label.Tag Is "CanBeReduced" Then
                AddHandler Label.MouseClick, AddressOf LblMouseClick
            End If
        Next

        ' Clearing the text leaves boxes that keep their digit-count widths but show nothing, for
        ' the user to fill in.
        For Each Lbl As LabelEx In Labels
            Lbl.Text = ""
        Next

        'アドバイス描画データ用変数
        ' 9312 is U+2460, a circled digit one. Phase 1 gets ①, phase 2 gets ②, and so on.
        Dim Marker As String = ChrW(9312 + Phase - 1) '行頭の文字
        ThisAdvice.Add(Marker & Advice(Phase - 1))
        ' The whole advice list is rebuilt into paint data each time, then SetVSBAdvice scrolls to
        ' the bottom if the content no longer fits.
        Dim ts As New FractionOnlyBuildPaintData(ThisAdvice)
        AdvicePaintData = ts.Result()
        PicAdvice.Invalidate()
        SetVSBAdvice()

    End Sub
#End Region

#Region "ボタン「答あわせ」が押された時のイベント処理"
    ''' <summary>
    ''' Checks the current row. The answer string is built from the box names in the format of
    ''' RightAnswer: "[a×b]/[c]" for a product over a denominator, "[n]/[a×b]" for a numerator over
    ''' a product and "n/d" for a plain fraction. A correct last phase ends the question and
    ''' possibly the stage; a correct earlier phase freezes the row and moves down; a wrong answer
    ''' only counts.
    ''' </summary>
    Private Sub Judge(sender As Object, e As EventArgs) Handles BtnJudge.Click

        AnsCount += 1

        BtnJudge.Enabled = False
        ' The question button stays disabled until the last phase is correct, so a new question
        ' cannot start partway through.
        BtnQuestion.Enabled = False

        Dim Good As New System.Media.SoundPlayer(Application.StartupPath & "\Parts\good.wav")
        Dim Bad As New System.Media.SoundPlayer(Application.StartupPath & "\Parts\bad.wav")
        Dim Marutsuke As New System.Media.SoundPlayer(Application.StartupPath & "\Parts\maru.wav")

        Dim Answer As String = ""
        Dim Labels As New List(Of LabelEx)
        For Each ct As Control In PicQuestionArea.Controls
            If TypeOf ct Is LabelEx Then
                Labels.Add(DirectCast(ct, LabelEx))
            End If
        Next

        Select Case NowStage


            Case 1
                Select Case Phase
                    Case 1
                        Dim NumeA As String = ""
                        Dim NumeB As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "NumeA" Then
                                NumeA = Lbl.Text
                            ElseIf Lbl.Name Is "NumeB" Then
                                NumeB = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        ' Boxes NumeA "3", NumeB "4" and Deno "12" give "[3×4]/[12]"; a box the
                        ' user left empty contributes an empty string.
                        Answer = "[" & NumeA & "×" & NumeB & "]/[" & Deno & "]"

                    Case 2
                        Dim Nume As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "Nume" Then
                                Nume = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        ' Only Nume and Deno are read for a plain fraction, so the answer string
                        ' has the form "n/d".
                        Answer = Nume & "/" & Deno
                End Select


            Case 2
                Select Case Phase
                    Case 1
                        Dim NumeA As String = ""
                        Dim NumeB As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "NumeA" Then
                                NumeA = Lbl.Text
                            ElseIf Lbl.Name Is "NumeB" Then
                                NumeB = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        Answer = "[" & NumeA & "×" & NumeB & "]/[" & Deno & "]"

                    Case 2
                        Dim NumeA As String = ""
                        Dim NumeB As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "NumeA" Then
                                NumeA = Lbl.Text
                            ElseIf Lbl.Name Is "NumeB" Then
                                NumeB = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        Answer = "[" & NumeA & "×" & NumeB & "]/[" & Deno & "]"

                    Case 3
                        Dim Nume As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "Nume" Then
                                Nume = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        Answer = Nume & "/" & Deno
                End Select


            Case 3
                Select Case Phase
                    Case 1, 2
                        Dim NumeA As String = ""
                        Dim NumeB As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "NumeA" Then
                                NumeA = Lbl.Text
                            ElseIf Lbl.Name Is "NumeB" Then
                                NumeB = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        Answer = "[" & NumeA & "×" & NumeB & "]/[" & Deno & "]"

                    Case 3
                        Dim Nume As String = ""
                        Dim Deno As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "Nume" Then
                                Nume = Lbl.Text
                            ElseIf Lbl.Name Is "Deno" Then
                                Deno = Lbl.Text
                            End If
                        Next
                        Answer = Nume & "/" & Deno

                    Case 4
                        ' Reads whichever LabelEx comes first in the controls collection, so this
                        ' phase expects a single box, as SetFraction leaves for an integer-only
                        ' answer after disposing the empty numerator and denominator.
                        Answer = Labels(0).Text
                End Select


            Case 4, 5
                Select Case Phase
                    Case 1
                        Dim Nume As String = ""
                        Dim DenoA As String = ""
                        Dim DenoB As String = ""
                        For Each Lbl As LabelEx In Labels
                            If Lbl.Name Is "Nume" Then
                                Nume = Lbl.Text
                            ElseIf Lbl.Name Is "DenoA" Then
                                DenoA = Lbl.Text
                            ElseIf Lbl.Name Is "DenoB" Then
                                DenoB = Lbl.Text
                            End If
                        Next
                        Answer = "[" & Nume & "]/[" & DenoA & "×" & DenoB & "]"
                    Case 2, 3
                        If Phase = LastPhase Then
                            Dim Nume As String = ""
                            Dim Deno As String = ""
                            For Each Lbl As LabelEx In Labels
                                If Lbl.Name Is "Nume" Then
                                    Nume = Lbl.Text
                                ElseIf Lbl.Name Is "Deno" Then
                                    Deno = Lbl.Text
                                End If
                            Next
                            Answer = Nume & "/" & Deno
                        Else
                            Dim Nume As String = ""
                            Dim DenoA As String = ""
                            Dim DenoB As String = ""
                            For Each Lbl As LabelEx In Labels
                                If Lbl.Name Is "Nume" Then
                                    Nume = Lbl.Text
                                ElseIf Lbl.Name Is "DenoA" Then
                                    DenoA = Lbl.Text
                                ElseIf Lbl.Name Is "DenoB" Then
                                    DenoB = Lbl.Text
                                End If
                            Next
                            Answer = "[" & Nume & "]/[" & DenoA & "×" & DenoB & "]"

                        End If
                End Select

        End Select

        ' Plain string equality, so the digits and the exact bracket and sign layout must match
        ' the expected answer.
        If Answer = RightAnswer(Phase - 1) Then

            If FormMain.Sound Then
                Good.Play()
                Good.Dispose()
            End If

            If Phase = LastPhase Then

                ' Freezes the final row into plain labels before the question button is re-enabled
                ' for the next question.
                DiscardLabelEx()
                BtnQuestion.Enabled = True
                BtnQuestion.Select()

                ' Makes label backgrounds transparent, so the circle image set below shows around
                ' them.
                For Each ct As Control In PicQuestionArea.Controls
                    If TypeOf ct Is Label Then
                        DirectCast(ct, Label).BackColor = Color.Transparent
                    End If
                Next

                If FormMain.Marutsuke Then
                    ' Waits 800 ms before showing the circle image and playing its sound.
                    Threading.Thread.Sleep(800)
                    PicQuestionArea.SizeMode = PictureBoxSizeMode.Zoom
                    PicQuestionArea.Image = Image.FromFile(Application.StartupPath & "/Parts/maru.jpg")
                    Marutsuke.Play()
                    Marutsuke.Dispose()
                End If

                ' End of stage: the score is a whole percent of correct judgements, so 9 correct
                ' of 12 gives 900 \ 12 = 75.
                If QNmbr = LastQuestionNmbr AndAlso Phase = LastPhase Then

                    Dim percent As Integer = 100 * (AnsCount - IncorrectAnsCount) \ AnsCount
                    Dim Nmbr As Integer = AnsCount - IncorrectAnsCount

                    'チャレンジ回数記録
                    Dim sw As New StreamWriter(Application.StartupPath & "\Parts\result.txt", True, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.WriteLine(NowStage.ToString & "," & Nmbr.ToString & "," & AnsCount.ToString)
                    sw.Close()

                    With FormTryOrNot
                        If percent = 100 Then
                            .LblMsg.Text = "終わりだよ。 " & percent & " 点です。" & vbCrLf & "頑張ったね。" & vbCrLf & "もう一度 やりますか？"
                        Else
                            .LblMsg.Text = "終わりだよ。 " & percent & " 点です。" & vbCrLf & "もう少し 頑張ろうね。" & vbCrLf & "もう一度 やりますか？"
                        End If
                        .StartPosition = FormStartPosition.Manual
                        .ControlBox = False
                        .Size = New Size(315, 200)
                        .StartPosition = FormStartPosition.CenterParent
                        .ShowDialog(Me)

                        ' The stage's challenge count is increased and the whole file is rewritten
                        ' as lines "number,count", numbered from 1.
                        FormMain.ChallengeTimes(NowStage - 1) += 1
                        sw = New StreamWriter(Application.StartupPath & "\Parts\ChallengeTimes.txt", False, System.Text.Encoding.GetEncoding("shift_jis"))

                        For i = 0 To FormMain.ChallengeTimes.Length - 1
                            sw.WriteLine((i + 1).ToString & "," & FormMain.ChallengeTimes(i).ToString)
                        Next
                        sw.Close()

                        If .DialogResult = DialogResult.Yes Then
                            Me.Close()
                            FormMain.Show()
                        Else
                            ' Mono does not close the main form while this dialog is up, so this closes
                            ' first and the main form once the dialog has returned.
                            Me.Close()
                            FormMain.BeginInvoke(New MethodInvoker(AddressOf FormMain.Close))
                        End If

                    End With

                End If

            Else

                ' Freezes the correct row and then marks a numerator and denominator pair that
                ' still shares a factor, for the next press of the next button to border.
                DiscardLabelEx()
                PutReductionMarks(Answer)
                BtnJudge.Enabled = False
                BtnNext.Enabled = True
                BtnNext.Select()
                ' Returns NextXL to the "=" position and moves YL one row down, so the next "="
                ' sits under this one.
                NextXL = EqXL
                YL += RowMovementAmount

            End If

        Else

            If FormMain.Sound Then
                Bad.Play()
                Bad.Dispose()
            End If
            ' The boxes keep what the user typed, and the judge button is re-enabled so the entry
            ' can be corrected.
            IncorrectAnsCount += 1
            BtnJudge.Enabled = True


        End If

    End Sub
#End Region

#Region "アドバイス描画"
    ''' <summary>
    ''' Draws each segment of AdvicePaintData at x = 10 + field3 * 1.2 and y = field4 * 1.2, since
    ''' Mag is the font size 12 divided by 10; field 3 = 50 gives x = 70. A negative OY shifts the
    ''' whole drawing up to show scrolled content.
    ''' </summary>
    Private Sub PicAdvice_Paint(sender As Object, e As PaintEventArgs) Handles PicAdvice.Paint

        ' With no paint data the pane is only cleared, so the field parsing below never sees an
        ' empty list.
        If AdvicePaintData.Count = 0 Then
            e.Graphics.Clear(SystemColors.Window)
            Exit Sub
        End If

        If OY < 0 Then
            e.Graphics.TranslateTransform(0, OY)
        End If

        Dim LeftMargin As Single = 10

        e.Graphics.Clear(SystemColors.Window)

        Dim FontSize As Single = 12
        Dim rX As Single 'X座標 Right
        Dim rY As Single 'Y座標 Upper
        Dim Mag As Single = FontSize / 10 '倍率

        Dim f As New Font("メイリオ", FontSize)

        For Each r As String In AdvicePaintData

            Dim s() As String = r.Split(New Char() {"#"c})
            For Each t As String In s
                Dim u() As String = t.Split(New Char() {"@"c})
                '色

                Dim Brush As Brush = Brushes.Black
                ' Field 2 selects the brush; an unknown marker keeps the default black.
                Select Case u(2)
                    Case Blk
                        Brush = Brushes.Black
                    Case Gry
                        Brush = Brushes.Gray
                    Case Blu
                        Brush = Brushes.Blue
                    Case Red
                        Brush = Brushes.Crimson
                    Case Grn
                        Brush = Brushes.Green
                    Case Yel
                        Brush = Brushes.Yellow
                End Select

                rX = LeftMargin + CSng(u(3)) * Mag
                rY = CSng(u(4)) * Mag

                e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                e.Graphics.DrawString(u(0), f, Brush, rX, rY)

            Next

        Next
        f.Dispose()

    End Sub

    ''' <summary>
    ''' Estimates content height from the y field of the last segment of the last line plus LFH, LFU
    ''' and 10, times 1.3; y = 200 gives (200 + 11 + 22 + 10) * 1.3 = 315.9. Data must not be empty,
    ''' since Last throws on an empty list.
    ''' </summary>
    Private Function GetWorldHeight(Data As List(Of String)) As Single

        Dim s() As String = Data.Last.Split(New Char() {"#"c})
        Dim t() As String = s.Last.Split(New Char() {"@"c})
        Return (CSng(t(4)) + LFH + LFU + 10) * 1.3F

    End Function

    ''' <summary>
    ''' When content is taller than the pane, MaxOY becomes negative, and the view jumps to the
    ''' bottom (OY = MaxOY, bar at Maximum) so the newest advice is visible; a pane 306 high with
    ''' content 315.9 gives MaxOY = -9.9.
    ''' </summary>
    Private Sub SetVSBAdvice()
        MaxOY = PicAdvice.Height - GetWorldHeight(AdvicePaintData)
        If MaxOY < 0 Then
            OY = MaxOY
            VSBAdvice.Enabled = True
            VSBAdvice.Value = VSBAdvice.Maximum
            PicAdvice.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Moves the bar by 5 per wheel notch, clamped to its range, then maps it linearly to OY, so
    ''' Value 0 shows the top and Maximum shows the bottom.
    ''' </summary>
    Private Sub PicAdvice_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicAdvice.MouseWheel
        If Not VSBAdvice.Enabled Then
            Exit Sub
        End If
        MouseValue = VSBAdvice.Value
        'スクロールホイールを奥へ
        If e.Delta > 0 Then
            MouseValue -= 5
            'スクロールホイールを手前
        Else
            MouseValue += 5
        End If
        If MouseValue >= VSBAdvice.Maximum Then
            MouseValue = VSBAdvice.Maximum
        End If
        If MouseValue <= VSBAdvice.Minimum Then
            MouseValue = VSBAdvice.Minimum
        End If
        VSBAdvice.Value = MouseValue
        ' With Maximum 100, Value 50 and MaxOY -40, OY is 50 * -40 / 100 = -20, halfway down.
        OY = VSBAdvice.Value * MaxOY / VSBAdvice.Maximum
        PicAdvice.Invalidate()

    End Sub

    ''' <summary>
    ''' Uses the same linear mapping as the wheel handler, so both inputs give the same offset for
    ''' the same bar value.
    ''' </summary>
    Private Sub VSBAdvice_Scroll(sender As Object, e As ScrollEventArgs) Handles VSBAdvice.Scroll
        OY = VSBAdvice.Value * MaxOY / VSBAdvice.Maximum
        PicAdvice.Invalidate()
    End Sub
#End Region

#End Region

#Region "後処理"

    ''' <summary>
    ''' Whenever this form closes, including both exits after the last question, the main form is
    ''' shown again.
    ''' </summary>
    Private Sub FormStage_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        With FormMain
            .Show()
        End With
    End Sub

#End Region

#Region "自作プロシージャ"

    ''' <summary>
    ''' LabelExから Labelへ変換
    ''' </summary>
    Private Sub DiscardLabelEx()

        'ラベルの枠を消す
        For Each Ct As Control In PicQuestionArea.Controls
            ' Labels frozen in earlier rows other than bars, signs and "=" are tagged "Useless",
            ' so PutReductionMarks skips them; this also removes the borders and click handlers of
            ' labels marked reducible in the last step.
            If TypeOf Ct Is Label AndAlso TryCast(Ct, LabelEx) Is Nothing Then
                Dim Lbl As Label = DirectCast(Ct, Label)
                If Lbl.Tag IsNot "Line" AndAlso Lbl.Tag IsNot "Sign" AndAlso Lbl.Tag IsNot "Equal" Then
                    Lbl.Tag = "Useless"
                    Lbl.BorderStyle = BorderStyle.None
                    RemoveHandler Lbl.MouseClick, AddressOf LblMouseClick
                End If
            End If
        Next

        ' Both lists are filled before anything is added or disposed, because these changes alter
        ' PicQuestionArea.Controls during enumeration.
        Dim labels As New List(Of LabelEx)
        For Each Ct As Control In PicQuestionArea.Controls
            If TypeOf Ct Is LabelEx Then
                labels.Add(DirectCast(Ct, LabelEx))
            End If
        Next

        Dim Labels2 As New List(Of Label)
        For Each Ct As Control In PicQuestionArea.Controls
            If TypeOf Ct Is Label Then
                Labels2.Add(DirectCast(Ct, Label))
            End If
        Next

        ' Each editable box is replaced by a plain label with the same name, place, size, text and
        ' tag; keeping the name lets PutReductionMarks find the parts by name.
        For Each Lbl In labels
            Dim lb As New Label '表示領域
            PicQuestionArea.Controls.Add(lb)

            With lb
                .Name = Lbl.Name
                .AutoSize = False
                .BorderStyle = BorderStyle.None
                .Location = Lbl.Location
                .Size = Lbl.Size
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt
                .Text = Lbl.Text
                .Tag = Lbl.Tag
            End With
        Next

        For Each Lbl As LabelEx In labels
            Lbl.Dispose()
        Next

        ' Labels2 was taken before the copies were added; bordered labels in it, which include the
        ' fraction bars, are brought to the front so the copies do not cover them.
        For Each Lbl As Label In Labels2
            If Lbl.BorderStyle = BorderStyle.FixedSingle Then
                Lbl.BringToFront()
            End If
        Next

    End Sub

    ''' <summary>
    ''' 削除対象のLabel.Tagを"CanBeReduced"にする
    ''' </summary>
    ''' <param name="Formula">演算結果式</param>
    Private Sub PutReductionMarks(Formula As String)

        ' DiscardLabelEx has just marked the earlier rows "Useless", so only the row just settled
        ' is tagged, though earlier rows hold labels of the same names.
        Dim Labels As New List(Of Label)
        For Each Ct As Control In PicQuestionArea.Controls
            If TypeOf Ct Is Label AndAlso Ct.Tag IsNot "Useless" Then
                Labels.Add(DirectCast(Ct, Label))
            End If
        Next

        ' Only the two product forms are checked; a plain "n/d" answer matches neither and marks
        ' nothing.
        Dim rgxFrac As New Regex("^\[\d+×\d+\]/\[\d+\]$")
        Dim rgxFrac2 As New Regex("^\[\d+\]/\[\d+×\d+\]$")

        If rgxFrac.IsMatch(Formula) Then

            Dim s() As String = Formula.Split("/"c)
            ' Substring(1, Length - 2) strips the outer brackets, so "[4×3]" becomes "4×3" and
            ' "[6]" becomes "6".
            s(0) = s(0).Substring(1, s(0).Length - 2)
            s(1) = s(1).Substring(1, s(1).Length - 2)
            Dim Deno As Integer = CInt(s(1))
            s = s(0).Split("×"c)
            Dim NumeA As Integer = CInt(s(0))
            Dim NumeB As Integer = CInt(s(1))

            ' The first factor is tried first, and the second only when the first shares no
            ' factor; "[4×3]/[6]" marks NumeA and Deno, since GCD(4, 6) = 2, and "[3×5]/[10]"
            ' marks NumeB and Deno.
            If GCD(NumeA, Deno) <> 1 Then
                For Each Lbl As Label In Labels
                    If Lbl.Name Is "NumeA" Then Lbl.Tag = "CanBeReduced"
                    If Lbl.Name Is "Deno" Then Lbl.Tag = "CanBeReduced"
                Next
            ElseIf GCD(NumeB, Deno) <> 1 Then
                For Each Lbl As Label In Labels
                    If Lbl.Name Is "NumeB" Then
                        Lbl.Tag = "CanBeReduced"
                        Console.WriteLine("lbl.tagNumeB" & Lbl.Tag)
                    End If
                    If Lbl.Name Is "Deno" Then Lbl.Tag = "CanBeReduced"
                Next
            End If

        ElseIf rgxFrac2.IsMatch(Formula) Then

            Dim s() As String = Formula.Split("/"c)
            s(0) = s(0).Substring(1, s(0).Length - 2)
            s(1) = s(1).Substring(1, s(1).Length - 2)
            Dim Nume As Integer = CInt(s(0))
            s = s(1).Split("×"c)
            Dim DenoA As Integer = CInt(s(0))
            Dim DenoB As Integer = CInt(s(1))

            ' Same rule for a product in the denominator; "[6]/[2×9]" marks Nume and DenoA, since
            ' GCD(6, 2) = 2.
            If GCD(Nume, DenoA) <> 1 Then
                For Each Lbl As Label In Labels
                    If Lbl.Name Is "Nume" Then Lbl.Tag = "CanBeReduced"
                    If Lbl.Name Is "DenoA" Then Lbl.Tag = "CanBeReduced"
                Next
            ElseIf GCD(Nume, DenoB) <> 1 Then
                For Each Lbl As Label In Labels
                    If Lbl.Name Is "Nume" Then Lbl.Tag = "CanBeReduced"
                    If Lbl.Name Is "DenoB" Then Lbl.Tag = "CanBeReduced"
                Next
            End If

        End If

    End Sub

#End Region

#Region "分数×整数の設定処理"
    ''' <summary>
    ''' Draws a question of the form "fraction×integer", such as "2/3×4": SetFraction with suffix
    ''' "A" names the parts NumeA and DenoA, then a 10 px gap, the × sign and one integer box named
    ''' IntegerA, sized by its digit count.
    ''' </summary>
    Private Sub SetFractionMultInteger(Formula As String, YL As Integer)
        Dim q As String() = Formula.Split("×"c)
        Dim Bunsuu As String = q(0)
        ' CInt then CStr drops any leading zeros, so the box width follows the digits of the
        ' integer value.
        Dim Seisuu As Integer = CInt(q(1))

        '分数パラメータセット
        SetFraction(Bunsuu, YL, "A")

        '記号「×」設定
        Dim KigouA As New Label
        PicQuestionArea.Controls.Add(KigouA)
        Dim Margin = 10
        Dim Txb As LabelEx

        NextXL += Margin
        With KigouA
            .AutoSize = False
            .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA)
            .Font = SFnt
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×"
            .Tag = "Sign"
        End With
        NextXL += WA

        '整数のテキストボックス配置
        Txb = New LabelEx
        PicQuestionArea.Controls.Add(Txb)
        With Txb
            .AutoSize = False
            .Location = New Point(NextXL, YL)
            Select Case CStr(Seisuu).Length
                Case 1
                    .Size = New Size(WS, HS)
                Case 2
                    .Size = New Size(WW, HS)
                Case 3
                    .Size = New Size(WT, HS)
            End Select
            .CustomBorderColor = Color.Cyan
            .Font = NFnt
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = CStr(Seisuu)
            .Tag = "IntegerA"
            .Name = "IntegerA"
        End With

        ' Advances NextXL by the same width the box was given, so content after it starts at its
        ' right edge.
        Select Case CStr(Seisuu).Length
            Case 1
                NextXL += WS
            Case 2
                NextXL += WW
            Case 3
                NextXL += WT
        End Select

    End Sub

#End Region

#Region "分子が分数かつ分母が分数の積となっている分数の設定処理"
    ''' <summary>
    ''' Draws "[a×b]/[c]" as a numerator product on the upper half row and the denominator centred
    ''' beneath it. For a = "2", b = "4" and c = "15" the numerator spans 28 + 24 + 28 = 80, the
    ''' 42-wide denominator is offset by (80 - 42) \ 2 = 19, and the bar is 80 wide.
    ''' </summary>
    Private Sub SetMultNumeOverDeno(Formula As String, YL As Integer)

        Dim f As String() = Formula.Split("/"c)
        Dim Nume As String = f(0)
        Nume = Nume.Replace("[", "")
        Nume = Nume.Replace("]", "")
        Dim Deno As String = f(1)
        Deno = Deno.Replace("[", "")
        Deno = Deno.Replace("]", "")
        f = Nume.Split("×"c)
        Dim NumeA As String = f(0)
        Dim NumeB As String = f(1)

        '分数表示用パーツ設定：分子分数・積・分母の３個＋分数の棒
        Dim Txb(2) As LabelEx

        ' Boxes are added first and given common settings, then positioned one at a time as NextXL
        ' advances.
        For i As Integer = 0 To Txb.Length - 1
            Txb(i) = New LabelEx
            PicQuestionArea.Controls.Add(Txb(i))
        Next

        For Each T As LabelEx In Txb
            With T
                .AutoSize = False
                .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt
                .Text = ""
            End With

        Next

        '分子側分数

        Txb(0).Location = New Point(NextXL, YL - HS \ 2)
        Select Case NumeA.Length
            Case 1
                Txb(0).Size = New Size(WS, HS)
                NextXL += WS
            Case 2
                Txb(0).Size = New Size(WW, HS)
                NextXL += WW
            Case 3
                Txb(0).Size = New Size(WT, HS)
                NextXL += WT
        End Select
        Txb(0).Text = NumeA
        Txb(0).Tag = "NumeA"
        Txb(0).Name = "NumeA"

        Dim KigouB As New Label
        PicQuestionArea.Controls.Add(KigouB)
        With KigouB
            .Location = New Point(NextXL, YL - HS \ 2 - 1)
            .Size = New Size(WA, HS)
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt
            .Text = "×"
            .Tag = "Sign"
        End With
        NextXL += WA

        Txb(1).Location = New Point(NextXL, YL - HS \ 2)
        Select Case NumeB.Length
            Case 1
                Txb(1).Size = New Size(WS, HS)
                NextXL += WS
            Case 2
                Txb(1).Size = New Size(WW, HS)
                NextXL += WW
            Case 3
                Txb(1).Size = New Size(WT, HS)
                NextXL += WT
        End Select
        Txb(1).Text = NumeB
        Txb(1).Tag = "NumeB"
        Txb(1).Name = "NumeB"

        Select Case Deno.Length
            Case 1
                Txb(2).Size = New Size(WS, HS)
            Case 2
                Txb(2).Size = New Size(WW, HS)
            Case 3
                Txb(2).Size = New Size(WT, HS)
        End Select
        ' LengthA runs from the left edge of NumeA to the right edge of NumeB, sign included, and
        ' is used both to centre the denominator and as the bar width.
        Dim LengthA As Integer = Txb(1).Location.X + Txb(1).Width - Txb(0).Location.X
        Dim LengthB As Integer = Txb(2).Width
        Dim XLoc As Integer = Txb(0).Location.X + (LengthA - LengthB) \ 2
        ' The denominator sits at YL + HS \ 2, so the bar at the numerators' bottom edge separates
        ' the two rows.
        Txb(2).Location = New Point(XLoc, YL + HS \ 2)
        Txb(2).Text = Deno
        Txb(2).Tag = "Deno"
        Txb(2).Name = "Deno"

        Dim Line As New Label
        PicQuestionArea.Controls.Add(Line)
        With Line
            .AutoSize = False
            .Width = LengthA
            .Height = 2
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.Black
            ' The bar's Y is (YL - 20) + 40 - 1 = YL + 19, along the bottom edge of the numerator
            ' boxes.
            .Location = New Point(Txb(0).Location.X, Txb(0).Location.Y + HS - 1)
            .BringToFront()
            .Tag = "Line"
        End With
        ' The row continues from the bar's right end, the right edge of the numerator product.
        NextXL = Line.Location.X + LengthA

    End Sub

#End Region


#Region "整数の積"
    ''' <summary>
    ''' Draws "a×b" as two boxes on the row line, named IntegerA and IntegerB, with a × sign between
    ''' them; a one-digit value gets width WS and any longer one WW.
    ''' </summary>
    Private Sub SetIntegersMult(Formula As String, YL As Integer)
        Dim s As String() = Formula.Split("×"c)
        Dim ITa = s(0)
        Dim ITb = s(1)

        Dim Txb(2) As LabelEx
        For i As Integer = 0 To 1
            Txb(i) = New LabelEx
            PicQuestionArea.Controls.Add(Txb(i))
            With Txb(i)
                .AutoSize = False
                .Font = NFnt
                .TextAlign = ContentAlignment.MiddleCenter
                .CustomBorderColor = Color.Cyan
            End With
        Next

        Txb(0).Location = New Point(NextXL, YL)
        If ITa.Length = 1 Then
            Txb(0).Size = New Size(WS, HS)
            NextXL += WS
        Else
            Txb(0).Size = New Size(WW, HS)
            NextXL += WW
        End If

        Txb(0).Text = ITa
        Txb(0).Tag = "IntegerA"
        Txb(0).Name = "IntegerA"

        Dim KigouB As New Label
        PicQuestionArea.Controls.Add(KigouB)
        With KigouB
            .AutoSize = False
            .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA)
            .Font = SFnt
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "×"
            .Tag = "Sign"
        End With
        NextXL += WA

        Txb(1).Location = New Point(NextXL, YL)
        If ITb.Length = 1 Then
            Txb(1).Size = New Size(WS, HS)
            NextXL += WS
        Else
            Txb(1).Size = New Size(WW, HS)
            NextXL += WS
        End If
        Txb(1).Text = ITb
        Txb(1).Tag = "IntegerB"
        Txb(1).Name = "IntegerB"

    End Sub
#End Region

#Region "分数÷整数の設定処理"
    ''' <summary>
    ''' Same layout as SetFractionMultInteger for "fraction÷integer", with a 4 px gap before the ÷
    ''' sign.
    ''' </summary>
    Private Sub SetFractionDivInteger(Formula As String, YL As Integer)
        Dim q As String() = Formula.Split("÷"c)
        Dim Bunsuu As String = q(0)
        Dim Seisuu As Integer = CInt(q(1))

        '分数パラメータセット
        SetFraction(Bunsuu, YL, "A")

        '記号「÷」設定
        Dim KigouA As New Label
        PicQuestionArea.Controls.Add(KigouA)
        Dim Margin = 4
        Dim Txb As LabelEx

        NextXL += Margin
        With KigouA
            .AutoSize = False
            .Location = New Point(NextXL, YL)
            .Size = New Size(WA, HA)
            .Font = SFnt
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "÷"
            .Tag = "Sign"
        End With
        NextXL += WA

        '整数のテキストボックス配置
        Txb = New LabelEx
        PicQuestionArea.Controls.Add(Txb)
        With Txb
            .AutoSize = False
            .Location = New Point(NextXL, YL)
            Select Case CStr(Seisuu).Length
                Case 1
                    .Size = New Size(WS, HS)
                Case 2
                    .Size = New Size(WW, HS)
                Case 3
                    .Size = New Size(WT, HS)
            End Select
            .CustomBorderColor = Color.Cyan
            .Font = NFnt
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = CStr(Seisuu)
            .Tag = "IntegerA"
            .Name = "IntegerA"
        End With

        Select Case CStr(Seisuu).Length
            Case 1
                NextXL += WS
            Case 2
                NextXL += WW
            Case 3
                NextXL += WT
        End Select

    End Sub

#End Region

#Region "分母が分数の積となっている分数の設定処理"
    ''' <summary>
    ''' Draws "[n]/[a×b]" with the denominator product on the lower half row and the numerator
    ''' centred above it; for "[6]/[2×9]" the product spans 80, so the 28-wide numerator is offset
    ''' by 26. The brackets around each side are removed with Substring(1, Length - 2).
    ''' </summary>
    Private Sub SetNumeOverMultDeno(Formula As String, YL As Integer)
        Dim s As String() = Formula.Split("/"c)
        Dim Nume As String = s(0) '「字余り」解消
        Dim Deno As String = s(1)
        Nume = Nume.Substring(1, Nume.Length - 2)
        Deno = Deno.Substring(1, Deno.Length - 2)
        s = Deno.Split("×"c)
        Dim DenoA As String = s(0)
        Dim DenoB As String = s(1)

        Dim Txb(2) As LabelEx

        For i As Integer = 0 To 2
            Txb(i) = New LabelEx
            PicQuestionArea.Controls.Add(Txb(i))
        Next

        For Each T As LabelEx In Txb
            With T
                .AutoSize = False
                .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt
                .Text = ""
            End With

        Next

        ' The denominator boxes are laid out first from the current NextXL, because the
        ' numerator's position depends on their total span.
        Txb(1).Location = New Point(NextXL, YL + HS \ 2)
        Select Case DenoA.Length
            Case 1
                Txb(1).Size = New Size(WS, HS)
                NextXL += WS
            Case 2
                Txb(1).Size = New Size(WW, HS)
                NextXL += WW
            Case 3
                Txb(1).Size = New Size(WT, HS)
                NextXL += WT
        End Select
        Txb(1).Text = DenoA
        Txb(1).Tag = "DenoA"
        Txb(1).Name = "DenoA"

        Dim KigouB As New Label
        PicQuestionArea.Controls.Add(KigouB)
        With KigouB
            .Location = New Point(NextXL, YL + HS \ 2 - 1)
            .Size = New Size(WA, HS)
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = SFnt
            .Text = "×"
            .Tag = "Sign"
        End With
        NextXL += WA

        Txb(2).Location = New Point(NextXL, YL + HS \ 2)
        Select Case DenoB.Length
            Case 1
                Txb(2).Size = New Size(WS, HS)
                NextXL += WS
            Case 2
                Txb(2).Size = New Size(WW, HS)
                NextXL += WW
            Case 3
                Txb(2).Size = New Size(WT, HS)
                NextXL += WT
        End Select
        Txb(2).Text = DenoB
        Txb(2).Tag = "DenoB"
        Txb(2).Name = "DenoB"

        Select Case Nume.Length
            Case 1
                Txb(0).Size = New Size(WS, HS)
                NextXL += WS
            Case 2
                Txb(0).Size = New Size(WW, HS)
                NextXL += WW
            Case 3
                Txb(0).Size = New Size(WT, HS)
                NextXL += WT
        End Select

        Dim LengthA As Integer = Txb(2).Location.X + Txb(2).Width - Txb(1).Location.X
        Dim LengthB As Integer = Txb(0).Width
        Dim XLoc As Integer = Txb(1).Location.X + (LengthA - LengthB) \ 2
        ' Centres the numerator over the denominator span at YL - HS \ 2.
        Txb(0).Location = New Point(XLoc, YL - HS \ 2)
        Txb(0).Text = Nume
        Txb(0).Tag = "Nume"
        Txb(0).Name = "Nume"

        Dim Line As New Label
        PicQuestionArea.Controls.Add(Line)
        With Line
            .AutoSize = False
            .Width = LengthA
            .Height = 2
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.Black
            ' The bar's Y is (YL + 20) - 1 = YL + 19, just above the denominator boxes, the same
            ' height as in SetMultNumeOverDeno.
            .Location = New Point(Txb(1).Location.X, Txb(1).Location.Y - 1)
            .BringToFront()
            .Tag = "Line"
        End With
    End Sub

#End Region

#Region "分数の設定処理"
    ''' <summary>
    ''' Draws an integer "w", a fraction "n/d" or a mixed number "w&amp;n/d". Labels(0), (1) and (2)
    ''' hold the whole part (Co), numerator (Nume) and denominator (Deno) with Suffix appended, at
    ''' YL, YL - 20 and YL + 20, so a fraction straddles the row line. Only the digit-count
    ''' combinations listed below place the parts; for any other, the numerator and denominator keep
    ''' empty text and are disposed at the end.
    ''' </summary>
    Private Sub SetFraction(Fraction As String, YL As Integer, Suffix As String)

        If Fraction.Contains("&") Then
            ' A mixed number starts 8 px further left, pulling its whole part toward the preceding
            ' content.
            NextXL -= 8
        Else
            NextXL -= 0
        End If
        Dim Seisuu As String = "" '整数
        Dim Bunshi As String = "" '分子
        Dim Bunbo As String = "" '分母

        Dim Labels(2) As LabelEx

        '分数表示用パーツを３個だけ用意・配置
        For i As Integer = 0 To Labels.Length - 1
            Labels(i) = New LabelEx
            ' A control has a single parent, so the second Add moves each label from the form into
            ' the question area.
            Me.Controls.Add(Labels(i))
            PicQuestionArea.Controls.Add(Labels(i))
        Next

        '共通設定
        For Each ls As LabelEx In Labels
            With ls
                .AutoSize = False
                .CustomBorderColor = Color.Cyan
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = NFnt
                .Text = ""
            End With
        Next

        '分数としての文字列を分解
        Dim index As Integer
        ' For "2&3/4" the whole part is "2", removing "2&" leaves "3/4", and the split gives
        ' numerator "3" and denominator "4"; text with "&" but no "/" sets none of the three.
        If Fraction.Contains("&") AndAlso Fraction.Contains("/") Then
            index = Fraction.IndexOf("&")
            Seisuu = Fraction.Substring(0, index)
            Fraction = Fraction.Replace(Seisuu & "&", "")
            index = Fraction.IndexOf("/")
            Bunshi = Fraction.Substring(0, index)
            Bunbo = Fraction.Substring(index + 1)
        ElseIf Not Fraction.Contains("&") AndAlso Fraction.Contains("/") Then
            index = Fraction.IndexOf("/")
            Bunshi = Fraction.Substring(0, index)
            Bunbo = Fraction.Substring(index + 1)
        ElseIf Not Fraction.Contains("&") AndAlso Not Fraction.Contains("/") Then
            Seisuu = Fraction
        End If

        '分数パラメータセット

        '整数有り・一桁（〇/△）
        If Seisuu <> String.Empty AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 1 Then
            With Labels(0)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL)
                .Text = Seisuu
                .Name = "Co" & Suffix
            End With
            ' The fraction starts 1 px inside the whole part's width, keeping the two visually
            ' joined.
            NextXL += (WS - 1)

            With Labels(1)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += WS
        End If

        '整数有り・上二桁（〇/□）
        Dim MarginX = (WW - WS) \ 2
        If Seisuu <> String.Empty AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 2 Then
            With Labels(0)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL)
                .Text = Seisuu
                .Name = "Co" & Suffix
            End With
            NextXL += (WS - 1)

            With Labels(1)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + MarginX, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        '整数有り・上二桁（□/〇）
        If Seisuu <> String.Empty AndAlso Bunshi.Length = 2 AndAlso Bunbo.Length = 1 Then
            With Labels(0)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL)
                .Text = Seisuu
                .Name = "Co" & Suffix
            End With
            NextXL += (WS - 1)

            With Labels(1)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + MarginX, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        '整数有り・上二桁（□/□）
        If Seisuu <> String.Empty AndAlso Bunshi.Length = 2 AndAlso Bunbo.Length = 2 Then
            With Labels(0)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL)
                .Text = Seisuu
                .Name = "Co" & Suffix
            End With
            NextXL += (WS - 1)

            With Labels(1)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += WW
        End If

        '整数なし・一桁（〇/△）
        If Seisuu = String.Empty AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 1 Then
            With Labels(1)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += WS
        End If

        '整数なし・下二桁（〇/□）
        If Seisuu = String.Empty AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 2 Then
            With Labels(1)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + MarginX, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            ' NextXL set here is replaced below by the bar's right end whenever a bar is drawn.
            NextXL += 2 * WS
        End If

        '整数なし・上二桁（□/〇）
        If Seisuu = String.Empty AndAlso Bunshi.Length = 2 AndAlso Bunbo.Length = 1 Then
            With Labels(1)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + MarginX, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += 2 * WS
        End If

        '整数なし・二桁（□/□）
        If Seisuu = String.Empty AndAlso Bunshi.Length = 2 AndAlso Bunbo.Length = 2 Then
            With Labels(1)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += 2 * WS
        End If

        '整数なし・下三桁（〇/■）
        Dim Margin As Integer
        If Seisuu = String.Empty AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 3 Then
            ' A one-digit numerator over a three-digit denominator is offset by (52 - 28) \ 2 = 12
            ' px; a two-digit numerator is offset by (52 - 42) \ 2 = 5 px.
            Margin = (WT - WS) \ 2
            With Labels(1)
                .Size = New Size(WS, HS)
                .Location = New Point(NextXL + Margin, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WT, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += (3 * WS)
        End If

        '整数なし・下三桁（□/■）
        If Seisuu = String.Empty AndAlso Bunshi.Length = 2 AndAlso Bunbo.Length = 3 Then
            Margin = (WT - WW) \ 2
            With Labels(1)
                .Size = New Size(WW, HS)
                .Location = New Point(NextXL + Margin, YL - HS \ 2)
                .Text = Bunshi
                .Name = "Nume" & Suffix
            End With

            With Labels(2)
                .Size = New Size(WT, HS)
                .Location = New Point(NextXL, YL + HS \ 2)
                .Text = Bunbo
                .Name = "Deno" & Suffix
            End With
            NextXL += (3 * WS)
        End If

        '整数あり・分数なし
        If Seisuu <> String.Empty AndAlso Bunshi = String.Empty AndAlso Bunbo = String.Empty Then
            With Labels(0)
                If Seisuu.Length = 1 Then
                    .Size = New Size(WS, HS)
                Else
                    .Size = New Size(WW, HS)
                End If
                .Location = New Point(NextXL, YL)
                .Text = Seisuu
                .Name = "Co" & Suffix
            End With
            NextXL += (WS - 1)
        End If

        '分数の棒
        Dim Line As New Label
        PicQuestionArea.Controls.Add(Line)

        ' The bar width follows the widest part minus 1: WT - 1 for a three-digit denominator, WW
        ' - 1 when either part has two digits, and WS - 1 for one digit each.
        If Bunbo.Length = 3 Then '分母三桁
            With Line
                .AutoSize = False
                .Width = WT - 1
                .Height = 2
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = Color.Black
                .Location = New Point(Labels(2).Location.X, Labels(2).Location.Y - 1)
                .BringToFront()
                .Tag = "Line"
            End With
            ' The row continues from the bar's last pixel; "3/4" placed at x = 100 gets a bar 27
            ' wide and NextXL = 126.
            NextXL = Line.Location.X + Line.Width - 1
        ElseIf Bunbo.Length <> 3 AndAlso (Bunshi.Length = 2 OrElse Bunbo.Length = 2) Then '分子分母いずれかの二桁
            With Line
                .AutoSize = False
                .Width = WW - 1
                .Height = 2
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = Color.Black
                ' With a two-digit numerator the bar hangs from the numerator's bottom edge;
                ' otherwise it sits just above the wider denominator, and both lines come to YL +
                ' 19.
                If Bunshi.Length = 2 Then
                    .Location = New Point(Labels(1).Location.X, Labels(1).Location.Y + HS - 1)
                Else
                    .Location = New Point(Labels(2).Location.X, Labels(2).Location.Y - 1)
                End If
                .BringToFront()
                .Tag = "Line"
            End With
            NextXL = Line.Location.X + Line.Width - 1
        ElseIf Bunbo.Length <> 3 AndAlso Bunshi.Length = 1 AndAlso Bunbo.Length = 1 Then
            With Line
                .AutoSize = False
                .Width = WS - 1
                .Height = 2
                .BorderStyle = BorderStyle.FixedSingle
                .Location = New Point(Labels(1).Location.X, Labels(1).Location.Y + HS - 1)
                .BackColor = Color.Black
                .BringToFront()
                .Tag = "Line"
            End With
            NextXL = Line.Location.X + Line.Width - 1

        Else
            ' An integer with no fraction has no bar, so the unused bar label is disposed.
            Line.Dispose()
        End If

        '空のパーツを削除
        For Each ls As LabelEx In Labels
            If ls.Text = String.Empty Then
                ls.Dispose()
            End If
        Next

    End Sub
#End Region

#Region "最大公約数を求める"
    ''' <summary>
    ''' 最大公約数を求める関数
    ''' </summary>
    ''' <param name="N1">整数１</param>
    ''' <param name="N2">整数２</param>
    ''' <returns>最大公約数，両方が０の場合は０</returns>
    ''' <remarks>
    ''' 整数は絶対値にして，整数値（Integer）の範囲内とする．
    ''' </remarks>
    Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer

        ' Tests every K from 1 to the larger absolute value and keeps the last common divisor
        ' found, which is the greatest; GCD(4, 6) keeps 1 and then 2. The work grows linearly with
        ' the larger input.
        Dim K As Integer
        Dim Limmit As Integer

        ' Math.Abs throws OverflowException for Integer.MinValue, whose absolute value does not
        ' fit in an Integer.
        N1 = Math.Abs(N1)
        N2 = Math.Abs(N2)

        ' If both values are 0 the loop does not run and the result stays 0; if only one is 0
        ' every K divides it, so GCD(0, 6) returns 6.
        Limmit = Math.Max(N1, N2)

        For K = 1 To Limmit
            If (N1 Mod K = 0) AndAlso (N2 Mod K = 0) Then
                GCD = K
            End If
        Next K

    End Function

#End Region

End Class
