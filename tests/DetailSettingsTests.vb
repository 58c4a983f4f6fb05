''' <summary>
''' Drive the main search screen FRM_DL15_001 and its detail-conditions dialog FRM_DL15_002 through
''' TestUi.Run. The dialog's actions are handed to TestUi.OnDialog first, and the click that opens
''' the dialog comes after, so they run while it is shown. The tests check the messages collected in
''' TestUi.Messages, the conditions left in m_Joken, what OK writes to the INI file and S01_UNYO,
''' and whether F10 issues anything.
''' </summary>
Public Class DetailSettingsTests

    <Fact>
    Public Sub DetailSettingsShowTheSavedConditionsAndOkStoresThemAndSearchesAgain()
        TestUi.Run(Sub()
                       Start()
                       Exec("INSERT INTO M20_JIGYOUSYO (KAISYA_CD, JIGYOU_CD, JIGYOU_NM) VALUES (@p0, 'J1', '本社'), (@p0, 'J2', '支店')", KAI)
                       ' TAN_RM is the name the dialog is expected to show for tanto 01.
                       Exec("INSERT INTO M29_TANTO (KAISYA_CD, TAN_CD, TAN_NM, TAN_RM) VALUES (@p0, '01', '山田太郎', '山田')", KAI)
                       AddSlip(301, "T001", "20261220")
                       ' The two slips belong to different customers, so the search rerun for T001
                       ' alone finds one.
                       AddSlip(302, "T002", "20261220")
                       ' This is the saved printer that the dialog is expected to preselect.
                       Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL15_001", "ZenkaiPrinterName", "PDF")
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       m_Joken.TanCd = "01"
                       m_Joken.JigyouCd = "J2"
                       Dim shown As New List(Of Object)
                       TestUi.OnDialog(Of FRM_DL15_002)(
                           Sub(d)
                               shown.AddRange({d.lblTantoNm.Text, d.cboJigyou.SelectedItem.Tag, d.cboPrinter.SelectedItem.Text})
                               ' The key is cleared while the dialog is open, and the check after
                               ' OK finds PDF again, so OK writes the dialog's chosen printer
                               ' back.
                               Com05_IniSet(gstrMyPgIniFullPath, "FRM_DL15_001", "ZenkaiPrinterName", "")
                               d.txtTokskCd.Text = "T001"
                               d.txtTantoCd.Text = ""
                               ' The first item leaves JigyouCd empty after OK, as the assertions
                               ' below show.
                               d.cboJigyou.SelectedIndex = 0
                               d.radSurDecInjiZero.Checked = True
                               d.chkInjiQrCd.Checked = False
                               d.btnOk.PerformClick()
                           End Sub)
                       f.btnSyosai.PerformClick()

                       Assert.Equal({"山田", "J2", "PDF"}, shown)
                       Assert.Empty(TestUi.Messages)
                       Assert.Equal({"T001", "", ""}, {m_Joken.TokskCd, m_Joken.TanCd, m_Joken.JigyouCd})
                       Dim printer As String = ""
                       Com05_IniGet(gstrMyPgIniFullPath, "FRM_DL15_001", "ZenkaiPrinterName", printer)
                       Assert.Equal("PDF", printer)
                       ' Both print options are stored per company as "1" for checked and "0" for
                       ' unchecked.
                       Assert.Equal("1", Scalar("SELECT DATA FROM S01_UNYO WHERE KAISYA_CD = @p0 AND KEY_NM = 'SUR_INJI_DEC_ZERO'", KAI))
                       Assert.Equal("0", Scalar("SELECT DATA FROM S01_UNYO WHERE KAISYA_CD = @p0 AND KEY_NM = 'QR_CD'", KAI))
                       ' The search ran again with the stored customer.
                       Assert.Equal("1 件", f.lblDataCnt.Text)
                       Assert.Equal("1301", f.spdBody_Sheet1.Cells(0, 2).Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub WrongSlipOrOrderNumberRangeKeepsTheDialogOpenAndEscLeavesTheConditions()
        TestUi.Run(Sub()
                       Start()
                       Dim f As FRM_DL15_001 = ShowMain()
                       Dim stillOpen As Boolean
                       TestUi.OnDialog(Of FRM_DL15_002)(
                           Sub(d)
                               ' From is greater than To, so OK must show the 売上No message and
                               ' keep the dialog open.
                               d.txtDenNoFr.Text = "30"
                               d.txtDenNoTo.Text = "20"
                               d.btnOk.PerformClick()
                               stillOpen = d.Visible
                               ' F5 in the 受注No To box checks the order numbers once both are padded.
                               d.txtDenNoTo.Text = "30"
                               d.txtJyuNoFr.Text = "100"
                               d.txtJyuNoTo.Text = "99"
                               Press(d, Keys.F5)
                               stillOpen = stillOpen And d.Visible
                               ' Escape closes the dialog without storing anything, so all four
                               ' range conditions stay empty.
                               Press(d, Keys.Escape)
                           End Sub)
                       f.btnSyosai.PerformClick()

                       Assert.True(stillOpen)
                       Assert.Equal({"売上Noの範囲指定が不正です", "受注Noの範囲指定が不正です"}, TestUi.Messages)
                       Assert.Equal({"", "", "", ""}, {m_Joken.DenNoFr, m_Joken.DenNoTo, m_Joken.JyuNoFr, m_Joken.JyuNoTo})
                   End Sub)
    End Sub

    <Fact>
    Public Sub F10RunsTheIssueOnlyOnceTheSearchHasEnabledIt()
        TestUi.Run(Sub()
                       Start()
                       AddSlip(401, "T001", "20261220")
                       ' Old workbooks are removed so that the empty-directory check below sees
                       ' only files from this test.
                       For Each old As String In Directory.GetFiles(gstrMyTmpDirNm, "*.xlsx")
                           File.Delete(old)
                       Next
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       ' Before any search, F10 does nothing and shows no message.
                       Press(f, Keys.F10)
                       Assert.Empty(TestUi.Messages)

                       ' F1 runs the search; once every row is deselected, F10 finds nothing
                       ' chosen, so it warns, writes no workbook and leaves slip 401 unissued.
                       Press(f, Keys.F1)
                       f.btnAllCancel.PerformClick()
                       Press(f, Keys.F10)
                       Assert.Equal({"出力対象データが選択されていません　一覧から出力したいデータを選択してください"}, TestUi.Messages)
                       Assert.Empty(Directory.GetFiles(gstrMyTmpDirNm, "*.xlsx"))
                       Assert.Equal("0", Issued(401))
                   End Sub)
    End Sub

End Class
