<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GBNictTime = New System.Windows.Forms.GroupBox()
        Me.LNictTime = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GBPCTime = New System.Windows.Forms.GroupBox()
        Me.BSetPCTime = New System.Windows.Forms.Button()
        Me.LLagTime = New System.Windows.Forms.Label()
        Me.LPCTime = New System.Windows.Forms.Label()
        Me.CBURLList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBAutoCheck = New System.Windows.Forms.CheckBox()
        Me.BGetLagTime = New System.Windows.Forms.Button()
        Me.CBShowPC = New System.Windows.Forms.CheckBox()
        Me.CBShowMill = New System.Windows.Forms.CheckBox()
        Me.GBNictTime.SuspendLayout()
        Me.GBPCTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBNictTime
        '
        Me.GBNictTime.Controls.Add(Me.LNictTime)
        Me.GBNictTime.Location = New System.Drawing.Point(12, 78)
        Me.GBNictTime.Name = "GBNictTime"
        Me.GBNictTime.Size = New System.Drawing.Size(260, 34)
        Me.GBNictTime.TabIndex = 5
        Me.GBNictTime.TabStop = False
        Me.GBNictTime.Text = "現在時刻(nict.go.jp)"
        '
        'LNictTime
        '
        Me.LNictTime.AutoSize = True
        Me.LNictTime.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LNictTime.Location = New System.Drawing.Point(6, 15)
        Me.LNictTime.Name = "LNictTime"
        Me.LNictTime.Size = New System.Drawing.Size(120, 16)
        Me.LNictTime.TabIndex = 0
        Me.LNictTime.Text = "Nict時刻を表示"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'GBPCTime
        '
        Me.GBPCTime.Controls.Add(Me.BSetPCTime)
        Me.GBPCTime.Controls.Add(Me.LLagTime)
        Me.GBPCTime.Controls.Add(Me.LPCTime)
        Me.GBPCTime.Location = New System.Drawing.Point(12, 118)
        Me.GBPCTime.Name = "GBPCTime"
        Me.GBPCTime.Size = New System.Drawing.Size(260, 47)
        Me.GBPCTime.TabIndex = 7
        Me.GBPCTime.TabStop = False
        Me.GBPCTime.Text = "PC内部時計"
        '
        'BSetPCTime
        '
        Me.BSetPCTime.Location = New System.Drawing.Point(164, 18)
        Me.BSetPCTime.Name = "BSetPCTime"
        Me.BSetPCTime.Size = New System.Drawing.Size(90, 23)
        Me.BSetPCTime.TabIndex = 2
        Me.BSetPCTime.Text = "PC時刻修正"
        Me.BSetPCTime.UseVisualStyleBackColor = True
        '
        'LLagTime
        '
        Me.LLagTime.AutoSize = True
        Me.LLagTime.Location = New System.Drawing.Point(6, 31)
        Me.LLagTime.Name = "LLagTime"
        Me.LLagTime.Size = New System.Drawing.Size(91, 12)
        Me.LLagTime.TabIndex = 1
        Me.LLagTime.Text = "時刻のズレを表示"
        '
        'LPCTime
        '
        Me.LPCTime.AutoSize = True
        Me.LPCTime.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LPCTime.Location = New System.Drawing.Point(6, 15)
        Me.LPCTime.Name = "LPCTime"
        Me.LPCTime.Size = New System.Drawing.Size(126, 16)
        Me.LPCTime.TabIndex = 0
        Me.LPCTime.Text = "PCの時刻を表示"
        '
        'CBURLList
        '
        Me.CBURLList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBURLList.Enabled = False
        Me.CBURLList.FormattingEnabled = True
        Me.CBURLList.Items.AddRange(New Object() {"https://ntp-a1.nict.go.jp/cgi-bin/ntp", "http://ntp-a1.nict.go.jp/cgi-bin/ntp", "https://ntp-b1.nict.go.jp/cgi-bin/ntp", "http://ntp-b1.nict.go.jp/cgi-bin/ntp"})
        Me.CBURLList.Location = New System.Drawing.Point(152, 24)
        Me.CBURLList.Name = "CBURLList"
        Me.CBURLList.Size = New System.Drawing.Size(120, 20)
        Me.CBURLList.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(150, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "時刻取得先"
        '
        'CBAutoCheck
        '
        Me.CBAutoCheck.AutoSize = True
        Me.CBAutoCheck.Location = New System.Drawing.Point(12, 56)
        Me.CBAutoCheck.Name = "CBAutoCheck"
        Me.CBAutoCheck.Size = New System.Drawing.Size(134, 16)
        Me.CBAutoCheck.TabIndex = 12
        Me.CBAutoCheck.Text = "時刻を自動更新しない"
        Me.CBAutoCheck.UseVisualStyleBackColor = True
        '
        'BGetLagTime
        '
        Me.BGetLagTime.Enabled = False
        Me.BGetLagTime.Location = New System.Drawing.Point(152, 52)
        Me.BGetLagTime.Name = "BGetLagTime"
        Me.BGetLagTime.Size = New System.Drawing.Size(120, 23)
        Me.BGetLagTime.TabIndex = 10
        Me.BGetLagTime.Text = "手動更新する"
        Me.BGetLagTime.UseVisualStyleBackColor = True
        '
        'CBShowPC
        '
        Me.CBShowPC.AutoSize = True
        Me.CBShowPC.Checked = True
        Me.CBShowPC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBShowPC.Location = New System.Drawing.Point(12, 34)
        Me.CBShowPC.Name = "CBShowPC"
        Me.CBShowPC.Size = New System.Drawing.Size(115, 16)
        Me.CBShowPC.TabIndex = 11
        Me.CBShowPC.Text = "PC時刻を表示する"
        Me.CBShowPC.UseVisualStyleBackColor = True
        '
        'CBShowMill
        '
        Me.CBShowMill.AutoSize = True
        Me.CBShowMill.Location = New System.Drawing.Point(12, 12)
        Me.CBShowMill.Name = "CBShowMill"
        Me.CBShowMill.Size = New System.Drawing.Size(112, 16)
        Me.CBShowMill.TabIndex = 6
        Me.CBShowMill.Text = "ミリ秒を表示しない"
        Me.CBShowMill.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 177)
        Me.Controls.Add(Me.GBNictTime)
        Me.Controls.Add(Me.GBPCTime)
        Me.Controls.Add(Me.CBURLList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CBAutoCheck)
        Me.Controls.Add(Me.BGetLagTime)
        Me.Controls.Add(Me.CBShowPC)
        Me.Controls.Add(Me.CBShowMill)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(300, 216)
        Me.MinimumSize = New System.Drawing.Size(300, 163)
        Me.Name = "Form1"
        Me.Text = "GetNictTime"
        Me.GBNictTime.ResumeLayout(False)
        Me.GBNictTime.PerformLayout()
        Me.GBPCTime.ResumeLayout(False)
        Me.GBPCTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GBNictTime As GroupBox
    Friend WithEvents LNictTime As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents GBPCTime As GroupBox
    Friend WithEvents BSetPCTime As Button
    Friend WithEvents LLagTime As Label
    Friend WithEvents LPCTime As Label
    Friend WithEvents CBURLList As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CBAutoCheck As CheckBox
    Friend WithEvents BGetLagTime As Button
    Friend WithEvents CBShowPC As CheckBox
    Friend WithEvents CBShowMill As CheckBox
End Class
