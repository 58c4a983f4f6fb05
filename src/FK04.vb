''' <summary>
''' コンボボックスとプリンタの共通処理
''' </summary>
Public Module FK04

    ''' <summary>
    ''' インストールされているプリンタの一覧。既定のプリンタ名を PO_MainPrinter に返す（無ければ ""）
    ''' </summary>
    Public Function FK04_GetPrinter(ByRef PO_MainPrinter As String) As String()
        ' PO_MainPrinter is cleared first, so it stays "" when there are no installed printers or
        ' when the default name is not one of the listed printers.
        Dim lstPrinter As New List(Of String)
        PO_MainPrinter = ""
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            lstPrinter.Add(strPrinter)
        Next
        If lstPrinter.Count > 0 Then
            ' A new PrinterSettings starts on the system default printer, so its PrinterName is
            ' the default printer's name.
            Dim strDefault As String = New System.Drawing.Printing.PrinterSettings().PrinterName
            ' Reporting the default only when the list contains it means the returned name can
            ' always be found in the returned array.
            If lstPrinter.Contains(strDefault) Then PO_MainPrinter = strDefault
        End If
        Return lstPrinter.ToArray
    End Function

    ''' <summary>
    ''' コード（PI_MatchOn = 0、項目の Tag）または名称（1、項目の Text）が PI_Value の項目を探す。
    ''' PI_Select のとき、見つかればその項目を、無ければ PI_NotFoundIndex の項目（-1 は選択なし）を選ぶ
    ''' </summary>
    ''' <returns>見つかった項目の位置。無ければ -1</returns>
    Public Function FK04_GetComboSelectIndex(ByVal PI_Combo As Ctl_GcColorCombo, ByVal PI_Value As String, ByVal PI_Select As Boolean,
                                             ByVal PI_NotFoundIndex As Integer, ByVal PI_MatchOn As Integer) As Integer
        ' The result stays -1 when nothing matches, and also when the combo has no items.
        Dim intFound As Integer = -1
        For i As Integer = 0 To PI_Combo.Items.Count - 1
            ' A match-on value of 0 compares the Tag, and any other value compares the Text; CStr
            ' of a missing Tag gives "", so an item without a Tag matches a PI_Value of "".
            Dim strItem As String = If(PI_MatchOn = 0, CStr(PI_Combo.Items(i).Tag), PI_Combo.Items(i).Text)
            If strItem = PI_Value Then
                intFound = i
                ' The first matching item wins if several items share the value.
                Exit For
            End If
        Next
        If PI_Select Then
            ' With a blank first item and PI_NotFoundIndex 0, an unknown code returns -1 but still
            ' selects the blank row; a code found at position 2 returns 2 and selects it.
            PI_Combo.SelectedIndex = If(intFound >= 0, intFound, PI_NotFoundIndex)
        End If
        Return intFound
    End Function

    ''' <summary>
    ''' 事業所コンボ（会社の M20_JIGYOUSYO、Tag=コード、Text=名称）。PI_AddBlank のとき先頭に「全て」を表す空の項目を入れる
    ''' </summary>
    Public Function FK04_SetCombo_Jigyou(ByVal PI_AddBlank As Boolean, ByRef PO_ErrMsg As String, ByVal PI_Combo As Ctl_GcColorCombo) As Integer
        ' intRet only becomes RTN_OK at the end of the Try, so both the failed-read Exit Try and
        ' an exception return RTN_ERR.
        Dim intRet As Integer = RTN_ERR

        Try
            Dim ds As New DataSet
            If gcnnMain.ExecuteAdapter("SELECT JIGYOU_CD, JIGYOU_NM FROM M20_JIGYOUSYO WHERE KAISYA_CD = @kai ORDER BY JIGYOU_CD",
                                       ds, "Jigyou", New NpgsqlParameter("kai", gstrKaiCd)) < 0 Then
                PO_ErrMsg = "事業所の読み込みに失敗しました" & vbCrLf & gcnnMain.ErrMsg
                Exit Try
            End If

            ' The blank item is added only after the read succeeds, so a failed read leaves the
            ' combo as it was.
            If PI_AddBlank Then
                PI_Combo.AddList("", "")
            End If
            ' A result with no rows still returns RTN_OK, leaving only the blank item when one was
            ' requested.
            If ds.Tables.Contains("Jigyou") Then
                For Each drow As DataRow In ds.Tables("Jigyou").Rows
                    PI_Combo.AddList(drow("JIGYOU_NM").ToString, drow("JIGYOU_CD").ToString)
                Next
            End If

            intRet = RTN_OK

        Catch ex As Exception
            ' Frame 0 of a trace built here is this method itself, so the message names
            ' FK04_SetCombo_Jigyou rather than the place that threw.
            Dim objStackTrace As New System.Diagnostics.StackTrace()
            Dim objStackFrame As System.Diagnostics.StackFrame = objStackTrace.GetFrame(0)
            PO_ErrMsg = ex.Message & vbCrLf & vbCrLf & objStackFrame.GetMethod.ReflectedType.ToString & vbCrLf & objStackFrame.GetMethod.Name
        End Try

        Return intRet
    End Function

End Module
