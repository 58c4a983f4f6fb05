''' <summary>
''' 文字列・数値・日付の書式
''' </summary>
Public Module Com06

    ''' <summary>日付の表示形式</summary>
    Public Enum FORMAT_DATE_TYPE
        ''' <summary>yyyy年MM月dd日</summary>
        JP_YMD = 1
    End Enum

    ''' <summary>
    ''' SQL の文字列リテラル（'…'）に入れられる文字列にする（' を重ねる）
    ''' </summary>
    ''' <param name="PI_Reserve">予備（呼び出し側の形に合わせたもの。使わない）</param>
    Public Function Com06_ForSql(ByVal PI_Text As String, ByVal PI_Reserve As Boolean) As String
        ' Doubling single quotes only makes the text fit inside a '…' literal; the caller must
        ' still add the surrounding quotes, and Nothing throws.
        Return PI_Text.Replace("'", "''")
    End Function

    ''' <summary>
    ''' 'yyyyMMdd' を 'yyyy/MM/dd' にする。8桁でなければそのまま
    ''' </summary>
    Public Function Com06_DayFmt(ByVal PI_Ymd As String) As String
        If PI_Ymd Is Nothing OrElse PI_Ymd.Trim.Length <> 8 Then Return PI_Ymd
        ' There is no digit check: any text of length 8 after trimming is split 4-2-2, so
        ' "ABCDEFGH" becomes "ABCD/EF/GH".
        Return PI_Ymd.Substring(0, 4) & "/" & PI_Ymd.Substring(4, 2) & "/" & PI_Ymd.Substring(6, 2)
    End Function

    ''' <summary>
    ''' 'yyyyMMdd' を指定の形式にする。8桁でなければそのまま
    ''' </summary>
    Public Function ToYMDFormat(ByVal PI_Ymd As String, ByVal PI_Type As FORMAT_DATE_TYPE) As String
        If PI_Ymd Is Nothing OrElse PI_Ymd.Trim.Length <> 8 Then Return PI_Ymd
        ' Every PI_Type value gives the 年/月/日 form, and JP_YMD is the enum's only member.
        Return PI_Ymd.Substring(0, 4) & "年" & PI_Ymd.Substring(4, 2) & "月" & PI_Ymd.Substring(6, 2) & "日"
    End Function

    ''' <summary>
    ''' 整数部を3桁ごとにカンマで区切る。小数点から後ろ（空白も）はそのまま
    ''' </summary>
    Public Function ToCurrency(ByVal PI_Value As String) As String
        Dim strSign As String = ""
        Dim strInt As String = PI_Value
        Dim strRest As String = ""
        ' The split happens at the first "." or space, so decimals and trailing padding, such as
        ' ToEffectiveDigit's blanks, pass through unchanged.
        Dim intPos As Integer = PI_Value.IndexOfAny({"."c, " "c})
        If intPos >= 0 Then
            strInt = PI_Value.Substring(0, intPos)
            strRest = PI_Value.Substring(intPos)
        End If
        ' The sign is removed before grouping so that "-" is never counted as a digit.
        If strInt.StartsWith("-") Then
            strSign = "-"
            strInt = strInt.Substring(1)
        End If
        ' Inserting from the right keeps the earlier positions valid. For example, "1234567" gets
        ' commas at index 4 and then 1, giving "1,234,567"; with three digits or fewer, the loop
        ' does not run.
        For i As Integer = strInt.Length - 3 To 1 Step -3
            strInt = strInt.Insert(i, ",")
        Next
        Return strSign & strInt & strRest
    End Function

    ''' <summary>
    ''' 小数 PI_Keta 桁の文字列にする（PI_Keta = 0 のとき小数点なし）。例：12.5、3桁 → "12.500"
    ''' </summary>
    Public Function ToEffectiveDigit_Zero(ByVal PI_Value As String, ByVal PI_Keta As Integer) As String
        ' The invariant culture makes "." the decimal point, and NumberStyles.Number also accepts
        ' "," group separators and a sign; empty or non-numeric text throws.
        Dim decValue As Decimal = Decimal.Parse(PI_Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture)
        ' The "F" format rounds to PI_Keta places, so "1.2345" with 2 places gives "1.23".
        Return decValue.ToString("F" & PI_Keta, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' 小数 PI_Keta 桁の文字列にし、末尾の 0（すべて 0 なら小数点も）を空白にして幅を保つ。例：3桁で 12.5 → "12.5  "、12 → "12    "
    ''' </summary>
    Public Function ToEffectiveDigit(ByVal PI_Value As String, ByVal PI_Keta As Integer) As String
        Dim strRet As String = ToEffectiveDigit_Zero(PI_Value, PI_Keta)
        If PI_Keta = 0 Then Return strRet
        ' The "." is trimmed only after the zeros, so "12.000" becomes "12" and "12.500" becomes
        ' "12.5"; padding back to the original width keeps columns aligned.
        Dim strTrim As String = strRet.TrimEnd("0"c).TrimEnd("."c)
        Return strTrim.PadRight(strRet.Length)
    End Function

End Module
