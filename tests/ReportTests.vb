Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' The two reports and the invoice, made through the Excel stand-in from entries of May and
''' June, and read back from Documents.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Computed once, so the seeded dates and the expected texts use the same year.
    ''' </summary>
    Private Shared ReadOnly Y As Integer = Now.Year
    ''' <summary>
    ''' The shime rows read as (person, month, carried over, income, expense). For June: −2,050 +
    ''' 250,000 − 2,000 = 245,950. The May row gives 1,000 + 0 − 3,050 = −2,050, which is June's
    ''' carry-over.
    ''' </summary>
    Private Shared ReadOnly Seed As String =
        "INSERT INTO kamoku VALUES (10, '食費', 1, 0), (20, '給与', 0, 0), (30, '旧費目', 1, 1), (40, '雑費', 1, 0);" &
        "INSERT INTO denpyo (person, kamoku, type, yen, ymd, memo) VALUES " &
        $"(1, 20, 0, 250000, '{Y}-06-01', '本給'), (1, 10, 1, 1200, '{Y}-06-02', '昼食'), (1, 10, 1, 800, '{Y}-06-09', '夕食'), " &
        $"(1, 30, 1, 50, '{Y}-05-20', '古い'), (1, 10, 1, 3000, '{Y}-05-03', '');" &
        $"INSERT INTO shime VALUES (1, '{Y}-05-01', 1000, 0, 3050), (1, '{Y}-06-01', -2050, 250000, 2000);"

    Private Shared Function Docs(ByVal name As String) As String
        ' Reports are saved under the user's Documents folder, so reads look there.
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), name)
    End Function

    ''' <summary>
    ''' Runs a report in June as the user does. Its last step opens the saved file, which this
    ''' Mono can't do (Win32Exception); the workbook is saved before that.
    ''' </summary>
    Private Shared Sub Report(ByVal file As String, ByVal make As Action(Of Form1))
        ' Deletes the file first so a leftover workbook cannot satisfy the checks.
        IO.File.Delete(Docs(file))
        ResetDb(Seed)
        Run(Sub()
                Dim f As Form1 = Start()
                ' Selecting June 15 makes June the month the reports work on.
                f.MonthCalendar1.SetDate(New Date(Y, 6, 15))
                Try
                    make(f)
                Catch ex As ComponentModel.Win32Exception
                End Try
                ' One notice appears at start and one more while the report is made.
                Assert.Equal(2, Texts.Where(Function(t) t.StartsWith("本ソフトはシェアウェアです。")).Count)
            End Sub)
    End Sub

    ''' <summary>
    ''' Opens the saved workbook with NPOI and returns each A1-style cell's text in order. A missing
    ''' row or cell gives "".
    ''' </summary>
    Private Shared Function Cells(ByVal file As String, ByVal sheet As String, ByVal ParamArray refs() As String) As String()
        Using fs As IO.Stream = IO.File.OpenRead(Docs(file))
            Dim s As ISheet = New HSSFWorkbook(fs).GetSheet(sheet)
            Return refs.Select(Function(r)
                                   Dim c As New NPOI.SS.Util.CellReference(r)
                                   Return If(s.GetRow(c.Row)?.GetCell(c.Col)?.ToString(), "")
                               End Function).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub MonthlyListHasCategoryRowsAndEachMonthsFigures()
        Dim file As String = $"家計簿月別収支一覧表_本人_{Y:0000}.xls"
        Report(file, Sub(f) f.list1_ToolStripMenuItem.PerformClick())
        ' In-side categories come first, then out-side ones in code order. The deleted 30 and the
        ' empty 40 each still get a row.
        Assert.Equal({$"{Y}年度月別収支一覧表", "20", "給与", "入金", "10", "食費", "出金", "30", "旧費目", "40"},
                     Cells(file, "Sheet1", "A1", "A3", "B3", "C3", "A4", "B4", "C4", "A5", "B5", "A6"))
        ' Column H holds May: rows 3 to 6 are category sums, and rows 8 to 11 are the carry-over,
        ' income, expense and balance from May's shime row.
        Assert.Equal({"0", "3,000", "50", "0", "1,000", "0", "3,050", "-2,050"},
                     Cells(file, "Sheet1", "H3", "H4", "H5", "H6", "H8", "H9", "H10", "H11"))
        Assert.Equal({"250,000", "2,000", "前月繰越", "-2,050", "250,000", "2,000", "245,950", "収支", "0"},
                     Cells(file, "Sheet1", "I3", "I4", "B8", "I8", "I9", "I10", "I11", "B11", "J11"))
    End Sub

    <Fact>
    Public Sub MonthDetailListsDatedEntriesAndCategoryTotals()
        Dim file As String = $"家計簿明細表_本人_{Y:0000}06.xls"
        Report(file, Sub(f) f.list2_ToolStripMenuItem.PerformClick())
        ' Indexes the seven weekday characters by DayOfWeek, which runs from Sunday as 0, to build
        ' labels like "1(x)".
        Dim wd As String = "日月火水木金土"(New Date(Y, 6, 1).DayOfWeek)
        Assert.Equal({$"{Y}年6月明細表", "20", "給与", "入金", $"1({wd})", "本給", "250000", "250000"},
                     Cells(file, "Sheet1", "A1", "A3", "B3", "C3", "D3", "E3", "F3", "G3"))
        Dim wd2 As String = "日月火水木金土"(New Date(Y, 6, 2).DayOfWeek)
        ' Food's two June entries fill rows 5 and 6, with the category total 2000 only on its last
        ' row. Row 7 is left blank, and 40 has a row with no entries.
        Assert.Equal({"10", "食費", $"2({wd2})", "昼食", "1200", "", "夕食", "800", "2000", "", "40", "雑費", ""},
                     Cells(file, "Sheet1", "A5", "B5", "D5", "E5", "F5", "G5", "E6", "F6", "G6", "A7", "A8", "B8", "D8"))
    End Sub
    ''' <summary>
    ''' A failure inside a dialog action fails the test, so the Win32Exception raised when the saved
    ''' invoice is opened must be caught here. Button3 then closes the dialog.
    ''' </summary>
    Private Shared Sub Invoice(ByVal f As Form1)
        Dialogs.Enqueue(Sub(dlg)
                            Dim s As frmSeikyu = dlg
                            s.DateTimePicker1.Value = New Date(Y, 7, 5)
                            Try
                                Click(s.btnToroku)
                            Catch ex As ComponentModel.Win32Exception
                            End Try
                            Click(s.Button3)
                        End Sub)
        f.ToolStripMenuItem1.PerformClick()
    End Sub

    <Fact>
    Public Sub InvoiceHasCategoriesTotalsCarryOverAmountDueAndDetails()
        Dim file As String = $"{Y}年6月分請求書_本人.xls"
        Report(file, AddressOf Invoice)
        ' The invoice works as expense minus income: 2,000 − 250,000 = −248,000, shown as
        ' ▲248,000. Adding 2,050 for the carry-over gives −245,950.
        Assert.Equal({"本人", $"{Y}年7月5日", $"{Y}年6月", "食費", "給与", "", "2,000", "250,000", "▲248,000", "2,050", "▲245,950"},
                     Cells(file, "Sheet1", "B3", "C4", "C5", "A8", "A9", "A10", "B8", "B9", "B15", "B16", "B17"))
        ' Sheet2 lists each category, then its June entries as date and memo with their amounts,
        ' food before salary.
        Assert.Equal({"本人", $"{Y}年6月", "食費", "", "　6/02 昼食", "1,200", "　6/09 夕食", "給与", "　6/01 本給", "250,000", ""},
                     Cells(file, "Sheet2", "B3", "C4", "A7", "B7", "A8", "B8", "A9", "A10", "A11", "B11", "A12"))
    End Sub

    <Fact>
    Public Sub PersonsOwnWorkbookIsTakenBeforeTheTemplate()
        ' A workbook named after the person in the program folder is taken instead of the
        ' seikyusyo.xls template. This copy marks A1 so the test can tell which one was used, and
        ' the Finally removes it for the other tests.
        Dim own As String = IO.Path.Combine(Dir(), "本人.xls")
        Using fs As IO.Stream = IO.File.OpenRead(IO.Path.Combine(Dir(), "seikyusyo.xls")), fo As IO.Stream = IO.File.Create(own)
            Dim b As New HSSFWorkbook(fs)
            b.GetSheet("Sheet1").GetRow(0).GetCell(0).SetCellValue("本人用")
            b.Write(fo)
        End Using
        Try
            Report($"{Y}年6月分請求書_本人.xls", AddressOf Invoice)
        Finally
            IO.File.Delete(own)
        End Try
        Assert.Equal({"本人用", "食費"}, Cells($"{Y}年6月分請求書_本人.xls", "Sheet1", "A1", "A8"))
    End Sub
End Class
