<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_COM01_001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.lblFrmTitle = New System.Windows.Forms.Label()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.pnlFoot = New System.Windows.Forms.Panel()
        Me.btnF5 = New System.Windows.Forms.Button()
        Me.btnF6 = New System.Windows.Forms.Button()
        Me.btnF7 = New System.Windows.Forms.Button()
        Me.btnF8 = New System.Windows.Forms.Button()
        Me.btnF9 = New System.Windows.Forms.Button()
        Me.btnF10 = New System.Windows.Forms.Button()
        Me.btnF11 = New System.Windows.Forms.Button()
        Me.pnlTitle.SuspendLayout()
        Me.pnlFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.pnlTitle.Controls.Add(Me.lblFrmTitle)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(792, 34)
        Me.pnlTitle.TabIndex = 0
        '
        'lblFrmTitle
        '
        Me.lblFrmTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFrmTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblFrmTitle.ForeColor = System.Drawing.Color.White
        Me.lblFrmTitle.Name = "lblFrmTitle"
        Me.lblFrmTitle.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblFrmTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl1
        '
        Me.pnl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1.Location = New System.Drawing.Point(0, 34)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(792, 490)
        Me.pnl1.TabIndex = 1
        '
        'pnlFoot
        '
        Me.pnlFoot.Controls.Add(Me.btnF5)
        Me.pnlFoot.Controls.Add(Me.btnF6)
        Me.pnlFoot.Controls.Add(Me.btnF7)
        Me.pnlFoot.Controls.Add(Me.btnF8)
        Me.pnlFoot.Controls.Add(Me.btnF9)
        Me.pnlFoot.Controls.Add(Me.btnF10)
        Me.pnlFoot.Controls.Add(Me.btnF11)
        Me.pnlFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFoot.Location = New System.Drawing.Point(0, 524)
        Me.pnlFoot.Name = "pnlFoot"
        Me.pnlFoot.Size = New System.Drawing.Size(792, 42)
        Me.pnlFoot.TabIndex = 2
        '
        'btnF5 … btnF11
        '
        Dim abtn() As System.Windows.Forms.Button = {Me.btnF5, Me.btnF6, Me.btnF7, Me.btnF8, Me.btnF9, Me.btnF10, Me.btnF11}
        For i As Integer = 0 To abtn.Length - 1
            abtn(i).Location = New System.Drawing.Point(6 + i * 112, 7)
            abtn(i).Name = "btnF" & (i + 5)
            abtn(i).Size = New System.Drawing.Size(106, 28)
            abtn(i).TabStop = False
            abtn(i).UseVisualStyleBackColor = True
        Next
        '
        'FRM_COM01_001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnlFoot)
        Me.Controls.Add(Me.pnlTitle)
        Me.KeyPreview = True
        Me.Name = "FRM_COM01_001"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlFoot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents lblFrmTitle As System.Windows.Forms.Label
    Friend WithEvents pnl1 As System.Windows.Forms.Panel
    Friend WithEvents pnlFoot As System.Windows.Forms.Panel
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents btnF6 As System.Windows.Forms.Button
    Friend WithEvents btnF7 As System.Windows.Forms.Button
    Friend WithEvents btnF8 As System.Windows.Forms.Button
    Friend WithEvents btnF9 As System.Windows.Forms.Button
    Friend WithEvents btnF10 As System.Windows.Forms.Button
    Friend WithEvents btnF11 As System.Windows.Forms.Button
End Class
