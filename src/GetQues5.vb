''' <summary>
''' Generates five division questions as "a/b÷c" strings. The constructor sorts every a in 1..80, b
''' in 3..25, c in 3..100 into three pools. It then takes three distinct picks from the first pool
''' and one each from the other two, in that order.
''' </summary>
Public Class GetQues5

    Private Question As New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Me.Question
    End Function

    Private Sub GetQues()

        Dim BasicQA As New List(Of String)
        Dim BasicQB As New List(Of String)
        Dim Extend As New List(Of String)

        For LD As Integer = 1 To 80
            For MD As Integer = 3 To 25
                For RD As Integer = 3 To 100

                    ' Range tests come first so GCD runs only for small triples; a/b is in lowest
                    ' terms while a and c share a factor, e.g. "4/9÷6".
                    If LD < 20 AndAlso MD < 12 AndAlso RD < 17 AndAlso _
                                GCD(LD, MD) = 1 AndAlso _
                                GCD(LD, RD) <> 1 AndAlso _
                                MD * RD \ GCD(LD, RD) <> 1 Then
                        BasicQA.Add(LD & "/" & MD & "÷" & RD)
                    End If

                    ' The divisor is exactly twice its common factor with the numerator, e.g.
                    ' "4/25÷8": gcd(4,8)=4 and 8\4=2.
                    If MD = 25 AndAlso LD < 25 AndAlso _
                                GCD(LD, MD) = 1 AndAlso _
                                RD \ GCD(LD, RD) = 2 Then
                        BasicQB.Add(LD & "/" & MD & "÷" & RD)
                    End If

                    If (LD = 20 OrElse LD = 25 OrElse LD = 75 OrElse LD = 80) AndAlso _
                                MD < 10 AndAlso _
                                GCD(LD, MD) = 1 AndAlso _
                                RD = 100 Then
                        Extend.Add(LD & "/" & MD & "÷" & RD)
                    End If

                Next
            Next

        Next

        Dim RndCnt As New Random
        Dim Num As Integer
        For N As Integer = 1 To 3
            ' Removing each pick keeps the three from this pool distinct.
            Num = RndCnt.Next(0, BasicQA.Count)
            Me.Question.Add(BasicQA.Item(Num))
            BasicQA.RemoveAt(Num)
        Next

        For N As Integer = 1 To 1
            Num = RndCnt.Next(0, BasicQB.Count)
            Me.Question.Add(BasicQB.Item(Num))
            BasicQB.RemoveAt(Num)
        Next

        For N As Integer = 1 To 1
            Num = RndCnt.Next(0, Extend.Count)
            Me.Question.Add(Extend.Item(Num))
            Extend.RemoveAt(Num)
        Next

    End Sub

    ''' <summary>
    ''' Tries every value up to the larger argument and keeps the last common divisor, so GCD(0, n)
    ''' is n and GCD(0, 0) is 0.
    ''' </summary>
    Public Function GCD(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        N1 = Math.Abs(N1)
        N2 = Math.Abs(N2)
        Dim MaxN As Integer = Math.Max(N1, N2)
        For I As Integer = 1 To MaxN
            If N1 Mod I = 0 AndAlso _
               N2 Mod I = 0 Then
                GCD = I
            End If
        Next

        Return GCD

    End Function

    Public Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer

        LCM = Math.Abs(N1 * N2 \ GCD(N1, N2))

    End Function

End Class
