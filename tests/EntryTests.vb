''' <summary>
''' Entries, the keypad and calculator, and the month's totals and closing record.
''' </summary>
Public Class EntryTests
    ''' <summary>
    ''' Columns in table order are id, name, type and deleteflag, so 10 is an expense category (type
    ''' 1) and 20 is an income category (type 0).
    ''' </summary>
    Const Kamoku As String = "INSERT INTO kamoku VALUES (10, '食費', 1, 0), (20, '給与', 0, 0);"

    Private Shared Sub Keys(ByVal f As Form1, ByVal ParamArray buttons() As Button)
        For Each b As Button In buttons
            Click(b)
        Next
    End Sub

    <Fact>
    Public Sub EntryIsSavedListedAndTotalled()
        ResetDb(Kamoku)
        Run(Sub()
                Dim f As Form1 = Start()
                f.DateTimePicker1.Value = CDate(D(0, 2))
                f.txtKingaku.Text = "1200"
                f.cbKoTekiyo.Text = "昼食"
                ' No category has been selected yet, and the assertions below expect this entry
                ' under the first expense category.
                Click(f.Button7)
                f.lvIn.Items(0).Selected = True
                f.txtKingaku.Text = "250000"
                f.cbKoTekiyo.Text = "本給"
                Click(f.Button7)
                Assert.Equal("2", f.lvDen.Items(0).Text)
                Assert.Equal("本給", f.lvDen.Items(0).SubItems(1).Text)
                Assert.True(f.lvDen.Items(0).Selected)
                Assert.Equal("1,200", f.lvOut.Items(0).SubItems(1).Text)
                Assert.Equal("250,000", f.lvIn.Items(0).SubItems(1).Text)
                Assert.Equal({"本給"}, f.cbKoTekiyo.Items.Cast(Of String))
                Assert.Equal("0", f.txtKingaku.Text)
                Assert.Equal("250,000", f.txtIn.Text)
                Assert.Equal("1,200", f.txtOut.Text)
                ' The balance is income less expense: 250,000 − 1,200 = 248,800.
                Assert.Equal("248,800", f.txtKei.Text)
            End Sub)
        ' MySQL returns COUNT(*) as a 64-bit integer, so the expected value is 2L.
        Assert.Equal(2L, Scalar("SELECT COUNT(*) FROM denpyo WHERE person = 1 AND ymd = '" & D(0, 2) & "'"))
    End Sub

    <Fact>
    Public Sub EntryWithoutCategoryOrAmountIsRefused()
        ' With an empty category table, a typed amount is still refused because no category can be
        ' chosen.
        ResetDb()
        Run(Sub()
                Dim f As Form1 = Start()
                f.txtKingaku.Text = "100"
                Click(f.Button7)
                Assert.Equal("科目選択して", Texts.Last())
            End Sub)
        ' With categories present but no amount typed, the amount message is expected instead.
        ResetDb(Kamoku)
        Run(Sub()
                Dim f As Form1 = Start()
                Click(f.Button7)
                Assert.Equal("金額入力して", Texts.Last())
            End Sub)
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM denpyo"))
    End Sub

    <Fact>
    Public Sub SelectedEntryIsDeletedAndNoneSelectedIsRefused()
        ' Two expense entries under category 10: 300 on day 1 and 500 on day 2 of the month shown.
        ResetDb(Kamoku & "INSERT INTO denpyo (person, kamoku, type, yen, ymd, memo) VALUES " &
                "(1, 10, 1, 300, '" & D(0, 1) & "', 'a'), (1, 10, 1, 500, '" & D(0, 2) & "', 'b');")
        Run(Sub()
                Dim f As Form1 = Start()
                f.lvDen.Items(0).Selected = True
                Click(f.Button13)
                ' Deleting the selected first entry leaves only b, and both the category total and
                ' the expense total drop to its 500.
                Assert.Equal("b", f.lvDen.Items.Cast(Of ListViewItem).Single().SubItems(1).Text)
                Assert.Equal("500", f.lvOut.Items(0).SubItems(1).Text)
                Assert.Equal("500", f.txtOut.Text)
                f.lvDen.SelectedItems.Clear()
                Click(f.Button13)
                Assert.Equal("伝票選択して", Texts.Last())
            End Sub)
        Assert.Equal("b", Scalar("SELECT memo FROM denpyo"))
    End Sub

    <Fact>
    Public Sub KeypadTypesAndCalculatorChainsFromLeftToRight()
        ResetDb(Kamoku)
        Run(Sub()
                Dim f As Form1 = Start()
                Keys(f, f.Button1, f.Button2, f.Button6, f.Button16, f.Button12)
                Assert.Equal("1200", f.txtKingaku.Text)
                Keys(f, f.Button3, f.Button8, f.Button5, f.Button4, f.Button11, f.Button10, f.Button9)
                Assert.Equal("12003456", f.txtKingaku.Text)
                f.txtKingaku.Text = "12"
                ' Each operator applies to the running value as soon as it is pressed, so 12 + 3
                ' already shows as 15 when × comes.
                Keys(f, f.btn4tasu, f.Button3, f.btn4kakeru)
                Assert.Equal("15 ×", f.lbl4.Text)
                Keys(f, f.Button2, f.btn4hiku, f.Button9, f.btn4waru, f.Button3, f.Button17)
                ' The chain is worked strictly left to right, each operator on the previous
                ' result, not by precedence.
                Assert.Equal("7", f.txtKingaku.Text)
                Keys(f, f.btn4waru, f.Button12, f.Button17)
                Assert.Equal("0", f.txtKingaku.Text)
                f.txtKingaku.Text = "999"
                Keys(f, f.Button18)
                Assert.Equal("1078", f.txtKingaku.Text)
                Keys(f, f.Button2, f.btn4kakeru)
                ' Selecting a category while a multiplication is pending is expected to drop it,
                ' so the following key and = leave 5 rather than a product.
                f.lvIn.Items(0).Selected = True
                Keys(f, f.Button5, f.Button17)
                Assert.Equal("5", f.txtKingaku.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub PendingCalculationIsSavedAsItsResult()
        ResetDb(Kamoku)
        Run(Sub()
                Dim f As Form1 = Start()
                Keys(f, f.Button1, f.Button12, f.btn4tasu, f.Button5)
                ' Saving while the sum is still pending stores its result, 15, not the last
                ' operand typed.
                Click(f.Button7)
            End Sub)
        Assert.Equal(15, Scalar("SELECT yen FROM denpyo"))
    End Sub

    <Fact>
    Public Sub MonthIsRecordedAndItsCarryOverShownAgain()
        ' The current month has 250,000 of income and 180,000 of expense for person 1, plus a
        ' second person with no entries.
        ResetDb(Kamoku & "INSERT INTO person (name) VALUES ('花子');" &
                "INSERT INTO denpyo (person, kamoku, type, yen, ymd) VALUES " &
                "(1, 20, 0, 250000, '" & D(0, 1) & "'), (1, 10, 1, 180000, '" & D(0, 1) & "');")
        Run(Sub()
                Dim f As Form1 = Start()
                f.txtZenkuri.Text = "10,000"
                ' Recording stores the typed carry-over with the month's totals, and the balance
                ' becomes 10,000 + 250,000 − 180,000 = 80,000.
                Click(f.Button14)
                Assert.Equal("記録しました。", Texts.Last())
                ' The second person has no record and no entries for the month, so carry-over and
                ' balance show 0.
                f.cboPerson.SelectedIndex = 1
                Assert.Equal("0", f.txtZenkuri.Text)
                Assert.Equal("0", f.txtKei.Text)
                f.cboPerson.SelectedIndex = 0
                Assert.Equal("10,000", f.txtZenkuri.Text)
                Assert.Equal("80,000", f.txtKei.Text)
            End Sub)
        Assert.Equal("10000 250000 180000", Scalar("SELECT CONCAT_WS(' ', zenkuri, nyukin, syukkin) FROM shime " &
                                                   "WHERE person = 1 AND ymd = '" & D(0, 1) & "'"))
    End Sub

    <Fact>
    Public Sub CarryOverComesFromLastMonthsRecordOrElseItsEntries()
        ' Last month has a record of 5,000 carried over, 300,000 in and 280,000 out. The month
        ' before has 9,000 in and 1,500 out, and the entry of 7 lies one month further back.
        ResetDb(Kamoku & "INSERT INTO shime VALUES (1, '" & D(1, 1) & "', 5000, 300000, 280000);" &
                "INSERT INTO denpyo (person, kamoku, type, yen, ymd) VALUES " &
                "(1, 20, 0, 9000, '" & D(2, 1) & "'), (1, 10, 1, 1500, '" & D(2, 28) & "'), (1, 10, 1, 7, '" & D(3, 28) & "');")
        Run(Sub()
                Dim f As Form1 = Start()
                ' The carry-over comes from last month's record: 5,000 + 300,000 − 280,000 =
                ' 25,000, and it is also stored for this month.
                Click(f.Button15)
                Assert.Equal("25000", f.txtZenkuri.Text)
                Assert.Equal("25,000", f.txtKei.Text)
                f.MonthCalendar1.SetDate(CDate(D(1, 1)))
                ' With last month shown, the month before has no record, so the carry-over comes
                ' from that month's entries: 9,000 − 1,500 = 7,500.
                Click(f.Button15)
                Assert.Equal("7,500", f.txtZenkuri.Text)
                ' Answering No to the queued prompt keeps the carry-over that was typed.
                Answers.Enqueue(DialogResult.No)
                f.txtZenkuri.Text = "1"
                Click(f.Button15)
                Assert.Equal("1", f.txtZenkuri.Text)
            End Sub)
        ' Both computed carry-overs were written, and last month's replaced the 5,000 in its
        ' existing record.
        Assert.Equal(25000, Scalar("SELECT zenkuri FROM shime WHERE ymd = '" & D(0, 1) & "'"))
        Assert.Equal(7500, Scalar("SELECT zenkuri FROM shime WHERE ymd = '" & D(1, 1) & "'"))
    End Sub

    <Fact>
    Public Sub ClosingKeepsColumnWidthsAndMemoChoices()
        ResetDb(Kamoku)
        Run(Sub()
                Dim f As Form1 = Start()
                ' The width set here must come back after closing the form and starting it again.
                f.lvOut.Columns(0).Width = 150
                f.txtKingaku.Text = "300"
                f.cbKoTekiyo.Text = "パン"
                Click(f.Button7)
                f.Close()
                f = Start()
                Assert.Equal(150, f.lvOut.Columns(0).Width)
            End Sub)
        ' The memo typed for the entry, filed under category 10, has reached tekiyosub by the time
        ' the form is closed.
        Assert.Equal("パン", Scalar("SELECT memo FROM tekiyosub WHERE kamoku = 10"))
    End Sub

    <Fact>
    Public Sub VersionDialogNamesTheProgram()
        ResetDb()
        ' Dialogs holds handlers for the dialogs the form opens; this one checks the version text
        ' and then closes the dialog.
        Dialogs.Enqueue(Sub(dlg)
                            Dim v As frmVersion = dlg
                            Assert.StartsWith("家計簿サーバー" & vbCrLf & "バージョン ", v.lblVersion.Text)
                            Click(v.Button3)
                        End Sub)
        Run(Sub()
                Dim f As Form1 = Start()
                f.VersionToolStripMenuItem.PerformClick()
                Assert.Equal(0, Dialogs.Count)
            End Sub)
    End Sub
End Class
