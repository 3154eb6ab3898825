''' <summary>
''' Turns text rows holding fractions into glyph records for drawing. The constructor splits entries
''' at carriage returns and wraps each slash-joined run of digits and colour markers in square
''' brackets. It then lays out the rows one by one through InsertData, and Result returns one string
''' per row. Each record is "char@MeF@colour@x@y", and records are joined by "#". Rows share running
''' state: YL is the baseline that moves down per row, and EqLX keeps the x of the latest "=" so
''' later rows starting with "?" or "$" can align to it, so rows must be laid out in order.
''' </summary>
Public Class FractionOnlyBuildPaintData

    'このオブジェクトが作る物
    Dim Data As New List(Of String)

    ''' <summary>
    ''' Marker characters that switch the colour of the glyphs after them; they emit no record and
    ''' take no width.
    ''' </summary>
    Private Const Blk As String = "ð" '黒色(±+-MC等)
    Private Const Gry As String = "ñ" '黒色(数字)
    Private Const Blu As String = "ò" '青色
    Private Const Red As String = "ó" '赤色
    Private Const Grn As String = "ô" '緑色
    Private Const Yel As String = "õ" '黄色

    ''' <summary>
    ''' A row starting with "$" is shifted so its "=" lands at EqLX; a row starting with "?" simply
    ''' starts at EqLX. Both draw as zero-width blanks.
    ''' </summary>
    Private Const EqAlign As String = "$"
    Private Const EqSp As String = "?"
    ''' <summary>
    ''' Constant written as the second field of every glyph record.
    ''' </summary>
    Private Const MeF As String = "MeF"
    ' A private-use character, which no advice text holds, so a literal "%" is left as it is.
    Private Const HiddenBar As String = ChrW(&HE000)

    ''' <summary>
    ''' Left cap, middle and right cap of a fraction bar; the middle piece repeats once per
    ''' character of the longer term.
    ''' </summary>
    Private Const LBar As String = "╶"
    Private Const MBar As String = "─"
    Private Const RBar As String = "╴"

    ''' <summary>
    ''' LFU is the step for a plain row; LFH is also the gap from bar to numerator and denominator
    ''' baselines, and the width of one digit.
    ''' </summary>
    Private Const LFU As Single = 22.0 '行送り・・・上段
    Private Const LFH As Single = 11.0 '行送り・・・下段

    ''' <summary>
    ''' Baseline y of the row being laid out, carried from row to row.
    ''' </summary>
    Private YL As Single = 10.0
    Private StartWriting As Boolean
    ''' <summary>
    ''' x of the first "=" in the latest row that had one; stays 0 until such a row is drawn.
    ''' </summary>
    Private EqLX As Single = 0.0

    Public Sub New(ByVal Sentence As List(Of String))

        BuildPaintData(Sentence)

    End Sub

    Public Function Result() As List(Of String)
        Return Data
    End Function

    Private Sub BuildPaintData(ByVal Sentence As List(Of String))

        ' Splitting first means each CR-separated piece is bracketed and laid out as a row of its
        ' own.
        Sentence = CutInVbCr(Sentence)

        '-----------------------------------------------------------------------------
        'ここで分数に角カッコをかぶせている-----------------------------------------------
        '-----------------------------------------------------------------------------
        Dim NewS As New List(Of String)
        For Each s As String In Sentence

            If s.Contains("/") Then
                Dim Warimae As String = SquareBracketIn(s)
                ' Drops an "&" that sits just before a fraction; anywhere else InsertBasicData
                ' draws "&" as a blank.
                Warimae = Warimae.Replace("&[", "[")
                NewS.Add(Warimae)
            Else
                NewS.Add(s)
            End If

        Next
        '-----------------------------------------------------------------------------
        'ここで各行が書き込まれる----------------------------------------------------------
        '-----------------------------------------------------------------------------

        Dim i As Integer = 0
        For Each Line As String In NewS

            ' Only the first row resets the baseline; later rows step down from where the previous
            ' one ended.
            If i = 0 Then
                StartWriting = True
            Else
                StartWriting = False
            End If
            '一行書き込む
            Data.Add(InsertData(Line))

            i += 1

        Next

    End Sub

    '分数の分子と分母を[]で囲う
    '2/3+1 => [2/3]+1
    Private Function SquareBracketIn(ByVal Formula As String) As String

        ' Already bracketed "]/[" pairs are hidden as HiddenBar so the scan below does not wrap
        ' them again, and are restored at the end.
        If Formula.Contains("]/[") Then
            Formula = Formula.Replace("]/[", HiddenBar)
        End If

        ' Any character except a digit or a colour marker ends a numerator or denominator.
        Dim Pttn As String = "[^\dðñòóôõ]"
        Dim S, E As Integer
        Dim i As Integer = 0
        Do
            If Formula.IndexOf("/", i) = -1 Then
                Exit Do
            End If
            i = Formula.IndexOf("/", i)
            ' Walks left from the slash; S ends on the first non-digit, or at -1 if the run
            ' reaches the start.
            S = i - 1
            Do
                If S = -1 Then
                    Exit Do
                End If
                If System.Text.RegularExpressions.Regex.IsMatch(Formula.Substring(S, 1), Pttn) Then
                    Exit Do
                End If
                S -= 1
            Loop
            E = i + 1
            Do
                If E = Formula.Length Then
                    Exit Do
                End If
                If System.Text.RegularExpressions.Regex.IsMatch(Formula.Substring(E, 1), Pttn) Then
                    Exit Do
                End If
                E += 1
            Loop
            ' Example: "2/3+1" with the slash at 1 gives S=-1 and E=3, so F is empty, M is "2/3",
            ' L is "+1", and the result is "[2/3]+1".
            Dim F As String = Formula.Substring(0, S + 1)
            Dim M As String = Formula.Substring(S + 1, E - S - 1)
            Dim L As String = Formula.Substring(E)
            Formula = F & "[" & M & "]" & L
            ' The inserted "[" lies before the slash, moving it to i+1, so i+2 starts the next
            ' search just past it.
            i += 2
        Loop
        If Formula.Contains(HiddenBar) Then
            ' Each hidden pair comes back as a bare slash, so "[4]/[5]" ends as "[4/5]", the same
            ' single-bracket form the scan produces.
            Formula = Formula.Replace(HiddenBar, "/")
        End If
        Return Formula

    End Function


    ''' <summary>
    ''' Splits every entry at CR characters so each piece becomes a separate row; entries without CR
    ''' pass through as they are.
    ''' </summary>
    Private Function CutInVbCr(ByVal Sentence As List(Of String)) As List(Of String)

        Dim NewS As New List(Of String)
        For Each Word As String In Sentence
            If Word.Contains(Chr(13)) Then
                ' A trailing or doubled CR would leave an empty row, which InsertData cannot draw.
                Dim Arr() As String = Word.Split(New Char() {Chr(13)}, StringSplitOptions.RemoveEmptyEntries)
                For Each aChar As String In Arr
                    NewS.Add(aChar)
                Next

            Else
                NewS.Add(Word)
            End If
        Next

        Return NewS

    End Function

    Private Function InsertData(ByVal Line As String) As String

        Dim Original As String = Line

        Dim InsertPosition As Integer
        Dim S, E As Integer
        Dim TmpLine As String
        Dim Col As String '黒色
        Dim xL As Single 'Left margine
        Dim FractionX As Single '一時記憶

        ' Example for a first row with a fraction: YL goes from 10 to 21, the numerator sits at 10
        ' like a plain first row, the denominator at 32, and YL ends at 32. A later fraction row
        ' steps 33, so its numerator is 22 below that.
        If StartWriting AndAlso Line.Contains("/") = False Then
            YL = 10.0
        ElseIf StartWriting AndAlso Line.Contains("/") = True Then
            YL += LFH
        ElseIf Line.Contains("/") Then
            YL += 33.0
        Else
            YL += LFU
        End If

        InsertPosition = 0
        TmpLine = ""
        Col = Blk
        xL = 0.0

        ' Rows starting with "?" begin at the x of the previous "=".
        If Line.Substring(0, 1) = EqSp Then
            xL += EqLX
        End If

        ' Example: EqLX=100 and the row "$x=5". The prefix "$x" measures 0+14.3, so the row starts
        ' at 85.7 and its "=" lands at 100. The row must contain "=", since that index sets the
        ' prefix length.
        If Line.Substring(0, 1) = EqAlign Then
            Dim MojiLeng As Integer = Line.IndexOf("=")
            Dim LeftWord As String = Line.Substring(0, MojiLeng)
            Dim tmpL As Single = 0.0
            For Each X As String In LeftWord
                tmpL += Pitch(X)
            Next
            xL += EqLX - tmpL
        End If

        Do While Line.IndexOf("/") <> -1

            InsertPosition = Line.IndexOf("/")
            ' Each slash must sit inside a "[...]" pair made by SquareBracketIn; S and E are that
            ' pair's brackets.
            S = Line.LastIndexOf("[", InsertPosition)
            E = Line.IndexOf("]", InsertPosition)
            Dim Fraction As String = Line.Substring(S, E - S + 1)
            Dim Left As String = Line.Substring(0, S)
            Dim Right As String = Line.Substring(E + 1)


            '----------------------------------------------------------------------------------------
            'Left 分数の左側を書き込む ----------------------------------------------------------------
            '----------------------------------------------------------------------------------------
            TmpLine += InsertBasicData(Left, Col, xL, YL)
            ' InsertBasicData has moved xL past the text before the fraction, so FractionX is
            ' where the fraction's box begins; Col carries any colour switch forward.
            FractionX = xL

            Dim LefBracket As Integer = Fraction.IndexOf("[")
            Dim Slash As Integer = Fraction.IndexOf("/")
            Dim LeftLine As String = Fraction.Substring(LefBracket + 1, Slash - LefBracket - 1)
            ' Colour markers and braces are removed so the bar length counts only visible
            ' characters.
            Dim Pttn As New System.Text.RegularExpressions.Regex("[ðñòóôõ{}]")
            Dim LeftWidth As String = Pttn.Replace(LeftLine, "")

            ' The two variables are reused to hold the slash and the closing bracket, so RightLine
            ' is the denominator.
            LefBracket = Fraction.IndexOf("/", LefBracket)
            Slash = Fraction.IndexOf("]", LefBracket)
            Dim RightLine As String = Fraction.Substring(LefBracket + 1, Slash - LefBracket - 1)
            Dim RightWidth As String = Pttn.Replace(RightLine, "")
            ' The bar gets one middle piece per character of the longer term, between the two
            ' caps; "2/3" gives three pieces in all.
            Dim Bar As String = MBar.PadRight(System.Math.Max(LeftWidth.Length, RightWidth.Length), CChar(MBar))
            Bar = LBar & Bar & RBar
            Dim WidthPosition() As Single = FractionXLocation(Fraction)
            ' Each term starts at its centring offset from FractionXLocation, shifted 4 left like
            ' the bar.
            xL = FractionX + WidthPosition(0)
            xL -= 4

            '-----------------------------------------------------------------------------
            'ここで上の段が書き込まれる---------------------------------------------------
            '-----------------------------------------------------------------------------
            TmpLine += InsertBasicData(LeftLine, Col, xL, YL - LFH)

            Dim LongL As String
            If LeftWidth.Length > RightWidth.Length Then
                LongL = LeftWidth
            Else
                LongL = RightWidth
            End If

            '-----------------------------------------------------------------------------
            'ここで中段が書き込まれる-----------------------------------------------------
            '-----------------------------------------------------------------------------
            LongL = " " & LongL & " "
            ' Padding LongL with a space on each side makes it as long as Bar, so each bar piece
            ' advances by the width of the character it spans: 5 for each cap, the term's glyph
            ' widths between. For "2/3" at FractionX=F the pieces fall at F-4, F+1 and F+12,
            ' ending at F+17.
            xL = FractionX - 4
            Dim i As Integer = 0
            For Each C As String In Bar
                TmpLine += C & "@"
                TmpLine += MeF & "@"
                TmpLine += Col & "@"
                TmpLine += xL.ToString() & "@"
                TmpLine += YL.ToString() & "#"
                Dim Moji As String = LongL.Substring(i, 1)
                xL += Pitch(Moji)
                i += 1
            Next
            Dim BarEndX As Single = xL

            '-----------------------------------------------------------------------------
            'ここで下の段が書き込まれる---------------------------------------------------
            '-----------------------------------------------------------------------------
            xL = FractionX + WidthPosition(1) 'Placement of Right
            xL -= 4
            TmpLine += InsertBasicData(RightLine, Col, xL, YL + LFH)

            ' Text after the fraction resumes 8 past the bar's end.
            xL = BarEndX + 8
            Line = Right

            If Not Line.Contains("/") Then
                Exit Do
            End If

        Loop
        ' Draws whatever follows the last fraction, or the whole row when it has none.
        TmpLine += InsertBasicData(Line, Col, xL, YL)
        ' Removes the final "#" so records are separated, not terminated.
        TmpLine = TmpLine.Substring(0, TmpLine.Length - 1)
        '-----------------------------------------------------------------------------
        'ここで1行下に送る-----------------------------------------------------------
        '-----------------------------------------------------------------------------
        If Original.Contains("/") Then
            ' A fraction row leaves YL on its denominator line, so the next row steps from there.
            YL += LFH
        End If

        ' Record fields are char, MeF, colour, x, y, so field 3 of the first record holding "=" is
        ' that sign's x.
        If TmpLine.Contains("=") Then
            Dim Mae As String() = TmpLine.Split("#"c)
            Dim EqIndex As Integer = Array.FindIndex(Mae,
                            Function(t As String) t.Contains("="))
            Dim Ato As String() = Mae(EqIndex).Split("@"c)
            EqLX = CSng(Ato(3))
        End If
        Return TmpLine

    End Function

    ''' <summary>
    ''' Emits one record per drawable character at baseline YL, advancing xL by its Pitch. xL and
    ''' Col are ByRef so the caller continues where this run ended. "?", "$" and "&amp;" draw as
    ''' blanks, the first two with no advance and "&amp;" with the default 14.3.
    ''' </summary>
    Private Function InsertBasicData(ByVal Line As String, ByRef Col As String, _
                                    ByRef xL As Single, ByVal YL As Single) As String

        Dim Basic As String = ""
        For Each Moji As String In Line
            Dim Temp As String = SelectColor(Moji)
            ' SelectColor returns its argument for every input, so this test alone decides whether
            ' the character is a colour marker; markers only change Col.
            If {Blk, Gry, Blu, Red, Grn, Yel}.Any(Function(t) t = Temp) Then
                Col = Temp
            Else
                If Moji = EqSp Then
                    Basic += " @"
                ElseIf Moji = EqAlign Then
                    Basic += " @"
                ElseIf Moji = "&" Then
                    Basic += " @"
                Else
                    Basic += Moji & "@"
                End If
                Basic += MeF & "@"
                Basic += Col & "@"
                Basic += xL.ToString & "@"
                Basic += YL.ToString() & "#"
                xL += Pitch(Moji)
            End If
        Next

        Return Basic

    End Function

    Private Function SelectColor(ByVal aString As String) As String

        Select Case aString
            Case Blk
                Return Blk
            Case Gry
                Return Gry
            Case Blu
                Return Blu
            Case Red
                Return Red
            Case Grn
                Return Grn
            Case Else
                Return aString
        End Select

    End Function

    ''' <summary>
    ''' Advance width per character: markers, brackets, braces, CR and the alignment signs take
    ''' none, digits take LFH, and anything unlisted takes 14.3.
    ''' </summary>
    Private Function Pitch(ByVal Ltr As String) As Single

        Select Case Ltr
            Case "(", ")"
                Pitch = 8.0
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Pitch = LFH
            Case Blk, Gry, Blu, Red, Grn, Yel, vbCr, "{", "}", "[", "]", ""
                Pitch = 0.0 'Dummy
            Case "?", "$"
                Pitch = 0.0 'Dummy
            Case " " '単位
                Pitch = 5.0 'dummy
            Case "×"
                Pitch = 13.0 'dummy
            Case "÷", "+"
                Pitch = 13.6 'dummy
            Case "=", "－"
                Pitch = 18.0
            Case Else
                Pitch = 14.3

        End Select

    End Function

    ''' <summary>
    ''' Returns offsets from the fraction's start that centre each term in a box 20 wider than the
    ''' wider term. Example: "[12/3]" has widths 22 and 11, box 42, offsets 10 and 15.5. The "["
    ''' must be at index 0.
    ''' </summary>
    Private Function FractionXLocation(ByVal Fraction As String) As Single()

        Dim LeftS As Single
        Dim RightS As Single


        '分数の長さを計る
        Dim S As Integer = Fraction.IndexOf("/")
        Dim Lft As String = Fraction.Substring(1, S - 1)
        Dim E As Integer = Fraction.IndexOf("]", S)
        Dim Rht As String = Fraction.Substring(S + 1, E - S - 1)

        LeftS = 0.0
        For Each L As String In Lft
            If L = "{" OrElse L = "}" Then
                LeftS += 0.0
                Continue For
            End If
            LeftS += Pitch(L)
        Next
        RightS = 0.0
        For Each R As String In Rht
            If R = "{" OrElse R = "}" Then
                RightS += 0.0
                Continue For
            End If
            RightS += Pitch(R)
        Next
        Dim LR As Single = System.Math.Max(LeftS, RightS) + 20.0
        Dim FLeft As Single = (LR - LeftS) / 2.0
        Dim FRight As Single = (LR - RightS) / 2.0

        Return {FLeft, FRight}

    End Function

End Class
