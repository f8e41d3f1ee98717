<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lstMessage = New System.Windows.Forms.ListBox()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtQslMark = New System.Windows.Forms.TextBox()
        Me.btnExplorer = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(144, 66)
        Me.txtFileName.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFileName.Size = New System.Drawing.Size(472, 23)
        Me.txtFileName.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtFileName, "入力ファイル名を指定します。")
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = true
        Me.lblTitle.Font = New System.Drawing.Font("メイリオ", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.lblTitle.Location = New System.Drawing.Point(21, 20)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(521, 24)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "HamLogのCSVファイルをJARL全世界10,000局アワード用に変換する"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.Label1.Location = New System.Drawing.Point(33, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 18)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "入力ファイル ："
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(571, 121)
        Me.btnStart.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(95, 41)
        Me.btnStart.TabIndex = 3
        Me.btnStart.Text = "変換開始"
        Me.ToolTip1.SetToolTip(Me.btnStart, "データの変換処理を開始する。")
        Me.btnStart.UseVisualStyleBackColor = true
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(571, 166)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(95, 41)
        Me.btnExit.TabIndex = 4
        Me.btnExit.Text = "終了"
        Me.ToolTip1.SetToolTip(Me.btnExit, "プログラムを終了する。")
        Me.btnExit.UseVisualStyleBackColor = true
        '
        'lstMessage
        '
        Me.lstMessage.FormattingEnabled = true
        Me.lstMessage.IntegralHeight = false
        Me.lstMessage.Location = New System.Drawing.Point(21, 115)
        Me.lstMessage.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lstMessage.Name = "lstMessage"
        Me.lstMessage.ScrollAlwaysVisible = true
        Me.lstMessage.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstMessage.Size = New System.Drawing.Size(533, 94)
        Me.lstMessage.TabIndex = 2
        Me.lstMessage.TabStop = false
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(627, 66)
        Me.btnOpenFile.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(39, 20)
        Me.btnOpenFile.TabIndex = 1
        Me.btnOpenFile.Text = "・・・"
        Me.ToolTip1.SetToolTip(Me.btnOpenFile, "ファイルを開くダイアログを表示する。")
        Me.btnOpenFile.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label2.Location = New System.Drawing.Point(546, -2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 15)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Studio Selmetix(VALNODOR)"
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128,Byte))
        Me.Label3.Location = New System.Drawing.Point(21, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 18)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "QSL受領マーク ："
        '
        'txtQslMark
        '
        Me.txtQslMark.Location = New System.Drawing.Point(144, 90)
        Me.txtQslMark.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtQslMark.Name = "txtQslMark"
        Me.txtQslMark.Size = New System.Drawing.Size(92, 23)
        Me.txtQslMark.TabIndex = 2
        Me.txtQslMark.Text = "*,L,E"
        Me.ToolTip1.SetToolTip(Me.txtQslMark, "QSL受領のマークをカンマ区切りで指定する。")
        '
        'btnExplorer
        '
        Me.btnExplorer.Image = My.Resources.Resources.icons_フォルダーを開く_48
        Me.btnExplorer.Location = New System.Drawing.Point(627, 90)
        Me.btnExplorer.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.Size = New System.Drawing.Size(39, 26)
        Me.btnExplorer.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnExplorer, "ファイルを出力したフォルダーを表示する。")
        Me.btnExplorer.UseVisualStyleBackColor = true
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 15!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(677, 218)
        Me.Controls.Add(Me.btnExplorer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtQslMark)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.lstMessage)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.txtFileName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HL_WW10k"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents txtFileName As TextBox
    Friend WithEvents lblTitle As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnStart As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents lstMessage As ListBox
    Friend WithEvents btnOpenFile As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtQslMark As TextBox
    Friend WithEvents btnExplorer As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
