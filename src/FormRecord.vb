''' <summary>
''' Shows a five-row score chart: Load lays out a name label, a ColorProgressBar and a score label
''' for each row, then sizes the form from that layout. Shown reads Parts\result.txt, merges lines
''' that share a key by summing their two counts, and fills the bar and label of the row the key
''' names. Paint draws a vertical guide line through the middle of the bars. The form needs an Owner
''' before it loads, because its position is taken from the owner.
''' </summary>
Public Class FormRecord

    ''' <summary>
    ''' 各コントロールの初期設定
    ''' </summary>
    Private Sub FormRecord_Load(sender As Object, e As EventArgs) Handles Me.Load
        'フォントのプロパティを設定
        Font = New Font("メイリオ", 9)

        'すべてのコントロールの高さを指定した高さ（18)にする。
        For Each C As Control In Controls
            ' Every control gets height 18, so each row fits the 30-pixel row pitch used below.
            C.Height = 18
        Next C

        ' The three arrays run in parallel: index i is row i+1, placed at y = 30*i + 40, so row 3
        ' sits at y=100.
        Dim lL() As Label = {Label1, Label2, Label3, Label4, Label5}
        Dim sL() As Label = {LblResult1, LblResult2, LblResult3, LblResult4, LblResult5}
        Dim pL() As ColorProgressBar = {CPBar1, CPBar2, CPBar3, CPBar4, CPBar5}
        'メニューの長さを取得
        Dim nL As Integer = lL.Length
        'すべての項目位置を設定
        For i As Integer = 0 To nL - 1
            'ラベルの位置を設定
            lL(i).Location = New Point(12, 30 * i + 40)
            lL(i).AutoEllipsis = True
        Next i
        For i As Integer = 0 To nL - 1
            'プログレスバーの位置を設定
            pL(i).Location = New Point(250, 30 * i + 40)
            pL(i).Width = 300
        Next i
        For i As Integer = 0 To nL - 1
            '成績用ラベルの位置指定
            sL(i).Location = New Point(560, 30 * i + 40)
        Next i

        '広さの取得
        Dim cw As Integer = sL(nL - 1).Location.X + sL(nL - 1).Width + 40
        ' The client size follows from the last score label plus a 40-pixel margin, so adding rows
        ' only means lengthening the arrays.
        Dim ch As Integer = sL(nL - 1).Location.Y + sL(nL - 1).Height + 40
        'サイズをセット
        ClientSize = New Size(cw, ch)
        'フォームの境界線を固定
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        'フォームの位置を設定
        Location = New Point(Owner.Location.X + 50, Owner.Location.Y + 50)

    End Sub



    ''' <summary>
    ''' 各プログレスバーの初期設定
    ''' </summary>
    Private Sub FormRecord_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'ファイルから読み込み
        Dim sr As New System.IO.StreamReader(Application.StartupPath & "\Parts\result.txt")
        Dim sList As New List(Of String)
        While sr.EndOfStream = False
            sList.Add(sr.ReadLine)
        End While
        sr.Close()

        '重複の削除
        Dim lList As New List(Of String)
        Dim nList As New List(Of Integer)
        Dim dList As New List(Of Integer)
        For Each s As String In sList
            ' Each line must hold three comma-separated fields (key, count, total); the last two
            ' are converted to Integer as they are added.
            Dim ss() As String = s.Split(",")
            lList.Add(ss(0))
            nList.Add(ss(1))
            dList.Add(ss(2))
        Next s

' After each merge the scan starts again from the top, because RemoveAt shifts the later indices.
' For example, "2,3,4" and "2,1,4" become one entry for key 2 with 4/8.
ReLoop:

        For i As Integer = 0 To lList.Count - 1
            For j As Integer = i + 1 To lList.Count - 1
                If lList(i) = lList(j) Then
                    nList(i) += nList(j)
                    dList(i) += dList(j)
                    lList.RemoveAt(j)
                    nList.RemoveAt(j)
                    dList.RemoveAt(j)
                    GoTo ReLoop
                End If
            Next j
        Next i

        '順列に従ってリストに追加
        Dim pList As New List(Of Integer)
        For i As Integer = 0 To lList.Count - 1
            ' Integer division truncates the percentage, so 4/8 gives 50; a total of 0 throws.
            pList.Add(100 * nList(i) \ dList(i))
        Next i

        'ラベルを初期化
        Dim sL() As Label = {LblResult1, LblResult2, LblResult3, LblResult4, LblResult5}
        For Each lb As Label In sL
            lb.Text = ""
            lb.AutoSize = True
            lb.Size = New Size(50, lb.Height)
            lb.TextAlign = ContentAlignment.MiddleRight
        Next lb
        'プログレスバーを初期化
        Dim CPB() As ColorProgressBar = {CPBar1, CPBar2, CPBar3, CPBar4, CPBar5}
        For Each bi As String In lList
            Dim i As Integer = lList.IndexOf(bi)
            Dim pi As Integer = pList(i)
            ' The key, read as 1–5, chooses the row. Rows with no key keep empty text, and a key
            ' outside 1–5 throws.
            CPB(CInt(bi) - 1).Value = pi
            sL(CInt(bi) - 1).Text =
                String.Format("{0,4}", pi.ToString) &
                " 点(" & nList(i).ToString & "/" & dList(i).ToString & ")"
        Next bi

    End Sub

    Private Sub FormRecord_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

        '補助線の描画のための設定
        Dim x As Integer = CPBar1.Location.X + CPBar1.Width \ 2
        Dim y1 As Integer = CPBar1.Location.Y - 5
        Dim y2 As Integer = CPBar5.Location.Y + CPBar5.Height + 5
        e.Graphics.DrawLine(Pens.DarkGray, x, y1, x, y2)

    End Sub


End Class
