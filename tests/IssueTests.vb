''' <summary>
''' Drives the main form's F10 issue run end to end: each test seeds slips with AddSlip, lists them
''' with F1 through Press, then presses F10 and checks messages, printed pages and the SYU_LIST_FL
''' flag read by Issued. The preview is modal and Press returns only after it closes, so any preview
''' handler must be registered with TestUi.OnDialog before F10. The direct-print test instead passes
''' a slip number as a start argument, so ShowMain alone runs the print.
''' </summary>
Public Class IssueTests

    <Fact>
    Public Sub F10PrintsTheSelectedSlipsSortedByCustomerAndMarksThemIssued()
        TestUi.Run(Sub()
                       Start()
                       ' Start empties S01_UNYO after its own set-up, so these settings rows go in
                       ' now and Initialize runs again with them in place.
                       Exec("INSERT INTO S01_UNYO (KAISYA_CD, PG_ID, KEY_NM, DATA) VALUES (@p0, 'COMMON', 'SUR_SYOSU_DISP', '3'), (@p0, 'COMMON', 'USE_IRISU_CASE', '1')", KAI)
                       Initialize()
                       ' The list is newest shipping date first, so rows 0, 1 and 2 are 501, 503
                       ' and 502; rows 0 and 2 pick 501 and 502, and customer order prints T001's
                       ' 502 before T002's 501.
                       AddSlip(501, "T002", "20261222")
                       AddSlip(503, "T001", "20261221")
                       AddSlip(502, "T001", "20261220", lineCount:=20)
                       Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, LINE_NO, DENKU_CD, SOUKO_CD, SUR) VALUES (@p0, 502, @p1, 512, 'S1', 1)", KAI, gunyTAX_LAST_LINE_NO)
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       Press(f, Keys.F1)
                       m_Joken.SortTokskCd = True
                       ' The search selects every unissued row, so the selection is cleared before
                       ' rows 0 and 2 are picked across the first six columns.
                       f.btnAllCancel.PerformClick()
                       f.spdBody_Sheet1.AddSelection(0, 0, 1, 6)
                       f.spdBody_Sheet1.AddSelection(2, 0, 1, 6)
                       Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL15_001", "ZenkaiPrinterName", "PDF2")
                       Dim doc As AdvanceSoftware.VBReport8.ReportDocument = Nothing
                       Dim printerDuring As String = ""
                       ' Document and printer are captured inside the handler because the preview
                       ' is closed there, before Press returns.
                       TestUi.OnDialog(Of FRM_COM01_Preview)(Sub(p)
                                                                 doc = p.ViewerControl1.Document
                                                                 printerDuring = SystemDefaultPrinter()
                                                                 p.btnClose.PerformClick()
                                                             End Sub)
                       Press(f, Keys.F10)

                       Assert.Empty(TestUi.Messages)
                       Assert.Equal({"PDF2", "PDF"}, {printerDuring, SystemDefaultPrinter()})
                       Assert.Equal(3, doc.Pages.Count)
                       Dim pages = doc.Pages
                       ' The slip number printed is DEN_NO, that is DATA_NO + 1000, padded to nine
                       ' digits: 502 gives 000001502.
                       Assert.Equal({"000001502", "000001502", "000001501"}, pages.Select(Function(p) p.CellText("**売上No", 0, 0)))
                       Assert.Equal({"1", "2", "1"}, pages.Select(Function(p) p.CellText("**Page", 0, 0)))
                       Assert.Equal({1, 0, 1}, pages.Select(Function(p) p.Images.Count))
                       Assert.Equal({"1", "19", "20", ""}, {pages(0).CellText("**行No", 0, 0), pages(0).CellText("**行No", 0, 36),
                                                             pages(1).CellText("**行No", 0, 0), pages(1).CellText("**行No", 0, 2)})
                       ' With the '3' setting inserted above, 12.5 is expected with its unused
                       ' decimal places blanked, and the 入数 column title is shown.
                       Assert.Equal({"12.5  ", "入数"}, {pages(0).CellText("**数量", 0, 0), pages(0).CellText("**タイトル_入数", 0, 0)})
                       Assert.True(File.Exists(Path.Combine(gstrMyTmpDirNm, "出荷検品リスト.xlsx")))
                       Assert.Equal({"1", "1", "0"}, {Issued(501), Issued(502), Issued(503)})
                   End Sub)
    End Sub

    ' The system's default printer as CUPS reports it (Mono keeps the one it first read).
    Private Shared Function SystemDefaultPrinter() As String
        Dim psi As New ProcessStartInfo("lpstat", "-d") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using prc As Process = Process.Start(psi)
            ' lpstat -d prints a line such as 'system default destination: PDF'; the trimmed text
            ' after the last colon is the name.
            Return prc.StandardOutput.ReadToEnd().Split(":"c).Last().Trim()
        End Using
    End Function

    <Fact>
    Public Sub DirectPrintPrintsTheGivenSlipAndEnds()
        TestUi.Run(Sub()
                       Start("user", "-", "売上即伝", " ")
                       Dim f As FRM_DL15_001 = ShowMain()
                       Assert.Equal({"即伝発行する売上データNoが指定されていません"}, TestUi.Messages)
                       Assert.False(f.pnl1.Visible)
                       f.Close()
                       TestUi.Messages.Clear()

                       Start("user", "-", "売上即伝", "601")
                       AddSlip(601, "T001", Now.ToString("yyyyMMdd"))
                       ' Written after Start, which deletes the ini file, so the direct print runs
                       ' with no preview.
                       Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL15_001", "SokudenPreviewOn", "0")
                       Dim pdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
                       Dim pdfs As Integer = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir).Length, 0)
                       f = ShowMain()
                       Assert.Empty(TestUi.Messages)
                       Assert.False(f.Visible)
                       Assert.True(f.IsDisposed)
                       Assert.Equal("1", Issued(601))
                       Assert.True(Threading.SpinWait.SpinUntil(Function() Directory.Exists(pdfDir) AndAlso Directory.GetFiles(pdfDir).Length > pdfs, 30000))
                   End Sub)
    End Sub

    <Fact>
    Public Sub ASlipThatFailsToPrintStopsTheRunAndNothingIsMarkedIssued()
        TestUi.Run(Sub()
                       Start()
                       AddSlip(801, "T001", "20261220")
                       AddSlip(802, "T001", "20261221")
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       Press(f, Keys.F1)
                       ' Deleted after F1, so slip 801 is listed and selected but has no lines
                       ' when F10 prints it.
                       Exec("DELETE FROM D12_URI_BD WHERE KAISYA_CD = @p0 AND DATA_NO = 801", KAI)
                       Dim previewed As Boolean = False
                       TestUi.OnDialog(Of FRM_COM01_Preview)(Sub(p)
                                                                 previewed = True
                                                                 p.Close()
                                                             End Sub)
                       Press(f, Keys.F10)
                       Assert.Single(TestUi.Messages)
                       Assert.False(previewed)
                       Assert.Equal({"0", "0"}, {Issued(801), Issued(802)})
                   End Sub)
    End Sub

    <Fact>
    Public Sub MissingTemplateIsReportedBeforeAnythingIsPrinted()
        TestUi.Run(Sub()
                       Start()
                       AddSlip(701, "T001", "20261220")
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       Press(f, Keys.F1)
                       ' Pointing the template at an absent file after the search makes F10 stop
                       ' before any print or flag update.
                       f.m_ExcelTemplateNm = "none.xlsx"
                       Press(f, Keys.F10)
                       Assert.StartsWith("デザインファイルがありません", TestUi.Messages.Single())
                       Assert.Equal("0", Issued(701))
                   End Sub)
    End Sub

End Class
