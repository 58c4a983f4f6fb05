''' <summary>
''' 帳票出力の共通処理（プリンタの確認、帳票エラーの表示）
''' </summary>
Public Module Com02

    ''' <summary>
    ''' 前回のプリンタがインストールされているか確認する
    ''' </summary>
    ''' <param name="PI_SavePrinterNm">前回のプリンタ名</param>
    ''' <param name="PO_PrinterNm">代わりに使うプリンタ（既定のプリンタ。プリンタが無ければ ""）</param>
    ''' <param name="PO_Exist">前回のプリンタがあるか</param>
    ''' <returns>前回のプリンタがあればその名前、空か無ければ ""</returns>
    Public Function Com02_CheckWanPrinter(ByVal PI_SavePrinterNm As String, ByRef PO_PrinterNm As String,
                                          ByRef PO_Exist As Boolean) As String
        ' PO_PrinterNm is passed by reference to FK04_GetPrinter; if it is still empty afterwards
        ' and the list has entries, the first listed printer becomes the fallback.
        Dim astrPrinter() As String = FK04_GetPrinter(PO_PrinterNm)
        If PO_PrinterNm = "" And astrPrinter.Length > 0 Then
            PO_PrinterNm = astrPrinter(0)
        End If
        ' The saved name is trimmed, then looked up with an exact, case-sensitive Array.IndexOf,
        ' and a blank name counts as missing. For example, a saved " P1 " with the list {"P1"}
        ' gives PO_Exist True and returns "P1".
        PO_Exist = PI_SavePrinterNm.Trim <> "" AndAlso Array.IndexOf(astrPrinter, PI_SavePrinterNm.Trim) >= 0
        Return If(PO_Exist, PI_SavePrinterNm.Trim, "")
    End Function

    ''' <summary>
    ''' 帳票のエラーを表示する
    ''' </summary>
    Public Sub Com02_JudgeVBReportError(ByVal PI_Report As AdvanceSoftware.VBReport8.CellReport,
                                        ByVal PI_e As AdvanceSoftware.VBReport8.ReportErrorEventArgs)
        ' The report library's message is shown with the program name as the caption; the error is
        ' only displayed, not rethrown or logged.
        MessageBox.Show(PI_e.Message, gstrPgNm, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

End Module
