' Lists shipping slips that match an issue-status filter and ship and sales date ranges in a grid,
' then prints the selected slips as an inspection list through an Excel template report. A search
' runs FncErrCheck, ReadData and ShowData in turn, sharing the slip table m_dtDenpyo and the
' dataset m_ds, and SubChangeMode then makes F10 the only usable function key. F10 copies the
' selected grid rows into m_dtPrintOn and loads detail rows. PrintData then calls PrintDenpyo per
' slip, and MakeNewPage writes header cells on each page before detail lines fill it. When started
' with the immediate-issue parameter, the form searches, prints and closes without being shown.
' Window placement, the preview flag and two options are kept in the program's ini section between
' runs.
Option Explicit On

Imports GrapeCity.Win.Editors
Imports AdvanceSoftware.VBReport8

Public Class FRM_DL15_001
    Inherits FRM_COM01_001

#Region "定数定義"
    ''' <summary>
    ''' Named cell styles registered in SetSpdDefine; ShowData lays the text style over every cell
    ''' and then the right-aligned one over the slip number column.
    ''' </summary>
    Private Const C_STYLENAME_TEXT As String = "styText"
    Private Const C_STYLENAME_TEXT_RIGHT As String = "styTextRight"
    Private Const C_STYLENAME_TEXT_CENTER As String = "styTextCenter"
    Private Const C_STYLENAME_CURRENCY As String = "styCurrencyTextCnter"

    ''' <summary>
    ''' Sheet name used for the template sheet, the report document and the preview dialog, and also
    ''' as the title of every message box on this screen.
    ''' </summary>
    Private Const C_XLS_SHEET_NM As String = "出荷検品リスト"

    '個別のレイアウトにあわせて変更する項目
    Private Const C_DSN_PAGEROW As Integer = 64   'データの下限を伝票スプレッドのY座標に設定
    ''' <summary>
    ''' Detail lines per printed page: PrintDenpyo opens a new page once nineteen counted lines have
    ''' been written, so the twentieth counted line of a slip starts page two.
    ''' </summary>
    Private Const C_DSN_MEISAI_CNT As Integer = 19
#End Region

#Region "画面列挙"
    ''' <summary>
    ''' 初期画面モード
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum MyMode
        ''' <summary>
        ''' InitErr hides the input panel and puts every function key out of use; Load also uses it
        ''' for the hidden immediate-issue run.
        ''' </summary>
        InitErr = 0
        Init = 1
        Hyoji = 2
    End Enum

    ''' <summary>
    ''' スプレッド列挙
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enmCol
        ''' <summary>
        ''' Grid column indexes in display order; ListEnd - 1 is passed as the column count whenever
        ''' rows are selected or deselected.
        ''' </summary>
        HaitYmd = 0
        DenYmd = 1
        DenNo = 2
        TokskNm1 = 3
        NounyuNm1 = 4
        TanNm = 5
        InpmanRm = 6
        ListEnd = 7
    End Enum
#End Region

#Region "変数定義"
    Private m_mode As MyMode    '画面モード
    ''' <summary>
    ''' Set only by the immediate-issue path in Load; while True, closing a progress dialog skips
    ''' bringing this window to the front, because the form is never shown.
    ''' </summary>
    Private m_sokuden As Boolean = False  'True=即伝発行
    ''' <summary>
    ''' Filled by GetData_Denpyo on each search and later passed to GetData_Meisai for printing;
    ''' ReadData disposes the previous instance before creating a new one.
    ''' </summary>
    Private m_ds As DataSet
    ''' <summary>
    ''' Built in the constructor from the program ID and name; SubF10Syori checks that this file
    ''' exists in the template folder before PrintData opens it.
    ''' </summary>
    Public m_ExcelTemplateNm As String
#End Region

#Region "初期処理"
    ''' <summary>
    ''' Restores the saved window state, size and position, loads options, prepares the grid and
    ''' sets default filters; on an exception the message is shown and DialogResult is set to Abort.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Dim strMsg As String = ""
        Dim strWk As String = ""

        Try
            Me.Text = Me.lblFrmTitle.Text

            '起動時は非表示
            Me.pnl1.Visible = False
            Me.pnl1.Dock = DockStyle.Fill

            ' The saved value is compared with CStr of the enum, which gives its numeric text and
            ' matches the integer FormClosing writes. A maximized window skips size and position,
            ' and a saved minimized state restores nothing.
            If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", strWk) = 0 And strWk <> "" Then
                If strWk = CStr(FormWindowState.Maximized) Then
                    Me.WindowState = FormWindowState.Maximized
                ElseIf strWk <> CStr(FormWindowState.Minimized) Then
                    '画面サイズ復元
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", strWk) = 0 And strWk <> "" Then
                        Me.Width = CInt(strWk)
                    End If
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", strWk) = 0 And strWk <> "" Then
                        Me.Height = CInt(strWk)
                    End If
                    '画面位置復元
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", strWk) = 0 And strWk <> "" Then
                        Me.Top = CInt(strWk)
                    End If
                    If Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", strWk) = 0 And strWk <> "" Then
                        Me.Left = CInt(strWk)
                    End If
                End If
            End If

            ' Preview starts on and is turned off only when the ini value is exactly 0, so a
            ' missing key keeps it on.
            chkPreview.Checked = True
            Call Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", strWk)
            If strWk = "0" Then
                chkPreview.Checked = False
            End If

            m_ExcelTemplateNm = "FkHb_ListFmt" & FK01.gstrPgID & "_" & FK01.gstrPgNm & ".xlsx"

            ' ReadIni runs after Initialize so the sort and immediate-preview options it reads are
            ' not reset afterwards.
            m_Joken.Initialize()
            Call ReadIni()

            Me.pnl1.SendToBack()
            Me.pnlFoot.SendToBack()
            Me.pnlTitle.SendToBack()
            Me.spdBody.Visible = False
            Me.spdBody.Dock = DockStyle.Fill
            ' SetSpdDefine has already shown its own message on failure, so the constructor stops
            ' here and the default filter values below are never set.
            If Me.SetSpdDefine <> 0 Then

                Exit Sub
            End If

            ' Default filter is unissued slips with the ship-from date set to today's yyyyMMdd
            ' text and every other date bound left blank.
            Me.rdoHakkoYet.Checked = True
            Me.txtHaitYmdFr.Text = Now.ToString("yyyyMMdd")
            Me.txtHaitYmdTo.Text = ""
            Me.txtDenYmdFr.Text = ""
            Me.txtDenYmdTo.Text = ""

        Catch ex As Exception
            ' Frame 0 of a new stack trace is this method, so the message names this class and
            ' method rather than the place the exception came from; every handler below builds its
            ' message the same way.
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.DialogResult = Windows.Forms.DialogResult.Abort
            End If
        End Try
    End Sub
#End Region

#Region " フォームイベント "
    ''' <summary>
    ''' Registers the running program and sets shortcuts, then either runs the immediate-issue
    ''' sequence or switches to the initial mode.
    ''' </summary>
    Private Sub FRM_DL15_001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strMsg As String = ""

        Try
            '起動中の機能更新
            If FK01.FK01_UpdateActivePG(FK01.gstrPgID, Me.Handle, strMsg) < 0 Then

                Exit Sub
            End If

            Call SetShortcuts(Me, GcShortcut1, Nothing, True)

            ' The immediate-issue path needs at least four parameters: index 2 must hold the mode
            ' text and index 3 the data number. A blank number is reported as an error instead of
            ' searching.
            If FK01.gstrAddParam.Length > 3 Then
                If FK01.gstrAddParam(2) = "売上即伝" Then
                    If FK01.gstrAddParam(3).Trim = "" Then
                        strMsg = "即伝発行する売上データNoが指定されていません"
                        Exit Sub
                    End If
                    ' The screen is locked and hidden first. The data number is then set on the
                    ' search conditions and the All filter chosen, so the slip is found whatever
                    ' its issue state.
                    Call SubChangeMode(MyMode.InitErr)
                    m_sokuden = True
                    Me.Visible = False

                    m_Joken.DataNo = FK01.gstrAddParam(3)
                    Me.rdoHakkoAll.Checked = True

                    ' The user's preview choice is saved and replaced by the immediate-issue
                    ' preview option for this run. It is put back afterwards so FormClosing writes
                    ' the user's choice to the ini file, not the forced one.
                    Dim blnPreview As Boolean = Me.chkPreview.Checked

                    If m_Joken.SokudenPreviewOn Then
                        Me.chkPreview.Checked = True
                    Else
                        Me.chkPreview.Checked = False
                    End If

                    ' Search and output run one after the other on this thread; the form then
                    ' closes itself, so the normal initial mode is never entered.
                    Me.btnSearch_Click(Nothing, Nothing)
                    Call SubF10Syori()

                    Me.chkPreview.Checked = blnPreview

                    Me.Close()

                    Exit Sub
                End If
            End If
            Call SubChangeMode(MyMode.Init)

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Call SubChangeMode(MyMode.InitErr)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Logs the exit and writes the window state, size, position, preview flag and the two WriteIni
    ''' options to the ini section named after this form.
    ''' </summary>
    Private Sub FRM_DL15_001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Call FK01_WriteOpeLog("終了", "")

        '現在の位置とサイズを記録
        Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "WindowState", CInt(Me.WindowState))
        Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenWidth", CStr(Me.Width))
        Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenHeight", CStr(Me.Height))
        Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenTop", CStr(Me.Top))
        Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "GamenLeft", CStr(Me.Left))

        If Me.chkPreview.Checked Then
            Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "1")
        Else
            Call Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "Preview", "0")
        End If

        Call WriteIni()
    End Sub

    ''' <summary>
    ''' F1 starts a search unless a drop-down control is open or the form is disabled while
    ''' processing.
    ''' </summary>
    Private Sub FRM_DL15_001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If GetCustomControlIsDroppedDown(Me.ActiveControl) Then

            Exit Sub
        End If

        If Me.Enabled = False Then

            Exit Sub
        End If

        Select Case e.KeyCode

            Case Keys.F1 '検索
                e.Handled = True
                Call btnSearch_Click(Nothing, Nothing)
                Exit Sub
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Sets the grid's tab strip, focus colours, input map, selection mode, frozen columns and
    ''' named styles. It returns RTN_OK only when all four styles register; otherwise the first
    ''' failing style's message is shown and RTN_ERR is returned.
    ''' </summary>
    Private Function SetSpdDefine() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR

        Try
            Me.spdBody.TabStripPlacement = FarPoint.Win.Spread.TabStripPlacement.Top

            'フォーカス時の色設定
            SetFocusIndicator(Me.spdBody)

            Call ChangeInputmap(Me.spdBody)

            Me.spdBody_Sheet1.Columns.Default.Resizable = True
            Me.spdBody_Sheet1.Rows.Default.Resizable = False

            ' ExtendedSelect allows several row ranges to be selected, and SubF10Syori prints the
            ' rows of every range; the two frozen columns keep the ship and sales dates in view
            ' while scrolling.
            Me.spdBody_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
            Me.spdBody_Sheet1.FrozenColumnCount = 2
            Me.spdBody_Sheet1.RowHeader.Visible = False
            'スタイル
            If AddNamedStyle_Text(Me.spdBody, C_STYLENAME_TEXT, strMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.General, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then

                Exit Try
            End If
            If AddNamedStyle_Text(Me.spdBody, C_STYLENAME_TEXT_RIGHT, strMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then

                Exit Try
            End If
            If AddNamedStyle_Text(Me.spdBody, C_STYLENAME_TEXT_CENTER, strMsg, 255, True, FarPoint.Win.Spread.CellHorizontalAlignment.Center, FarPoint.Win.Spread.CellVerticalAlignment.Center) <> 0 Then

                Exit Try
            End If
            ' Currency style with zero decimals, a range of plus or minus 99,999,999,999,999 and
            ' right alignment.
            If AddNamedStyle_Currency(Me.spdBody, C_STYLENAME_CURRENCY, 0, -99999999999999.0, 99999999999999.0, True, strMsg, True, True, True, FarPoint.Win.Spread.CellHorizontalAlignment.Right, FarPoint.Win.Spread.CellVerticalAlignment.Center, CType(2, FarPoint.Win.Spread.CellType.LeadingZero)) <> 0 Then

                Exit Try
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
#Region "ボタンクリックイベント"
    ''' <summary>
    ''' Opens the detail-conditions dialog modally and reruns the search only when it returns OK;
    ''' Finally disposes the dialog on every path.
    ''' </summary>
    Private Sub btnSyosai_Click(sender As Object, e As EventArgs) Handles btnSyosai.Click
        Dim strMsg As String = ""
        Dim frmSyosai As FRM_DL15_002 = Nothing

        Try
            frmSyosai = New FRM_DL15_002

            If frmSyosai.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then

                Exit Sub
            End If

            Me.btnSearch_Click(Nothing, Nothing)

            Exit Sub

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name

            Me.Enabled = True
            Me.Cursor = Cursors.Default

        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            If Not frmSyosai Is Nothing Then
                frmSyosai.Dispose()
                frmSyosai = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' データ取得＆表示処理
    ''' </summary>
    ''' <remarks>初期_検索</remarks>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Search flow: log the filter, validate, read, show, then select rows. Every Exit Sub
        ' still passes through Finally, which closes the progress dialog, re-enables the form and
        ' shows any message.
        Dim strMsg As String = ""
        Dim strHakkoKbn As String

        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Me.Panel2.Visible = False

            ' Select Case True takes the first checked radio button; when neither of the first two
            ' is checked, the logged text is unissued.
            Select Case True
                Case Me.rdoHakkoAlready.Checked : strHakkoKbn = "発行済"
                Case Me.rdoHakkoAll.Checked : strHakkoKbn = "全て"
                Case Else : strHakkoKbn = "未発行"
            End Select
            Call FK01_WriteOpeLog("検索", "発行区分: " & strHakkoKbn _
                                        & ", 出庫日: " & Me.txtHaitYmdFr.Text _
                                        & " ～ " & Me.txtHaitYmdTo.Text)

            If Me.FncErrCheck() < 0 Then

                Exit Sub
            End If

            Me.spdBody.Visible = False
            ' The progress dialog is created with two bars, one for reading and one for display;
            ' ReadData and ShowData advance bars 0 and 1 through CountUp.
            If m_frmSyori Is Nothing Then
                m_frmSyori = New FRM_COM09_001(Me, True, {"データ取得中", "データ表示中"})
                m_frmSyori.SetBarValue(1, 0, 0)
            End If
            If Me.ReadData < 0 Then

                Exit Sub
            End If

            ' An empty result is reported through strMsg and focus returns to the checked filter
            ' button. The grid stays hidden and the mode is not switched.
            If m_dtDenpyo.Rows.Count < 1 Then
                strMsg = "集計結果は０件でした。"

                Select Case True
                    Case Me.rdoHakkoAlready.Checked : Me.ActiveControl = rdoHakkoAlready
                    Case Me.rdoHakkoAll.Checked : Me.ActiveControl = rdoHakkoAll
                    Case Else : Me.ActiveControl = rdoHakkoYet
                End Select

                Exit Sub
            Else
                If m_dtDenpyo.Rows.Count = 0 Then
                Else
                    ' For example, 1234 slips show as "1,234 件".
                    Me.lblDataCnt.Text = m_dtDenpyo.Rows.Count.ToString("#,##0 件")
                    If m_frmSyori Is Nothing Then
                    Else
                        m_frmSyori.SetBarValue(m_dtDenpyo.Rows.Count, 0, 0)
                    End If

                    If Me.ShowData < 0 Then
                        Exit Sub
                    End If

                    Me.spdBody.Visible = True
                    ' Activating column 1 and then column 0 scrolls the grid to its top-left
                    ' corner before the first cell takes focus.
                    Me.spdBody.ActiveSheet.SetActiveCell(0, 1)
                    Me.spdBody.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
                    Me.spdBody.ActiveSheet.SetActiveCell(0, 0)
                    Me.spdBody.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest)
                End If
            End If

            If Not m_frmSyori Is Nothing Then
                If m_sokuden = False Then
                    Call FK01_FncToTopGamen(Me.Handle, strMsg)
                End If
                m_frmSyori.Close()
                m_frmSyori = Nothing
            End If
            ' Unissued searches preselect every row so F10 prints all of them; the other filters
            ' select only the first row.
            If Me.rdoHakkoYet.Checked Then
                Call btnAllChoose_Click(Nothing, Nothing)
            Else
                Me.spdBody.ActiveSheet.AddSelection(0, 0, 1, enmCol.ListEnd - 1)
            End If

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            Call SubChangeMode(MyMode.Hyoji)

            Exit Sub

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            Try
                If Not m_frmSyori Is Nothing Then
                    If m_sokuden = False Then
                        Call FK01_FncToTopGamen(Me.Handle, "")
                    End If
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

    '========================================= 共通関数 ここから =========================================
#Region "エラーチェック処理"
    ''' <summary>
    ''' 画面入力値のエラーチェック処理
    ''' </summary>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks>初期_エラーチェック</remarks>
    Private Function FncErrCheck() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR

        Try
            ' The from and to fields are compared as text, which orders equal-length yyyyMMdd
            ' digit strings correctly, and a range is checked only when both ends are filled. On a
            ' bad range it focuses the to field, shows its own message and returns RTN_ERR,
            ' leaving strMsg empty so Finally shows nothing more.
            If Trim(Me.txtHaitYmdFr.Text) <> "" And _
               Trim(Me.txtHaitYmdTo.Text) <> "" Then
                '入力あり
                If Me.txtHaitYmdFr.Text > Me.txtHaitYmdTo.Text Then
                    Me.ActiveControl = Me.txtHaitYmdTo
                    MessageBox.Show("出庫日の範囲指定が不正です", C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Exit Try
                End If
            End If
            If Trim(Me.txtDenYmdFr.Text) <> "" And _
               Trim(Me.txtDenYmdTo.Text) <> "" Then
                '入力あり
                If Me.txtDenYmdFr.Text > Me.txtDenYmdTo.Text Then
                    Me.ActiveControl = Me.txtDenYmdTo
                    MessageBox.Show("売上日の範囲指定が不正です", C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Exit Try
                End If
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
#End Region

#Region "データ取得"
    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks></remarks>
    Private Function ReadData() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR

        Try
            ' If no radio button is checked, HakkoKbn keeps whatever value it already had.
            Select Case True
                Case Me.rdoHakkoAll.Checked : m_Joken.HakkoKbn = enmHakkoKbn.All
                Case Me.rdoHakkoYet.Checked : m_Joken.HakkoKbn = enmHakkoKbn.Yet
                Case Me.rdoHakkoAlready.Checked : m_Joken.HakkoKbn = enmHakkoKbn.Already
            End Select
            ' Trimmed date texts are copied into m_Joken together with the issue filter before
            ' GetData_Denpyo runs.
            m_Joken.HaitYmdFr = Me.txtHaitYmdFr.Text.Trim
            m_Joken.HaitYmdTo = Me.txtHaitYmdTo.Text.Trim
            m_Joken.DenYmdFr = Me.txtDenYmdFr.Text.Trim
            m_Joken.DenYmdTo = Me.txtDenYmdTo.Text.Trim

            If m_frmSyori Is Nothing Then
            Else
                m_frmSyori.SetBarValue(1, 0, 0)
            End If
            ' The previous dataset is disposed before a new one is filled, so m_ds holds only the
            ' latest search.
            If Not m_ds Is Nothing Then
                m_ds.Dispose()
                m_ds = Nothing
            End If
            m_ds = New DataSet

            '伝票データ
            If GetData_Denpyo(m_ds, strMsg) < 0 Then

                Exit Try
            End If

            ' DoEvents lets the progress dialog process a Cancel click. A cancel ends with the
            ' stop message and RTN_ERR, so btnSearch_Click leaves without showing data.
            If m_frmSyori Is Nothing Then
            Else
                m_frmSyori.CountUp(0)
                Call System.Windows.Forms.Application.DoEvents()
                If m_frmSyori.CancelClicked Then
                    strMsg = "処理を中止しました。"

                    Exit Try
                End If
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
#End Region

#Region "データ表示"
    ''' <summary>
    ''' データ表示
    ''' </summary>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks></remarks>
    Private Function ShowData() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR
        Dim drow As DataRow

        Try
            With spdBody_Sheet1
                ' Called only with at least one slip. The row count is set to the slip count and
                ' every cell is reset to the text style before the slip number column gets the
                ' right-aligned style.
                .RowCount = m_dtDenpyo.Rows.Count
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).StyleName = C_STYLENAME_TEXT
                .Cells(0, enmCol.DenNo, .RowCount - 1, enmCol.DenNo).StyleName = C_STYLENAME_TEXT_RIGHT

                For iRow As Integer = 0 To m_dtDenpyo.Rows.Count - 1
                    drow = m_dtDenpyo.Rows(iRow)

                    ' Dates are formatted by Com06_DayFmt for display. The TanNm column is filled
                    ' from TAN_RM, while MakeNewPage prints TAN_NM.
                    .Cells(iRow, enmCol.HaitYmd).Text = Com06_DayFmt(drow("HAIT_YMD").ToString)                '0
                    .Cells(iRow, enmCol.DenYmd).Text = Com06_DayFmt(drow("DEN_YMD").ToString)                  '1
                    .Cells(iRow, enmCol.DenNo).Text = drow("DEN_NO").ToString                                  '2
                    .Cells(iRow, enmCol.TokskNm1).Text = drow("TOKSK_NM1").ToString                            '3
                    .Cells(iRow, enmCol.NounyuNm1).Text = drow("NOUNYU_NM1").ToString                          '4
                    .Cells(iRow, enmCol.TanNm).Text = drow("TAN_RM").ToString                                  '5
                    .Cells(iRow, enmCol.InpmanRm).Text = drow("INPMAN_RM").ToString                            '6

                    ' Each row advances bar 1. A cancel stops filling partway and returns RTN_ERR,
                    ' and the grid stays hidden because btnSearch_Click shows it only after
                    ' success.
                    If m_frmSyori Is Nothing Then
                    Else
                        m_frmSyori.CountUp(1)
                        Call System.Windows.Forms.Application.DoEvents()
                        If m_frmSyori.CancelClicked Then
                            strMsg = "処理を中止しました。"

                            Exit Try
                        End If
                    End If
                Next
            End With

            ' Switching to Hyoji here makes F10 usable; btnSearch_Click switches again after
            ' selecting rows.
            Call SubChangeMode(MyMode.Hyoji)

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function

#End Region

#Region "画面制御処理"
    ''' <summary>
    ''' 画面モードに合わせた表示
    ''' </summary>
    ''' <param name="PI_Mode"></param>
    ''' <remarks></remarks>
    Private Sub SubChangeMode(ByVal PI_Mode As MyMode)
        Dim strMsg As String = ""

        Try
            ' F5 to F9 and F11 are put out of use in every mode, and only Hyoji makes F10 usable.
            ' An unknown value produces a message, yet m_mode is still set to it because the
            ' assignment follows the Select.
            Select Case PI_Mode
                Case MyMode.InitErr
                    '画面を操作不能にする
                    Me.pnl1.Visible = False

                    Call SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                Case MyMode.Init
                    Me.pnl1.Visible = True
                    '処理ボタン
                    Call SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    Me.Panel2.Visible = False

                    Me.ActiveControl = rdoHakkoYet

                Case MyMode.Hyoji
                    Me.Panel2.Visible = True
                    '処理ボタン
                    Call SyoriBtnChg(SyoriBtnIdxCom.F5, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F6, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F7, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F8, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F9, SyoriBtnState.OutOfUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F10, SyoriBtnState.CanUse)
                    Call SyoriBtnChg(SyoriBtnIdxCom.F11, SyoriBtnState.OutOfUse)

                    Me.spdBody.Visible = True

                    Me.ActiveControl = Me.spdBody

                Case Else
                    strMsg = "入力パラメータが不正です。" & vbCrLf & "PI_Mode = " & PI_Mode & "  SubChangeModeプロシージャ"
            End Select

            '画面モードセット
            m_mode = PI_Mode

            Exit Sub

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "ファンクションボタン処理"
#Region "F5 行挿入"
    ''' <summary>
    ''' F5 does nothing on this screen, and SubChangeMode keeps its button out of use in every mode.
    ''' </summary>
    Protected Overrides Sub SubF5Syori()


    End Sub
#End Region

#Region "F6 行削除"
    ''' <summary>
    ''' F6 does nothing here; its button is out of use in every mode.
    ''' </summary>
    Protected Overrides Sub SubF6Syori()


    End Sub
#End Region

#Region "F8 完了報告"
    ''' <summary>
    ''' F8 does nothing here; its button is out of use in every mode.
    ''' </summary>
    Protected Overrides Sub SubF8Syori()


    End Sub
#End Region

#Region "F9 "
    ''' <summary>
    ''' F9 does nothing here; its button is out of use in every mode.
    ''' </summary>
    Protected Overrides Sub SubF9Syori()


    End Sub
#End Region

#Region "F10 出力"
    Protected Overrides Sub SubF10Syori()
        Dim strMsg As String = ""
        Dim strPrinterNm As String = ""

        Try
            '一覧の選択範囲を取得
            Dim drange() As FarPoint.Win.Spread.Model.CellRange
            ' Only the row positions of the selections are used, each range giving rows Row
            ' through Row + RowCount - 1. With no selection the message is shown; this check runs
            ' before the form is disabled.
            drange = Me.spdBody_Sheet1.GetSelections
            If drange.Length = 0 Then
                strMsg = "出力対象データが選択されていません　一覧から出力したいデータを選択してください"

                Exit Sub
            End If

            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            ' The template must exist in the template folder before a printer is chosen or any
            ' data is loaded, and its full path is shown in the error.
            If Com05_CheckFileExist(FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm, False) <> 0 Then
                strMsg = "デザインファイルがありません" & vbCrLf & "(" & FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm & ")"

                Exit Sub
            End If

            If CheckZenkaiPrinter(strPrinterNm, strMsg) < 0 Then

                Exit Sub
            End If

            '出力対象データ作成
            m_dtPrintOn = m_dtDenpyo.Clone()
            For i As Integer = 0 To drange.Length - 1
                For row As Integer = 0 To drange(i).RowCount - 1
                    Dim iRow As Integer = drange(i).Row + row
                    m_dtPrintOn.ImportRow(m_dtDenpyo.Rows(iRow))
                Next
            Next

            ' Detail data is loaded only after m_dtPrintOn has been built; PrintDenpyo later reads
            ' detail rows from m_dtMeisai.
            If GetData_Meisai(m_ds, strMsg) < 0 Then

                Exit Sub
            End If

            ' The log records the first selected slip's number and the number of slips to print.
            Call FK01_WriteOpeLog("発行", "1行目の売上No: " & CInt(m_dtPrintOn.Rows(0).Item("DEN_NO")) _
                                        & ", 指定伝票件数: " & m_dtPrintOn.Rows.Count)

            ' The chosen printer becomes the default for this run, and Finally restores the saved
            ' default on every exit, including errors and the early checks.
            FK01_SetDefaultPrinter(strPrinterNm)

            'データ作成
            If Me.PrintData(strMsg) < 0 Then

                Exit Sub
            End If

            Dim dlgPreView As FRM_COM01_Preview = Nothing
            ' The preview dialog gets the rendered sheet and a temporary file path. With preview
            ' off, it prints directly to the chosen printer without being shown.
            dlgPreView = New FRM_COM01_Preview(C_XLS_SHEET_NM, FK01.gstrMyTmpDirNm & "\出荷検品リスト", strPrinterNm)
            dlgPreView.SetDocument(XlsxReport1.GetDocument(C_XLS_SHEET_NM))
            dlgPreView.ViewerControl1.OverFit = False


            If Me.chkPreview.Checked Then
                dlgPreView.ShowDialog(Me)
            Else
                dlgPreView.PrintDirect()
            End If

            dlgPreView.Dispose()

            dlgPreView = Nothing

            '発行済にする
            Call UpdateFl_SYU_LIST_FL(strMsg)

            Exit Sub

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            '元に戻す
            Call FK01_SetDefaultPrinter(FK01.gstrDefaultPrinterNm)
            ' PrintData closes its own progress dialog when it succeeds; this covers exits where
            ' it did not, and errors while closing are ignored.
            Try
                If Not m_frmSyori Is Nothing Then
                    If m_sokuden = False Then
                        Call FK01_FncToTopGamen(Me.Handle, "")
                    End If
                    m_frmSyori.Close()
                    m_frmSyori = Nothing
                End If
            Catch ex As Exception
            End Try

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub
#End Region

#Region "F11 実行"
    Protected Overrides Sub SubF11Syori()


    End Sub
#End Region
#End Region

#Region "帳票出力処理"
    ''' <summary>
    ''' プリンタ名セット
    ''' </summary>
    ''' <param name="PO_PrinterNm">プリンタ名</param>
    ''' <param name="PO_ErrMsg">エラーメッセージ</param>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks></remarks>
    Private Function CheckZenkaiPrinter(ByRef PO_PrinterNm As String, ByRef PO_ErrMsg As String) As Integer
        Dim intRet As Integer = RTN_ERR

        Try
            PO_PrinterNm = ""

            Dim strTmpPrinterNm As String = ""
            Dim strSavePrinterNm As String = ""
            Dim blnPrint As Boolean = False
            ' Reads the last-used printer name from the ini key held in m_iniKeyPrinterNm and
            ' passes it to Com02_CheckWanPrinter.
            Call Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, m_iniKeyPrinterNm, strSavePrinterNm)

            Dim strChkPrinter As String = ""
            'プリンタ存在チェック                   
            strChkPrinter = Com02_CheckWanPrinter(strSavePrinterNm, strTmpPrinterNm, blnPrint)
            ' When the check returns empty text, the name it placed in strTmpPrinterNm is used; a
            ' non-empty return is used as the printer name directly. An empty printer is refused
            ' only with preview off, and that refusal shows its own box and leaves PO_ErrMsg
            ' empty.
            If strChkPrinter = "" Then      '前回印刷プリンタと一致
                strChkPrinter = strTmpPrinterNm
                If chkPreview.Checked = False And strChkPrinter = "" Then       'プレビュー無しの場合有りのみ
                    MessageBox.Show("使えるプリンタがありませんでした。印刷を中止します" & vbCrLf & "プリンタを設定してください", C_XLS_SHEET_NM, MessageBoxButtons.OK)

                    Exit Try
                End If
            End If

            PO_PrinterNm = strChkPrinter

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' 出力データ作成処理
    ''' </summary>
    ''' <param name="PO_ErrMsg"></param>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks></remarks>
    Protected Function PrintData(ByRef PO_ErrMsg As String) As Integer
        Dim intRet As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            '処理件数セット
            m_frmSyori = New FRM_COM09_001(Me, True, {"データ出力中"})
            m_frmSyori.SetBarValue(m_dtPrintOn.Rows.Count, 0, 0)

            With Me.XlsxReport1
                .FileName = FK01.gstrXlsDirNm & "\" & m_ExcelTemplateNm

                ' Start and File begin the report on the template sheet. Each PrintDenpyo call
                ' adds and ends its own pages, and Report.End closes the report after the last
                ' slip.
                .Report.Start(C_XLS_SHEET_NM)
                .Report.File()

                Dim drwk() As DataRow

                '並び順によるデータ抽出
                If m_Joken.SortTokskCd Then
                    drwk = m_dtPrintOn.Select("", "TOKSK_CD ASC, HAIT_YMD DESC, DEN_YMD DESC, DEN_NO DESC ")
                Else
                    drwk = m_dtPrintOn.Select("", "HAIT_YMD DESC, DEN_YMD DESC, DEN_NO DESC ")
                End If

                For r As Integer = 0 To drwk.Length - 1

                    '印刷
                    If PrintDenpyo(CInt(drwk(r).Item("DATA_NO"))) < 0 Then
                        Exit Try
                    End If

                    If m_frmSyori Is Nothing Then
                    Else
                        Call m_frmSyori.CountUp(0)
                        Call System.Windows.Forms.Application.DoEvents()
                        If m_frmSyori.CancelClicked Then
                            PO_ErrMsg = "処理を中止しました。"

                            Exit Try
                        End If
                    End If

                Next

                .Report.End()

            End With

            If Not m_frmSyori Is Nothing Then
                If m_sokuden = False Then
                    Call FK01_FncToTopGamen(Me.Handle, PO_ErrMsg)
                End If
                m_frmSyori.Close()
                m_frmSyori = Nothing
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            ' Ends any open page and the report with errors ignored, so a run stopped partway does
            ' not leave either open.
            Try
                XlsxReport1.Page.End()
            Catch ex As Exception
            End Try
            Try
                XlsxReport1.Report.End()
            Catch ex As Exception
            End Try
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' データ出力処理
    ''' </summary>
    ''' <param name="PI_DataNo">データNo</param>
    ''' <returns>0:正常/0以外:エラー</returns>
    ''' <remarks></remarks>
    Private Function PrintDenpyo(ByVal PI_DataNo As Integer) As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR
        Dim iPage As Integer
        Dim iWkRow, iOffsetY As Integer

        Try
            With Me.XlsxReport1

                ' Detail rows for the slip come from m_dtMeisai in line number order. If a slip
                ' has no detail rows, drwk(0) throws, the catch shows the message, and RTN_ERR
                ' stops PrintData.
                Dim drwk() As DataRow = m_dtMeisai.Select("DATA_NO =" & PI_DataNo, "LINE_NO ASC")

                iPage = 1
                ' Page 1 is opened with the first detail row, which supplies the header values
                ' MakeNewPage writes.
                Call MakeNewPage(iPage, drwk(0))

                ' iWkRow counts lines across the whole slip starting at 1. The break test iWkRow =
                ' 19 * iPage + 1 fires at 20 on page one and at 39 on page two, so each page holds
                ' nineteen counted lines.
                iWkRow = 1

                For r As Integer = 0 To drwk.Length - 1
                    Dim drow As DataRow = drwk(r)

                    If r <> 0 Then
                        ' The line whose LINE_NO equals gunyTAX_LAST_LINE_NO never triggers a
                        ' break; other lines on the same page move two template rows below the
                        ' previous one.
                        If iWkRow = (C_DSN_MEISAI_CNT * iPage) + 1 AndAlso CInt(drow("LINE_NO")) <> gunyTAX_LAST_LINE_NO Then
                            iPage += 1
                            Call MakeNewPage(iPage, drow)
                            ' Offsets restart at the top of the detail block on each new page. The
                            ' first line of a slip uses offset 0 because iOffsetY starts at zero.
                            iOffsetY = 0

                        Else
                            iOffsetY += 2

                        End If
                    End If

                    ' That line prints nothing, and its count is undone here and restored by the
                    ' increment below, so it takes no place in the page capacity.
                    If CInt(drow("LINE_NO")) = gunyTAX_LAST_LINE_NO Then
                        iWkRow = iWkRow - 1
                    Else
                        .Cell("**行No", 0, iOffsetY).Value = CStr(drow("LINE_NO"))       '行No

                        ' Each field falls back to the master value when the outgoing value is
                        ' blank: OUTHIN_CD to HIN_CD, OUTHIN_NM1 to HIN_NM1, and OUTHIN_NM2 to
                        ' KIKAKU.
                        If CStr(drow("OUTHIN_CD")).Trim = "" Then
                            .Cell("**商品コード", 0, iOffsetY).Value = CStr(drow("HIN_CD"))
                        Else
                            .Cell("**商品コード", 0, iOffsetY).Value = CStr(drow("OUTHIN_CD"))         '商品略号
                        End If

                        If CStr(drow("OUTHIN_NM1")).Trim = "" Then
                            .Cell("**品名１", 0, iOffsetY).Value = CStr(drow("HIN_NM1"))
                        Else
                            .Cell("**品名１", 0, iOffsetY).Value = CStr(drow("OUTHIN_NM1"))
                        End If

                        If CStr(drow("OUTHIN_NM2")).Trim = "" Then
                            .Cell("**品名２", 0, iOffsetY).Value = CStr(drow("KIKAKU"))
                        Else
                            .Cell("**品名２", 0, iOffsetY).Value = CStr(drow("OUTHIN_NM2"))
                        End If


                        ' The slip-type remark is printed only for these six type codes; other
                        ' codes leave that cell empty.
                        If CStr(drow("DENKU_CD")) = "512" Or
                                    CStr(drow("DENKU_CD")) = "522" Or
                                    CStr(drow("DENKU_CD")) = "532" Or
                                    CStr(drow("DENKU_CD")) = "511" Or
                                    CStr(drow("DENKU_CD")) = "521" Or
                                    CStr(drow("DENKU_CD")) = "531" Then
                            .Cell("**伝区", 0, iOffsetY).Value = CStr(drow("DENKU_RM"))               '伝区
                        End If

                        ' Lines with type code 590 get no unit, quantity, pack size or case count;
                        ' remarks and warehouse are still printed for every line that is not
                        ' skipped above.
                        If CStr(drow("DENKU_CD")) <> "590" Then

                            .Cell("**単位", 0, iOffsetY).Value = CStr(drow("TANI_NM"))

                            ' A zero quantity leaves the cell blank. Otherwise SurInjiDecZero
                            ' picks the formatting; the default case trims trailing zeros and then
                            ' the point, so "12.500" becomes "12.5" and "12.000" becomes "12".
                            If CDec(drow("SUR")) = 0 Then
                            Else
                                Select Case m_Joken.SurInjiDecZero
                                    Case enmInjiDecimalZero.Zero
                                        '数量
                                        .Cell("**数量", 0, iOffsetY).Value = ToCurrency(ToEffectiveDigit_Zero(drow("SUR").ToString, FK01.gKetaSUR_SYOSU_DISP))

                                    Case enmInjiDecimalZero.Space
                                        '数量
                                        .Cell("**数量", 0, iOffsetY).Value = ToCurrency(ToEffectiveDigit(drow("SUR").ToString, FK01.gKetaSUR_SYOSU_DISP))

                                    Case Else
                                        ' With zero decimal places the trim is skipped, because
                                        ' trimming "100" would leave "1".
                                        If FK01.gKetaSUR_SYOSU_DISP = 0 Then
                                            '数量
                                            .Cell("**数量", 0, iOffsetY).Value = ToCurrency(ToEffectiveDigit_Zero(drow("SUR").ToString, FK01.gKetaSUR_SYOSU_DISP))
                                        Else
                                            '数量
                                            .Cell("**数量", 0, iOffsetY).Value = ToCurrency(ToEffectiveDigit_Zero(drow("SUR").ToString, FK01.gKetaSUR_SYOSU_DISP)).TrimEnd("0"c).TrimEnd("."c)
                                        End If
                                End Select
                            End If


                            ' Pack size and case count print only when the setting is Ari;
                            ' otherwise both cells are blanked, in step with the titles
                            ' MakeNewPage writes.
                            If FK01.gunyUSE_IRISU_CASE = FKDef.genmKyokaKbn.Ari Then
                                .Cell("**入数", 0, iOffsetY).Value = ToEffectiveDigit(drow("IRI_SUR").ToString, 0)
                                .Cell("**ケース数", 0, iOffsetY).Value = ToEffectiveDigit(drow("CASE_SUR").ToString, 0)
                            Else
                                .Cell("**入数", 0, iOffsetY).Value = ""
                                .Cell("**ケース数", 0, iOffsetY).Value = ""
                            End If
                        End If

                        .Cell("**備考", 0, iOffsetY).Value = drow("BIKOU")
                        .Cell("**倉庫略名", 0, iOffsetY).Value = drow("SOUKO_RM")
                    End If

                    iWkRow += 1

                Next

                ' Ends the slip's last page; the next slip starts again at page 1 through
                ' MakeNewPage.
                .Page.End()
            End With

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
    Private Function MakeNewPage(ByVal PI_PageNo As Integer, ByVal PI_dr As DataRow) As Boolean
        Dim bolRet As Boolean = False

        With Me.XlsxReport1
            ' Page 1 starts a page and, when the QR option is on, draws a QR code of DATA_NO;
            ' later pages first end the current page. The header below is written on every page,
            ' each with its own page number.
            If PI_PageNo = 1 Then
                .Page.Start(C_XLS_SHEET_NM, "1")
                Call .Page.Repeat(1, C_DSN_PAGEROW)

                If m_Joken.InjiQrCd Then
                    Dim objQrCd As New BarCode.BarCode
                    objQrCd.Type = BarCode.BarCodeType.QR
                    objQrCd.QRModel = BarCode.QRModel.Model2
                    objQrCd.Unit = BarCode.Unit.Pixcel
                    ' The QR image is rendered at 600 dpi with 30-pixel elements. Its size in
                    ' centimetres comes from GetScaleSize, so the picture is placed at that
                    ' physical size.
                    objQrCd.DpiX = 600
                    objQrCd.DpiY = 600
                    objQrCd.Element = 30
                    objQrCd.Value = PI_dr("DATA_NO").ToString
                    Dim dblHeight As Double = objQrCd.GetScaleSize(BarCode.Unit.Centimeter).Height
                    Dim dblWidth As Double = objQrCd.GetScaleSize(BarCode.Unit.Centimeter).Width
                    .Cell("**QRコード").Drawing.AddImage(objQrCd.GetBarCodeImage(System.Drawing.Imaging.ImageFormat.Png), dblWidth, dblHeight)
                End If
            Else
                .Page.End()

                .Page.Start(C_XLS_SHEET_NM, "1")
                Call .Page.Repeat(1, C_DSN_PAGEROW)
            End If

            .Cell("**Page", 0, 0).Value = PI_PageNo
            ' The slip number is zero-padded to nine digits; for example, 123 prints as 000000123.
            .Cell("**売上No", 0, 0).Value = CInt(PI_dr("DEN_NO")).ToString("000000000")
            .Cell("**伝票担当者", 0, 0).Value = CStr(PI_dr("TAN_NM"))       '担当者名
            .Cell("**伝票_事業所名").Value = PI_dr("JIGYOU_NM").ToString.Trim
            .Cell("**売上日", 0, 0).Value = Com06.ToYMDFormat(CStr(PI_dr("DEN_YMD")), Com06.FORMAT_DATE_TYPE.JP_YMD)
            .Cell("**出庫日", 0, 0).Value = Com06.ToYMDFormat(CStr(PI_dr("HAIT_YMD")), Com06.FORMAT_DATE_TYPE.JP_YMD)

            '得意先
            .Cell("**得意先_コード", 0, 0).Value = CStr(PI_dr("TOKSK_CD"))
            .Cell("**得意先_郵便番号", 0, 0).Value = CStr(PI_dr("TOKSK_POST_NO"))
            .Cell("**得意先_住所１", 0, 0).Value = CStr(PI_dr("TOKSK_ADR1"))                '住所１
            .Cell("**得意先_住所２", 0, 0).Value = CStr(PI_dr("TOKSK_ADR2"))                '住所２
            .Cell("**得意先_電話番号", 0, 0).Value = CStr(PI_dr("TOKSK_TEL"))
            .Cell("**得意先_FAX番号", 0, 0).Value = CStr(PI_dr("TOKSK_FAX"))
            .Cell("**得意先_名称１", 0, 0).Value = CStr(PI_dr("TOKSK_NM1"))                 '得意先名
            .Cell("**得意先_名称２", 0, 0).Value = CStr(PI_dr("TOKSK_NM2"))
            .Cell("**得意先_敬称", 0, 0).Value = CStr(PI_dr("TOKSK_KEISYO_NM"))
            ' When the second name line is blank, the honorific follows line one and line two is
            ' cleared; otherwise it follows line two. The delivery names below follow the same
            ' rule.
            If CStr(PI_dr("TOKSK_NM2")).Trim = "" Then
                .Cell("**得意先_名称_１段目＋敬称", 0, 0).Value = CStr(PI_dr("TOKSK_NM1")) & " " & CStr(PI_dr("TOKSK_KEISYO_NM"))
                .Cell("**得意先_名称_２段目＋敬称", 0, 0).Value = ""
            Else
                .Cell("**得意先_名称_１段目＋敬称", 0, 0).Value = CStr(PI_dr("TOKSK_NM1"))
                .Cell("**得意先_名称_２段目＋敬称", 0, 0).Value = CStr(PI_dr("TOKSK_NM2")) & " " & CStr(PI_dr("TOKSK_KEISYO_NM"))
            End If
            .Cell("**部署名", 0, 0).Value = CStr(PI_dr("BUSYO_NM")).Trim

            '納入先
            .Cell("**納入先_コード", 0, 0).Value = CStr(PI_dr("NOUNYU_CD"))
            .Cell("**納入先_郵便番号", 0, 0).Value = CStr(PI_dr("NOUNYU_POST_NO"))
            .Cell("**納入先_住所１", 0, 0).Value = CStr(PI_dr("NOUNYU_ADR1"))
            .Cell("**納入先_住所２", 0, 0).Value = CStr(PI_dr("NOUNYU_ADR2"))
            .Cell("**納入先_電話番号", 0, 0).Value = CStr(PI_dr("NOUNYU_TEL"))
            .Cell("**納入先_名称１", 0, 0).Value = CStr(PI_dr("NOUNYU_NM1"))                 '納入先名
            .Cell("**納入先_名称２", 0, 0).Value = CStr(PI_dr("NOUNYU_NM2"))
            .Cell("**納入先_敬称", 0, 0).Value = CStr(PI_dr("NOUNYU_KEISYO_NM"))
            If CStr(PI_dr("NOUNYU_NM2")).Trim = "" Then
                .Cell("**納入先_名称_１段目＋敬称", 0, 0).Value = CStr(PI_dr("NOUNYU_NM1")) & " " & CStr(PI_dr("NOUNYU_KEISYO_NM"))
                .Cell("**納入先_名称_２段目＋敬称", 0, 0).Value = ""
            Else
                .Cell("**納入先_名称_１段目＋敬称", 0, 0).Value = CStr(PI_dr("NOUNYU_NM1"))
                .Cell("**納入先_名称_２段目＋敬称", 0, 0).Value = CStr(PI_dr("NOUNYU_NM2")) & " " & CStr(PI_dr("NOUNYU_KEISYO_NM"))
            End If
            .Cell("**納入先_備考", 0, 0).Value = CStr(PI_dr("NOUNYU_BIKOU"))

            ' With a blank contact person, both contact cells are left untouched.
            If CStr(PI_dr("GOTANTOU")).Trim <> "" Then
                .Cell("**ご担当者名", 0, 0).Value = CStr(PI_dr("GOTANTOU"))           'ご担当者
                .Cell("**ご担当者名＋様", 0, 0).Value = CStr(PI_dr("GOTANTOU")) & " " & "様"           'ご担当者
            End If

            .Cell("**件名", 0, 0).Value = CStr(PI_dr("KENMEI")).Trim                '件名
            .Cell("**摘要１", 0, 0).Value = CStr(PI_dr("TEKI_NM1")).Trim             '摘要
            .Cell("**摘要２", 0, 0).Value = CStr(PI_dr("TEKI_NM2")).Trim             '摘要
            .Cell("**摘要１＋２", 0, 0).Value = CStr(PI_dr("TEKI_NM1")).Trim & CStr(PI_dr("TEKI_NM2")).Trim             '摘要
            .Cell("**ご注文No", 0, 0).Value = CStr(PI_dr("TOKSK_TNO"))                     'ご注文ナンバー

            .Cell("**自社名").Value = PI_dr("C_KAISYA_NM").ToString.Trim        '自社名
            .Cell("**自社_郵便番号").Value = PI_dr("C_POST_NO").ToString.Trim
            .Cell("**自社_住所１").Value = PI_dr("C_ADR1").ToString.Trim
            .Cell("**自社_住所２").Value = PI_dr("C_ADR2").ToString.Trim
            .Cell("**自社_TEL").Value = PI_dr("C_TELNO").ToString.Trim
            .Cell("**自社_FAX").Value = PI_dr("C_FAXNO").ToString.Trim

            ' Title cells for pack size and case count follow the same setting as the detail cells
            ' in PrintDenpyo.
            .Cell("**タイトル_規格型番").Value = gstrKIKAKU_TITLE
            If FK01.gunyUSE_IRISU_CASE = FKDef.genmKyokaKbn.Ari Then
                .Cell("**タイトル_入数").Value = "入数"
                .Cell("**タイトル_ケース数").Value = "ケース数"
            Else
                .Cell("**タイトル_入数").Value = ""
                .Cell("**タイトル_ケース数").Value = ""
            End If

        End With

        Return bolRet
    End Function
    Private Sub XlsxReport1_Error(sender As Object, e As ReportErrorEventArgs) Handles XlsxReport1.Error
        ' Report errors are passed to Com02_JudgeVBReportError together with the report component.
        Call Com02_JudgeVBReportError(Me.XlsxReport1, e)
    End Sub
#End Region

#Region "ini ファイル読込み"
    ''' <summary>
    ''' iniファイルから各項目へデータを取得する処理
    ''' </summary>
    ''' <returns>INIファイル読込み状況(0=成功/0以外=失敗)</returns>
    ''' <remarks></remarks>
    Private Function ReadIni() As Integer
        Dim strMsg As String = ""
        Dim strWk As String = ""
        Dim intRet As Integer = RTN_ERR

        Try
            strWk = ""
            'ソート条件(得意先コード)
            Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "SortTokskCd", strWk)
            If strWk = "1" Then
                m_Joken.SortTokskCd = True
            Else
                m_Joken.SortTokskCd = False
            End If

            strWk = ""
            '即伝プレビュー
            Com05_IniGet(FK01.gstrMyPgIniFullPath, Me.Name, "SokudenPreviewOn", strWk)
            ' Immediate-issue preview is off only for an explicit 0, so a missing key leaves it
            ' on.
            If strWk = "0" Then
                m_Joken.SokudenPreviewOn = False
            Else
                m_Joken.SokudenPreviewOn = True
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
#End Region

#Region "終了:ini書込み"
    ''' <summary>
    ''' 項目iniファイル書込み処理
    ''' </summary>
    ''' <returns>INIファイル書込み状況(0=成功/0以外=失敗)</returns>
    ''' <remarks></remarks>
    Private Function WriteIni() As Integer
        Dim strMsg As String = ""
        Dim intRet As Integer = RTN_ERR

        ' Writes both flags as 1 or 0, the values ReadIni reads back.
        Try
            'ソート条件(得意先コード)
            If m_Joken.SortTokskCd Then
                Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "SortTokskCd", "1")
            Else
                Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "SortTokskCd", "0")
            End If

            If m_Joken.SokudenPreviewOn Then
                Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "SokudenPreviewOn", "1")
            Else
                Com05_IniSet(FK01.gstrMyPgIniFullPath, Me.Name, "SokudenPreviewOn", "0")
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            strMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        Finally
            If strMsg <> "" Then
                MessageBox.Show(strMsg, C_XLS_SHEET_NM, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try

        Return intRet
    End Function
#End Region

#Region "全選択クリアクリックイベント"

    Private Sub btnAllChoose_Click(sender As Object, e As EventArgs) Handles btnAllChoose.Click
        ' Selects every grid row as one range, which SubF10Syori then prints in full.
        Me.spdBody.ActiveSheet.AddSelection(0, 0, Me.spdBody_Sheet1.Rows.Count, enmCol.ListEnd - 1)
    End Sub

    Private Sub btnAllCancel_Click(sender As Object, e As EventArgs) Handles btnAllCancel.Click
        ' Clears the selection over all rows across the same columns used when selecting.
        Me.spdBody.ActiveSheet.RemoveSelection(0, 0, Me.spdBody_Sheet1.Rows.Count, enmCol.ListEnd - 1)
    End Sub

    Private Sub rdoHakkoAlready_CheckedChanged(sender As Object, e As EventArgs) Handles rdoHakkoAlready.CheckedChanged
        ' Choosing the issued filter fills a blank ship-from date with today. The invariant
        ' culture keeps the text as Gregorian yyyyMMdd digits whatever the system calendar.
        If Me.rdoHakkoAlready.Checked Then
            If Me.txtHaitYmdFr.Text.Trim = "" Then
                Me.txtHaitYmdFr.Text = Now.ToString("yyyyMMdd", System.Globalization.DateTimeFormatInfo.InvariantInfo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the ship-from date is validated, a non-blank ship-to date that compares lower as text
    ''' is raised to the same value, keeping the range ordered.
    ''' </summary>
    Private Sub txtHaitYmdFr_Validated(sender As Object, e As EventArgs) Handles txtHaitYmdFr.Validated
        With Me.txtHaitYmdTo
            If .Text.Trim <> "" Then
                If .Text < Trim(Me.txtHaitYmdFr.Text) Then
                    .Text = Me.txtHaitYmdFr.Text
                End If
            End If
        End With
    End Sub
#End Region

End Class
