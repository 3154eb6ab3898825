''' <summary>
''' The rules the stages rest on: the questions of each stage, HowToCalc's steps and advice, and the
''' advice's paint records.
''' </summary>
Public Class RuleTests
    ''' <summary>
    ''' Euclid's algorithm, e.g. Gcd(6, 4) → Gcd(4, 2) → Gcd(2, 0) = 2. It decides which parts of a
    ''' question are in lowest terms or share a factor.
    ''' </summary>
    Private Shared Function Gcd(A As Integer, B As Integer) As Integer
        Return If(B = 0, A, Gcd(B, A Mod B))
    End Function

    ''' <summary>Twenty sets of a stage's questions, each "a/b×c" or "a/b÷c" split into numbers.</summary>
    Private Shared Function Sets(Make As Func(Of List(Of String))) As List(Of Integer()())
        Return Enumerable.Range(1, 20).Select(
            Function(I)
                Dim Questions = Make()
                ' Each generated set must hold five different questions.
                Assert.Equal(5, Questions.Distinct().Count())
                ' Splitting on /, × or ÷ turns "2/3×5" into {2, 3, 5}: numerator, denominator,
                ' integer.
                Return Questions.Select(Function(Q) Regex.Split(Q, "[/×÷]").Select(AddressOf Integer.Parse).ToArray()).ToArray()
            End Function).ToList()
    End Function

    <Fact>
    Public Sub EachStageAsksItsOwnKindOfQuestion()
        For Each Q In Sets(Function() New GetQues1().ResultQuestion()).SelectMany(Function(S) S)
            ' The stage-1 integer shares no factor with a denominator that is already coprime to
            ' the numerator, so the product has nothing to reduce.
            Assert.True(Gcd(Q(0), Q(1)) = 1 AndAlso Gcd(Q(1), Q(2)) = 1 AndAlso Q(2) >= 2 AndAlso Q(2) <= 5, String.Join(",", Q))
        Next
        For Each Q In Sets(Function() New GetQues2().ResultQuestion()).SelectMany(Function(S) S)
            ' In stage 2 the integer shares a factor with the denominator but is not a multiple of
            ' it; e.g. 1/6×4 passes, since gcd(6, 4) = 2 and 4 Mod 6 = 4.
            Assert.True(Gcd(Q(0), Q(1)) = 1 AndAlso Gcd(Q(1), Q(2)) <> 1 AndAlso Q(2) Mod Q(1) <> 0, String.Join(",", Q))
        Next
        For Each Qs In Sets(Function() New GetQues3().ResultQuestion())
            Assert.All(Qs, Sub(Q) Assert.True(Gcd(Q(0), Q(1)) = 1 AndAlso Q(2) Mod Q(1) = 0, String.Join(",", Q)))
            ' Every set of stage 3 uses each of the denominators 3, 5, 7, 8 and 25 exactly once,
            ' in any order.
            Assert.Equal({3, 5, 7, 8, 25}, Qs.Select(Function(Q) Q(1)).OrderBy(Function(B) B))
        Next
        For Each Q In Sets(Function() New GetQues4().ResultQuestion()).SelectMany(Function(S) S)
            Assert.True(Q(0) < Q(1) AndAlso Gcd(Q(0), Q(1)) = 1 AndAlso Gcd(Q(0), Q(2)) = 1 AndAlso Q(2) >= 3 AndAlso Q(2) <= 7, String.Join(",", Q))
        Next
        For Each Qs In Sets(Function() New GetQues5().ResultQuestion())
            Assert.All(Qs, Sub(Q) Assert.True(Gcd(Q(0), Q(1)) = 1 AndAlso Gcd(Q(0), Q(2)) <> 1, String.Join(",", Q)))
            ' The fourth question has denominator 25, and its integer divided by its gcd with the
            ' numerator leaves 2; the fifth question's integer is 100.
            Assert.True(Qs(3)(1) = 25 AndAlso Qs(3)(2) \ Gcd(Qs(3)(0), Qs(3)(2)) = 2)
            Assert.Equal(100, Qs(4)(2))
        Next
    End Sub

    <Theory>
    <InlineData("2/3×5", "[2×5]/[3]|10/3")>
    <InlineData("1/6×4", "[1×4]/[6]|[1×2]/[3]|2/3")>
    <InlineData("2/3×12", "[2×12]/[3]|[2×4]/[1]|8/1|8")>
    <InlineData("2/5÷3", "[2]/[5×3]|2/15")>
    <InlineData("4/3÷6", "[4]/[3×6]|[2]/[3×3]|2/9")>
    Public Sub HowToCalcGivesEachStepWithItsAdvice(Question As String, Steps As String)
        Dim Calc As New HowToCalc(Question)
        ' Each step is one string, with the parts of a step in brackets, e.g. 1/6×4 → [1×4]/[6] →
        ' [1×2]/[3] after dividing by 2 → 2/3.
        Assert.Equal(Steps.Split("|"c), Calc.ResultRightAnswer())
        Dim Advice = Calc.ResultAdvice()
        Assert.Equal(Calc.ResultRightAnswer().Count, Advice.Count)
        Assert.StartsWith(If(Question.Contains("×"), "整数は分子にかけます。", "整数は分母にかけます"), Advice(0))
        ' A step whose denominator reduces to 1 ends on advice that turns it into a whole number,
        ' as in 2/3×12 → 8/1 → 8.
        If Steps.Contains("]/[1]") Then Assert.StartsWith("分母が１なので整数になります。", Advice.Last)
    End Sub

    <Fact>
    Public Sub AdviceLinesBecomePaintRecords()
        Dim Rows = New FractionOnlyBuildPaintData(New List(Of String) From {"①分子" & vbCr & "2/3×5=[2×ó5ð]/[3]"}).Result()
        Assert.Equal(2, Rows.Count)
        ' Rows hold records separated by #, and a record's fields are separated by @; field 0 is
        ' the drawn character and field 4 the height that the stacking comment below refers to.
        Dim Records = Rows.Select(Function(R) R.Split("#"c).Select(Function(T) T.Split("@"c)).ToArray()).ToArray()
        Assert.Equal({"①", "分", "子"}, Records(0).Select(Function(F) F(0)))
        Assert.All(Records(0), Sub(F) Assert.Equal("10", F(4)))
        'Each fraction stacks its numerator 11 above the bar's row and its denominator 11 below.
        Dim Text = Records(1).Select(Function(F) F(0) & "@" & F(2) & "@" & F(4))
        ' The bar is ╶, one ─ per character of the wider part, then ╴, so [2×5] gives three ─. The
        ' ó before 5 puts ó in that 5's field 2 only, and every other character has ð.
        Assert.Equal({"2@ð@32", "╶@ð@43", "─@ð@43", "╴@ð@43", "3@ð@54", "×@ð@43", "5@ð@43", "=@ð@43",
                      "2@ð@32", "×@ð@32", "5@ó@32", "╶@ð@43", "─@ð@43", "─@ð@43", "─@ð@43", "╴@ð@43", "3@ð@54"}, Text)
        ' The numerator 2 and the denominator 3 of 2/3 carry the same field 3 value.
        Assert.Equal({"6", "6"}, {Records(1)(0)(3), Records(1)(4)(3)})
        'A literal "%" is drawn as it is, and a trailing or doubled CR leaves no empty row.
        Rows = New FractionOnlyBuildPaintData(New List(Of String) From {"①50%の1/2" & vbCr & vbCr & "=1/4" & vbCr}).Result()
        Assert.Equal(2, Rows.Count)
        ' The % stays a record of its own in the first row.
        Assert.Contains("#%@", Rows(0))
    End Sub
End Class
