''' <summary>
''' Checks the F1 search and the parts the issue run relies on: which slips the list shows and in
''' what order, cancelling from the progress window, the all-or-none SYU_LIST_FL update, and the
''' shared print settings written and read back. Each test calls Start first, so the tables hold
''' only the rows added here.
''' </summary>
Public Class SearchTests

    <Fact>
    Public Sub SearchListsTheMatchingSlipsNewestShippingDateFirst()
        TestUi.Run(Sub()
                       Start()
                       ' Of these, 104 is already issued and 105 ships before the from-date,
                       ' leaving 101 to 103; newest shipping date first orders them 102, 103, 101,
                       ' whose DEN_NOs are 1102, 1103, 1101.
                       AddSlip(101, "T001", "20261220")
                       AddSlip(102, "T002", "20261222")
                       AddSlip(103, "T001", "20261221")
                       AddSlip(104, "T001", "20261223", issued:="1")
                       AddSlip(105, "T001", "20261130")
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.txtHaitYmdFr.Text = "20261201"
                       Press(f, Keys.F1)

                       Assert.Empty(TestUi.Messages)
                       Assert.Equal("3 件", f.lblDataCnt.Text)
                       Assert.Equal(3, f.spdBody_Sheet1.RowCount)
                       Assert.Equal({"1102", "1103", "1101"}, Enumerable.Range(0, 3).Select(Function(r) f.spdBody_Sheet1.Cells(r, 2).Text))
                       Assert.Equal("2026/12/22", f.spdBody_Sheet1.Cells(0, 0).Text)
                       ' The name comes from the slip's own TOKSK_NM1, which AddSlip sets to
                       ' T002商店, not the master's 二番商店.
                       Assert.Equal("T002商店", f.spdBody_Sheet1.Cells(0, 3).Text)
                       Assert.Equal(FarPoint.Win.Spread.CellHorizontalAlignment.Right, f.spdBody_Sheet1.Cells(0, 2).HorizontalAlignment)
                       Assert.True(f.btnF10.Enabled)
                       ' Unissued slips are all selected, as one run of rows.
                       Assert.Equal(3, f.spdBody_Sheet1.GetSelections.Single.RowCount)

                       ' A from-date after every slip gives the zero-result message.
                       f.txtHaitYmdFr.Text = "20270101"
                       Press(f, Keys.F1)
                       Assert.Equal({"集計結果は０件でした。"}, TestUi.Messages)

                       ' 中止 in the progress window stops the search and the list stays hidden.
                       Dim cancel As New Timer With {.Interval = 1}
                       ' The timer runs on the UI thread, so it can click only while the search
                       ' pumps messages with its progress window open; Single expects that window
                       ' to hold exactly one button.
                       AddHandler cancel.Tick, Sub()
                                                   For Each p As FRM_COM09_001 In Application.OpenForms.OfType(Of FRM_COM09_001)()
                                                       p.Controls.OfType(Of Button).Single().PerformClick()
                                                   Next
                                               End Sub
                       cancel.Start()
                       f.txtHaitYmdFr.Text = "20261201"
                       Press(f, Keys.F1)
                       ' Disposed at once so it cannot click in a later progress window.
                       cancel.Dispose()
                       Assert.Equal("処理を中止しました。", TestUi.Messages.Last())
                       Assert.False(f.spdBody.Visible)
                   End Sub)
    End Sub

    <Fact>
    Public Sub IssuedFlagIsSetOnEveryPrintedSlipOrOnNoneWhenOneIsGone()
        TestUi.Run(Sub()
                       Start()
                       AddSlip(201, "T001", "20261220")
                       AddSlip(202, "T001", "20261220")
                       Dim msg As String = ""
                       ' A table with only a DATA_NO column is enough input for
                       ' UpdateFl_SYU_LIST_FL.
                       m_dtPrintOn = New DataTable
                       m_dtPrintOn.Columns.Add("DATA_NO", GetType(Integer))
                       m_dtPrintOn.Rows.Add(201)
                       m_dtPrintOn.Rows.Add(202)
                       Assert.Equal(RTN_OK, UpdateFl_SYU_LIST_FL(msg))
                       Assert.Equal({"1", "1"}, {Issued(201), Issued(202)})

                       Exec("UPDATE D11_URI_HD SET SYU_LIST_FL = '0' WHERE KAISYA_CD = @p0", KAI)
                       ' 299 has no slip row, so the update must fail, name that number and leave
                       ' 201 and 202 unflagged.
                       m_dtPrintOn.Rows.Add(299)
                       Assert.Equal(RTN_ERR, UpdateFl_SYU_LIST_FL(msg))
                       Assert.Contains("削除されています（売上データNo= 299）", msg)
                       Assert.Equal({"0", "0"}, {Issued(201), Issued(202)})
                   End Sub)
    End Sub

    <Fact>
    Public Sub SharedPrintSettingsComeBackAtTheNextStart()
        TestUi.Run(Sub()
                       Start()
                       m_Joken.SurInjiDecZero = enmInjiDecimalZero.Zero
                       m_Joken.TankaInjiDecZero = enmInjiDecimalZero.Nasi
                       m_Joken.InjiQrCd = False
                       WriteUnyo_Kyoyu()
                       ' A fresh Joken means the values can only come from what WriteUnyo_Kyoyu
                       ' stored.
                       m_Joken = New MDL_DL15_001.Joken
                       m_Joken.Initialize()
                       Assert.Equal(enmInjiDecimalZero.Zero, m_Joken.SurInjiDecZero)
                       Assert.Equal(enmInjiDecimalZero.Nasi, m_Joken.TankaInjiDecZero)
                       Assert.False(m_Joken.InjiQrCd)
                   End Sub)
    End Sub

End Class
