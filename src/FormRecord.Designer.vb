<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRecord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRecord))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMem100 = New System.Windows.Forms.Label()
        Me.lblMem50 = New System.Windows.Forms.Label()
        Me.lblMem0 = New System.Windows.Forms.Label()
        Me.LblResult5 = New System.Windows.Forms.Label()
        Me.LblResult4 = New System.Windows.Forms.Label()
        Me.LblResult3 = New System.Windows.Forms.Label()
        Me.LblResult2 = New System.Windows.Forms.Label()
        Me.LblResult1 = New System.Windows.Forms.Label()
        Me.CPBar5 = New ColorProgressBar()
        Me.CPBar4 = New ColorProgressBar()
        Me.CPBar3 = New ColorProgressBar()
        Me.CPBar2 = New ColorProgressBar()
        Me.CPBar1 = New ColorProgressBar()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 146)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(233, 18)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "５．分数と整数のわり算(分子と整数で約分できる)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(233, 18)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "４．分数と整数のわり算"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(233, 18)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "３．分数と整数のかけ算(初めに約分、答は整数)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(233, 18)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "２．分数と整数のかけ算(初めに約分、答は分数)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 18)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "１．分数と整数のかけ算"
        '
        'lblMem100
        '
        Me.lblMem100.AutoSize = True
        Me.lblMem100.Location = New System.Drawing.Point(529, 9)
        Me.lblMem100.Name = "lblMem100"
        Me.lblMem100.Size = New System.Drawing.Size(44, 18)
        Me.lblMem100.TabIndex = 73
        Me.lblMem100.Text = "１００"
        '
        'lblMem50
        '
        Me.lblMem50.AutoSize = True
        Me.lblMem50.Location = New System.Drawing.Point(387, 9)
        Me.lblMem50.Name = "lblMem50"
        Me.lblMem50.Size = New System.Drawing.Size(32, 18)
        Me.lblMem50.TabIndex = 72
        Me.lblMem50.Text = "５０"
        '
        'lblMem0
        '
        Me.lblMem0.AutoSize = True
        Me.lblMem0.Location = New System.Drawing.Point(243, 9)
        Me.lblMem0.Name = "lblMem0"
        Me.lblMem0.Size = New System.Drawing.Size(20, 18)
        Me.lblMem0.TabIndex = 71
        Me.lblMem0.Text = "０"
        '
        'LblResult5
        '
        Me.LblResult5.AutoSize = True
        Me.LblResult5.Location = New System.Drawing.Point(717, 202)
        Me.LblResult5.Name = "LblResult5"
        Me.LblResult5.Size = New System.Drawing.Size(68, 18)
        Me.LblResult5.TabIndex = 78
        Me.LblResult5.Text = "LblResult5"
        '
        'LblResult4
        '
        Me.LblResult4.AutoSize = True
        Me.LblResult4.Location = New System.Drawing.Point(717, 159)
        Me.LblResult4.Name = "LblResult4"
        Me.LblResult4.Size = New System.Drawing.Size(68, 18)
        Me.LblResult4.TabIndex = 77
        Me.LblResult4.Text = "LblResult4"
        '
        'LblResult3
        '
        Me.LblResult3.AutoSize = True
        Me.LblResult3.Location = New System.Drawing.Point(717, 116)
        Me.LblResult3.Name = "LblResult3"
        Me.LblResult3.Size = New System.Drawing.Size(68, 18)
        Me.LblResult3.TabIndex = 76
        Me.LblResult3.Text = "LblResult3"
        '
        'LblResult2
        '
        Me.LblResult2.AutoSize = True
        Me.LblResult2.Location = New System.Drawing.Point(717, 82)
        Me.LblResult2.Name = "LblResult2"
        Me.LblResult2.Size = New System.Drawing.Size(68, 18)
        Me.LblResult2.TabIndex = 75
        Me.LblResult2.Text = "LblResult2"
        '
        'LblResult1
        '
        Me.LblResult1.AutoSize = True
        Me.LblResult1.Location = New System.Drawing.Point(659, 37)
        Me.LblResult1.Name = "LblResult1"
        Me.LblResult1.Size = New System.Drawing.Size(68, 18)
        Me.LblResult1.TabIndex = 74
        Me.LblResult1.Text = "LblResult1"
        '
        'CPBar5
        '
        Me.CPBar5.BackColor = System.Drawing.SystemColors.Window
        Me.CPBar5.Location = New System.Drawing.Point(264, 248)
        Me.CPBar5.Name = "CPBar5"
        Me.CPBar5.Size = New System.Drawing.Size(300, 23)
        Me.CPBar5.TabIndex = 83
        '
        'CPBar4
        '
        Me.CPBar4.BackColor = System.Drawing.SystemColors.Window
        Me.CPBar4.Location = New System.Drawing.Point(264, 197)
        Me.CPBar4.Name = "CPBar4"
        Me.CPBar4.Size = New System.Drawing.Size(300, 23)
        Me.CPBar4.TabIndex = 82
        '
        'CPBar3
        '
        Me.CPBar3.BackColor = System.Drawing.SystemColors.Window
        Me.CPBar3.Location = New System.Drawing.Point(264, 146)
        Me.CPBar3.Name = "CPBar3"
        Me.CPBar3.Size = New System.Drawing.Size(300, 23)
        Me.CPBar3.TabIndex = 81
        '
        'CPBar2
        '
        Me.CPBar2.BackColor = System.Drawing.SystemColors.Window
        Me.CPBar2.Location = New System.Drawing.Point(264, 97)
        Me.CPBar2.Name = "CPBar2"
        Me.CPBar2.Size = New System.Drawing.Size(300, 23)
        Me.CPBar2.TabIndex = 80
        '
        'CPBar1
        '
        Me.CPBar1.BackColor = System.Drawing.SystemColors.Window
        Me.CPBar1.Location = New System.Drawing.Point(264, 49)
        Me.CPBar1.Name = "CPBar1"
        Me.CPBar1.Size = New System.Drawing.Size(300, 23)
        Me.CPBar1.TabIndex = 79
        '
        'FormRecord
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(850, 423)
        Me.Controls.Add(Me.CPBar5)
        Me.Controls.Add(Me.CPBar4)
        Me.Controls.Add(Me.CPBar3)
        Me.Controls.Add(Me.CPBar2)
        Me.Controls.Add(Me.CPBar1)
        Me.Controls.Add(Me.LblResult5)
        Me.Controls.Add(Me.LblResult4)
        Me.Controls.Add(Me.LblResult3)
        Me.Controls.Add(Me.LblResult2)
        Me.Controls.Add(Me.LblResult1)
        Me.Controls.Add(Me.lblMem100)
        Me.Controls.Add(Me.lblMem50)
        Me.Controls.Add(Me.lblMem0)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "FormRecord"
        Me.Text = "今までの成績"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblMem100 As Label
    Friend WithEvents lblMem50 As Label
    Friend WithEvents lblMem0 As Label
    Friend WithEvents LblResult5 As Label
    Friend WithEvents LblResult4 As Label
    Friend WithEvents LblResult3 As Label
    Friend WithEvents LblResult2 As Label
    Friend WithEvents LblResult1 As Label
    Friend WithEvents CPBar1 As ColorProgressBar
    Friend WithEvents CPBar2 As ColorProgressBar
    Friend WithEvents CPBar3 As ColorProgressBar
    Friend WithEvents CPBar4 As ColorProgressBar
    Friend WithEvents CPBar5 As ColorProgressBar
End Class
