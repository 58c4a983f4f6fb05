''' <summary>
''' 共通画面：タイトル（pnlTitle）、本体（pnl1）、ファンクションボタン（pnlFoot の btnF5～btnF11）。
''' ボタンのクリックか同じファンクションキーで SubF5Syori～SubF11Syori を実行する
''' </summary>
Public Class FRM_COM01_001

#Region "列挙"
    ''' <summary>ファンクションボタン</summary>
    Public Enum SyoriBtnIdxCom
        ''' <summary>
        ''' The values equal the function-key numbers; the key handler and FnButton convert a key or
        ''' value into an array index by subtracting F5.
        ''' </summary>
        F5 = 5
        F6 = 6
        F7 = 7
        F8 = 8
        F9 = 9
        F10 = 10
        F11 = 11
    End Enum

    ''' <summary>ファンクションボタンの状態</summary>
    Public Enum SyoriBtnState
        CanUse = 0
        OutOfUse = 1
    End Enum
#End Region

#Region "変数定義"
    ''' <summary>処理中画面</summary>
    Protected m_frmSyori As FRM_COM09_001
    ''' <summary>前回のプリンタを記録する ini のキー（詳細設定画面が保存するキー）</summary>
    Protected m_iniKeyPrinterNm As String = "ZenkaiPrinterName"
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ファンクションボタンを使える／使えないにする。使えないボタンはキーでも動かない
    ''' </summary>
    Protected Sub SyoriBtnChg(ByVal PI_Idx As SyoriBtnIdxCom, ByVal PI_State As SyoriBtnState)
        FnButton(PI_Idx).Enabled = (PI_State = SyoriBtnState.CanUse)
    End Sub

    Private Function FnButton(ByVal PI_Idx As SyoriBtnIdxCom) As Button
        ' Index = value − 5, so F5 is 0 and F11 is 6; the array order must match the enum order.
        Return {btnF5, btnF6, btnF7, btnF8, btnF9, btnF10, btnF11}(PI_Idx - SyoriBtnIdxCom.F5)
    End Function

    Private Sub FRM_COM01_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Keys.F5 to Keys.F11 are consecutive values, so a range test is enough; keys pressed with
        ' Shift, Ctrl or Alt are ignored.
        If e.KeyCode < Keys.F5 Or e.KeyCode > Keys.F11 Or e.Modifiers <> Keys.None Then Exit Sub
        Dim idx As SyoriBtnIdxCom = CType(e.KeyCode - Keys.F5 + SyoriBtnIdxCom.F5, SyoriBtnIdxCom)
        ' While the form or the button is disabled, the key is neither handled nor run, which
        ' matches what a disabled button does for a click.
        If Not Me.Enabled Or Not FnButton(idx).Enabled Then Exit Sub
        e.Handled = True
        RunSyori(idx)
    End Sub

    Private Sub btnFn_Click(sender As Object, e As EventArgs) Handles btnF5.Click, btnF6.Click, btnF7.Click, btnF8.Click,
                                                                     btnF9.Click, btnF10.Click, btnF11.Click
        ' The number comes from the button's name after "btnF": "btnF10".Substring(4) gives "10",
        ' which is F10. Renaming a button breaks this.
        RunSyori(CType(CInt(CType(sender, Button).Name.Substring(4)), SyoriBtnIdxCom))
    End Sub

    Private Sub RunSyori(ByVal PI_Idx As SyoriBtnIdxCom)
        Select Case PI_Idx
            Case SyoriBtnIdxCom.F5 : SubF5Syori()
            Case SyoriBtnIdxCom.F6 : SubF6Syori()
            Case SyoriBtnIdxCom.F7 : SubF7Syori()
            Case SyoriBtnIdxCom.F8 : SubF8Syori()
            Case SyoriBtnIdxCom.F9 : SubF9Syori()
            Case SyoriBtnIdxCom.F10 : SubF10Syori()
            Case SyoriBtnIdxCom.F11 : SubF11Syori()
        End Select
    End Sub

#Region "ファンクション処理（派生画面で実装）"
    ''' <summary>
    ''' These bodies are empty, so a key or button whose method a derived screen does not override
    ''' does nothing.
    ''' </summary>
    Protected Overridable Sub SubF5Syori()
    End Sub
    Protected Overridable Sub SubF6Syori()
    End Sub
    Protected Overridable Sub SubF7Syori()
    End Sub
    Protected Overridable Sub SubF8Syori()
    End Sub
    Protected Overridable Sub SubF9Syori()
    End Sub
    Protected Overridable Sub SubF10Syori()
    End Sub
    Protected Overridable Sub SubF11Syori()
    End Sub
#End Region

End Class
