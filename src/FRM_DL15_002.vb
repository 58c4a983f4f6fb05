''' <summary>
''' Edits the print conditions for the 出荷検品リスト. The constructor loads the shared m_Joken settings
''' into the controls and fills the printer list. OK validates the entered ranges, writes the
''' controls back into m_Joken, saves the chosen printer in the program's INI file and closes with
''' DialogResult.OK. Each Init, Check and Set function starts at RTN_ERR, returns RTN_OK only on
''' reaching its end, and passes exception text out through a ByRef string, which the calling event
''' shows from its Finally block. 受注No values are right-aligned to nine characters and compared as
''' strings, while 売上No values are compared as integers. The first condition group starts collapsed,
''' and btnKyouyu toggles it, which shifts the groups below and resizes the form.
''' </summary>
Public Class FRM_DL15_002
    ''' <summary>
    ''' Designer height of grpJoken1, captured before the first collapse; DispJoken1 derives its
    ''' shift from it.
    ''' </summary>
    Dim m_Height_Joken1 As Integer
    ''' <summary>
    ''' Whether grpJoken1 is expanded; starting False makes the constructor collapse the group.
    ''' </summary>
    Dim m_IsDispJoken1 As Boolean = False

    '/*************************************************************************************************/
    '/* 機能          : コンストラクタ                              　　　　                        */
    '/* 返り値        : N/A            -                                                              */
    '/* 機能説明      : 初期処理                                                                      */
    '/* 備考          : N/A                                                                           */
    '/*************************************************************************************************/
    Public Sub New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        'InitializeComponent() 呼び出しの後で初期化を追加します。

        Dim strMsg As String = ""
        ' Exit Sub inside Try still runs Finally, so an init function that fails with a message
        ' still gets it shown and the DialogResult set to Abort.
        Try

            CtlDef.SetShortcuts(Me, GcShortcut1, Nothing, True)

            ' The 事業 combo is filled first because InitControl selects m_Joken.JigyouCd in it.
            FK04.FK04_SetCombo_Jigyou(True, strMsg, cboJigyou)

            ''得意先
            Me.txtTokskCd.m_GaikokuCheckOn = 1
            Me.txtTokskCd.m_GaikokuLockOn = 2
            If InitControl(strMsg) < 0 Then
                Exit Sub
            End If

            If InitPrinter(strMsg) < 0 Then
                Exit Sub
            End If

            ' Read before DispJoken1 collapses the group; reading it afterwards would store 20 and
            ' make every later shift 20 - 20 = 0.
            m_Height_Joken1 = grpJoken1.Height
            DispJoken1(m_IsDispJoken1)

            ActiveControl = txtDenNoFr

        Catch ex As Exception
            Dim st As New StackTrace()
            ' Frame 0 of a new StackTrace is the current method, so the message ends with this
            ' class and method name.
            strMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "出荷検品リスト", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = DialogResult.Abort
            End If
        End Try
    End Sub

    '/*************************************************************************************************/
    '/* 機能          : 特殊キーの処理                                                                */
    '/* 返り値        : N/A            -                                                              */
    '/* 機能説明      : ファンクションキー処理やコントロールキーの同時押し等の特殊処理を行う          */
    '/* 備考          : N/A                                                                           */
    '/*************************************************************************************************/
    Private Sub FRM_DL15_002_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' While a custom control's list is open the key is left to it, so Escape closes the list
        ' rather than the dialog.
        If CtlDef.GetCustomControlIsDroppedDown(Me.ActiveControl) Then Exit Sub
        If Not Me.Enabled Then Exit Sub

        Select Case e.KeyCode

            Case Keys.Escape
                e.Handled = True
                ' Escape acts as Cancel and F5 as OK; both handlers ignore sender and e, so
                ' Nothing is passed.
                btnCancel_Click(Nothing, Nothing)

            Case Keys.F5
                e.Handled = True
                btnOk_Click(Nothing, Nothing)

        End Select

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim strMsg As String = ""
        Try
            ' The log entry is written before any check, so it is recorded even when validation
            ' stops the save.
            FK01_WriteOpeLog("設定", "詳細設定の保存")

            ' Order matters: the From handler pads and may copy itself into an empty or smaller
            ' To, then To is padded, so ErrCheck compares two nine-character strings.
            Call txtJyuNoFr_Validated(Nothing, Nothing)
            Call txtJyuNoTo_Validated(Nothing, Nothing)
            ' The ranges are checked before txtDenNoFr_Validated raises 売上No To to From.
            If ErrCheck(strMsg) < 0 Then Exit Sub
            Call txtDenNoFr_Validated(Nothing, Nothing)

            If SetJoken(strMsg) < 0 Then Exit Sub

            ' The section is the form name with 002 replaced by 001, e.g. FRM_DL15_002 becomes
            ' FRM_DL15_001; InitPrinter reads the same key, so the next opening preselects this
            ' printer.
            Com05_IniSet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", Me.cboPrinter.SelectedItem.Text)

            WriteUnyo_Kyoyu()

            ' Setting OK before Close reports success to the caller; Cancel and Escape close
            ' without setting it.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            Dim st As New StackTrace()
            strMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        Finally
            ' After a range error strMsg is empty because ErrCheck already showed its own message;
            ' in both cases Close is skipped and the form stays open.
            If strMsg <> "" Then
                MessageBox.Show(strMsg, "出荷検品リスト", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns RTN_OK when the ranges are consistent and RTN_ERR otherwise. On a range error it
    ''' shows its own message and leaves PO_ErrMsg empty. PO_ErrMsg is only filled on an exception.
    ''' </summary>
    Private Function ErrCheck(ByRef PO_ErrMsg As String) As Integer

        ErrCheck = RTN_ERR

        Try
            PO_ErrMsg = ""

            ' The name and free-text boxes are trimmed in place, so the screen shows what will be
            ' saved.
            txtTokskNm.Text = Trim(txtTokskNm.Text)
            txtNonyuNm.Text = Trim(txtNonyuNm.Text)

            txtTokskTno.Text = Trim(txtTokskTno.Text)
            txtTekiyo.Text = Trim(txtTekiyo.Text)

            txtHinNm.Text = Trim(txtHinNm.Text)

            txtKenmei.Text = Trim(txtKenmei.Text)
            txtBikou.Text = Trim(txtBikou.Text)

            '売上Noの入力範囲の整合性チェック
            If Trim(txtDenNoFr.Text) <> "" And Trim(txtDenNoTo.Text) <> "" Then
                ' CInt makes the comparison numeric: From 50 and To 9 is rejected, although as
                ' strings "50" sorts before "9".
                If CInt(txtDenNoFr.Text) > CInt(txtDenNoTo.Text) Then
                    Me.ActiveControl = txtDenNoTo
                    MessageBox.Show("売上Noの範囲指定が不正です", "出荷検品リスト", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                End If
            End If

            '受注Noの入力範囲の整合性チェック
            If Trim(txtJyuNoFr.Text) <> "" And Trim(txtJyuNoTo.Text) <> "" Then
                ' A string comparison that orders digit values by size only because both were
                ' padded to nine characters: From "      123" and To "       99" differ first
                ' where From has '1' and To a space, so From is greater and the range is rejected.
                If (txtJyuNoFr.Text) > (txtJyuNoTo.Text) Then
                    Me.ActiveControl = txtJyuNoTo
                    MessageBox.Show("受注Noの範囲指定が不正です", "出荷検品リスト", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                End If
            End If


            ErrCheck = RTN_OK
        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        End Try
    End Function

    Private Function InitPrinter(ByRef PO_ErrMsg As String) As Integer

        InitPrinter = RTN_ERR

        Dim strMsg As String = ""
        Try

            Dim strZenkaiPrntName As String = ""
            Dim strMainPrinterName As String = ""

            ' The value is used only when the read returns 0 and is non-empty; otherwise the
            ' previous-printer name stays empty.
            If Com05_IniGet(FK01.gstrMyPgIniFullPath, Replace(Me.Name, "002", "001"), "ZenkaiPrinterName", strMsg) = 0 And strMsg <> "" Then
                strZenkaiPrntName = Trim(strMsg)
            End If
            Dim intI As Integer

            Dim strWrk As String = Com02_CheckWanPrinter(strZenkaiPrntName, "", False)

            'プリンターコンボボックスの設定
            Dim astrPrinter() As String = FK04_GetPrinter(strMainPrinterName)

            For intI = 0 To astrPrinter.Length - 1
                ' Each printer name is both the display text and the value of its entry.
                Me.cboPrinter.AddList(astrPrinter(intI), astrPrinter(intI))
            Next

            ' Only the name returned by Com02_CheckWanPrinter is used. An empty result falls back
            ' to strMainPrinterName.
            If strWrk <> "" Then
                FK04_GetComboSelectIndex(cboPrinter, strWrk, True, 0, 1)
            Else
                FK04_GetComboSelectIndex(cboPrinter, strMainPrinterName, True, 0, 1)
                ' When the fallback name matches nothing and the list has entries, the first
                ' printer is selected, so a printer is still chosen on opening.
                If cboPrinter.SelectedIndex = -1 And cboPrinter.Items.Count > 0 Then cboPrinter.SelectedIndex = 0
            End If

            InitPrinter = RTN_OK
        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        End Try
    End Function


    Private Function InitControl(ByRef PO_ErrMsg As String) As Integer

        InitControl = RTN_ERR

        Try
            With m_Joken

                ' Any value other than Zero or Space selects the 'none' radio, and SetJoken maps
                ' that radio back to Nasi.
                Select Case .SurInjiDecZero
                    Case MDL_DL15_001.enmInjiDecimalZero.Zero
                        radSurDecInjiZero.Checked = True
                    Case MDL_DL15_001.enmInjiDecimalZero.Space
                        radSurDecInjiSpace.Checked = True
                    Case Else
                        radSurDecInjiNasi.Checked = True
                End Select
                chkInjiQrCd.Checked = .InjiQrCd


                txtDenNoFr.Text = .DenNoFr.Trim
                txtDenNoTo.Text = .DenNoTo.Trim
                ' 受注No is restored without Trim, so the nine-character padding stored by SetJoken
                ' comes back unchanged.
                txtJyuNoFr.Text = .JyuNoFr
                txtJyuNoTo.Text = .JyuNoTo

                txtTokskCd.Text = .TokskCd
                ' Each code box gets CdCheck right after its text is set from m_Joken.
                txtTokskCd.CdCheck()
                txtTokskNm.Text = .TokskNm_Like

                txtNonyuCd.Text = .NounyuCd
                txtNonyuCd.CdCheck()
                txtNonyuNm.Text = .NounyuNm_Like
                FK04_GetComboSelectIndex(cboJigyou, .JigyouCd, True, -1, 0)

                txtBukaCd.Text = .BukaCd
                txtBukaCd.CdCheck()
                txtTantoCd.Text = .TanCd
                txtTantoCd.CdCheck()
                txtTekiyo.Text = .Tekiyou_Like
                txtTokskTno.Text = .TokskTno_Like
                txtHinCd.Text = .HinCd
                txtHinCd.CdCheck()
                txtHinNm.Text = .HinNm_Like
                txtKenmei.Text = .Kenmei_Like
                txtBikou.Text = .Bikou_Like

                ' Values other than MarkOn and MarkOff select the all radio, matching SetJoken's
                ' fallback to All.
                Select Case .Mark
                    Case MDL_DL15_001.enmMark.MarkOn
                        radMarkOn.Checked = True
                    Case MDL_DL15_001.enmMark.MarkOff
                        radMarkOff.Checked = True
                    Case Else
                        radMarkAll.Checked = True
                End Select
                txtInpman.Text = .Inpman
                txtInpman.CdCheck()

                chkSortTokskCd.Checked = .SortTokskCd
                chkSokudenPreviewOn.Checked = .SokudenPreviewOn
            End With
            InitControl = RTN_OK
        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        End Try
    End Function

    Private Function SetJoken(ByRef PO_ErrMsg As String) As Integer

        SetJoken = RTN_ERR

        Try
            With m_Joken

                ' Select Case True takes the first checked radio; if none is checked, Nasi is
                ' stored.
                Select Case True
                    Case radSurDecInjiZero.Checked
                        .SurInjiDecZero = MDL_DL15_001.enmInjiDecimalZero.Zero
                    Case radSurDecInjiSpace.Checked
                        .SurInjiDecZero = MDL_DL15_001.enmInjiDecimalZero.Space
                    Case Else
                        .SurInjiDecZero = MDL_DL15_001.enmInjiDecimalZero.Nasi
                End Select

                .InjiQrCd = chkInjiQrCd.Checked

                .DenNoFr = txtDenNoFr.Text.Trim
                .DenNoTo = txtDenNoTo.Text.Trim

                ' Stored untrimmed so the padding used by the string range check is kept.
                .JyuNoFr = txtJyuNoFr.Text
                .JyuNoTo = txtJyuNoTo.Text

                .TokskCd = txtTokskCd.Text.Trim
                .TokskNm_Like = txtTokskNm.Text.Trim

                .NounyuCd = txtNonyuCd.Text.Trim
                .NounyuNm_Like = txtNonyuNm.Text.Trim

                ' The stored code is the Tag of the selected 事業 item, not its displayed text.
                .JigyouCd = CType(Me.cboJigyou.SelectedItem.Tag, String).Trim

                .BukaCd = txtBukaCd.Text.Trim
                .TanCd = txtTantoCd.Text.Trim

                .Tekiyou_Like = txtTekiyo.Text.Trim
                .TokskTno_Like = txtTokskTno.Text.Trim

                .HinCd = txtHinCd.Text.Trim
                .HinNm_Like = txtHinNm.Text.Trim

                .Kenmei_Like = txtKenmei.Text.Trim
                .Bikou_Like = txtBikou.Text.Trim

                Select Case True
                    Case radMarkOn.Checked
                        .Mark = MDL_DL15_001.enmMark.MarkOn
                    Case radMarkOff.Checked
                        .Mark = MDL_DL15_001.enmMark.MarkOff
                    Case Else
                        .Mark = MDL_DL15_001.enmMark.All
                End Select

                .Inpman = txtInpman.Text.Trim

                .SortTokskCd = chkSortTokskCd.Checked
                .SokudenPreviewOn = chkSokudenPreviewOn.Checked

            End With
            SetJoken = RTN_OK
        Catch ex As Exception
            Dim st As New StackTrace()
            PO_ErrMsg = ex.Message & vbNewLine & vbNewLine & st.GetFrame(0).GetMethod.ReflectedType.ToString & vbNewLine & st.GetFrame(0).GetMethod.Name
        End Try
    End Function

    Private Sub txtDenNoFr_Validated(sender As Object, e As EventArgs) Handles txtDenNoFr.Validated
        ' With both filled, a smaller To is raised to From (From 120, To 100 gives To 120); with
        ' only From filled, To becomes From; an empty From changes nothing.
        If Trim(txtDenNoFr.Text) <> "" And Trim(txtDenNoTo.Text) <> "" Then

            If CInt(txtDenNoTo.Text) < CInt(txtDenNoFr.Text) Then
                txtDenNoTo.Text = txtDenNoFr.Text
                Exit Sub
            End If

        ElseIf Trim(txtDenNoFr.Text) <> "" And Trim(txtDenNoTo.Text) = "" Then
            txtDenNoTo.Text = txtDenNoFr.Text
        End If
    End Sub
    Private Sub txtJyuNoFr_Validated(sender As Object, e As EventArgs) Handles txtJyuNoFr.Validated
        txtJyuNoFr.Text = Trim(txtJyuNoFr.Text)
        ' "{0, 9}" right-aligns to width 9: "123" becomes "      123" and an empty box becomes
        ' nine spaces, which ErrCheck's Trim treats as blank; values longer than nine characters
        ' are not cut.
        txtJyuNoFr.Text = String.Format("{0, 9}", txtJyuNoFr.Text)

        ' An empty To sorts below any padded From and takes its value; this handler does not trim
        ' To, so its padding must already match.
        If (txtJyuNoTo.Text) < (txtJyuNoFr.Text) Then
            txtJyuNoTo.Text = txtJyuNoFr.Text
            Exit Sub
        End If
    End Sub
    Private Sub txtJyuNoTo_Validated(sender As Object, e As EventArgs) Handles txtJyuNoTo.Validated
        txtJyuNoTo.Text = Trim(txtJyuNoTo.Text)
        ' To gets the same nine-character padding so the string comparisons line up.
        txtJyuNoTo.Text = String.Format("{0, 9}", txtJyuNoTo.Text)
    End Sub

    Private Sub btnKyouyu_Click(sender As Object, e As EventArgs) Handles btnKyouyu.Click
        ' Toggling from the flag keeps expand and collapse alternating; two expands in a row would
        ' shift the layout twice.
        DispJoken1(Not m_IsDispJoken1)
    End Sub

    Private Sub DispJoken1(PI_IsDisp As Boolean)
        ' Shift equals the full height minus the collapsed height of 20: a designer height of 150
        ' gives 130, so expanding grows the form and moves grpJoken2 to grpJoken4 and Panel1 down
        ' 130 pixels, and collapsing reverses it.
        Dim intHeightWk = m_Height_Joken1 - 20
        If PI_IsDisp Then
            grpJoken1.Height = m_Height_Joken1
            btnKyouyu.Text = "非表示"

            Me.Height = Me.Height + intHeightWk

            grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y + intHeightWk)
            grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y + intHeightWk)
            grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y + intHeightWk)
            Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y + intHeightWk)

            m_IsDispJoken1 = True
        Else
            grpJoken1.Height = 20
            btnKyouyu.Text = "表示"

            Me.Height = Me.Height - intHeightWk

            grpJoken2.Location = New Point(grpJoken2.Location.X, grpJoken2.Location.Y - intHeightWk)
            grpJoken3.Location = New Point(grpJoken3.Location.X, grpJoken3.Location.Y - intHeightWk)
            grpJoken4.Location = New Point(grpJoken4.Location.X, grpJoken4.Location.Y - intHeightWk)
            Panel1.Location = New Point(Panel1.Location.X, Panel1.Location.Y - intHeightWk)

            m_IsDispJoken1 = False
        End If
    End Sub
End Class
