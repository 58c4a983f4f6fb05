''' <summary>
''' Checks the shared helpers on fixed inputs: reading and writing INI keys in a temporary file,
''' choosing a printer from a saved name, and formatting dates, SQL text and quantities. xUnit
''' builds a new instance for each test, so the constructor rewrites the INI file to the same two
''' sections before every test, and no test depends on another's writes. The quantity tests go
''' through three local helpers that combine the formatting calls the way their comment describes.
''' </summary>
Public Class IniFileTests

    Private ReadOnly m_path As String = Path.Combine(Path.GetTempPath(), "MiteRio_IniFileTests.ini")

    Public Sub New()
        ' Both sections hold Key1 with different values, so a read or write that ignored the
        ' section would show up.
        File.WriteAllLines(m_path, {"[A]", "Key1=one", "", "[B]", "Key1=bee"})
    End Sub

    <Fact>
    Public Sub AbsentKeyReadsAsEmptyAndAMissingFileFails()
        Dim value As String = "x"
        ' Value starts as "x", so the empty result proves that an absent key overwrites it while
        ' the call still returns 0.
        Assert.Equal(0, Com05_IniGet(m_path, "A", "Nothing", value))
        Assert.Equal("", value)
        Assert.NotEqual(0, Com05_IniGet(m_path & ".none", "A", "Key1", value))
    End Sub

    <Fact>
    Public Sub SettingAKeyReplacesItInItsOwnSection()
        Assert.Equal(0, Com05_IniSet(m_path, "B", "Key1", "new"))
        Dim value As String = ""
        Com05_IniGet(m_path, "B", "Key1", value)
        Assert.Equal("new", value)
        Com05_IniGet(m_path, "A", "Key1", value)
        Assert.Equal("one", value)
        ' Exactly one line equals Key1=new, so the old line was replaced rather than a second one
        ' appended.
        Assert.Single(File.ReadAllLines(m_path), "Key1=new")
    End Sub

    <Fact>
    Public Sub SettingAKeyInANewSectionOrFileCreatesIt()
        Assert.Equal(0, Com05_IniSet(m_path, "C", "Key2", "cee"))
        Assert.Equal(0, Com05_IniSet(m_path, "A", "Key2", "two"))
        Dim value As String = ""
        Com05_IniGet(m_path, "C", "Key2", value)
        Assert.Equal("cee", value)
        Com05_IniGet(m_path, "A", "Key2", value)
        Assert.Equal("two", value)
        ' With the file gone, the set must create it holding only the new section header and key,
        ' with no blank line.
        File.Delete(m_path)
        Assert.Equal(0, Com05_IniSet(m_path, "D", "Key", "dee"))
        Assert.Equal({"[D]", "Key=dee"}, File.ReadAllLines(m_path))
    End Sub

End Class

Public Class PrinterCheckTests

    <Fact>
    Public Sub SavedInstalledPrinterIsUsed()
        Dim other As String = "", found As Boolean
        Assert.Equal("PDF2", Com02_CheckWanPrinter("PDF2", other, found))
        Assert.True(found)
        Assert.Equal("PDF", other)
    End Sub

    <Fact>
    Public Sub UnknownOrBlankSavedPrinterGivesTheDefaultInstead()
        For Each saved As String In {"NoSuchPrinter", ""}
            ' found starts True, so the assertion proves that the call sets it to False.
            Dim other As String = "", found As Boolean = True
            Assert.Equal("", Com02_CheckWanPrinter(saved, other, found))
            Assert.False(found)
            Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName, other)
        Next
    End Sub

End Class

Public Class FormatTests

    <Fact>
    Public Sub DatesAndSqlText()
        Assert.Equal("2026/12/16", Com06_DayFmt("20261216"))
        Assert.Equal("", Com06_DayFmt(""))
        Assert.Equal("2026年12月16日", Com06.ToYMDFormat("20261216", Com06.FORMAT_DATE_TYPE.JP_YMD))
        Assert.Equal("O''Neil", Com06_ForSql("O'Neil", False))
    End Sub

    ' The three print choices of 数量 as PrintDenpyo composes them: 0を印字, ｽﾍﾟｰｽ埋め, 右詰.
    Private Shared Function Zero(v As String, n As Integer) As String
        Return ToCurrency(ToEffectiveDigit_Zero(v, n))
    End Function
    Private Shared Function Space(v As String, n As Integer) As String
        Return ToCurrency(ToEffectiveDigit(v, n))
    End Function
    Private Shared Function Trimmed(v As String, n As Integer) As String
        ' With no decimals the zero-filled text is returned as it is, because trimming would eat
        ' integer zeros: Zero("120.000", 0) is "120", which TrimEnd would cut to "12".
        Return If(n = 0, Zero(v, n), Zero(v, n).TrimEnd("0"c).TrimEnd("."c))
    End Function

    <Fact>
    Public Sub ZeroFillKeepsEveryDecimal()
        Assert.Equal({"12.500", "12.000", "1,234.000", "120"}, {Zero("12.5", 3), Zero("12", 3), Zero("1234", 3), Zero("120.000", 0)})
    End Sub

    <Fact>
    Public Sub SpaceFillBlanksTrailingZerosAndKeepsTheWidth()
        ' Each dropped trailing zero, and a point left bare, becomes a space, so the width matches
        ' zero fill: Zero("12", 3) is "12.000" and Space gives "12" with four spaces.
        Assert.Equal({"12.5  ", "12    ", "1,234.5  ", "120"}, {Space("12.5", 3), Space("12", 3), Space("1234.5", 3), Space("120.000", 0)})
    End Sub

    <Fact>
    Public Sub RightAlignedDropsTrailingZeros()
        Assert.Equal({"12.5", "12", "1,234", "120"}, {Trimmed("12.500", 3), Trimmed("12", 3), Trimmed("1234", 3), Trimmed("120.000", 0)})
    End Sub

End Class
