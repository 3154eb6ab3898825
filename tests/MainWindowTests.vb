''' <summary>
''' What the main window does at start and through its 設定, ファイル, 成績 and ヘルプ menus.
''' </summary>
Public Class MainWindowTests
    ''' <summary>
    ''' Reads FormMain's private LblChallengeCount array through reflection and returns each label's
    ''' text in stage order.
    ''' </summary>
    Private Shared Function Marks(Main As FormMain) As String()
        Return Field(Of Label())(Main, "LblChallengeCount").Select(Function(L) L.Text).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsStageTitlesAndTheMarksOfChallengeTimes()
        ' ChallengeTimes.txt gives stage 1 three tries and stage 3 twenty-one, while result.txt is
        ' deleted; stages absent from the file are expected to show an empty label.
        StartProgram("1,3" & vbLf & "3,21" & vbLf, Nothing,
                     Sub(Main)
                         Dim Titles = Enumerable.Range(0, 5).Select(Function(I) Main.Controls.Find("Label" & I, True).Single().Text)
                         Assert.Equal(Main.StageTitle, Titles)
                         Assert.Equal("１．分数と整数のかけ算", Main.StageTitle(0))
                         ' The expected marks come in groups of five, each followed by a space; at
                         ' 21 tries the label shows twenty marks and then the count, while 3 tries
                         ' show three plain marks.
                         Dim Twenty As String = "●●●●● ●●●●● ●●●●● ●●●●● "
                         Assert.Equal({"●●●", "", Twenty & "21", "", ""}, Marks(Main))
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub SettingsTogglesHoldAfterARestart()
        ' The toggles start from whatever the saved settings hold, so the test records those
        ' values and checks their inverse instead of fixed values.
        Dim Sound As Boolean, Marutsuke As Boolean
        StartProgram(Zeros, Nothing,
                     Sub(Main)
                         Sound = Main.正誤音STSMI.Checked
                         Marutsuke = Main.丸付けMTSMI.Checked
                         Main.正誤音STSMI.PerformClick()
                         Main.丸付けMTSMI.PerformClick()
                         Assert.Equal({Not Sound, Not Marutsuke}, {Main.正誤音STSMI.Checked, Main.丸付けMTSMI.Checked})
                         Assert.Equal({Not Sound, Not Marutsuke}, {Main.Sound, Main.Marutsuke})
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
        ' Reload rereads the settings from storage, so the second run sees the flipped toggles
        ' only if closing the first run saved them.
        App.Settings.Reload()
        StartProgram(Zeros, Nothing,
                     Sub(Main)
                         Assert.Equal({Not Sound, Not Marutsuke}, {Main.正誤音STSMI.Checked, Main.丸付けMTSMI.Checked})
                         Assert.Equal({Not Sound, Not Marutsuke}, {Main.Sound, Main.Marutsuke})
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub CloseEndsTheProgram()
        StartProgram(Zeros, Nothing,
                     Sub(Main)
                         Main.閉じるCTSMI.PerformClick()
                         Assert.True(Main.IsDisposed)
                     End Sub)
    End Sub

    <Fact>
    Public Sub RecordMenuItemsFollowTheFiles()
        ' ChallengeTimes.txt is missing and result.txt has a row. Swapping the files while the
        ' window stays open flips both menu states, so the states are worked out again when 成績 is
        ' clicked.
        StartProgram(Nothing, "1,3,5" & vbLf,
                     Sub(Main)
                         Main.成績RTSMI.PerformClick()
                         Assert.True(Main.今までの成績RTSMI.Enabled)
                         Assert.False(Main.成績のクリアCTSMI.Enabled)
                         WriteData("ChallengeTimes.txt", Zeros)
                         WriteData("result.txt", Nothing)
                         Main.成績RTSMI.PerformClick()
                         Assert.False(Main.今までの成績RTSMI.Enabled)
                         Assert.True(Main.成績のクリアCTSMI.Enabled)
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
    End Sub

    ''' <summary>Opens 今までの成績 and reads each stage's bar and score.</summary>
    Private Shared Function Records(Result As String) As String()
        ' Shown stays Nothing unless the record window opens, so the caller's comparison fails
        ' when it does not.
        Dim Shown As String() = Nothing
        StartProgram(Zeros, Result,
                     Sub(Main)
                         Dim Record As FormRecord = App.Forms.FormRecord
                         WhenShown(Record, Sub()
                                               Dim Bars = {Record.CPBar1, Record.CPBar2, Record.CPBar3, Record.CPBar4, Record.CPBar5}
                                               Dim Scores = {Record.LblResult1, Record.LblResult2, Record.LblResult3, Record.LblResult4, Record.LblResult5}
                                               ' Each entry pairs a bar's Value with its score
                                               ' label, e.g. "70|  70 点(7/10)".
                                               Shown = Bars.Zip(Scores, Function(B, S) B.Value & "|" & S.Text).ToArray()
                                               Record.Close()
                                           End Sub)
                         Main.今までの成績RTSMI.PerformClick()
                         Assert.True(Record.IsDisposed)
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
        Return Shown
    End Function

    <Fact>
    Public Sub RecordShowsEachStageSummedOverItsRows()
        ' Each row is stage, right, total; the two stage-1 rows add up to 7 right of 10, which is
        ' 70. The number is padded to width 4 before 点, and a stage with no rows shows bar 0 and
        ' empty text.
        Assert.Equal({"70|  70 点(7/10)", "0|", "0|", "0|", "0|"}, Records("1,3,5" & vbLf & "1,4,5" & vbLf))
    End Sub

    <Fact>
    Public Sub RecordMergesRowsApartAndTruncatesThePercent()
        ' Stage 3's rows are not adjacent but are still merged: 2+1+0 right of 3+1+2 gives 3/6,
        ' which is 50. Stage 2's 0/4 shows "0 点" rather than the empty label that only a stage
        ' without rows gets.
        Dim Result As String = "3,2,3" & vbLf & "5,4,4" & vbLf & "3,1,1" & vbLf & "2,0,4" & vbLf & "3,0,2" & vbLf
        Assert.Equal({"0|", "0|   0 点(0/4)", "50|  50 点(3/6)", "0|", "100| 100 点(4/4)"}, Records(Result))
        ' 2 of 3 is 66.67 percent and shows as 66, so the percent is truncated, not rounded.
        Assert.Equal({"66|  66 点(2/3)", "0|", "0|", "0|", "0|"}, Records("1,2,3" & vbLf))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub ClearRecordsOnlyWhenConfirmed(Yes As Boolean)
        ' ChallengeTimes.txt gives stage 1 two tries and stage 3 one, so the marks tell a cleared
        ' state from an untouched one.
        StartProgram("1,2" & vbLf & "2,0" & vbLf & "3,1" & vbLf & "4,0" & vbLf & "5,0" & vbLf, "1,3,5" & vbLf,
                     Sub(Main)
                         Dim Confirm As FormConfirm = App.Forms.FormConfirm
                         WhenShown(Confirm, Sub()
                                                Assert.Contains("クリア", Confirm.LblMsg.Text)
                                                ' The Shown handler answers the dialog during the
                                                ' menu click, so the asserts after PerformClick see
                                                ' its outcome.
                                                If Yes Then Confirm.BtnYes.PerformClick() Else Confirm.BtnNo.PerformClick()
                                            End Sub)
                         Main.成績のクリアCTSMI.PerformClick()
                         If Yes Then
                             ' はい deletes result.txt, rewrites ChallengeTimes.txt with every stage
                             ' at 0, and empties every mark at once.
                             Assert.False(File.Exists(Path.Combine(PartsDir, "result.txt")))
                             Assert.Equal(Zeros, ReadData("ChallengeTimes.txt"))
                             Assert.Equal({"", "", "", "", ""}, Marks(Main))
                         Else
                             ' いいえ leaves both files and the marks as they were.
                             Assert.Equal("1,3,5" & vbLf, ReadData("result.txt"))
                             Assert.Equal({"●●", "", "●", "", ""}, Marks(Main))
                         End If
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTitleAndVersion()
        StartProgram(Zeros, Nothing,
                     Sub(Main)
                         Dim About As AboutBox1 = App.Forms.AboutBox1
                         WhenShown(About, Sub()
                                              Assert.Equal(App.Application.Info.Title, About.LblTitle.Text)
                                              Assert.Equal("バージョン " & App.Application.Info.Version.ToString, About.LblVersion.Text)
                                              About.BtnOK.PerformClick()
                                          End Sub)
                         Main.バージョン情報ATSMI.PerformClick()
                         ' OK's DialogResult closes the box, and it is expected to be disposed by
                         ' the time the menu click returns.
                         Assert.True(About.IsDisposed)
                         Main.閉じるCTSMI.PerformClick()
                     End Sub)
        'My.Application.Info reads the program that runs: here the tests, and part.exe when started.
        Dim Program As New ApplicationServices.AssemblyInfo(GetType(AboutBox1).Assembly)
        ' Reading the info from the assembly that holds AboutBox1 pins the title and version that
        ' the started program shows.
        Assert.Equal("小５分数のかけ算とわり算", Program.Title)
        Assert.Equal(New Version(1, 0, 0, 0), Program.Version)
    End Sub
End Class
