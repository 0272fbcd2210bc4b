''' <summary>
''' The main window's jobs, run through its controls against evdavo_test.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' The third value puts a category on the out side (lvOut, 【出】) when 1 and on the in side
    ''' (lvIn, 【入】) when 0. A last value of 1 marks it deleted, so 30 雑費 never appears in either
    ''' list.
    ''' </summary>
    Const Kamoku As String = "INSERT INTO kamoku VALUES (10, '食費', 1, 0), (20, '給与', 0, 0), (30, '雑費', 1, 1);"

    ''' <summary>
    ''' Flattens a ListView into one string: each row's sub-item texts are joined by spaces, and
    ''' rows are joined by "/". For example, rows (1, a, 300) and (2, b, 500) give "1 a 300/2 b
    ''' 500", and an empty list gives "".
    ''' </summary>
    Private Shared Function Rows(ByVal lv As ListView) As String
        Return String.Join("/", lv.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(" ", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))))
    End Function

    <Fact>
    Public Sub StartShowsFirstPersonAndThisMonth()
        ResetDb(Kamoku & "INSERT INTO tekiyosub VALUES (10, 'パン');")
        Run(Sub()
                Dim f As Form1 = Start()
                Assert.Equal("本人", f.cboPerson.Text)
                Assert.Equal("家計簿サーバー [本人]  " & Now.Year & "年" & Now.Month & "月分", f.Text)
                Assert.Equal("食費 0", Rows(f.lvOut))
                Assert.Equal("給与 0", Rows(f.lvIn))
                ' The single tekiyosub row seeded for category 10 is the only choice offered in
                ' cbKoTekiyo.
                Assert.Equal({"パン"}, f.cbKoTekiyo.Items.Cast(Of String))
                ' With no evdavo.key beside the program, start raises exactly one message box,
                ' this notice, so Texts must equal this one-element list.
                Assert.Equal({"本ソフトはシェアウェアです。" & vbCrLf &
                              "継続して使用する場合は、使用料金を払い認証キーファイルを入手してください。" & vbCrLf &
                              "詳細は、ヘルプをご覧ください。"}, Texts)
            End Sub)
    End Sub

    <Fact>
    Public Sub KeyFileThatCannotBeVerifiedIsReportedAtStart()
        ResetDb()
        Dim key As String = IO.Path.Combine(Dir(), "evdavo.key")
        ' Writes a key file with content that cannot verify. The Finally deletes it so later tests
        ' start without a key and still see the notice.
        IO.File.WriteAllText(key, "x")
        Try
            Run(Sub()
                    Start()
                    ' Single() also proves the notice from the first test is not shown when a key
                    ' file exists.
                    Assert.StartsWith("認証コードエラーです。", Texts.Single())
                End Sub)
        Finally
            IO.File.Delete(key)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutConnectionTheSettingsDialogIsShownUntilItConnects()
        ResetDb()
        ' The ini names a database that does not exist and gives no server, so the first
        ' connection attempt fails.
        IO.File.WriteAllText(IO.Path.Combine(Dir(), "evdavo.ini"), "[DB]" & vbCrLf & "database=evdavo_none" & vbCrLf)
        ' Each modal dialog takes the next queued action. The first dialog fixes the server but
        ' keeps evdavo_none, so connecting fails again and the dialog reopens for the second
        ' action.
        Dialogs.Enqueue(Sub(dlg)
                            Dim db As frmDB = dlg
                            Assert.Equal("evdavo_none", db.txtDatabase.Text)
                            db.txtServer.Text = "127.0.0.1"
                            Click(db.btnToroku)
                        End Sub)
        Dialogs.Enqueue(Sub(dlg)
                            Dim db As frmDB = dlg
                            db.txtDatabase.Text = "evdavo_test"
                            Click(db.btnToroku)
                        End Sub)
        Run(Sub()
                Dim f As Form1 = Start()
                Assert.Equal("本人", f.cboPerson.Text)
                ' There is one failure message before each dialog: one at start and one after the
                ' first registration.
                Assert.Equal(2, Texts.Where(Function(t) t.StartsWith("データベースに接続できません。")).Count)
            End Sub)
        ' Port, user and password were never edited, so the values the dialog showed are what gets
        ' written.
        Assert.Equal({"[DB]", "database=evdavo_test", "server=127.0.0.1", "port=3306", "user=evdavo", "password=evdavo"},
                     IO.File.ReadAllLines(IO.Path.Combine(Dir(), "evdavo.ini")))
    End Sub

    <Fact>
    Public Sub PeopleAreAddedRenamedAndDeletedButNeverAll()
        ResetDb()
        ' Index 0 is the "追加" entry. The steps are: registering an empty name is refused; 花子 is
        ' added at index 2; 本人 at index 1 becomes 太郎; 花子 is deleted; deleting the last person, 太郎,
        ' is refused.
        Dialogs.Enqueue(Sub(dlg)
                            Dim p As frmPerson = dlg
                            Click(p.btnToroku)
                            p.txtName.Text = "花子"
                            Click(p.btnToroku)
                            p.ListBox1.SelectedIndex = 1
                            p.txtName.Text = "太郎"
                            Click(p.btnToroku)
                            p.ListBox1.SelectedIndex = 2
                            Click(p.btnDel)
                            p.ListBox1.SelectedIndex = 1
                            Click(p.btnDel)
                            Assert.Equal({"追加", "太郎"}, p.ListBox1.Items.Cast(Of String))
                            Click(p.Button3)
                        End Sub)
        Run(Sub()
                Dim f As Form1 = Start()
                f.user_ToolStripMenuItem.PerformClick()
                Assert.Equal({"太郎"}, f.cboPerson.Items.Cast(Of String))
                Assert.Contains("氏名を入力してください。", Texts)
                Assert.Contains("１名以上登録する必要があります。", Texts)
            End Sub)
        ' Deleting a person only sets deleteflag, so the row stays in the table.
        Assert.Equal(1, Scalar("SELECT deleteflag FROM person WHERE name = '花子'"))
    End Sub

    <Fact>
    Public Sub CategoriesAreAddedChangedAndDeletedWithTheirRules()
        ' A 500 yen entry under code 10 lets the test see a code change carry into denpyo.
        ResetDb(Kamoku & "INSERT INTO denpyo (person, kamoku, type, yen, ymd) VALUES (1, 10, 1, 500, '" & D(0, 1) & "');")
        ' The steps trace to each rule: a name without a code is refused; 10 is refused as a
        ' duplicate; 40 without a name is refused; 賞与 is added on the in side via RadioButton2; 食費
        ' tried as 20 is refused as a duplicate; then 食費 becomes 11 食料費; finally 賞与 at index 4 is
        ' deleted.
        Dialogs.Enqueue(Sub(dlg)
                            Dim k As frmKamoku = dlg
                            k.txtKamoku.Text = "交通費"
                            Click(k.btnToroku)
                            k.TextBox1.Text = "10"
                            Click(k.btnToroku)
                            k.TextBox1.Text = "40"
                            k.txtKamoku.Text = ""
                            Click(k.btnToroku)
                            k.txtKamoku.Text = "賞与"
                            k.RadioButton2.Checked = True
                            Click(k.btnToroku)
                            k.ListBox1.SelectedIndex = 1
                            k.TextBox1.Text = "20"
                            Click(k.btnToroku)
                            k.TextBox1.Text = "11"
                            k.txtKamoku.Text = "食料費"
                            Click(k.btnToroku)
                            k.ListBox1.SelectedIndex = 4
                            Click(k.btnDel)
                            ' Deleted categories stay in the list with a 削 prefix, here in code
                            ' order.
                            Assert.Equal({"追加", "【出】0011 食料費", "【入】0020 給与", "削 【出】0030 雑費", "削 【入】0040 賞与"}, k.ListBox1.Items.Cast(Of String))
                            Click(k.Button3)
                        End Sub)
        Run(Sub()
                Dim f As Form1 = Start()
                f.KamokutoolStripMenuItem.PerformClick()
                Assert.Equal("食料費 500", Rows(f.lvOut))
                Assert.Equal("給与 0", Rows(f.lvIn))
                ' Only boxes starting with 科目 are compared. The code-change confirmation is
                ' answered Yes by default, so the rewrite goes ahead.
                Assert.Equal({"科目CDを設定してください。", "科目CDは既に登録済みです。別なコードを設定してください。",
                              "科目名称を設定してください。", "科目CDは既に登録済みです。別なコードを設定してください。",
                              "科目CDが変更されています。既存伝票データ内の科目CDも書き換えます。"},
                             Texts.Where(Function(t) t.StartsWith("科目")))
            End Sub)
        ' The existing entry moved from code 10 to 11 along with its category.
        Assert.Equal(11, Scalar("SELECT kamoku FROM denpyo"))
    End Sub

    <Fact>
    Public Sub PersonAndMonthChooseTheEntriesShown()
        ' Person 1 has 300 on day 1 and 500 on day 2 this month and 700 last month. Person 2 has
        ' 900 this month.
        ResetDb(Kamoku & "INSERT INTO person (name) VALUES ('花子');" &
                "INSERT INTO denpyo (person, kamoku, type, yen, ymd, memo) VALUES " &
                "(1, 10, 1, 500, '" & D(0, 2) & "', 'b'), (1, 10, 1, 300, '" & D(0, 1) & "', 'a'), " &
                "(1, 10, 1, 700, '" & D(1, 5) & "', 'c'), (2, 10, 1, 900, '" & D(0, 1) & "', 'd');")
        Run(Sub()
                Dim f As Form1 = Start()
                ' Only person 1's entries for this month are shown, ordered by date: 'a' comes
                ' first although it was inserted second.
                Assert.Equal("1 a 300/2 b 500", Rows(f.lvDen))
                f.cboPerson.SelectedIndex = 1
                Assert.Equal("家計簿サーバー [花子]  " & Now.Year & "年" & Now.Month & "月分", f.Text)
                Assert.Equal("食費 900", Rows(f.lvOut))
                f.cboPerson.SelectedIndex = 0
                ' This row is inserted behind the open form's back.
                Scalar("INSERT INTO denpyo (person, kamoku, type, yen, ymd) VALUES (1, 10, 1, 50, '" & D(0, 3) & "')")
                f.MonthCalendar1.SetDate(CDate(D(0, 3)))
                ' Picking another day in the same month does not reload the totals, so the total
                ' is still 300 + 500 = 800 without the new 50.
                Assert.Equal("食費 800", Rows(f.lvOut))
                f.MonthCalendar1.SetDate(CDate(D(1, 3)))
                Assert.Equal(CDate(D(1, 3)), f.DateTimePicker1.Value)
                ' Moving to last month reloads, showing its single 700 entry.
                Assert.Equal("食費 700", Rows(f.lvOut))
                Assert.EndsWith(CDate(D(1, 3)).Month & "月分", f.Text)
                f.MonthCalendar1.SetDate(CDate(D(0, 3)))
                ' Returning to this month reloads and now counts the 50: 300 + 500 + 50 = 850.
                Assert.Equal("食費 850", Rows(f.lvOut))
            End Sub)
    End Sub
    <Fact>
    Public Sub HelpFileLiesBesideTheProgram()
        Dim chm As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(Dir(), "evdavo.chm"))
        ' "ITSF" is the signature that starts a compiled HTML Help file.
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(chm, 0, 4))
        Assert.Contains("/evdavo.html", Text.Encoding.ASCII.GetString(chm))
    End Sub
End Class
