''' <summary>
''' コード入力（フォーカスのある間、背景色が変わる）。CdCheck で入力コードをマスタから探し、
''' 略名・名称をラベルに表示する
''' </summary>
Public Class Ctl_GcCdBox
    Inherits GrapeCity.Win.Editors.GcTextBox

    ''' <summary>
    ''' 参照するマスタ
    ''' </summary>
    Public Enum CdBoxMstType
        ''' <summary>
        ''' Each value is a key into C_MST, so a new member needs a matching entry there; otherwise
        ''' CdCheck's lookup throws and the error is shown as a message.
        ''' </summary>
        Toksk = 0       '得意先
        Nounyu = 1      '納入先
        Buka = 2        '部課
        Tanto = 3       '担当者
        Hin = 4         '商品
    End Enum

    ''' <summary>マスタごとの表、コード列、名称１列、名称２列（なしは ""）、略名列</summary>
    Private Shared ReadOnly C_MST As New Dictionary(Of CdBoxMstType, String()) From {
        {CdBoxMstType.Toksk, {"M32_TOKSK", "TOKSK_CD", "TOKSK_NM1", "TOKSK_NM2", "TOKSK_RM"}},
        {CdBoxMstType.Nounyu, {"M33_NOUNYUSAKI", "NOUNYU_CD", "NOUNYU_NM1", "NOUNYU_NM2", "NOUNYU_RM"}},
        {CdBoxMstType.Buka, {"M21_BUKA", "BUKA_CD", "BUKA_NM", "", "BUKA_RM"}},
        {CdBoxMstType.Tanto, {"M29_TANTO", "TAN_CD", "TAN_NM", "", "TAN_RM"}},
        {CdBoxMstType.Hin, {"M40_HIN", "HIN_CD", "HIN_NM1", "HIN_NM2", "HIN_RM"}}}

    ''' <summary>参照するマスタ</summary>
    Public Property orgTargetMaster As CdBoxMstType
    ''' <summary>SiyoOn=使用中の行だけを探す</summary>
    Public Property orgSiyoFlg As FK02.FK02Siyokbn = FK02.FK02Siyokbn.SiyoOn
    ''' <summary>略名を表示するラベル</summary>
    Public Property orgLabelRm As Label
    ''' <summary>名称１を表示するラベル（Nothing=表示しない）</summary>
    Public Property orgLabelNm1 As Label
    ''' <summary>名称２を表示するラベル（Nothing=表示しない）</summary>
    Public Property orgLabelNm2 As Label
    ''' <summary>True=該当なしのコードを消す</summary>
    Public Property orgInvalidCdClear As Boolean
    ''' <summary>True=入力を離れるときに CdCheck を行う</summary>
    Public Property orgNeedValidCheck As Boolean
    ''' <summary>参照画面を使うか（参照画面はこの画面群にないため値の保持のみ）</summary>
    Public Property orgNeedKeyDownSansyo As Boolean
    ''' <summary>在庫用か（値の保持のみ）</summary>
    Public Property orgNeedZaikoYou As Boolean

    ''' <summary>外国得意先の確認区分（呼び出し側の設定を保持）</summary>
    Public m_GaikokuCheckOn As Integer
    ''' <summary>外国得意先のロック区分（呼び出し側の設定を保持）</summary>
    Public m_GaikokuLockOn As Integer

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        ' The focus-color handlers are attached once when the control is created.
        SetFocusColor(Me)
    End Sub

    ''' <summary>
    ''' 入力コードを会社のマスタから探し、略名を orgLabelRm に、名称を orgLabelNm1／2 に表示する。
    ''' 空欄・該当なしはラベルを空にする（orgInvalidCdClear のときは該当なしのコードも消す）
    ''' </summary>
    ''' <returns>0:該当あり・空欄/0以外:該当なし・エラー</returns>
    Public Function CdCheck() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR
        Dim strNm1 As String = ""
        Dim strNm2 As String = ""
        Dim strRm As String = ""

        Try
            ' A blank code counts as success, and Finally still clears the labels because the name
            ' variables are still "".
            If Me.Text.Trim = "" Then
                intRet = RTN_OK

                Exit Try
            End If

            ' The array indices are 0 table, 1 code column, 2 name 1, 3 name 2 or "", and 4 short
            ' name.
            Dim astrMst() As String = C_MST(orgTargetMaster)
            ' Table and column names come only from C_MST, while the company and the code are
            ' parameters. For Buka the query is SELECT BUKA_NM AS NM1, '' AS NM2, BUKA_RM AS RM
            ' FROM M21_BUKA WHERE …, and the literal keeps an NM2 column in the result.
            Dim strSql As String = "SELECT " & astrMst(2) & " AS NM1, " & If(astrMst(3) = "", "''", astrMst(3)) & " AS NM2, " &
                                   astrMst(4) & " AS RM FROM " & astrMst(0) &
                                   " WHERE KAISYA_CD = @KAISYA_CD AND " & astrMst(1) & " = @CD"
            Dim lstParam As New List(Of NpgsqlParameter) From {
                New NpgsqlParameter("KAISYA_CD", gstrKaiCd),
                New NpgsqlParameter("CD", Me.Text.Trim)}
            ' Only SiyoOn adds this filter; any other setting searches rows whatever their
            ' SIYO_FL.
            If orgSiyoFlg = FK02.FK02Siyokbn.SiyoOn Then
                strSql &= " AND SIYO_FL = @SIYO_FL"
                lstParam.Add(New NpgsqlParameter("SIYO_FL", CInt(FK02.FK02Siyokbn.SiyoOn)))
            End If

            Using ds As New DataSet
                ' The lookup uses the shared gcnnMain, so FK01_Initialize must already have opened
                ' it, and it joins any transaction open on that connection.
                Select Case gcnnMain.ExecuteAdapter(strSql, ds, "", lstParam.ToArray)
                    Case Com01Def.Com01Err.Success
                        ' Success means at least one row; if the code matches several rows, only
                        ' the first is used.
                        Dim drow As DataRow = ds.Tables(0).Rows(0)
                        strNm1 = drow("NM1").ToString
                        strNm2 = drow("NM2").ToString
                        strRm = drow("RM").ToString
                        intRet = RTN_OK

                    Case Com01Def.Com01Err.Inv
                        '該当なし
                        If orgInvalidCdClear Then
                            ' The result stays RTN_ERR, so callers see a not-found code as an
                            ' error even though no message is shown.
                            Me.Text = ""
                        End If

                    Case Else
                        ' Database failures, lock timeouts included, show the connection's ErrMsg.
                        strMsg = gcnnMain.ErrMsg
                End Select
            End Using

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            ' This runs on every path, so the labels never keep the previous code's names after
            ' blank input, no match or a failure.
            If orgLabelRm IsNot Nothing Then orgLabelRm.Text = strRm
            If orgLabelNm1 IsNot Nothing Then orgLabelNm1.Text = strNm1
            If orgLabelNm2 IsNot Nothing Then orgLabelNm2.Text = strNm2

            If strMsg <> "" Then
                ' The caption is the owning form's title, or "" when the control is not on a form.
                MessageBox.Show(strMsg, If(Me.FindForm Is Nothing, "", Me.FindForm.Text), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function

    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        ' The base call comes first, so Validated subscribers run before the lookup; CdCheck's
        ' result is ignored, and focus is not held on an invalid code.
        MyBase.OnValidated(e)
        If orgNeedValidCheck Then
            Call CdCheck()
        End If
    End Sub

End Class
