Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSourcePath = New System.Windows.Forms.Label
        Me.lblToPath = New System.Windows.Forms.Label
        Me.txtSourcePath = New System.Windows.Forms.TextBox
        Me.txtToPath = New System.Windows.Forms.TextBox
        Me.btnSourceRef = New System.Windows.Forms.Button
        Me.btnToRef = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblSourcePath
        '
        Me.lblSourcePath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSourcePath.Location = New System.Drawing.Point(8, 11)
        Me.lblSourcePath.Name = "lblSourcePath"
        Me.lblSourcePath.Size = New System.Drawing.Size(96, 16)
        Me.lblSourcePath.TabIndex = 0
        Me.lblSourcePath.Text = "ソース ファイル(&S):"
        '
        'lblToPath
        '
        Me.lblToPath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblToPath.Location = New System.Drawing.Point(8, 43)
        Me.lblToPath.Name = "lblToPath"
        Me.lblToPath.Size = New System.Drawing.Size(88, 16)
        Me.lblToPath.TabIndex = 1
        Me.lblToPath.Text = "保存先(&S):"
        '
        'txtSourcePath
        '
        Me.txtSourcePath.Location = New System.Drawing.Point(104, 8)
        Me.txtSourcePath.Name = "txtSourcePath"
        Me.txtSourcePath.Size = New System.Drawing.Size(392, 19)
        Me.txtSourcePath.TabIndex = 2
        Me.txtSourcePath.Text = ""
        '
        'txtToPath
        '
        Me.txtToPath.Location = New System.Drawing.Point(104, 40)
        Me.txtToPath.Name = "txtToPath"
        Me.txtToPath.Size = New System.Drawing.Size(392, 19)
        Me.txtToPath.TabIndex = 3
        Me.txtToPath.Text = ""
        '
        'btnSourceRef
        '
        Me.btnSourceRef.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSourceRef.Location = New System.Drawing.Point(504, 8)
        Me.btnSourceRef.Name = "btnSourceRef"
        Me.btnSourceRef.Size = New System.Drawing.Size(80, 21)
        Me.btnSourceRef.TabIndex = 4
        Me.btnSourceRef.Text = "参照(&R)..."
        '
        'btnToRef
        '
        Me.btnToRef.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnToRef.Location = New System.Drawing.Point(504, 40)
        Me.btnToRef.Name = "btnToRef"
        Me.btnToRef.Size = New System.Drawing.Size(80, 21)
        Me.btnToRef.TabIndex = 5
        Me.btnToRef.Text = "参照(&E)..."
        '
        'btnStart
        '
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStart.Location = New System.Drawing.Point(504, 88)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(80, 21)
        Me.btnStart.TabIndex = 6
        Me.btnStart.Text = "開始(&S)"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 96)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(488, 16)
        Me.ProgressBar1.TabIndex = 7
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(40, 72)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(440, 16)
        Me.lblStatus.TabIndex = 8
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(592, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblStatus, Me.ProgressBar1, Me.btnStart, Me.btnToRef, Me.btnSourceRef, Me.txtToPath, Me.txtSourcePath, Me.lblToPath, Me.lblSourcePath})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Datファイルコンバーター"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblSourcePath As System.Windows.Forms.Label
    Friend WithEvents lblToPath As System.Windows.Forms.Label
    Friend WithEvents txtSourcePath As System.Windows.Forms.TextBox
    Friend WithEvents txtToPath As System.Windows.Forms.TextBox
    Friend WithEvents btnSourceRef As System.Windows.Forms.Button
    Friend WithEvents btnToRef As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
