''' <summary>
''' Builds random sets of five fraction exercises, each a string such as "2/3÷5" or "1/4×2". Every
''' class fills its Question list once in its constructor, and ResultQuestion hands out that same
''' list object. GetQues1, GetQues2 and GetQues4 run nested loops over numerator, denominator and
''' operand, keep the triples that pass GCD tests, then draw five distinct entries by removing each
''' pick. GetQues3 instead makes one exercise per fixed denominator and multiplier pair and shuffles
''' the five. Each class carries its own trial-division GCD and LCM.
''' </summary>
Public Class GetQues4
    Private Question As New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Question
    End Function

    'Size1<Size2で約分できない問題
    Private Sub GetQues()
        Dim ListAll As New List(Of String)
        Dim quotient_random As Random 'クオシエント(商)用
        Dim quotient_randomResult As Integer
        Dim Size1 As Integer = 1
        Dim Size2 As Integer
        Dim Size3 As Integer
        Do While Size1 <= 8

            Size2 = 3
            Do While Size2 <= 9

                Size3 = 3
                Do While Size3 <= 8

                    ' The loops allow Size1 and Size3 up to 8, but the < 8 tests cap both at 7.
                    ' Kept triples are proper, irreducible fractions whose numerator shares no
                    ' factor with the divisor: 2/3÷5 passes, while 2/3÷4 fails because GCD(2, 4)
                    ' is 2.
                    If Size1 < 8 AndAlso Size3 < 8 AndAlso Size1 < Size2 AndAlso
                    GCD(Size1, Size2) = 1 AndAlso
                    GCD(Size1, Size3) = 1 Then
                        ListAll.Add(Size1 & "/" & Size2 & "÷" & Size3)
                    End If

                    Size3 += 1
                Loop

                Size2 += 1
            Loop

            Size1 += 1
        Loop

        'Listから問題を取り出す
        quotient_random = New Random()
        For i = 1 To 5
            ' Next excludes its upper bound, so the index is always valid, and removing the pick
            ' keeps the five questions distinct; the candidate list must hold at least five
            ' entries or the indexing throws.
            quotient_randomResult = quotient_random.Next(0, ListAll.Count)
            Question.Add(ListAll(quotient_randomResult))
            ListAll.RemoveAt(quotient_randomResult)
        Next
    End Sub

    ''' <summary>
    ''' Tries every divisor from 1 to the larger argument and keeps the last one dividing both,
    ''' which is the greatest. GCD(0, d) returns d because 0 Mod i is always 0, and GCD(0, 0)
    ''' returns 0 since the loop never runs.
    ''' </summary>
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

    Public Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        ' Multiplies before dividing with integer division, e.g. LCM(4, 6) is 24 \ 2 = 12; with
        ' both arguments 0 the GCD is 0 and the division throws.
        Return Math.Abs(N1 * N2 \ GCD(N1, N2))
    End Function

End Class

Public Class GetQues3
    Private Question As New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Question
    End Function

    Private Sub GetQues()
        Dim random As New Random()
        Dim ListAll As New List(Of String)
        Dim ListTemp As New List(Of String)
        Dim num As Integer

        ' Each pair is denominator then multiplier, and every multiplier is a whole multiple of
        ' its denominator (12 = 4 × 3, 100 = 4 × 25), so each product simplifies to a whole
        ' number.
        ListAll.Add("3%12")
        ListAll.Add("5%15")
        ListAll.Add("7%14")
        ListAll.Add("8%24")
        ListAll.Add("25%100")

        Dim Pair() As String
        Dim Deno As Integer
        Dim Multiplier As Integer
        Dim Nume As Integer

        For i = 0 To 4
            Pair = ListAll(i).Split("%"c)
            ' The string parts convert implicitly to Integer here.
            Deno = Pair(0)
            Multiplier = Pair(1)
            ' Nume starts at 0 and GCD(0, d) is d, so the first pass always draws. Later passes
            ' keep the previous numerator when it is already coprime with the new denominator. The
            ' numerator may exceed the denominator.
            Do While Not (GCD(Nume, Deno) = 1)
                Nume = random.Next(1, 10)
            Loop
            Question.Add(Nume & "/" & Deno & "×" & Multiplier)
        Next

        ' Draws from 5, 4, 3 and then 2 remaining entries, so after four removals exactly one
        ' question is left for the final slot.
        For i = 0 To 3
            num = random.Next(0, 5 - i)
            ListTemp.Add(Question(num))
            Question.RemoveAt(num)
        Next

        ListTemp.Add(Question.Last)

        Question = ListTemp
    End Sub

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

    Public Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Return Math.Abs(N1 * N2 \ GCD(N1, N2))
    End Function

End Class

Public Class GetQues2
    Private Question As New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Question
    End Function

    'Q.問題を作る処理
    Private Sub GetQues()
        Dim random As New Random()
        Dim ListAll As New List(Of String)

        Dim Size1 As Integer = 1
        Dim Size2 As Integer
        Dim Size3 As Integer

        Do While Size1 <= 9

            Size2 = 2
            Do While Size2 <= 9

                Size3 = 2
                Do While Size3 <= 5

                    ' Keeps a coprime numerator and denominator where the denominator shares a
                    ' factor with the multiplier but does not divide it: 1/4×2 passes since GCD(4,
                    ' 2) is 2, while 1/2×4 fails since GCD(2, 4) equals the denominator 2.
                    If GCD(Size1, Size2) = 1 And
                    Not GCD(Size2, Size3) = 1 AndAlso
                    Not GCD(Size2, Size3) = Size2 Then

                        ListAll.Add(Size1 & "/" & Size2 & "×" & Size3)
                    End If

                    Size3 += 1
                Loop

                Size2 += 1
            Loop

            Size1 += 1
        Loop

        'ここからランダムでListから問題を取り出す
        For i = 1 To 5
            Dim num As Integer = random.Next(0, ListAll.Count)
            Question.Add(ListAll(num))
            ListAll.RemoveAt(num)
        Next
    End Sub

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

    Public Function LCM(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Return Math.Abs(N1 * N2 \ GCD(N1, N2))
    End Function
End Class

Public Class GetQues1
    Private Question As New List(Of String)

    Public Sub New()
        GetQues()
    End Sub

    Public Function ResultQuestion() As List(Of String)
        Return Question
    End Function

    'Q.問題を作る処理
    Private Sub GetQues()
        Dim random As New Random()
        Dim ListAll As New List(Of String)

        Dim Size1 As Integer = 1
        Dim Size2 As Integer
        Dim Size3 As Integer

        Do While Size1 <= 9

            Size2 = 2
            Do While Size2 <= 9

                Size3 = 2
                Do While Size3 <= 5

                    ' Here the denominator must be coprime with the multiplier, so nothing cancels
                    ' across the product: 2/3×4 passes, 1/4×2 does not. Numerators up to 9 allow
                    ' improper fractions.
                    If GCD(Size1, Size2) = 1 And GCD(Size2, Size3) = 1 Then
                        ListAll.Add(Size1 & "/" & Size2 & "×" & Size3)
                    End If

                    Size3 += 1
                Loop

                Size2 += 1
            Loop

            Size1 += 1
        Loop

        'ここからランダムでListから問題を取り出す
        For i = 1 To 5
            Dim num As Integer = random.Next(0, ListAll.Count)
            Question.Add(ListAll(num))
            ListAll.RemoveAt(num)
        Next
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
        Return Math.Abs(N1 * N2 \ GCD(N1, N2))
    End Function
End Class
