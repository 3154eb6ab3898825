'わかり方を求めるクラス
Public Class HowToCalc
    ''' <summary>
    ''' Advice(i) is the hint for the step whose expected answer is RightAnswer(i). Every branch
    ''' adds to both lists together, so the indexes stay aligned.
    ''' </summary>
    Private Advice As New List(Of String)
    Private RightAnswer As New List(Of String)

    '色指定用
    Const Blk As String = "ð"
    Const Gry As String = "ñ"
    Const Blu As String = "ò"
    Const Red As String = "ó"
    Const Grn As String = "ô"
    Const Yel As String = "õ"

    Const EqAlign As String = "$"

    Const EqSp As String = "?"

    ''' <summary>
    ''' Constructing the object runs the whole calculation at once, so ResultAdvice and
    ''' ResultRightAnswer are already filled when they are called; nothing else in the class fills
    ''' the lists.
    ''' </summary>
    Public Sub New(ByVal Formula)
        Calc(Formula)
    End Sub

    'Q.ヒントの答えを返す
    Public Function ResultAdvice() As List(Of String)
        ' Returns the same List object the class builds, so a caller who changes it changes the
        ' lists this instance holds.
        Return Advice
    End Function
    Public Function ResultRightAnswer() As List(Of String)
        Return RightAnswer
    End Function

    'Q.文字列から計算方法を探し、実行する
    Private Sub Calc(ByVal Formula As String)

        ' Any formula without × is treated as division, so input must be "a/b×c" or "a/b÷c".
        If Formula.Contains("×") Then
            ' Exit Sub keeps a multiplication formula from also being run through CalcDiv.
            CalcMult(Formula)
            Exit Sub
        End If

        CalcDiv(Formula)
    End Sub

    'Q.文字列から乗法の計算をする
    Private Sub CalcMult(ByVal Formula As String)
        Dim F() As String
        Dim S() As String
        Dim First As String
        Dim Second As Integer
        Dim First_Top As Integer
        Dim First_Bottom As Integer

        ' Only the first two pieces of the split are used. The assignment to the Integer Second
        ' converts the text implicitly, so a non-numeric right operand throws
        ' InvalidCastException.
        F = Formula.Split("×"c)

        First = F(0)
        Second = F(1)

        S = First.Split("/"c)

        First_Top = S(0)
        First_Bottom = S(1)

        Advice.Add("整数は分子にかけます。" & vbCr & "2/3×5=[2×5]/[3]")
        Formula = "[" & First_Top & "×" & Second & "]/[" & First_Bottom & "]"
        RightAnswer.Add(Formula)

        '分子の整数と分母を約分するか？
        If Not GCD(First_Bottom, Second) = 1 Then

            Dim GCDResult As Integer
            GCDResult = GCD(First_Bottom, Second)

            Second \= GCDResult
            First_Bottom \= GCDResult

            If Not First_Bottom = 1 Then
                Advice.Add("分子の整数と分母を約分します。。" & vbCr & "[1×ó2ð]/[ó6ð]=[1×1]/[3]")
                Formula = "[" & First_Top & "×" & Second & "]/[" & First_Bottom & "]"
            Else
                Advice.Add("分子の整数と分母を約分します。" & vbCr & "[2×ó9ð]/[ó3ð]=[2×3]/[1]")
                Formula = "[" & First_Top & "×" & Second & "]/[1]"
            End If

            RightAnswer.Add(Formula)
        End If

        '分子を計算するか？
        If Not First_Bottom = 1 Then
            Advice.Add("分子を計算します。" & vbCr & "[2×5]/[3]=10/3")
            Formula = First_Top * Second & "/" & First_Bottom
        Else
            Advice.Add("分子を計算します。" & vbCr & "[2×5]/[1]=10/1")
            Formula = First_Top * Second & "/1"
            RightAnswer.Add(Formula)
            Advice.Add("分母が１なので整数になります。" & vbCr & "6/1=6")
            Formula = First_Top * Second
        End If

        RightAnswer.Add(Formula)

    End Sub


    'Q.文字列から除法の計算をする
    Private Sub CalcDiv(ByVal Formula As String)
        Dim F() As String
        Dim S() As String
        Dim First As String
        Dim Second As Integer
        Dim First_Top As Integer
        Dim First_Bottom As Integer

        F = Formula.Split("÷"c)

        First = F(0)
        Second = F(1)

        S = First.Split("/"c)

        First_Top = S(0)
        First_Bottom = S(1)

        Advice.Add("整数は分母にかけます" & vbCr & "2/3÷5=[2]/[3×5]")
        Formula = "[" & First_Top & "]/[" & First_Bottom & "×" & Second & "]"
        RightAnswer.Add(Formula)

        '分子と分母の整数を約分するか？
        If Not GCD(First_Top, Second) = 1 Then

            Advice.Add("分子と分母の整数を約分します。" & vbCr & "[ó8ð]/[3×ó6ð]=[4]/[3×3]")

            Dim GCDResult As Integer
            GCDResult = GCD(First_Top, Second)
            First_Top \= GCDResult
            Second \= GCDResult

            Formula = "[" & First_Top & "]/[" & First_Bottom & "×" & Second & "]"
            RightAnswer.Add(Formula)
        End If

        '分母を計算します
        Advice.Add("分母を計算します。" & vbCr & "[2]/[3×5]=2/15")
        ' Multiplication binds tighter than &, so First_Bottom*Second is evaluated before the
        ' string is joined.
        Formula = First_Top & "/" & First_Bottom * Second
        RightAnswer.Add(Formula)
    End Sub

    'GCD = 最大公約数
    Public Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        N1 = Math.Abs(N1)
        N2 = Math.Abs(N2)
        Dim ret As Integer

        Dim Max As Integer = Math.Max(N1, N2)
        For i = 1 To Max
            If N1 Mod i = 0 AndAlso N2 Mod i = 0 Then
                ret = i
            End If
        Next

        Return ret
    End Function

    'LCM = 最小公倍数
    Public Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        ' N1*N2 is formed before dividing, so the product must fit in an Integer. For example,
        ' LCM(4,6) = 24 \ 2 = 12.
        Return Math.Abs(N1 * N2 \ GCD(N1, N2))
    End Function
End Class
