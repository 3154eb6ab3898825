Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows for the tests on one long-lived thread, as the program runs on its one
''' UI thread: My.Forms and My.Application belong to a thread, and My.Settings saves on the Shutdown
''' of the first thread that reads it.
''' </summary>
Friend Module Ui
    Private ReadOnly Jobs As New BlockingCollection(Of Action)
    Private ReadOnly Worker As Thread = StartWorker()
    Private Failure As ExceptionDispatchInfo

    ''' <summary>ChallengeTimes.txt as 成績のクリア writes it: no try at any stage.</summary>
    Friend Const Zeros As String = "1,0" & vbLf & "2,0" & vbLf & "3,0" & vbLf & "4,0" & vbLf & "5,0" & vbLf

    ''' <summary>The program's data folder, Application.StartupPath\Parts.</summary>
    Friend ReadOnly PartsDir As String = Path.Combine(Application.StartupPath, "Parts")

    Private Function StartWorker() As Thread
        Dim T As New Thread(Sub()
                                For Each Job As Action In Jobs.GetConsumingEnumerable()
                                    Job()
                                Next
                            End Sub)
        T.IsBackground = True
        T.SetApartmentState(ApartmentState.STA)
        T.Start()
        Return T
    End Function

    ''' <summary>
    ''' Writes the data files (Nothing deletes one), starts the program as its start command does
    ''' (My.Application → FormMain), runs Act once the main window shows, and returns when the program
    ''' has ended, by Act's 閉じる or by itself; a failure inside fails the test.
    ''' </summary>
    Sub StartProgram(ChallengeTimes As String, Result As String, Act As Action(Of FormMain))
        WriteData("ChallengeTimes.txt", ChallengeTimes)
        WriteData("result.txt", Result)
        Failure = Nothing
        Dim Done As New ManualResetEventSlim
        Jobs.Add(Sub()
                     Try
                         App.Forms.FormMain = Nothing
                         Dim Main As FormMain = App.Forms.FormMain
                         WhenShown(Main, Sub() Act(Main))
                         App.Application.Run(New String() {})
                     Catch ex As Exception
                         If Failure Is Nothing Then Failure = ExceptionDispatchInfo.Capture(ex)
                     Finally
                         For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                             F.Dispose()
                         Next
                         Done.Set()
                     End Try
                 End Sub)
        Assert.True(Done.Wait(TimeSpan.FromMinutes(2)), "the program did not end")
        If Failure IsNot Nothing Then Failure.Throw()
    End Sub

    Sub WriteData(Name As String, Text As String)
        Dim FileName As String = Path.Combine(PartsDir, Name)
        If Text Is Nothing Then
            File.Delete(FileName)
        Else
            File.WriteAllText(FileName, Text)
        End If
    End Sub

    Function ReadData(Name As String) As String
        Return File.ReadAllText(Path.Combine(PartsDir, Name)).Replace(vbCr, "")
    End Function

    ''' <summary>
    ''' Runs Act when Form is next shown (Mono raises Shown at every Show). A failure is kept for the
    ''' test and closes the form, as Mono's message loop would otherwise swallow it and leave the
    ''' window waiting.
    ''' </summary>
    Sub WhenShown(Form As Form, Act As Action)
        Dim Handler As EventHandler = Nothing
        Handler = Sub()
                      RemoveHandler Form.Shown, Handler
                      Try
                          Act()
                      Catch ex As Exception
                          If Failure Is Nothing Then Failure = ExceptionDispatchInfo.Capture(ex)
                          Form.Close()
                      End Try
                  End Sub
        AddHandler Form.Shown, Handler
    End Sub

    ''' <summary>A mouse click on a control, as the user gives it.</summary>
    Sub Click(Target As Control)
        Dim Args As New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)
        For Each Name As String In {"OnClick", "OnMouseClick"}
            GetType(Control).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
        Next
    End Sub

    ''' <summary>A private field of the program's code.</summary>
    Function Field(Of T)(Owner As Object, Name As String) As T
        Return DirectCast(Owner.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner), T)
    End Function

    ''' <summary>Types Digits into Box through the number pad that a click on the box opens.</summary>
    Sub TypeWithPad(Pad As FormSoftwareKey, Box As Label, Digits As String)
        WhenShown(Pad, Sub()
                           Key(Pad, "消す")
                           For Each Digit As Char In Digits
                               Key(Pad, Digit)
                           Next
                           Key(Pad, "閉じる")
                       End Sub)
        Click(Box)
    End Sub

    Private Sub Key(Pad As FormSoftwareKey, Text As String)
        Pad.Controls.OfType(Of Button)().Single(Function(B) B.Text = Text).PerformClick()
    End Sub
End Module
