<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormStage
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormStage))
        Me.BtnJudge = New System.Windows.Forms.Button()
        Me.BtnQuestion = New System.Windows.Forms.Button()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.PicAdvice = New System.Windows.Forms.PictureBox()
        Me.LblAdvice = New System.Windows.Forms.Label()
        Me.VSBAdvice = New System.Windows.Forms.VScrollBar()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.PicQuestionArea = New System.Windows.Forms.PictureBox()
        Me.LblBlink = New System.Windows.Forms.Label()
        CType(Me.PicAdvice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicQuestionArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnJudge
        '
        Me.BtnJudge.Location = New System.Drawing.Point(196, 39)
        Me.BtnJudge.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.BtnJudge.Name = "BtnJudge"
        Me.BtnJudge.Size = New System.Drawing.Size(63, 33)
        Me.BtnJudge.TabIndex = 105
        Me.BtnJudge.Text = "答あわせ"
        Me.BtnJudge.UseVisualStyleBackColor = True
        '
        'BtnQuestion
        '
        Me.BtnQuestion.Location = New System.Drawing.Point(33, 39)
        Me.BtnQuestion.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.BtnQuestion.Name = "BtnQuestion"
        Me.BtnQuestion.Size = New System.Drawing.Size(63, 33)
        Me.BtnQuestion.TabIndex = 104
        Me.BtnQuestion.Text = "問題"
        Me.BtnQuestion.UseVisualStyleBackColor = True
        '
        'LblProgress
        '
        Me.LblProgress.AutoSize = True
        Me.LblProgress.Location = New System.Drawing.Point(424, 75)
        Me.LblProgress.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(58, 18)
        Me.LblProgress.TabIndex = 138
        Me.LblProgress.Text = "Progress"
        '
        'Timer
        '
        '
        'PicAdvice
        '
        Me.PicAdvice.Location = New System.Drawing.Point(497, 96)
        Me.PicAdvice.Name = "PicAdvice"
        Me.PicAdvice.Size = New System.Drawing.Size(314, 292)
        Me.PicAdvice.TabIndex = 142
        Me.PicAdvice.TabStop = False
        '
        'LblAdvice
        '
        Me.LblAdvice.AutoSize = True
        Me.LblAdvice.Location = New System.Drawing.Point(506, 75)
        Me.LblAdvice.Name = "LblAdvice"
        Me.LblAdvice.Size = New System.Drawing.Size(68, 18)
        Me.LblAdvice.TabIndex = 143
        Me.LblAdvice.Text = "アドバイス"
        '
        'VSBAdvice
        '
        Me.VSBAdvice.Location = New System.Drawing.Point(793, 96)
        Me.VSBAdvice.Name = "VSBAdvice"
        Me.VSBAdvice.Size = New System.Drawing.Size(17, 292)
        Me.VSBAdvice.TabIndex = 145
        '
        'BtnNext
        '
        Me.BtnNext.Location = New System.Drawing.Point(102, 42)
        Me.BtnNext.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(63, 33)
        Me.BtnNext.TabIndex = 147
        Me.BtnNext.Text = "次に進む"
        Me.BtnNext.UseVisualStyleBackColor = True
        '
        'PicQuestionArea
        '
        Me.PicQuestionArea.Location = New System.Drawing.Point(33, 96)
        Me.PicQuestionArea.Name = "PicQuestionArea"
        Me.PicQuestionArea.Size = New System.Drawing.Size(449, 292)
        Me.PicQuestionArea.TabIndex = 148
        Me.PicQuestionArea.TabStop = False
        '
        'LblBlink
        '
        Me.LblBlink.AutoSize = True
        Me.LblBlink.Location = New System.Drawing.Point(163, 188)
        Me.LblBlink.Name = "LblBlink"
        Me.LblBlink.Size = New System.Drawing.Size(53, 18)
        Me.LblBlink.TabIndex = 149
        Me.LblBlink.Text = "LblBlink"
        '
        'FormStage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 429)
        Me.Controls.Add(Me.LblBlink)
        Me.Controls.Add(Me.PicQuestionArea)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.VSBAdvice)
        Me.Controls.Add(Me.LblAdvice)
        Me.Controls.Add(Me.PicAdvice)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.BtnJudge)
        Me.Controls.Add(Me.BtnQuestion)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "FormStage"
        CType(Me.PicAdvice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicQuestionArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnJudge As Button
    Friend WithEvents BtnQuestion As Button
    Friend WithEvents LblProgress As Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents PicAdvice As PictureBox
    Friend WithEvents LblAdvice As Label
    Friend WithEvents VSBAdvice As VScrollBar
    Friend WithEvents BtnNext As Button
    Friend WithEvents PicQuestionArea As PictureBox
    Friend WithEvents LblBlink As Label
End Class
