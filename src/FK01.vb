''' <summary>
''' プログラム共通の変数と処理（起動、設定、ログ、プリンタ、運用設定）
''' </summary>
Public Module FK01

#Region "変数定義"
    ''' <summary>
    ''' The program ID also names this program's own ini file (ID plus ".ini") and is written into
    ''' every operation-log line.
    ''' </summary>
    Public gstrPgID As String = "DL15"
    ''' <summary>
    ''' This is used as the caption for startup errors and report errors.
    ''' </summary>
    Public gstrPgNm As String = "出荷検品リスト"

    ''' <summary>起動パラメータ（順番どおり。無いときは空の配列）</summary>
    Public gstrAddParam As String() = {}

    ''' <summary>このプログラムの ini ファイル</summary>
    Public gstrMyPgIniFullPath As String = ""
    ''' <summary>Excel テンプレートのフォルダ</summary>
    Public gstrXlsDirNm As String = ""
    ''' <summary>作業フォルダ</summary>
    Public gstrMyTmpDirNm As String = ""
    ''' <summary>起動時の既定のプリンタ</summary>
    Public gstrDefaultPrinterNm As String = ""

    ''' <summary>会社コード</summary>
    Public gstrKaiCd As String = ""
    ''' <summary>データベース接続</summary>
    Public gcnnMain As Com01Def

    ''' <summary>運用設定：消費税行の行No</summary>
    Public gunyTAX_LAST_LINE_NO As Integer
    ''' <summary>運用設定：入数・ケース数を使うか</summary>
    Public gunyUSE_IRISU_CASE As FKDef.genmKyokaKbn
    ''' <summary>運用設定：数量の小数桁数</summary>
    Public gKetaSUR_SYOSU_DISP As Integer
    ''' <summary>運用設定：規格・型番の見出し</summary>
    Public gstrKIKAKU_TITLE As String

    ''' <summary>運用設定を持つプログラムID（全プログラム共通）</summary>
    Private Const C_UNYO_COMMON As String = "COMMON"
#End Region

#Region "起動"
    ''' <summary>
    ''' 起動：設定を読んでから一覧画面を開く。設定に失敗したときは理由を表示して終わる
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Dim strMsg As String = ""

        ' This must run before any form is created.
        Application.EnableVisualStyles()
        ' On failure Main returns without showing a form, so the application ends.
        If FK01_Initialize(args, strMsg) <> RTN_OK Then
            MessageBox.Show(strMsg, gstrPgNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Application.Run blocks until the list form closes.
        Application.Run(New FRM_DL15_001)
    End Sub

    ''' <summary>
    ''' 設定ファイル（実行ファイルと同じフォルダの MiteRio.ini）、フォルダ、起動パラメータ、データベース接続、運用設定
    ''' </summary>
    Public Function FK01_Initialize(ByVal PI_Args() As String, ByRef PO_ErrMsg As String) As Integer
        Dim intRet As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""
            ' Nothing becomes an empty array, so gstrAddParam is never Nothing.
            gstrAddParam = If(PI_Args, New String() {})

            ' The settings file is found next to the executable, independent of the working
            ' directory.
            Dim strBase As String = AppDomain.CurrentDomain.BaseDirectory
            Dim strIni As String = Path.Combine(strBase, "MiteRio.ini")
            If Com05_CheckFileExist(strIni, False) <> 0 Then
                PO_ErrMsg = "設定ファイルがありません" & vbCrLf & "(" & strIni & ")"
                Exit Try
            End If

            Dim strWk As String = ""
            ' IniGet's return values are ignored here, so any missing key simply reads as "".
            Com05_IniGet(strIni, "Kaisya", "KaisyaCd", gstrKaiCd)
            ' strWk is reused, and each IniGet clears it first. A missing folder key therefore
            ' resolves to the base folder itself, and an absolute path in the ini file replaces
            ' the base in Path.Combine. For example, "tmp" becomes a tmp folder under the base,
            ' and GetFullPath resolves "..".
            Com05_IniGet(strIni, "Folder", "XlsDir", strWk)
            gstrXlsDirNm = Path.GetFullPath(Path.Combine(strBase, strWk))
            Com05_IniGet(strIni, "Folder", "TmpDir", strWk)
            gstrMyTmpDirNm = Path.GetFullPath(Path.Combine(strBase, strWk))
            Com05_IniGet(strIni, "Folder", "IniDir", strWk)
            Dim strIniDir As String = Path.GetFullPath(Path.Combine(strBase, strWk))
            ' CreateDirectory leaves existing folders alone and also creates any missing parent
            ' folders.
            For Each strDir As String In {gstrXlsDirNm, gstrMyTmpDirNm, strIniDir}
                Directory.CreateDirectory(strDir)
            Next
            ' The file is in the IniDir folder, named after the program ID, for example
            ' "DL15.ini".
            gstrMyPgIniFullPath = Path.Combine(strIniDir, gstrPgID & ".ini")

            ' The inner Try means that having no printer leaves an empty name instead of stopping
            ' startup.
            Try
                gstrDefaultPrinterNm = New System.Drawing.Printing.PrinterSettings().PrinterName
            Catch ex As Exception
                gstrDefaultPrinterNm = ""
            End Try

            ' Dim strDb(4) gives five slots, indices 0–4, in the same order as astrKey, which is
            ' the argument order of Open.
            Dim strDb(4) As String
            Dim astrKey() As String = {"Host", "Port", "Database", "User", "Password"}
            For i As Integer = 0 To astrKey.Length - 1
                Com05_IniGet(strIni, "DB", astrKey(i), strDb(i))
            Next
            ' The connection stays open for the program's whole life; the settings read below
            ' needs it, so this order must be kept.
            gcnnMain = New Com01Def
            If gcnnMain.Open(strDb(0), strDb(1), strDb(2), strDb(3), strDb(4)) <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "データベースに接続できません" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If

            ' The settings queries filter on gstrKaiCd, which was read from the ini file above.
            If FK01_ReadUnyoCommon(PO_ErrMsg) <> RTN_OK Then
                Exit Try
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            ' A CInt failure inside FK01_ReadUnyoCommon also arrives here, because that function
            ' has no Try of its own.
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' 全プログラム共通の運用設定を読む。行が無い設定は既定値
    ''' </summary>
    Private Function FK01_ReadUnyoCommon(ByRef PO_ErrMsg As String) As Integer
        Dim strWk(3) As String
        Dim astrKey() As String = {"TAX_LAST_LINE_NO", "USE_IRISU_CASE", "SUR_SYOSU_DISP", "KIKAKU_TITLE"}
        For i As Integer = 0 To astrKey.Length - 1
            ' Each value is read as the company-wide setting under program "COMMON" with user "".
            ' The loop stops at the first read failure, while a missing row returns RTN_OK with ""
            ' and takes the default below.
            If FK01_GetUnyoInfoOne(C_UNYO_COMMON, "", astrKey(i), strWk(i), PO_ErrMsg, "", "", "") <> RTN_OK Then Return RTN_ERR
        Next

        ' The defaults are 999, Nasi, 0 and "規格". Non-numeric text throws from CInt, and the
        ' stored number is cast directly to genmKyokaKbn.
        gunyTAX_LAST_LINE_NO = If(strWk(0) <> "", CInt(strWk(0)), 999)
        gunyUSE_IRISU_CASE = If(strWk(1) <> "", CType(CInt(strWk(1)), FKDef.genmKyokaKbn), FKDef.genmKyokaKbn.Nasi)
        gKetaSUR_SYOSU_DISP = If(strWk(2) <> "", CInt(strWk(2)), 0)
        gstrKIKAKU_TITLE = If(strWk(3) <> "", strWk(3), "規格")

        Return RTN_OK
    End Function
#End Region

#Region "運用設定"
    ''' <summary>
    ''' 運用設定を1件読む（プログラムID、ユーザー、キー。ユーザー "" は全ユーザー共通）。行が無いときは ""
    ''' </summary>
    ''' <param name="PI_Reserve1">予備（呼び出し側の形に合わせたもの。使わない）</param>
    Public Function FK01_GetUnyoInfoOne(ByVal PI_PgId As String, ByVal PI_UserId As String, ByVal PI_Key As String,
                                        ByRef PO_Data As String, ByRef PO_ErrMsg As String,
                                        ByVal PI_Reserve1 As String, ByVal PI_Reserve2 As String, ByVal PI_Reserve3 As String) As Integer
        Dim intRet As Integer = RTN_ERR

        Try
            ' PO_Data is cleared first, so a failure or a missing row leaves "".
            PO_Data = ""
            Dim ds As New DataSet
            Dim errCd As Com01Def.Com01Err = gcnnMain.ExecuteAdapter(
                "SELECT DATA FROM S01_UNYO WHERE KAISYA_CD = @kai AND PG_ID = @pg AND USER_ID = @user AND KEY_NM = @key",
                ds, "", New NpgsqlParameter("kai", gstrKaiCd), New NpgsqlParameter("pg", PI_PgId),
                New NpgsqlParameter("user", PI_UserId), New NpgsqlParameter("key", PI_Key))
            ' Only negative codes are failures; Inv, meaning no row, falls through with PO_Data
            ' "".
            If errCd < 0 Then
                PO_ErrMsg = "運用設定の読み込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If
            If errCd = Com01Def.Com01Err.Success Then
                ' Only the first row is read if several match.
                PO_Data = ds.Tables(0).Rows(0)("DATA").ToString
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function

    ''' <summary>
    ''' 運用設定を1件書く。PI_Update で既存の行を書き換え、行が無く PI_Insert なら追加する
    ''' </summary>
    ''' <param name="PI_Reserve1">予備（呼び出し側の形に合わせたもの。使わない）</param>
    Public Function FK01_WriteUnyoInfo(ByVal PI_PgId As String, ByVal PI_UserId As String, ByVal PI_Key As String,
                                       ByVal PI_Data As String, ByRef PO_ErrMsg As String,
                                       ByVal PI_Update As Boolean, ByVal PI_Insert As Boolean,
                                       ByVal PI_Reserve1 As String, ByVal PI_Reserve2 As String, ByVal PI_Reserve3 As String) As Integer
        Dim intRet As Integer = RTN_ERR

        Try
            ' The count starts at 0, so when PI_Update is False the insert test below can still
            ' pass.
            Dim intCnt As Integer = 0
            Dim errCd As Com01Def.Com01Err = Com01Def.Com01Err.Success
            If PI_Update Then
                errCd = gcnnMain.RunSql(
                    "UPDATE S01_UNYO SET DATA = @data WHERE KAISYA_CD = @kai AND PG_ID = @pg AND USER_ID = @user AND KEY_NM = @key",
                    intCnt, UnyoParams(PI_PgId, PI_UserId, PI_Key, PI_Data))
            End If
            ' The INSERT runs when the UPDATE found no row. For example, with both flags True and
            ' no row, the count 0 leads to the INSERT. With PI_Update False and PI_Insert True,
            ' the INSERT runs every time.
            If errCd = Com01Def.Com01Err.Success And intCnt = 0 And PI_Insert Then
                errCd = gcnnMain.RunSql(
                    "INSERT INTO S01_UNYO (KAISYA_CD, PG_ID, USER_ID, KEY_NM, DATA) VALUES (@kai, @pg, @user, @key, @data)",
                    intCnt, UnyoParams(PI_PgId, PI_UserId, PI_Key, PI_Data))
            End If
            ' With both flags False nothing runs, errCd stays Success, and the function returns
            ' RTN_OK.
            If errCd <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "運用設定の書き込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If

            intRet = RTN_OK

        Catch ex As Exception
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function

    Private Function UnyoParams(ByVal PI_PgId As String, ByVal PI_UserId As String, ByVal PI_Key As String,
                                ByVal PI_Data As String) As NpgsqlParameter()
        ' Each call builds a new set, so the UPDATE and the INSERT get separate parameter objects;
        ' their names match the @ placeholders.
        Return {New NpgsqlParameter("kai", gstrKaiCd), New NpgsqlParameter("pg", PI_PgId),
                New NpgsqlParameter("user", PI_UserId), New NpgsqlParameter("key", PI_Key),
                New NpgsqlParameter("data", PI_Data)}
    End Function
#End Region

#Region "起動中の機能・操作ログ・画面"
    ''' <summary>
    ''' 起動中のプログラムとそのウィンドウハンドルを作業フォルダの ActivePG.ini に記録する
    ''' </summary>
    Public Function FK01_UpdateActivePG(ByVal PI_PgId As String, ByVal PI_Handle As IntPtr, ByRef PO_ErrMsg As String) As Integer
        ' The file sits in the work folder and has one section per program ID.
        Dim strPath As String = Path.Combine(gstrMyTmpDirNm, "ActivePG.ini")

        ' Or does not short-circuit, so all three writes are attempted even if one fails; each
        ' Com05_IniSet call rereads and rewrites the whole file.
        If Com05_IniSet(strPath, PI_PgId, "Handle", PI_Handle.ToString) <> 0 Or
           Com05_IniSet(strPath, PI_PgId, "ProcessId", CStr(Process.GetCurrentProcess.Id)) <> 0 Or
           Com05_IniSet(strPath, PI_PgId, "StartTime", Now.ToString("yyyy/MM/dd HH:mm:ss")) <> 0 Then
            PO_ErrMsg = "起動中の機能を記録できません" & vbCrLf & "(" & strPath & ")"
            Return RTN_ERR
        End If

        Return RTN_OK
    End Function

    ''' <summary>
    ''' 操作ログを作業フォルダの OpeLog.txt に1行追加する（日時、プログラムID、ユーザー、操作、内容をタブ区切り）
    ''' </summary>
    Public Function FK01_WriteOpeLog(ByVal PI_Action As String, ByVal PI_Detail As String) As Integer
        Try
            ' AppendAllText creates the file when it is missing, and lines end with a bare LF. A
            ' failure only returns RTN_ERR, with no message.
            File.AppendAllText(Path.Combine(gstrMyTmpDirNm, "OpeLog.txt"),
                               String.Join(vbTab, {Now.ToString("yyyy/MM/dd HH:mm:ss"), gstrPgID, Environment.UserName,
                                                   PI_Action, PI_Detail}) & vbLf)
            Return RTN_OK
        Catch ex As Exception
            Return RTN_ERR
        End Try
    End Function

    ''' <summary>
    ''' ハンドルの画面を前面に出す
    ''' </summary>
    Public Function FK01_FncToTopGamen(ByVal PI_Handle As IntPtr, ByRef PO_ErrMsg As String) As Integer
        ' Control.FromHandle resolves only windows of this process, so a handle from another
        ' process gives Nothing and an error.
        Dim frm As Form = TryCast(Control.FromHandle(PI_Handle), Form)
        If frm Is Nothing Then
            PO_ErrMsg = "画面が見つかりません"
            Return RTN_ERR
        End If
        frm.BringToFront()
        frm.Activate()
        Return RTN_OK
    End Function

    ''' <summary>
    ''' プリンタをシステムの既定にする（CUPS の lpoptions -d）。"" のときは何もしない
    ''' </summary>
    Public Function FK01_SetDefaultPrinter(ByVal PI_PrinterNm As String) As Integer
        Try
            If PI_PrinterNm = "" Then Return RTN_OK
            ' Double quotes are removed from the name so that it stays a single quoted argument to
            ' lpoptions.
            Dim psi As New ProcessStartInfo("lpoptions", "-d """ & PI_PrinterNm.Replace("""", "") & """")
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            Using prc As Process = Process.Start(psi)
                ' Standard output is read to the end before WaitForExit, so the child cannot stall
                ' on a full pipe.
                prc.StandardOutput.ReadToEnd()
                prc.WaitForExit()
                ' Only exit code 0 counts as success.
                Return If(prc.ExitCode = 0, RTN_OK, RTN_ERR)
            End Using
        Catch ex As Exception
            ' When lpoptions cannot be started, Process.Start throws and the function returns
            ' RTN_ERR.
            Return RTN_ERR
        End Try
    End Function
#End Region

End Module
