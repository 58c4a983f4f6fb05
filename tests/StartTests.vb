''' <summary>
''' Checks what Start and the main window set up when no arguments are given, and that closing the
''' window stores its bounds and options for the next opening.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOpensTheListForUnissuedSlipsFromToday()
        TestUi.Run(Sub()
                       Start()
                       Assert.Equal("DL15", gstrPgID)
                       Assert.True(Directory.Exists(gstrMyTmpDirNm))
                       Assert.True(File.Exists(Path.Combine(gstrXlsDirNm, "FkHb_ListFmtDL15_出荷検品リスト.xlsx")))
                       Dim f As FRM_DL15_001 = ShowMain()
                       Assert.True(f.pnl1.Visible)
                       Assert.True(f.rdoHakkoYet.Checked)
                       Assert.Equal(Now.ToString("yyyyMMdd"), f.txtHaitYmdFr.Text)
                       Assert.Equal("", f.txtHaitYmdTo.Text)
                       ' F10 stays disabled until a search lists slips.
                       Assert.False(f.btnF10.Enabled)
                       Assert.Empty(TestUi.Messages)
                   End Sub)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheWindowAndOptionsForTheNextStart()
        TestUi.Run(Sub()
                       Start()
                       Dim f As FRM_DL15_001 = ShowMain()
                       f.Bounds = New Rectangle(40, 30, 700, 500)
                       f.chkPreview.Checked = False
                       m_Joken.SortTokskCd = True
                       m_Joken.SokudenPreviewOn = False
                       ' Closing writes the settings; the unchecked preview box is stored as
                       ' Preview = '0'.
                       f.Close()
                       Dim value As String = ""
                       Com05_IniGet(gstrMyPgIniFullPath, "FRM_DL15_001", "Preview", value)
                       Assert.Equal("0", value)

                       ' Reloading m_Joken before the second window shows the values were stored
                       ' rather than merely kept in memory.
                       m_Joken.Initialize()
                       Dim g As FRM_DL15_001 = ShowMain()
                       Assert.Equal(New Rectangle(40, 30, 700, 500), g.Bounds)
                       Assert.False(g.chkPreview.Checked)
                       Assert.True(m_Joken.SortTokskCd)
                       Assert.False(m_Joken.SokudenPreviewOn)
                   End Sub)
    End Sub

End Class
