' Searches sales slips for a shipment inspection list, loads the line details of the slips chosen
' for printing, and then flags those slips as issued. The search conditions live in the
' module-level m_Joken. SubMakeJokenSql turns them into the AND-joined fragment in m_JokenSql,
' which GetData_Denpyo places into its WHERE clause to fill m_dtDenpyo. GetData_Meisai and
' UpdateFl_SYU_LIST_FL only read m_dtPrintOn, so it must already hold the chosen rows with a
' DATA_NO column. The print settings in m_Joken are loaded and saved under the program key "DL15"
' by ReadUnyo_Kyoyu and WriteUnyo_Kyoyu.
Option Strict Off
Option Explicit On

Imports System.Text

Module MDL_DL15_001

    ''' <summary>
    ''' Holds the screen's search conditions and print settings. For every string condition, an
    ''' empty string means SubMakeJokenSql adds no filter for that field.
    ''' </summary>
    Structure Joken

        ''' <summary>
        ''' Yet filters on SYU_LIST_FL '0' and Already filters on '1'. All adds no condition, so
        ''' both issued and unissued slips match.
        ''' </summary>
        Dim HakkoKbn As enmHakkoKbn                 '発行区分

        ''' <summary>
        ''' Must parse as an integer because it is compared unquoted against H.DATA_NO. Text such as
        ''' "12a" makes SubMakeJokenSql return RTN_ERR.
        ''' </summary>
        Dim DataNo As String                        '開始データ№
        ''' <summary>
        ''' Compared against H.CHG_YMD with a time of day appended, so the From bound starts at
        ''' 00:00:00 and the To bound ends at 23:59:59 of the given day.
        ''' </summary>
        Dim ChgYmdFr As String
        Dim ChgYmdTo As String

        ''' <summary>
        ''' Never used in any query here; it is only loaded and saved through the user operation
        ''' settings.
        ''' </summary>
        Dim SurInjiDecZero As enmInjiDecimalZero    '印字区分　数量
        Dim TankaInjiDecZero As enmInjiDecimalZero  '印字区分　単価金額
        ''' <summary>
        ''' Saved as "1" when True and "0" when False. On load, any stored value other than "0"
        ''' turns it on.
        ''' </summary>
        Dim InjiQrCd As Boolean                     '印字区分　QRコード

        ''' <summary>
        ''' Parsed as an integer just like DataNo, so both bounds must be numeric text.
        ''' </summary>
        Dim DenNoFr As String
        Dim DenNoTo As String
        Dim DenYmdFr As String
        Dim DenYmdTo As String
        Dim HaitYmdFr As String
        Dim HaitYmdTo As String
        ''' <summary>
        ''' Unlike the other conditions, this one is checked after Trim, so input made only of
        ''' spaces adds no filter.
        ''' </summary>
        Dim JyuNoFr As String
        Dim JyuNoTo As String
        Dim TokskCd As String
        ''' <summary>
        ''' Matched as a case-insensitive partial match against both H.TOKSK_NM1 and H.TOKSK_NM2; a
        ''' hit in either one is enough.
        ''' </summary>
        Dim TokskNm_Like As String
        Dim NounyuCd As String
        Dim NounyuNm_Like As String
        Dim JigyouCd As String
        Dim BukaCd As String
        Dim TanCd As String
        Dim Tekiyou_Like As String
        Dim TokskTno_Like As String
        Dim HinCd As String
        Dim HinNm_Like As String
        Dim Kenmei_Like As String
        Dim Bikou_Like As String
        ''' <summary>
        ''' MarkOn keeps slips with any line where CHECK_MK = 1, MarkOff keeps those with any line
        ''' where it is 0, and All adds no filter.
        ''' </summary>
        Dim Mark As enmMark
        Dim Inpman As String

        Dim SortTokskCd As Boolean              '条件：取引先順か

        Dim SokudenPreviewOn As Boolean         '条件：速伝プレビュー表示

        ''' <summary>
        ''' Resets every condition to its default: unissued slips only, any mark, no customer
        ''' ordering, and preview on.
        ''' </summary>
        Public Sub Initialize()
            HakkoKbn = enmHakkoKbn.Yet

            DataNo = ""

            ChgYmdFr = ""
            ChgYmdTo = ""

            ' These defaults are set before the stored settings are read, so a value that is
            ' missing or not numeric leaves Space in place.
            SurInjiDecZero = enmInjiDecimalZero.Space
            TankaInjiDecZero = enmInjiDecimalZero.Space

            ' ReadUnyo_Kyoyu writes into the module-level m_Joken rather than into Me. The loaded
            ' settings land in this instance only when Initialize is called on m_Joken itself.
            ' InjiQrCd gets its value from this call and has no default of its own here.
            ReadUnyo_Kyoyu()

            DenNoFr = ""
            DenNoTo = ""
            DenYmdFr = ""
            DenYmdTo = ""
            HaitYmdFr = ""
            HaitYmdTo = ""
            JyuNoFr = ""
            JyuNoTo = ""
            TokskCd = ""
            TokskNm_Like = ""
            NounyuCd = ""
            NounyuNm_Like = ""
            JigyouCd = ""
            BukaCd = ""
            TanCd = ""
            Tekiyou_Like = ""
            TokskTno_Like = ""
            HinCd = ""
            HinNm_Like = ""
            Kenmei_Like = ""
            Bikou_Like = ""
            ' All adds no CHECK_MK condition, so a fresh search ignores the line mark.
            Mark = enmMark.All
            Inpman = ""

            SortTokskCd = False
            SokudenPreviewOn = True
        End Sub

    End Structure

    '印字区分　数量、単価・金額
    Public Enum enmInjiDecimalZero
        ''' <summary>
        ''' These numbers are saved as text by WriteUnyo_Kyoyu and read back with CInt, so
        ''' renumbering a member changes the meaning of settings already stored.
        ''' </summary>
        Nasi = 0
        Zero = 1
        Space = 2
    End Enum

    '印字区分　発行済、未発行
    Public Enum enmHakkoKbn
        ''' <summary>
        ''' All matches no Case in SubMakeJokenSql, which is why it produces no SYU_LIST_FL filter.
        ''' </summary>
        All = 0
        Yet = 1
        Already = 2
    End Enum

    'マーク
    Public Enum enmMark
        ''' <summary>
        ''' All matches neither branch in SubMakeJokenSql, so no CHECK_MK filter is added.
        ''' </summary>
        All = 0
        MarkOn = 1
        MarkOff = 2
    End Enum


    ''' <summary>
    ''' Rebuilt from scratch on every SubMakeJokenSql call. Each fragment ends in " AND ", so
    ''' whoever appends it must follow it with at least one more condition.
    ''' </summary>
    Public m_JokenSql As New StringBuilder

    ''' <summary>
    ''' Shared between the structure's Initialize, the read and write settings routines, and
    ''' SubMakeJokenSql.
    ''' </summary>
    Public m_Joken As Joken
    ''' <summary>
    ''' m_dtDenpyo and m_dtMeisai point at the tables these functions load into the caller's
    ''' DataSet. m_dtPrintOn is only read here, as the source of DATA_NO values.
    ''' </summary>
    Public m_dtDenpyo, m_dtPrintOn, m_dtMeisai As DataTable

    ''------------------------------------------------------------------------------------------
    '''　<summary>
    '''　　　伝票データ取得
    '''　</summary>
    '''　<param name="PO_ErrMsg">(OUT)エラーメッセージ</param>
    '''　<returns> 0=OK,0以外=NG</returns>
    '''　<remarks></remarks>
    ''------------------------------------------------------------------------------------------
    Public Function GetData_Denpyo(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Returns RTN_OK once the "Denpyo" table has loaded. Otherwise it returns RTN_ERR with
        ' PO_ErrMsg set, either from the condition builder, from a failed load, or from an
        ' exception message.
        Dim wws As New StringBuilder
        Dim iRtn As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            wws.Length = 0
            ' The inner SELECT DISTINCT collapses the one-row-per-line join back to one row per
            ' slip. For example, a slip with three matching lines gives three joined rows but one
            ' list row. The outer SELECT exists so the ORDER BY can apply to that distinct result.
            wws.AppendLine("SELECT A.* FROM ")
            wws.AppendLine("(")
            wws.AppendLine("SELECT DISTINCT ")
            wws.AppendLine(" H.HAIT_YMD, ")     '配送日
            wws.AppendLine(" H.DEN_YMD, ")  '最終出荷日(伝票日付)
            wws.AppendLine(" H.DEN_NO, ")       '伝票No
            wws.AppendLine(" H.DATA_NO, ")      '売上データ№
            wws.AppendLine(" H.TOKSK_CD, ")         '得意先コード
            wws.AppendLine(" H.TOKSK_NM1, ")        '得意先名
            wws.AppendLine(" H.NOUNYU_NM1, ")       '納入先名
            wws.AppendLine(" IsNull(TN.TAN_RM, '') AS TAN_RM, ") '担当略名
            wws.AppendLine(" IsNull(INP.TAN_RM, '') AS INPMAN_RM ") '入力者略名
            wws.AppendLine("FROM ")
            wws.AppendLine(" D11_URI_HD AS H ")
            ' The inner join keeps only lines with a warehouse set and a positive quantity, so a
            ' slip with no such line never appears. The line-level conditions added later (item,
            ' remark, order number, mark) make a slip match if any one of its lines matches.
            wws.AppendLine(" INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" AND B.SOUKO_CD <> '' AND B.SUR > 0 ")
            wws.AppendLine(" INNER JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' Left joins keep slips whose staff or entry-person code has no master row; IsNull
            ' then turns the missing name into an empty string.
            wws.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" LEFT JOIN M29_TANTO AS INP ON INP.TAN_CD = H.INPMAN AND INP.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Built before WHERE is appended. On failure it returns RTN_ERR with the message from
            ' SubMakeJokenSql.
            If SubMakeJokenSql(PO_ErrMsg) <> 0 Then
                ' Leaves the Try with iRtn still RTN_ERR and PO_ErrMsg as SubMakeJokenSql set it.
                Exit Try
            End If

            wws.AppendLine("WHERE ")
            ' m_JokenSql always starts with the fixed conditions and ends in " AND ", and the
            ' company condition on the next line completes the expression.
            wws.Append(m_JokenSql)
            '共通条件
            wws.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' The derived table needs an alias, which is why it is named A here.
            wws.AppendLine(") AS A ")   ''DISTINCT
            wws.AppendLine(" ORDER BY ")
            ' Shows the newest delivery date first, then the newest slip date, then the highest
            ' slip number.
            wws.AppendLine(" A.HAIT_YMD DESC, A.DEN_YMD DESC, A.DEN_NO DESC ")

            '既存のデータテーブルを削除
            Try
                ' DataTableCollection.Remove throws when no table has this name, as on the first
                ' call. The empty Catch lets that case pass so the adapter can create the table
                ' fresh.
                PO_ds.Tables.Remove("Denpyo")
            Catch ex As Exception
            End Try

            ' A negative result from ExecuteAdapter is treated as a failed load.
            If gcnnMain.ExecuteAdapter(wws.ToString, PO_ds, "Denpyo") < 0 Then
                PO_ErrMsg = "伝票データの読み込みに失敗しました"
                Exit Try
            End If

            m_dtDenpyo = PO_ds.Tables("Denpyo")

            iRtn = RTN_OK

        Catch ex As Exception
            ' Frame 0 is this function, so the message names the module and the method where the
            ' exception was caught.
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString _
                        & vbCrLf & sf.GetMethod().Name
        End Try

        Return iRtn

    End Function

    ''' <summary>
    ''' Rebuilds m_JokenSql from m_Joken and returns RTN_OK. If a number field doesn't parse, it
    ''' returns RTN_ERR with PO_ErrMsg set and m_JokenSql left partly built.
    ''' </summary>
    Public Function SubMakeJokenSql(ByRef PO_ErrMsg As String) As Integer

        ' Clears the previous fragment first, because the builder is a shared field reused across
        ' searches.
        m_JokenSql.Length = 0

        Dim iRtn As Integer = RTN_ERR

        With m_Joken

            '伝票区分（納品書）
            m_JokenSql.AppendLine(" TK.GAIKOKU_FL = " & 0 & " AND ")

            '伝票No = 999999999(見積書用のダミー伝票No)
            m_JokenSql.AppendLine(" H.DEN_NO <> " & 999999999 & " AND ")
            '伝票区分（見積書）
            m_JokenSql.AppendLine(" B.DENKU_CD <> 591 AND ")


            ' Reused for each numeric field. It is only read right after a successful
            ' TryFormatSqlNumber, so a value left over from an earlier field is never used.
            Dim wkNumSql As String = ""

            If .DataNo <> "" Then
                ' Normalizes the input before placing it unquoted in the SQL. For example, " 0123
                ' " becomes "123", while "12a" fails and stops the build here.
                If Not TryFormatSqlNumber(.DataNo, wkNumSql) Then
                    PO_ErrMsg = "データ№の指定が正しくありません"
                    Return iRtn
                End If
                m_JokenSql.AppendLine(" H.DATA_NO = " & wkNumSql & " AND ")
            End If

            ' Enum value All matches no Case, so no issue-status condition is added.
            Select Case .HakkoKbn
                Case enmHakkoKbn.Yet
                    m_JokenSql.AppendLine(" H.SYU_LIST_FL = '0' AND ")
                Case enmHakkoKbn.Already
                    m_JokenSql.AppendLine(" H.SYU_LIST_FL = '1' AND ")
            End Select

            If .ChgYmdFr <> "" Then
                ' The date goes through Com06_DayFmt and then gets a time added. For example, a To
                ' date covers every change made up to 23:59:59 on that day.
                m_JokenSql.AppendLine(" H.CHG_YMD >= '" & Com06_DayFmt(.ChgYmdFr) & " 00:00:00' AND ")
            End If
            If .ChgYmdTo <> "" Then
                m_JokenSql.AppendLine(" H.CHG_YMD <= '" & Com06_DayFmt(.ChgYmdTo) & " 23:59:59' AND ")
            End If

            If .DenNoFr <> "" Then
                If Not TryFormatSqlNumber(.DenNoFr, wkNumSql) Then
                    PO_ErrMsg = "伝票Noの指定が正しくありません"
                    Return iRtn
                End If
                m_JokenSql.AppendLine(" H.DEN_NO >= " & wkNumSql & " AND ")
            End If
            If .DenNoTo <> "" Then
                If Not TryFormatSqlNumber(.DenNoTo, wkNumSql) Then
                    PO_ErrMsg = "伝票Noの指定が正しくありません"
                    Return iRtn
                End If
                m_JokenSql.AppendLine(" H.DEN_NO <= " & wkNumSql & " AND ")
            End If

            ' Slip and delivery dates are compared as quoted values with no time part, unlike the
            ' change-date bounds above.
            If .DenYmdFr <> "" Then
                m_JokenSql.AppendLine(" H.DEN_YMD >= '" & Com06_ForSql(.DenYmdFr, False) & "' AND ")
            End If
            If .DenYmdTo <> "" Then
                m_JokenSql.AppendLine(" H.DEN_YMD <= '" & Com06_ForSql(.DenYmdTo, False) & "' AND ")
            End If
            If .HaitYmdFr <> "" Then
                m_JokenSql.AppendLine(" H.HAIT_YMD >= '" & Com06_ForSql(.HaitYmdFr, False) & "' AND ")
            End If
            If .HaitYmdTo <> "" Then
                m_JokenSql.AppendLine(" H.HAIT_YMD <= '" & Com06_ForSql(.HaitYmdTo, False) & "' AND ")
            End If


            ' JyuNo is a line column (B), so the range keeps any slip with at least one line in
            ' range.
            If .JyuNoFr.Trim <> "" Then
                m_JokenSql.AppendLine(" B.JYU_NO >= '" & Com06_ForSql(.JyuNoFr, False) & "' AND ")
            End If
            If .JyuNoTo.Trim <> "" Then
                m_JokenSql.AppendLine(" B.JYU_NO <= '" & Com06_ForSql(.JyuNoTo, False) & "' AND ")
            End If


            If .TokskCd <> "" Then
                m_JokenSql.AppendLine(" H.TOKSK_CD = '" & Com06_ForSql(.TokskCd, False) & "' AND ")
            End If
            If .TokskNm_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(H.TOKSK_NM1) LIKE LOWER('%" & Com06_ForSql(.TokskNm_Like, False) & "%') OR " & _
                                      " LOWER(H.TOKSK_NM2) LIKE LOWER('%" & Com06_ForSql(.TokskNm_Like, False) & "%')) AND ")
            End If

            If .NounyuCd <> "" Then
                m_JokenSql.AppendLine(" H.NOUNYU_CD = '" & Com06_ForSql(.NounyuCd, False) & "' AND ")
            End If
            If .NounyuNm_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(H.NOUNYU_NM1) LIKE LOWER('%" & Com06_ForSql(.NounyuNm_Like, False) & "%') OR " & _
                                      " LOWER(H.NOUNYU_NM2) LIKE LOWER('%" & Com06_ForSql(.NounyuNm_Like, False) & "%')) AND ")
            End If

            If .JigyouCd <> "" Then
                m_JokenSql.AppendLine(" H.JIGYOU_CD = '" & Com06_ForSql(.JigyouCd, False) & "' AND ")
            End If

            If .BukaCd <> "" Then
                m_JokenSql.AppendLine(" H.BUKA_CD = '" & Com06_ForSql(.BukaCd, False) & "' AND ")
            End If

            If .TanCd <> "" Then
                m_JokenSql.AppendLine(" H.TAN_CD = '" & Com06_ForSql(.TanCd, False) & "' AND ")
            End If

            If .Tekiyou_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(H.TEKI_NM1) LIKE LOWER('%" & Com06_ForSql(.Tekiyou_Like, False) & "%') OR " & _
                                      " LOWER(H.TEKI_NM2) LIKE LOWER('%" & Com06_ForSql(.Tekiyou_Like, False) & "%')) AND ")
            End If

            If .TokskTno_Like <> "" Then
                m_JokenSql.AppendLine(" LOWER(H.TOKSK_TNO) LIKE LOWER('%" & Com06_ForSql(.TokskTno_Like, False) & "%') AND ")
            End If

            If .HinCd <> "" Then
                ' Item conditions test line columns, so one matching line is enough to list the
                ' whole slip through the DISTINCT query.
                m_JokenSql.AppendLine(" B.HIN_CD = '" & Com06_ForSql(.HinCd, False) & "' AND ")
            End If
            If .HinNm_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(B.HIN_NM1) LIKE LOWER('%" & Com06_ForSql(.HinNm_Like, False) & "%') OR " & _
                                      " LOWER(B.KIKAKU) LIKE LOWER('%" & Com06_ForSql(.HinNm_Like, False) & "%')) AND ")
            End If

            If .Kenmei_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(H.KENMEI) LIKE LOWER('%" & Com06_ForSql(.Kenmei_Like, False) & "%')) AND ")
            End If

            If .Bikou_Like <> "" Then
                '大文字小文字変換
                m_JokenSql.AppendLine(" (LOWER(B.BIKOU) LIKE LOWER('%" & Com06_ForSql(.Bikou_Like, False) & "%')) AND ")
            End If

            ' Any other Mark value, including All, adds nothing.
            If .Mark = enmMark.MarkOn Then
                m_JokenSql.AppendLine(" B.CHECK_MK = 1 AND ")
            ElseIf .Mark = enmMark.MarkOff Then
                m_JokenSql.AppendLine(" B.CHECK_MK = 0 AND ")
            End If

            If .Inpman <> "" Then
                m_JokenSql.AppendLine(" H.INPMAN = '" & Com06_ForSql(.Inpman, False) & "' AND ")
            End If

        End With

        ' Reached only when every numeric field parsed. Non-numeric text is placed into quoted
        ' literals through Com06_ForSql.
        iRtn = RTN_OK
        Return iRtn

    End Function

    ''' <summary>
    ''' Accepts integer text, with optional surrounding spaces and a leading sign, using the
    ''' invariant culture. It writes the value back without grouping or leading zeros. Decimal
    ''' allows digit strings longer than Long can hold. PO_Sql is left untouched when parsing fails.
    ''' </summary>
    Private Function TryFormatSqlNumber(ByVal PI_Value As String, ByRef PO_Sql As String) As Boolean
        Dim wkNum As Decimal
        If Not Decimal.TryParse(PI_Value, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, wkNum) Then
            Return False
        End If
        PO_Sql = wkNum.ToString(Globalization.CultureInfo.InvariantCulture)
        Return True
    End Function

    ''------------------------------------------------------------------------------------------
    '''　<summary>
    '''　　　明細データ取得
    '''　</summary>
    '''　<param name="PO_ErrMsg">(OUT)エラーメッセージ</param>
    '''　<returns> 0=OK,0以外=NG</returns>
    '''　<remarks></remarks>
    ''------------------------------------------------------------------------------------------
    Public Function GetData_Meisai(ByRef PO_ds As DataSet, ByRef PO_ErrMsg As String) As Integer

        ' Loads one row per printable line of the slips in m_dtPrintOn. Each row carries header,
        ' customer, delivery-destination, office and company fields, so every printed page can be
        ' built from this table alone.
        Dim wws As New StringBuilder
        Dim iRtn As Integer = RTN_ERR

        Try
            PO_ErrMsg = ""

            wws.Length = 0
            wws.AppendLine("SELECT ")
            wws.AppendLine(" H.HAIT_YMD, ")     '配送日
            wws.AppendLine(" H.DEN_YMD, ")  '最終出荷日(伝票日付)
            wws.AppendLine(" H.DEN_NO, ")       '伝票No
            wws.AppendLine(" H.DATA_NO, ")      '売上データ№
            wws.AppendLine(" H.TOKSK_NM1, ")       '得意先名
            wws.AppendLine(" H.TOKSK_NM2, ")

            wws.AppendLine(" TK.TOKSK_CD AS TOKSK_CD, ")    '得意先コード
            wws.AppendLine(" TK.POST_NO AS TOKSK_POST_NO, ")    '得意先郵便番号
            wws.AppendLine(" TK.ADR1 AS TOKSK_ADR1, ")      '得意先住所1
            wws.AppendLine(" TK.ADR2 AS TOKSK_ADR2, ")      '得意先住所2
            wws.AppendLine(" TK.TELNO AS TOKSK_TEL, ")      '得意先電話番号
            wws.AppendLine(" TK.FAXNO AS TOKSK_FAX, ")      '得意先ファックス番号
            wws.AppendLine(" TK.KEISYO_NM AS TOKSK_KEISYO_NM, ")   '敬称    20180703

            wws.AppendLine(" H.GOTANTOU, ")  '御担当
            wws.AppendLine(" H.TOKSK_TNO, ")    '得意先担当者名
            wws.AppendLine(" H.JIGYOU_CD, ")    '事業所コード
            wws.AppendLine(" IsNull(M20.JIGYOU_NM, '') AS JIGYOU_NM, ")     '事業所名

            wws.AppendLine(" H.NOUNYU_CD, ")
            wws.AppendLine(" H.NOUNYU_NM1, ")
            wws.AppendLine(" H.NOUNYU_NM2, ")
            wws.AppendLine(" H.POST_NO AS NOUNYU_POST_NO, ")          '納入先郵便番号
            wws.AppendLine(" H.ADR1 AS NOUNYU_ADR1, ")               '納入先住所1
            wws.AppendLine(" H.ADR2 AS NOUNYU_ADR2, ")               '納入先住所2
            wws.AppendLine(" H.TELNO AS NOUNYU_TEL, ")               '納入先電話番号
            wws.AppendLine(" H.FAXNO AS NOUNYU_FAX, ")               '納入先ファックス番号
            wws.AppendLine(" IsNull(NN.KEISYO_NM, '') AS NOUNYU_KEISYO_NM, ")  '納入先敬称
            wws.AppendLine(" IsNull(NN.BIKOU, '') AS NOUNYU_BIKOU, ")     '納入先備考

            wws.AppendLine(" H.TEKI_NM1, ")             '摘要名
            wws.AppendLine(" H.TEKI_NM2, ")
            wws.AppendLine(" H.TAX_PROC_FL, ")             '消費税入力区分  --> 税込 20180803 追加
            wws.AppendLine(" H.BUSYO_NM, ")     '部署名      20190206 追加
            wws.AppendLine(" H.KENMEI, ")      '件名

            wws.AppendLine(" B.JYU_NO, ")       '受注No
            wws.AppendLine(" B.DENKU_CD, ")         '伝票区分
            wws.AppendLine(" B.LINE_NO, ")      '行番号
            wws.AppendLine(" B.HIN_CD, ")           '品名コード
            wws.AppendLine(" B.HIN_NM1, ")          '品名
            wws.AppendLine(" B.KIKAKU, ")           '規格
            wws.AppendLine(" B.SUR, ")              '数量
            wws.AppendLine(" B.IRI_SUR, ")          '入数
            wws.AppendLine(" B.CASE_SUR, ")         'ケース数
            wws.AppendLine(" B.TANI_NM, ")          '単位名
            wws.AppendLine(" B.BIKOU, ")        '行備考
            wws.AppendLine(" IsNull(TN.TAN_NM, '') AS TAN_NM, ")    '担当者名

            wws.AppendLine(" IsNull(DN.DENKU_RM, '') AS DENKU_RM, ")    '伝票区分略名
            wws.AppendLine(" IsNull(M50.SOUKO_RM, '') AS SOUKO_RM, ")    '倉庫略称

            wws.AppendLine(" ISNULL(M02.KAISYA_NM, '') AS C_KAISYA_NM, ") '会社名
            wws.AppendLine(" ISNULL(M02.POST_NO, '') AS C_POST_NO, ") '郵便番号
            wws.AppendLine(" ISNULL(M02.ADR1, '') AS C_ADR1, ") '住所１
            wws.AppendLine(" ISNULL(M02.ADR2, '') AS C_ADR2, ") '住所２
            wws.AppendLine(" ISNULL(M02.TELNO, '') AS C_TELNO, ") '電話番号
            wws.AppendLine(" ISNULL(M02.FAXNO, '') AS C_FAXNO, ") 'ＦＡＸ番号

            wws.AppendLine(" IsNull(INS.OUTHIN_CD, '') AS OUTHIN_CD, ")     '品名コード(先出荷商品)
            wws.AppendLine(" IsNull(INS.HIN_NM, '') AS OUTHIN_NM1, ")       '品名（先出荷商品）１
            wws.AppendLine(" IsNull(INS.HIN_NM2, '') AS OUTHIN_NM2 ")       '品名（先出荷商品）２

            wws.AppendLine("FROM ")
            wws.AppendLine(" D11_URI_HD AS H ")
            ' Uses the same warehouse and quantity filter as the slip list, so the printed lines
            ' are the same ones that made each slip qualify.
            wws.AppendLine(" INNER JOIN D12_URI_BD AS B ON B.DATA_NO = H.DATA_NO AND B.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" AND B.SOUKO_CD <> '' AND B.SUR > 0 ")
            wws.AppendLine(" INNER JOIN M32_TOKSK AS TK ON TK.TOKSK_CD = H.TOKSK_CD AND TK.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" LEFT JOIN M33_NOUNYUSAKI AS NN ON NN.NOUNYU_CD = H.NOUNYU_CD AND NN.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" LEFT JOIN M20_JIGYOUSYO AS M20 ON M20.JIGYOU_CD = H.JIGYOU_CD AND M20.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" LEFT JOIN M29_TANTO AS TN ON TN.TAN_CD = H.TAN_CD AND TN.KAISYA_CD = '" & gstrKaiCd & "' ")

            ' Customer-specific print names for the item. When the customer has no row for the
            ' item, the three columns come back empty.
            wws.AppendLine(" LEFT JOIN M09_TOKSK_HIN_INSATU AS INS ON INS.TOKSK_CD = H.TOKSK_CD AND INS.HIN_CD = B.HIN_CD AND INS.KAISYA_CD = '" & gstrKaiCd & "' ")

            wws.AppendLine(" LEFT JOIN C06_DENKU AS DN ON DN.DENKU_CD = B.DENKU_CD AND DN.KAISYA_CD = '" & gstrKaiCd & "' ")
            wws.AppendLine(" LEFT JOIN M50_SOUKO AS M50 ON M50.SOUKO_CD = B.SOUKO_CD AND M50.KAISYA_CD = '" & gstrKaiCd & "' ")
            ' Company master data for the issuer block. It is joined on the current company code,
            ' so every row carries the same values.
            wws.AppendLine(" LEFT JOIN M02_KAISYA AS M02 ON M02.KAISYA_CD = H.KAISYA_CD AND M02.KAISYA_CD = '" & gstrKaiCd & "' ")   '会社マスタ

            wws.AppendLine("WHERE ")

            ' The list query excluded these lines only as part of its row filter, so they are
            ' excluded again here to keep them off the printed details.
            wws.AppendLine(" B.DENKU_CD <> 591 AND ")

            Dim strMEISAI_DATA_NO As String = ""
            ' Joins the DATA_NO values with commas, unquoted. For example, rows with 101 and 105
            ' give "101,105", so the column must hold numbers.
            For intRow = 0 To m_dtPrintOn.Rows.Count - 1
                If intRow = 0 Then
                    strMEISAI_DATA_NO = m_dtPrintOn.Rows(intRow)("DATA_NO")
                Else
                    strMEISAI_DATA_NO = strMEISAI_DATA_NO & "," & m_dtPrintOn.Rows(intRow)("DATA_NO")
                End If
            Next
            wws.AppendLine(" (H.DATA_NO IN (" & strMEISAI_DATA_NO & ")) AND  ")

            wws.AppendLine(" H.KAISYA_CD = '" & gstrKaiCd & "' ")

            wws.AppendLine(" ORDER BY ")
            ' Same slip order as the list, with lines in ascending LINE_NO order inside each slip.
            ' DATA_NO is the tie-breaker here, where the list uses DEN_NO.
            wws.AppendLine(" H.HAIT_YMD DESC, H.DEN_YMD DESC, H.DATA_NO DESC, B.LINE_NO ASC ")

            '既存のデータテーブルを削除
            Try
                ' Same handling as for "Denpyo": a missing table makes Remove throw, and the empty
                ' Catch ignores that.
                PO_ds.Tables.Remove("Meisai")
            Catch ex As Exception
            End Try

            If gcnnMain.ExecuteAdapter(wws.ToString, PO_ds, "Meisai") < 0 Then
                PO_ErrMsg = "明細データの読み込みに失敗しました"
                Exit Try
            End If

            m_dtMeisai = PO_ds.Tables("Meisai")

            iRtn = RTN_OK
        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString _
                        & vbCrLf & sf.GetMethod().Name
        End Try

        Return iRtn

    End Function
    ''------------------------------------------------------------------------------------------
    '''　<summary>
    '''  　　出荷検品リスト発行フラグの更新処理
    '''　</summary>
    '''　<param name="PO_ErrMsg">(OUT)エラーメッセージ</param>
    '''　<returns> 0=OK,0以外=NG</returns>
    '''　<remarks></remarks>
    ''------------------------------------------------------------------------------------------
    Public Function UpdateFl_SYU_LIST_FL(ByRef PO_ErrMsg As String) As Integer

        ' Sets SYU_LIST_FL to 1 for every slip in m_dtPrintOn inside one transaction, so either
        ' all of them are flagged or none are. Once flagged, a slip drops out of the default Yet
        ' search.
        Dim wws As New StringBuilder
        Dim ErrCD As Com01Def.Com01Err
        '戻り値
        Dim iRtn As Integer = RTN_ERR
        Dim bolTran As Boolean = False
        Dim strData_No As String
        Dim wds As DataSet

        Try
            PO_ErrMsg = ""


            ' Opens the transaction on the shared connection gcnnMain. The SELECT and UPDATE
            ' statements below run inside it.
            ErrCD = gcnnMain.BeginTrans

            If ErrCD <> Com01Def.Com01Err.Success Then
                PO_ErrMsg = "トランザクションの開始に失敗しました。"
                Exit Try
            End If
            ' Tells Finally that a rollback is needed if the function fails from here on.
            bolTran = True
            For intRow As Integer = 0 To m_dtPrintOn.Rows.Count - 1
                strData_No = m_dtPrintOn.Rows(intRow)("DATA_NO")

                wws.Length = 0
                ' Reads the header row of the slip. The result code is checked for LockErr (held
                ' by another terminal or process) and Inv (row deleted), as the messages state.
                wws.AppendLine("SELECT CNTER FROM D11_URI_HD WHERE DATA_NO = " & strData_No & " AND KAISYA_CD = '" & gstrKaiCd & "'")
                wds = New DataSet
                ErrCD = gcnnMain.ExecuteAdapter(wws.ToString, wds, "")
                Select Case ErrCD
                    Case Com01Def.Com01Err.LockErr
                        '他端末等でロック中の場合
                        PO_ErrMsg = "他の端末または他の処理で処理中のため更新できません（売上データNo= " & strData_No & "）"
                        ' Exiting here skips the commit, so the updates to earlier slips are
                        ' rolled back. For example, with three slips and the second one locked,
                        ' none of the three end up flagged.
                        Exit Try
                    ' Success falls through to the update.
                    Case Com01Def.Com01Err.Success
                    Case Com01Def.Com01Err.Inv
                        PO_ErrMsg = "他の端末または他の処理により削除されています（売上データNo= " & strData_No & "）"
                        Exit Try
                    Case Else
                        PO_ErrMsg = "見積受注データのロックに失敗しました（売上データNo= " & strData_No & "）"
                        Exit Try
                End Select

                ' Released on the success path only; the exits above leave the DataSet to be
                ' collected.
                wds.Dispose()
                wds = Nothing

                wws.Length = 0
                ' The issued flag is what the Yet/Already conditions in SubMakeJokenSql test.
                wws.AppendLine("UPDATE D11_URI_HD SET SYU_LIST_FL = 1 WHERE DATA_NO = " & strData_No & " AND KAISYA_CD = '" & gstrKaiCd & "'")

                ErrCD = gcnnMain.RunSql(wws.ToString, 0)

                If ErrCD <> Com01Def.Com01Err.Success Then
                    PO_ErrMsg = "出荷検品リスト発行フラグの更新に失敗しました"
                    Exit Try
                End If
            Next

            ' If Commit throws, bolTran is still True and iRtn is still RTN_ERR, so Finally rolls
            ' back.
            gcnnMain.Commit()
            ' Cleared right after Commit so that Finally cannot roll back work that is already
            ' committed.
            bolTran = False

            iRtn = RTN_OK

        Catch ex As Exception
            Dim st As New StackTrace()
            Dim sf As StackFrame = st.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & sf.GetMethod().ReflectedType.ToString _
                        & vbCrLf & sf.GetMethod().Name

        Finally
            ' iRtn is still nonzero on every Exit Try and exception path, so any failure after
            ' BeginTrans ends in a rollback.
            If iRtn <> 0 And bolTran = True Then
                gcnnMain.RollBack()
                bolTran = False
            End If

        End Try

        Return iRtn

    End Function
    ''------------------------------------------------------------------------------------------
    ''　　ユーザー運用情報の読み込み（共通設定）
    ''------------------------------------------------------------------------------------------
    Public Sub ReadUnyo_Kyoyu()

        ' Reads the quantity and unit-price decimal-zero print modes and the QR flag into m_Joken.
        ' Any failure keeps whatever values were already there.
        Dim wkErrMsg As String = ""

        Try

            Dim wkGetData As String = ""

            ' The error message filled by the read is not checked. An empty or missing value shows
            ' up later as a failed CInt or an empty string.
            FK01_GetUnyoInfoOne("DL15", "", "SUR_INJI_DEC_ZERO", wkGetData, wkErrMsg, "", "", "")
            Try
                ' CInt("") throws, and the inner Catch swallows it, so the value set before this
                ' call stays. CType does not check that the number is a defined enum member.
                m_Joken.SurInjiDecZero = CType(CInt(wkGetData), enmInjiDecimalZero)
            Catch ex As Exception
            End Try

            wkGetData = ""
            FK01_GetUnyoInfoOne("DL15", "", "TANKA_INJI_DEC_ZERO", wkGetData, wkErrMsg, "", "", "")
            Try
                m_Joken.TankaInjiDecZero = CType(CInt(wkGetData), enmInjiDecimalZero)
            Catch ex As Exception
            End Try

            wkGetData = ""
            FK01_GetUnyoInfoOne("DL15", "", "QR_CD", wkGetData, wkErrMsg, "", "", "")
            ' Only an exact "0" turns QR printing off. An empty result, when nothing is stored,
            ' turns it on.
            If wkGetData = "0" Then
                m_Joken.InjiQrCd = False
            Else
                m_Joken.InjiQrCd = True
            End If

        Catch ex As Exception
            'エラーは無視（登録の中でまた発生する）
            Exit Sub
        End Try

    End Sub
    ''------------------------------------------------------------------------------------------
    ''　　ユーザー運用情報の書き込み（共通設定）
    ''------------------------------------------------------------------------------------------
    Public Sub WriteUnyo_Kyoyu()

        ' Saves the same three settings under the same keys that ReadUnyo_Kyoyu reads, so the next
        ' Initialize restores them.
        Dim wkErrMsg As String = ""

        Try

            ' Saves the enum as its integer text; for example, Space is saved as "2".
            FK01_WriteUnyoInfo("DL15", "", "SUR_INJI_DEC_ZERO", CInt(m_Joken.SurInjiDecZero).ToString, wkErrMsg, True, True, "", "", "")

            FK01_WriteUnyoInfo("DL15", "", "TANKA_INJI_DEC_ZERO", CInt(m_Joken.TankaInjiDecZero).ToString, wkErrMsg, True, True, "", "", "")

            ' Writes the flag as "1" or "0", the form ReadUnyo_Kyoyu expects when it tests for
            ' "0".
            If m_Joken.InjiQrCd = True Then
                FK01_WriteUnyoInfo("DL15", "", "QR_CD", "1", wkErrMsg, True, True, "", "", "")
            Else
                FK01_WriteUnyoInfo("DL15", "", "QR_CD", "0", wkErrMsg, True, True, "", "", "")
            End If

        Catch ex As Exception
            'エラーは無視（登録の中でまた発生する）
            Exit Sub
        End Try

    End Sub

End Module
