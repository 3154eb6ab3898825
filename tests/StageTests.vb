''' <summary>
''' Playing a stage through FormMain and FormStage, with answers typed on the number pads.
''' </summary>
Public Class StageTests
    ''' <summary>The answer boxes of a step and what each holds, from HowToCalc's right answer.</summary>
    Private Shared Function Boxes(Answer As String) As Dictionary(Of String, String)
        ' An answer with no fraction has the single box Co.
        Dim Names() As String = {"Co"}
        If Answer.Contains("]/[") Then
            ' In a bracketed answer, a × before the / means two numerator boxes and one
            ' denominator box, otherwise the reverse; e.g. [2×5]/[3] gives NumeA 2, NumeB 5, Deno
            ' 3.
            Names = If(Answer.IndexOf("×") < Answer.IndexOf("/"), {"NumeA", "NumeB", "Deno"}, {"Nume", "DenoA", "DenoB"})
        ElseIf Answer.Contains("/") Then
            ' An unbracketed fraction such as 10/3 has one numerator box and one denominator box.
            Names = {"Nume", "Deno"}
        End If
        Dim Numbers = Regex.Matches(Answer, "\d+").Cast(Of Match)().Select(Function(M) M.Value)
        ' Zip pairs the names with the numbers in reading order and drops any number left over.
        Return Names.Zip(Numbers, Function(N, V) New KeyValuePair(Of String, String)(N, V)).ToDictionary(Function(P) P.Key, Function(P) P.Value)
    End Function

    ''' <summary>Fills every box of the step through the number pad; Wrong adds a digit to each.</summary>
    Private Shared Sub Fill(Stage As FormStage, Answer As String, Wrong As Boolean)
        Dim Values = Boxes(Answer)
        Dim Row = Stage.PicQuestionArea.Controls.OfType(Of LabelEx)().ToList()
        ' The row's LabelEx boxes must carry exactly the expected names, in any order, before any
        ' box is filled.
        Assert.Equal(Values.Keys.OrderBy(Function(K) K), Row.Select(Function(B) B.Name).OrderBy(Function(K) K))
        For Each Box As LabelEx In Row
            ' A wrong answer appends 1, e.g. 10 becomes 101, so it differs from the right value.
            TypeWithPad(App.Forms.FormSoftwareKey, Box, Values(Box.Name) & If(Wrong, "1", ""))
        Next
    End Sub

    ''' <summary>Steps on to the next row and checks its "=", empty boxes and numbered advice line.</summary>
    Private Shared Sub NextStep(Stage As FormStage, StepNumber As Integer)
        Stage.BtnNext.PerformClick()
        Assert.All(Stage.PicQuestionArea.Controls.OfType(Of LabelEx)(), Sub(Box) Assert.Equal("", Box.Text))
        ' Each row adds one "=" label, so after step N the area holds N of them.
        Assert.Equal(StepNumber, Stage.PicQuestionArea.Controls.OfType(Of Label)().Count(Function(L) L.Text = "="))
        Dim Advice = Field(Of List(Of String))(Stage, "ThisAdvice")
        Assert.Equal(StepNumber, Advice.Count)
        ' ChrW(9311 + N) is the circled digit N, e.g. ① for step 1, which prefixes the newest
        ' advice line.
        Assert.StartsWith(ChrW(9311 + StepNumber), Advice.Last)
        ' Next stays disabled until the new row is judged right.
        Assert.False(Stage.BtnNext.Enabled)
    End Sub

    ''' <summary>The labels that PutReductionMarks tagged, which a click opens FormSK2 on.</summary>
    Private Shared Function Framed(Stage As FormStage) As List(Of Label)
        ' Calling Equals on the constant keeps labels whose Tag is Nothing from throwing.
        Return Stage.PicQuestionArea.Controls.OfType(Of Label)().Where(Function(L) "CanBeReduced".Equals(L.Tag)).ToList()
    End Function

    <Theory>
    <InlineData(1, True, True)>
    <InlineData(2, False, False)>
    <InlineData(3, True, True)>
    <InlineData(4, False, True)>
    <InlineData(5, True, False)>
    Public Sub PlayAStageToItsEnd(StageNumber As Integer, Marutsuke As Boolean, Again As Boolean)
        ' Steps adds up the steps of all five questions. The first step of question 1 is judged
        ' wrong once, so the score expects Steps right of Steps + 1.
        Dim Steps As Integer
        StartProgram(Zeros, Nothing,
            Sub(Main)
                Main.Marutsuke = Marutsuke
                ' Clearing the default instance makes this test work on a new FormTryOrNot.
                App.Forms.FormTryOrNot = Nothing
                Dim TryOrNot As FormTryOrNot = App.Forms.FormTryOrNot
                Dim Stage As FormStage = App.Forms.FormStage
                WhenShown(Stage,
                    Sub()
                        For Q As Integer = 1 To 5
                            Stage.BtnQuestion.PerformClick()
                            Assert.Equal(Q & "問目", Stage.LblProgress.Text)
                            ' HowToCalc's answers for the current question give the rows to fill
                            ' and their count.
                            Dim Answers = New HowToCalc(Main.Question(Q - 1)).ResultRightAnswer()
                            Steps += Answers.Count
                            For S As Integer = 1 To Answers.Count
                                NextStep(Stage, S)
                                If Q = 1 AndAlso S = 1 Then
                                    Fill(Stage, Answers(0), True)
                                    Stage.BtnJudge.PerformClick()
                                    ' A wrong judgement leaves Next disabled and Judge enabled, so
                                    ' the row can be tried again.
                                    Assert.False(Stage.BtnNext.Enabled)
                                    Assert.True(Stage.BtnJudge.Enabled)
                                End If
                                If Q = 5 AndAlso S = Answers.Count Then
                                    ' The end dialog must be hooked before the last judgement
                                    ' shows it; e.g. 10 steps with one miss score 100*10\11 = 90.
                                    WhenShown(TryOrNot, Sub()
                                                            Assert.StartsWith("終わりだよ。 " & (100 * Steps \ (Steps + 1)) & " 点です。", TryOrNot.LblMsg.Text)
                                                            If Again Then TryOrNot.BtnYes.PerformClick() Else TryOrNot.BtnNo.PerformClick()
                                                        End Sub)
                                End If
                                Fill(Stage, Answers(S - 1), False)
                                Stage.BtnJudge.PerformClick()
                                If S < Answers.Count Then Assert.True(Stage.BtnNext.Enabled)
                            Next
                            If Q < 5 Then
                                Assert.True(Stage.BtnQuestion.Enabled)
                                ' With 丸付け on, judging leaves an image on the question area, and
                                ' with it off there is none.
                                Assert.Equal(Marutsuke, Stage.PicQuestionArea.Image IsNot Nothing)
                            End If
                        Next
                    End Sub)
                ' Label0 to Label4 are the stage titles, so StageNumber - 1 picks the stage; the
                ' click returns only after the stage's Shown handler above has played it through.
                Click(Main.Controls.Find("Label" & (StageNumber - 1), True).Single())
                Assert.True(Stage.IsDisposed)
                'いいえ ends the program by itself; はい returns to the main window.
                If Again Then
                    ' はい returns to the main window, which now shows one mark for the stage just
                    ' played.
                    Assert.Equal("●", Field(Of Label())(Main, "LblChallengeCount")(StageNumber - 1).Text)
                    Main.閉じるCTSMI.PerformClick()
                End If
            End Sub)
        ' result.txt gets a single row of stage, right count and total, and the one miss counts
        ' only in the total.
        Assert.Equal(StageNumber & "," & Steps & "," & (Steps + 1) & vbLf, ReadData("result.txt"))
        ' Only the played stage's try count goes from 0 to 1.
        Assert.Equal(Zeros.Replace(StageNumber & ",0", StageNumber & ",1"), ReadData("ChallengeTimes.txt"))
    End Sub

    ''' <summary>Opens stage 2 from the main window, runs Act on it, then closes the stage and the program.</summary>
    Private Shared Sub InStageTwo(Act As Action(Of FormMain, FormStage))
        StartProgram(Zeros, Nothing,
            Sub(Main)
                Dim Stage As FormStage = App.Forms.FormStage
                WhenShown(Stage,
                    Sub()
                        Act(Main, Stage)
                        Stage.Close()
                    End Sub)
                ' Label1 is the title of stage 2.
                Click(Main.Controls.Find("Label1", True).Single())
                Main.閉じるCTSMI.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub SecondPadWritesIntoAFramedReducibleNumber()
        InStageTwo(
            Sub(Main, Stage)
                Stage.BtnQuestion.PerformClick()
                Dim First As String = New HowToCalc(Main.Question(0)).ResultRightAnswer()(0)
                NextStep(Stage, 1)
                Fill(Stage, First, False)
                Stage.BtnJudge.PerformClick()
                NextStep(Stage, 2)
                Dim Marks = Framed(Stage)
                ' In the second row, NumeB and Deno, the integer and the denominator that reduce
                ' against each other, are framed.
                Assert.Equal({"Deno", "NumeB"}, Marks.Select(Function(L) L.Name).OrderBy(Function(N) N))
                Assert.All(Marks, Sub(L) Assert.Equal(BorderStyle.FixedSingle, L.BorderStyle))
                ' A click on a framed label opens FormSK2, whose keys write to that label instead
                ' of an answer box.
                TypeWithPad(App.Forms.FormSK2, Marks(0), "3")
                Assert.Equal("3", Marks(0).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub OnlyTheLatestRowKeepsReductionMarks()
        InStageTwo(
            Sub(Main, Stage)
                'Both of its first two steps reduce, and their rows hold boxes of the same names.
                Main.Question(0) = "2/4×6"
                ' The question is set before BtnQuestion so that the stage asks it first.
                Stage.BtnQuestion.PerformClick()
                Dim Answers = New HowToCalc("2/4×6").ResultRightAnswer()
                NextStep(Stage, 1)
                Fill(Stage, Answers(0), False)
                Stage.BtnJudge.PerformClick()
                NextStep(Stage, 2)
                Dim FirstRow = Framed(Stage)
                Fill(Stage, Answers(1), False)
                Stage.BtnJudge.PerformClick()
                NextStep(Stage, 3)
                Dim SecondRow = Framed(Stage)
                Assert.Equal({"Deno", "NumeA"}, SecondRow.Select(Function(L) L.Name).OrderBy(Function(N) N))
                ' The two rows' framed labels are different controls, even though their boxes have
                ' the same names.
                Assert.Empty(FirstRow.Intersect(SecondRow))
                ' Moving to a new row removes the frames of the earlier row.
                Assert.All(FirstRow, Sub(L) Assert.Equal(BorderStyle.None, L.BorderStyle))
                TypeWithPad(App.Forms.FormSK2, SecondRow(0), "1")
                Assert.Equal("1", SecondRow(0).Text)
                Dim Opened As Integer
                WhenShown(App.Forms.FormSK2, Sub()
                                                 Opened += 1
                                                 App.Forms.FormSK2.Close()
                                             End Sub)
                Click(FirstRow(0))
                ' A click on an unframed label of an earlier row must not open FormSK2.
                Assert.Equal(0, Opened)
                ' The unused Shown handler stays on that instance, so dropping the default
                ' instance keeps it from running in a later test.
                App.Forms.FormSK2 = Nothing
            End Sub)
    End Sub
End Class
