''' <summary>
''' Test helper: starts the program's set-up under the test company T01 with its tables emptied and no ini
''' file, and makes the rows a test reads.
''' </summary>
Public Module TestData

    Public Const KAI As String = "T01"
    Private ReadOnly Tables() As String = {"D11_URI_HD", "D12_URI_BD", "M02_KAISYA", "M09_TOKSK_HIN_INSATU", "M20_JIGYOUSYO",
        "M21_BUKA", "M29_TANTO", "M32_TOKSK", "M33_NOUNYUSAKI", "M40_HIN", "M50_SOUKO", "C06_DENKU", "S01_UNYO"}

    Public Sub Start(ParamArray args() As String)
        Com05_IniSet(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiteRio.ini"), "Kaisya", "KaisyaCd", KAI)
        Initialize(args)
        For Each t As String In Tables
            Exec("DELETE FROM " & t & " WHERE KAISYA_CD = @p0", KAI)
        Next
        File.Delete(gstrMyPgIniFullPath)
        Exec("INSERT INTO M02_KAISYA (KAISYA_CD, KAISYA_NM) VALUES (@p0, '見本商事')", KAI)
        Exec("INSERT INTO M32_TOKSK (KAISYA_CD, TOKSK_CD, TOKSK_NM1, TOKSK_RM) VALUES (@p0, 'T001', '一番商店', '一番'), (@p0, 'T002', '二番商店', '二番')", KAI)
        Exec("INSERT INTO M50_SOUKO (KAISYA_CD, SOUKO_CD, SOUKO_RM) VALUES (@p0, 'S1', '本社倉庫')", KAI)
    End Sub

    ''' <summary>The start's own set-up.</summary>
    Public Sub Initialize(ParamArray args() As String)
        Dim msg As String = ""
        Assert.True(FK01_Initialize(args, msg) = RTN_OK, msg)
    End Sub

    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Assert.Equal(Com01Def.Com01Err.Success, gcnnMain.RunSql(sql, 0, Params(values)))
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Dim ds As New DataSet
        Assert.Equal(Com01Def.Com01Err.Success, gcnnMain.ExecuteAdapter(sql, ds, "", Params(values)))
        Return ds.Tables(0).Rows(0)(0)
    End Function

    Private Function Params(ByVal values() As Object) As NpgsqlParameter()
        Return values.Select(Function(v, i) New NpgsqlParameter("p" & i, v)).ToArray()
    End Function

    ''' <summary>A slip (DEN_NO = dataNo + 1000) with lines 1 to lineCount, each 12.5 of 商品n from warehouse S1.</summary>
    Public Sub AddSlip(ByVal dataNo As Integer, ByVal toksk As String, ByVal haitYmd As String,
                       Optional ByVal lineCount As Integer = 1, Optional ByVal issued As String = "0")
        Exec("INSERT INTO D11_URI_HD (KAISYA_CD, DATA_NO, DEN_NO, HAIT_YMD, DEN_YMD, TOKSK_CD, TOKSK_NM1, NOUNYU_NM1, SYU_LIST_FL) " &
             "VALUES (@p0, @p1, @p2, @p3, '20261201', @p4, @p5, '納入先', @p6)", KAI, dataNo, dataNo + 1000, haitYmd, toksk, toksk & "商店", issued)
        Exec("INSERT INTO D12_URI_BD (KAISYA_CD, DATA_NO, LINE_NO, DENKU_CD, SOUKO_CD, HIN_CD, HIN_NM1, SUR) " &
             "SELECT @p0, @p1, g, 512, 'S1', 'H' || g, '商品' || g, 12.5 FROM generate_series(1, @p2) g", KAI, dataNo, lineCount)
    End Sub

    Public Function Issued(ByVal dataNo As Integer) As String
        Return CStr(Scalar("SELECT SYU_LIST_FL FROM D11_URI_HD WHERE KAISYA_CD = @p0 AND DATA_NO = @p1", KAI, dataNo))
    End Function

    ''' <summary>Presses a key on a form as the keyboard does (its KeyDown handlers run).</summary>
    Public Sub Press(ByVal frm As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>The main window as the start opens it.</summary>
    Public Function ShowMain() As FRM_DL15_001
        Dim f As New FRM_DL15_001
        f.Show()
        Application.DoEvents()
        Return f
    End Function

End Module
