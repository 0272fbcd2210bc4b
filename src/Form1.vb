' Runs the main window of a monthly ledger: the user picks a person and a month, then picks an
' entry from one of two lists (lvOut, lvIn), types an amount on an on-screen keypad with a
' four-operation calculator, and adds or deletes dated rows. Reading goes through the web_
' functions, while totals, adds and deletes go through the dt_ functions. After any change the
' code rebuilds, in this order, the row list, the one changed total in lvOut or lvIn, and the
' summary boxes. nLastSelectTekiyoID ties the two lists to the row list and the input area, and
' stdTarget with idxPerson choose the month and person. Load restores column widths, Shown
' connects and loads master data before the first person is selected, and menu items open dialogs
' or build yearly and monthly Excel workbooks from template files.
Imports VB = Microsoft.VisualBasic
Imports System.Diagnostics

Public Class Form1
    ''' <summary>
    ''' Default column widths, used until loadTab replaces them; each array has one slot per column
    ''' of lvOut, lvIn and lvDen in turn, and saveTab copies the live widths back in the same order.
    ''' </summary>
    Dim colWidthOut() As Integer = {220, 80}
    Dim colWidthIn() As Integer = {220, 80}
    Dim colWidthDen() As Integer = {50, 230, 110}

    ''' <summary>
    ''' Rows currently shown in lvDen. Row i of the list view is element i here, which is how
    ''' Button13 finds the id to delete; stDenpyoNows holds the count filled by dt_getKamokuList.
    ''' </summary>
    Dim stDenpyoNow(0) As ST_DENPYO
    Dim stDenpyoNows As Integer
    ''' <summary>
    ''' Memo texts offered in cbKoTekiyo for the selected entry, filled by resetInput and counted by
    ''' stKoTekiyos.
    ''' </summary>
    Dim stKoTekiyo() As ST_TEKIYOSUB
    Dim stKoTekiyos As Integer
    ''' <summary>
    ''' Id of the entry picked in lvOut or lvIn. It is shared by both lists: 0 means nothing is
    ''' picked yet, and Button7 refuses to add a row in that state.
    ''' </summary>
    Dim nLastSelectTekiyoID As Integer = 0

    ''' <summary>
    ''' Calculator state: n4bak is the left operand waiting for an operator, and n4Btn is that
    ''' operator (1 ÷, 2 ×, 3 −, 4 +), with -1 meaning none is pending.
    ''' </summary>
    Dim n4bak As Integer = 0
    Dim n4Btn As Integer = -1
    Dim n4Val As Integer = 0


    Private Sub setMeTitle()

        ' The person's name is put in the title only while idxPerson is a valid index, so the
        ' title can still be built before any person is chosen.
        If idxPerson >= 0 And idxPerson < stPersons Then
            Me.Text = _
                myName & " [" & stPerson(idxPerson).name & "]  " & _
                stdTarget.year & "年" & _
                stdTarget.month.ToString & "月分"
        Else
            Me.Text = myName & " " & _
                stdTarget.year & "年" & _
                stdTarget.month.ToString & "月分"
        End If
    End Sub

    Private Sub resetPerson()
        ' Rebuilds the combo from stPerson so that combo index i equals stPerson index i, which
        ' resetData relies on when it copies SelectedIndex into idxPerson.
        cboPerson.Items.Clear()
        For i As Integer = 0 To stPersons - 1
            cboPerson.Items.Add(stPerson(i).name)
        Next
    End Sub

    Private Sub cboPerson_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboPerson.SelectedIndexChanged
        ' Every change of person reloads the month, including the change caused by setting
        ' SelectedIndex = 0 after the items are rebuilt.
        resetData()
    End Sub

    Private Sub resetData()
        Dim idx As Integer

        idx = cboPerson.SelectedIndex
        ' A cleared combo reports -1, and the call returns before idxPerson or any data is
        ' touched.
        If idx < 0 Or idx >= stPersons Then
            Exit Sub
        End If
        idxPerson = idx

        Cursor = Cursors.WaitCursor

        ' Both reads for stdTarget come first; resetKei and ResetListViewTekiyo then fill their
        ' totals through dt_getKei and dt_getKamokuKei, and the carry-over box is set before
        ' resetKei uses it.
        web_readDenpyo(stdTarget)
        web_readShime(stdTarget, stShime)
        txtZenkuri.Text = stShime.zenkuri.ToString("#,##0")

        resetKei()
        ResetListViewTekiyo()

        setMeTitle()

        Cursor = Cursors.Default
    End Sub

    Private Sub saveTab()
        ' Widths are read from the live columns, so this must run while the list views still
        ' exist, as in FormClosed. Any exception is swallowed so that closing goes on to
        ' web_writeTekiyoSub.
        Try
            For I As Integer = 0 To 1
                colWidthOut(I) = lvOut.Columns.Item(I).Width
            Next
            For I As Integer = 0 To 1
                colWidthIn(I) = lvIn.Columns.Item(I).Width
            Next
            For I As Integer = 0 To 2
                colWidthDen(I) = lvDen.Columns.Item(I).Width
            Next
            dt_writeINITabWidth(colWidthOut, colWidthIn, colWidthDen)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub loadTab()
        ' Runs from Form1_Load, before Shown builds the columns with these widths.
        dt_readINITab(colWidthOut, colWidthIn, colWidthDen)
    End Sub

    ''' <summary>
    ''' Clears and rebuilds both lists with their columns. Row i of lvOut matches stKamokuOut(i) and
    ''' row i of lvIn matches stKamokuIn(i); selectOut, selectIn and ResetListViewTekiyoOne depend
    ''' on that order.
    ''' </summary>
    Private Sub ResetListViewTekiyo()
        Dim kei As Integer

        lvOut.Items.Clear()
        lvOut.Columns.Clear()

        lvOut.View = View.Details

        lvOut.Columns.Add("科目", colWidthOut(0), HorizontalAlignment.Left)
        lvOut.Columns.Add("合計", colWidthOut(1), HorizontalAlignment.Right)

        For i As Integer = 0 To stKamokuOuts - 1
            kei = dt_getKamokuKei(stKamokuOut(i).id)
            lvOut.Items.Add(stKamokuOut(i).name)
            lvOut.Items(i).SubItems.Add(kei.ToString("#,##0"))
        Next

        lvIn.Items.Clear()
        lvIn.Columns.Clear()

        lvIn.View = View.Details

        lvIn.Columns.Add("科目", colWidthIn(0), HorizontalAlignment.Left)
        lvIn.Columns.Add("合計", colWidthIn(1), HorizontalAlignment.Right)

        For i As Integer = 0 To stKamokuIns - 1
            kei = dt_getKamokuKei(stKamokuIn(i).id)
            lvIn.Items.Add(stKamokuIn(i).name)
            lvIn.Items(i).SubItems.Add(kei.ToString("#,##0"))
        Next

        If stKamokuOuts > 0 Then
            ' Selecting the first outgoing row and focusing lvOut raises SelectedIndexChanged and
            ' GotFocus, which run selectOut and so fill lvDen and the input area for that entry.
            lvOut.Items.Item(0).Selected = True
            lvOut.Select()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the total cell of the row whose id is tid, searching lvOut first and then
    ''' lvIn and stopping at the first match. An id found in neither list changes nothing.
    ''' </summary>
    Private Sub ResetListViewTekiyoOne(ByVal tid As Integer)
        Dim kei As Integer

        For i As Integer = 0 To stKamokuOuts - 1
            If stKamokuOut(i).id = tid Then
                kei = dt_getKamokuKei(stKamokuOut(i).id)
                lvOut.Items(i).SubItems.Item(1).Text = kei.ToString("#,##0")
                Exit Sub
            End If
        Next

        For i As Integer = 0 To stKamokuIns - 1
            If stKamokuIn(i).id = tid Then
                kei = dt_getKamokuKei(stKamokuIn(i).id)
                lvIn.Items(i).SubItems.Item(1).Text = kei.ToString("#,##0")
                Exit Sub
            End If
        Next

    End Sub

    Private Sub ResetListViewDenpyo(ByVal id As Integer)
        Dim idxBase As Integer = -1

        ' The rows always come from nLastSelectTekiyoID; the id parameter only chooses which row
        ' ends up selected.
        stDenpyoNows = dt_getKamokuList(nLastSelectTekiyoID, stDenpyoNow)

        lvDen.Items.Clear()
        lvDen.Columns.Clear()

        lvDen.View = View.Details

        lvDen.Columns.Add("日付", colWidthDen(0), HorizontalAlignment.Center)
        lvDen.Columns.Add("摘要", colWidthDen(1), HorizontalAlignment.Left)
        lvDen.Columns.Add("金額", colWidthDen(2), HorizontalAlignment.Right)

        For i As Integer = 0 To stDenpyoNows - 1
            lvDen.Items.Add(stDenpyoNow(i).ymd.day.ToString)
            lvDen.Items.Item(i).SubItems.Add(stDenpyoNow(i).memo)
            lvDen.Items.Item(i).SubItems.Add(stDenpyoNow(i).yen.ToString("#,##0"))
            ' Remembers the row whose id equals the requested id, so that row can be scrolled to
            ' and selected after the loop.
            If id = stDenpyoNow(i).id Then
                idxBase = i
            End If
        Next

        If idxBase >= 0 Then
            lvDen.Items.Item(idxBase).EnsureVisible()
            lvDen.Items.Item(idxBase).Selected = True
            lvDen.Select()

        ElseIf stDenpyoNows > 0 Then
            lvDen.Items.Item(stDenpyoNows - 1).EnsureVisible()
            lvDen.Items.Item(stDenpyoNows - 1).Selected = True
            lvDen.Select()
        End If
    End Sub

    Private Sub Button13_Click(sender As System.Object, e As System.EventArgs) Handles Button13.Click
        If lvDen.SelectedItems.Count = 0 Then
            MsgBox("伝票選択して")
            Exit Sub
        End If

        Dim item As ListViewItem = lvDen.SelectedItems(0)

        ' Guards against a selected row that no longer has a matching element in stDenpyoNow
        ' before that index is used.
        If item.Index >= stDenpyoNows Then
            MsgBox("???摘要選択し直して")
            Exit Sub
        End If

        If Not dt_delDenpyo(stDenpyoNow(item.Index).id) Then
            MsgBox("DBエラー　再起動かな")
            Exit Sub
        End If

        ' After the delete, the row list, the entry's total in lvOut or lvIn, and the monthly
        ' totals are refreshed in that order.
        ResetListViewDenpyo(-1)
        ResetListViewTekiyoOne(nLastSelectTekiyoID)

        resetKei()

    End Sub

    Private Sub Form1_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Widths are saved before web_writeTekiyoSub, and saveTab's own error handling keeps a
        ' width failure from skipping that write.
        saveTab()
        web_writeTekiyoSub()
    End Sub

    Private Sub Form1_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Dim c As Integer

        ' The settings are read before the first connection attempt, and Cmn_GetDate sets
        ' stdTarget before any month data is loaded.
        dt_readDBIni()
        Cmn_GetDate(stdTarget)

        ' Retries until web_readPerson returns anything but -1. On -1 the user either quits, which
        ' ends the process at once, or edits settings in frmDB and the loop tries again.
        Do
            c = web_readPerson()
            If c <> -1 Then Exit Do
            If MsgBox("データベースに接続できません。設定画面を表示します。" & vbCrLf &
                      "データベースは、ヘルプに従い先に準備してください。", MsgBoxStyle.YesNo, myName) <> vbYes Then
                End
            End If
            Dim f As New frmDB
            f.CreateDlg(Me)
        Loop

        ' Master data is loaded before the combo is filled and index 0 is selected, because that
        ' selection runs resetData, which builds the lists from it.
        web_readKamoku()
        web_readTekiyoSub()

        resetPerson()
        cboPerson.SelectedIndex = 0

        ' Each result from 1 to 7 shows its own message; any other value shows nothing and startup
        ' ends normally.
        Select Case dc_getActivateKey()
            Case 1
                MsgBox("本ソフトはシェアウェアです。" & vbCrLf &
                                   "継続して使用する場合は、使用料金を払い認証キーファイルを入手してください。" & vbCrLf &
                                   "詳細は、ヘルプをご覧ください。", MsgBoxStyle.Information, myName)
            Case 2
                MsgBox("認証コードエラーです。認証キーファイルが壊れている可能性があります。" & vbCrLf &
                                   "認証キーファイルを再度取得してください。", MsgBoxStyle.Information, myName)

            Case 3
                MsgBox("動作環境が変わりました。現在の認証キーファイルでは、実行できません。" & vbCrLf &
                                   "認証キーファイルを再度取得してください。", MsgBoxStyle.Information, myName)
            Case 4
                MsgBox("認証キーファイルが壊れている可能性があります。" & vbCrLf &
                                   "認証キーファイルを再度取得してください。", MsgBoxStyle.Information, myName)
            Case 5
                MsgBox("この認証キーファイルは、期限切れです。" & vbCrLf &
                                   "認証キーファイルを再度取得してください。", MsgBoxStyle.Information, myName)
            Case 6
                MsgBox("認証キーファイルの更新に失敗しました。" & vbCrLf &
                                   "認証キーファイルフォルダのアクセス権限を見直してください。", MsgBoxStyle.Information, myName)
            Case 7
                MsgBox("ネットワークドライブから認証キーファイルの更新は出来ません。" & vbCrLf &
                                   "実行ファイルevdavo.exeを設置しているコンピューター上で直接実行してください。", MsgBoxStyle.Information, myName)
        End Select

    End Sub
    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        loadTab()
    End Sub

    Private Sub resetInput()
        Dim i As Integer

        ' Starts the amount at "0" so setKingaku appends digits to a clean value.
        txtKingaku.Text = "0"

        ' The memo choices are reloaded for the entry now in nLastSelectTekiyoID, and the typed
        ' memo is cleared.
        stKoTekiyos = dt_getTekiyoSubList(nLastSelectTekiyoID, stKoTekiyo)

        cbKoTekiyo.Items.Clear()
        For i = 0 To stKoTekiyos - 1
            cbKoTekiyo.Items.Add(stKoTekiyo(i).memo)
        Next
        cbKoTekiyo.Text = ""

        ' Drops any pending calculator operation so that it cannot carry over to another entry.
        reset4()
    End Sub

    ''' <summary>
    ''' Keypad handler. A yen of 1–9 appends that digit (k × 10 + yen), 10 and 100 multiply the
    ''' amount, and -1 deletes the last character. For example "12" with 3 gives "123", with 10
    ''' gives "120", with 100 gives "1200", and with -1 gives "1".
    ''' </summary>
    Private Sub setKingaku(ByVal yen As Integer)
        Dim k As Integer

        k = cmn_CInt(txtKingaku.Text)
        ' Once the text reaches 8 characters only the delete key still works, which keeps the
        ' digits from growing further.
        If txtKingaku.Text.Length >= 8 AndAlso yen <> -1 Then Exit Sub
        Select Case yen
            Case 10
                k = k * 10
            Case 100
                k = k * 100
            Case -1
                ' Delete trims the text directly without reparsing; a single character becomes
                ' "0". Empty text falls through and is rewritten from the parsed k.
                If txtKingaku.Text.Length > 1 Then
                    txtKingaku.Text = Mid(txtKingaku.Text, 1, txtKingaku.Text.Length - 1)
                    Exit Sub
                ElseIf txtKingaku.Text.Length = 1 Then
                    txtKingaku.Text = "0"
                    Exit Sub
                End If
            Case Else
                k = k * 10
                k = k + yen
        End Select
        txtKingaku.Text = k.ToString
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        setKingaku(1)
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        setKingaku(2)
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        setKingaku(3)
    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        setKingaku(4)
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        setKingaku(5)
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        setKingaku(6)
    End Sub

    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles Button11.Click
        setKingaku(7)
    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        setKingaku(8)
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        setKingaku(9)
    End Sub

    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        setKingaku(10)
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        setKingaku(100)
    End Sub

    Private Sub Button16_Click(sender As System.Object, e As System.EventArgs) Handles Button16.Click
        setKingaku(-1)
    End Sub

    ''' <summary>
    ''' Adds one row for the picked entry using the picker date, the typed amount and the memo text,
    ''' then refreshes the input area, the row list and the totals.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Dim yen As Integer

        If nLastSelectTekiyoID = 0 Then
            MsgBox("科目選択して")
            Exit Sub
        End If

        ' Applies any pending calculator operation first, so the stored amount is the result: a
        ' pending "1,000 ＋" with 500 typed stores 1500.
        set4(0)
        yen = cmn_CInt(txtKingaku.Text)
        If yen <= 0 Then
            MsgBox("金額入力して")
            Exit Sub
        End If

        Dim std As New ST_DENPYO
        std.init()

        Dim sku As New ST_KAMOKU
        ' The entry's id and type come from a fresh dt_getKamoku lookup rather than from the list
        ' row, and a failed lookup stops the add.
        If Not dt_getKamoku(nLastSelectTekiyoID, sku) Then
            MsgBox("科目選択しなおして")
            Exit Sub
        End If
        std.kamoku = sku.id
        std.type = sku.type
        std.yen = yen
        Cmn_DATEtoSTDATE(std.ymd, DateTimePicker1.Value)
        std.memo = cbKoTekiyo.Text

        If Not dt_addDenpyo(std) Then
            MsgBox("DBエラー　再起動")
            Exit Sub
        End If

        Dim R As New Random
        ' Next(0, 5) returns 0 to 4, so dt_activate runs on about one add in five.
        If R.Next(0, 5) = 0 Then
            dt_activate()
        End If

        ' The memo text is passed to dt_addTekiyoSub together with the entry id; resetInput then
        ' reloads the memo choices for that entry.
        dt_addTekiyoSub(nLastSelectTekiyoID, cbKoTekiyo.Text)

        resetInput()
        ' std.id is passed so the new row can be selected if its id matches; otherwise the last
        ' row is selected.
        ResetListViewDenpyo(std.id)
        ResetListViewTekiyoOne(nLastSelectTekiyoID)

        resetKei()

    End Sub

    ''' <summary>
    ''' Both GotFocus and SelectedIndexChanged call this, so moving focus between lvOut and lvIn
    ''' reapplies that list's selection. SelectedIndexChanged also fires on deselect, when the count
    ''' is 0 and nothing changes.
    ''' </summary>
    Private Sub selectOut()
        If lvOut.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = lvOut.SelectedItems(0)
        ' The list row index is used directly as the stKamokuOut index, valid because
        ' ResetListViewTekiyo adds rows in array order.
        nLastSelectTekiyoID = stKamokuOut(item.Index).id

        ResetListViewDenpyo(-1)
        ' nLastSelectTekiyoID is set before ResetListViewDenpyo, which reads it; resetInput then
        ' loads the memos for the same entry.
        lblTargetTekiyo.Text = stKamokuOut(item.Index).name

        resetInput()
    End Sub

    Private Sub lvOut_GotFocus(sender As Object, e As System.EventArgs) Handles lvOut.GotFocus
        selectOut()
    End Sub

    Private Sub lvOut_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvOut.SelectedIndexChanged
        selectOut()
    End Sub

    Private Sub selectIn()
        If lvIn.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = lvIn.SelectedItems(0)
        ' Same flow as selectOut, indexing stKamokuIn and writing the same shared
        ' nLastSelectTekiyoID.
        nLastSelectTekiyoID = stKamokuIn(item.Index).id

        ResetListViewDenpyo(-1)
        lblTargetTekiyo.Text = stKamokuIn(item.Index).name

        resetInput()
    End Sub

    Private Sub lvIn_GotFocus(sender As Object, e As System.EventArgs) Handles lvIn.GotFocus
        selectIn()
    End Sub

    Private Sub lvIn_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvIn.SelectedIndexChanged
        selectIn()
    End Sub

    Private Sub resetKei()  ' 月次合計再計算
        ' dt_getKei(0) fills the incoming box and dt_getKei(1) the outgoing box. The balance is
        ' carry-over + in − out: 10,000 + 5,000 − 3,000 = 12,000.
        Dim inn As Integer = dt_getKei(0)
        txtIn.Text = inn.ToString("#,##0")

        Dim outn As Integer = dt_getKei(1)
        txtOut.Text = outn.ToString("#,##0")

        Dim k As Integer = cmn_CInt(txtZenkuri.Text)
        txtKei.Text = (k + inn - outn).ToString("#,##0")
    End Sub

    ''' <summary>
    ''' Stores what the three boxes show, together with the target month, into stShime and writes it
    ''' through dt_writeShime.
    ''' </summary>
    Private Sub updateSyuushi()
        stShime.zenkuri = cmn_CInt(txtZenkuri.Text)
        stShime.nyukin = cmn_CInt(txtIn.Text)
        stShime.syukkin = cmn_CInt(txtOut.Text)
        stShime.ymd = stdTarget

        dt_writeShime()
    End Sub

    Private Sub Button14_Click(sender As System.Object, e As System.EventArgs) Handles Button14.Click
        Dim r As MsgBoxResult

        r = MsgBox("今月の収支結果を記録します。よろしいですか?", MsgBoxStyle.YesNo, myName)
        If r <> MsgBoxResult.Yes Then Exit Sub
        ' Writes first and recalculates afterwards, so the stored figures are the ones the boxes
        ' held when the user confirmed.
        updateSyuushi()
        resetKei()
        MsgBox("記録しました。", MsgBoxStyle.OkOnly, myName)
    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        Dim sd As ST_DATE
        Cmn_DATEtoSTDATE(sd, MonthCalendar1.SelectionStart)
        ' The date picker always follows the calendar, so a day change alone only moves the picker
        ' date used by Button7.
        DateTimePicker1.Value = Cmn_STDATEtoDATE(sd)

        ' The month is reloaded only when the year or month really changes; stdTarget is updated
        ' before resetData so the reads use the new month.
        If stdTarget.year <> sd.year Or stdTarget.month <> sd.month Then
            stdTarget = sd
            resetData()
        End If
    End Sub

    Private Sub KamokutoolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles KamokutoolStripMenuItem.Click
        Dim f As New frmKamoku
        f.CreateDlg(Me)

        ' The entry lists are rebuilt after the dialog closes so that they reflect any edits made
        ' there.
        ResetListViewTekiyo()
    End Sub

    Private Sub ToolStripMenuItem_end_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem_end.Click
        End
    End Sub

    Private Sub VersionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VersionToolStripMenuItem.Click
        Dim f As New frmVersion
        f.CreateDlg(Me)
    End Sub

    Private Sub Help_ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles Help_ToolStripMenuItem1.Click
        ' The help file name has no folder, so it is resolved against the current working
        ' directory and opened by the shell association for .chm files.
        System.Diagnostics.Process.Start("evdavo.chm")
    End Sub

    Private Sub Button15_Click(sender As System.Object, e As System.EventArgs) Handles Button15.Click
        Dim prev As ST_DATE
        Dim arlistDenpyo As ArrayList
        Dim yennyu As Integer
        Dim yensyu As Integer
        Dim s As ST_SHIME

        Dim r As MsgBoxResult

        r = MsgBox("前月の収支結果を取り込みます。よろしいですか?" & vbCrLf &
                   "前月収支結果がなければ伝票を集計します。", MsgBoxStyle.YesNo, myName)
        If r <> MsgBoxResult.Yes Then Exit Sub

        prev = stdTarget
        ' prev becomes the month before stdTarget, for example January of the same year from a
        ' February target.
        Cmn_GetSideDate(prev, -1)

        ' A return of -1 means a stored result was read, and the carry-over is that month's
        ' closing balance zenkuri + nyukin − syukkin.
        If web_readShime(prev, s) = -1 Then
            txtZenkuri.Text = (s.zenkuri + s.nyukin - s.syukkin).ToString
        Else
            Dim stFrom As ST_DATE
            Dim stTo As ST_DATE

            ' Otherwise the rows from day 1 to the last day of the previous month are summed, and
            ' carry-over = incoming (type 0) − outgoing (type 1), with no earlier carry-over
            ' added.
            arlistDenpyo = New ArrayList
            stFrom = prev
            stFrom.day = 1
            stTo = prev
            stTo.day = Cmn_GetMonthDays(prev)
            web_readDenpyoEx(stFrom, stTo, arlistDenpyo)

            yennyu = dt_getKei(arlistDenpyo, 0)
            yensyu = dt_getKei(arlistDenpyo, 1)
            txtZenkuri.Text = (yennyu - yensyu).ToString("#,##0")
        End If

        ' Totals are recalculated before the result is stored, so updateSyuushi writes the new
        ' carry-over along with fresh in and out figures.
        resetKei()
        updateSyuushi()
    End Sub

    Private Sub DB_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DB_ToolStripMenuItem.Click
        Dim f As New frmDB
        ' The dialog is modal, and the restart question appears only after it closes; answering No
        ' leaves the app running on the old settings.
        f.CreateDlg(Me)

        Dim r As MsgBoxResult

        r = MsgBox("変更後は、本ソフトを再起動してください。終了してよろしいですか?", MsgBoxStyle.YesNo, myName)
        If r <> MsgBoxResult.Yes Then Exit Sub
        End
    End Sub

    Private Sub user_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles user_ToolStripMenuItem.Click
        Dim f As New frmPerson

        f.CreateDlg(Me)

        resetPerson()
        ' Items.Clear resets the selection to -1, so setting index 0 always raises
        ' SelectedIndexChanged and reloads the first person's month.
        cboPerson.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds a yearly workbook with one row per entry and one column per month, copied from
    ''' tmplist1.xls into the user's Documents folder and then opened.
    ''' </summary>
    Private Sub list1_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles list1_ToolStripMenuItem.Click
        Dim arlistDenpyo As New ArrayList()
        Dim KamokuColl As ArrayList
        Dim k As ST_DENPYO
        Dim oExcel As Object
        Dim OSheet As Object
        Dim myYear As Integer
        Dim myRow As Integer
        Dim strName As String
        Dim oBook As Object
        Dim monthCols() As String
        Dim monthno As Integer
        Dim yen As Integer
        Dim oActiveBook As Object
        Dim std As ST_DATE
        Dim s As ST_SHIME

        dt_activate()

        Dim stFrom As ST_DATE = stdTarget
        stFrom.month = 1
        stFrom.day = 1

        Dim stTo As ST_DATE = stdTarget
        stTo.month = 12
        stTo.day = 31

        ' All rows from January 1 to December 31 of the target year are read into arlistDenpyo,
        ' which both the filter below and the monthly sums use.
        web_readDenpyoEx(stFrom, stTo, arlistDenpyo)

        ' 科目選択
        KamokuColl = New ArrayList()
        KamokuColl.Clear()
        Dim kk As ST_KAMOKU
        ' The first pass adds entries whose type is not 1 and the second those whose type is not
        ' 0, so type-0 rows come before type-1 rows. An entry with deleteflag 1 is kept only if
        ' some row in the year uses it.
        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 1 Then
                If stKamoku(i).deleteflag = 1 Then
                    ' 科目マスタは削除だが、データがある場合は残す
                    Dim flg As Boolean = False
                    For Each k In arlistDenpyo
                        If (stKamoku(i).id = k.kamoku) Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If Not flg Then Continue For
                End If
                kk = New ST_KAMOKU
                kk.copy(stKamoku(i))
                KamokuColl.Add(kk)
            End If
        Next
        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 0 Then
                If stKamoku(i).deleteflag = 1 Then
                    ' 科目マスタは削除だが、データがある場合は残す
                    Dim flg As Boolean = False
                    For Each k In arlistDenpyo
                        If (stKamoku(i).id = k.kamoku) Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If Not flg Then Continue For
                End If
                kk = New ST_KAMOKU
                kk.copy(stKamoku(i))
                KamokuColl.Add(kk)
            End If
        Next

        ' The output name holds the person's name and the year padded to four digits. FileCopy
        ' overwrites it from the template, and fails while the file is open elsewhere.
        strName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\家計簿月別収支一覧表_" & _
                stPerson(idxPerson).name & "_" & _
                stdTarget.year.ToString("0000") & ".xls"
        Try

            FileCopy(My.Application.Info.DirectoryPath & "\tmplist1.xls", strName)
        Catch ex As Exception
            MsgBox(strName & "を作成できません。編集中の場合は閉じてください。", MsgBoxStyle.Exclamation, myName)
            Exit Sub
        End Try


        ' Excel is late-bound through COM and runs hidden with alerts off, so SaveAs overwrites
        ' the copied file without asking.
        oExcel = VB.CreateObject("Excel.Application")
        oExcel.visible = False
        oExcel.displayalerts = False
        oBook = oExcel.Workbooks.Open(strName)
        oActiveBook = oExcel.activeworkbook
        OSheet = oActiveBook.Sheets("Sheet1")
        OSheet.Range("A1").Value = stdTarget.year.ToString & "年度月別収支一覧表"
        ' Rows start at 3. With 5 entries they fill rows 3–7, row 8 stays blank, and 前月繰越, 入金計,
        ' 出金計 and 収支 go in rows 9–12.
        myRow = 3

        For Each kk In KamokuColl
            OSheet.Range("A" & myRow.ToString).Value = kk.id.ToString
            OSheet.Range("B" & myRow.ToString).Value = kk.name
            If kk.type = 0 Then
                OSheet.Range("C" & myRow.ToString).Value = "入金"
            Else
                OSheet.Range("C" & myRow.ToString).Value = "出金"
            End If
            myRow += 1
        Next

        myRow += 1
        OSheet.Range("B" & myRow.ToString).Value = "前月繰越"
        myRow += 1
        OSheet.Range("B" & myRow.ToString).Value = "入金計"
        myRow += 1
        OSheet.Range("B" & myRow.ToString).Value = "出金計"
        myRow += 1
        OSheet.Range("B" & myRow.ToString).Value = "収支"
        myRow += 1

        ' Month n of the year goes to column monthCols(n − 1), so January is D and December is O;
        ' only the first 12 of the 32 letters are used.
        monthCols = New String(31) {"D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", _
            "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", "AA", "AB", "AC", "AD", "AE", "AF", "AG", "AH", "AI"}
        std = stdTarget
        std.month = 1
        For monthno = 0 To 11
            myYear = 0
            ' Each month restarts at row 3 and walks the same rows as the labels, so its figures
            ' line up with the entry names and the four summary labels.
            myRow = 3
            For Each kk In KamokuColl
                yen = dt_getKamokuKei(arlistDenpyo, std, kk.id)
                OSheet.Range(monthCols(monthno) & myRow.ToString).Value = yen.ToString("#,##0")
                myRow += 1
            Next

            ' The return value is not checked; s holds whatever web_readShime left in it for that
            ' month.
            web_readShime(std, s)

            myRow += 1
            OSheet.Range(monthCols(monthno) & myRow.ToString).Value = s.zenkuri.ToString("#,##0")
            myRow += 1
            OSheet.Range(monthCols(monthno) & myRow.ToString).Value = s.nyukin.ToString("#,##0")
            myRow += 1
            OSheet.Range(monthCols(monthno) & myRow.ToString).Value = s.syukkin.ToString("#,##0")
            myRow += 1
            OSheet.Range(monthCols(monthno) & myRow.ToString).Value = (s.zenkuri + s.nyukin - s.syukkin).ToString("#,##0")
            myRow += 1

            std.month += 1
        Next monthno


        ' The workbook is saved and Excel is quit before the finished file is opened with its
        ' associated program.
        oBook.SaveAs(strName)
        oBook.Close()
        oExcel.Application.Quit
        OSheet = Nothing
        oActiveBook = Nothing
        oBook = Nothing
        oExcel = Nothing

        Process.Start(strName)
    End Sub

    ''' <summary>
    ''' Builds a detail workbook for the target month from the rows in stDenpyo, copied from
    ''' tmplist2.xls, with one block per entry in the same type order and deleted-entry rule as the
    ''' yearly report.
    ''' </summary>
    Private Sub list2_ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles list2_ToolStripMenuItem.Click
        Dim i As Integer
        Dim j As Integer
        Dim flg As Boolean
        Dim myRow As Integer

        Dim oExcel As Object
        Dim OSheet As Object
        Dim oActiveBook As Object
        Dim strDay As String
        Dim strName As String
        Dim oBook As Object

        dt_activate()

        ' 科目選択
        Dim KamokuColl As New ArrayList()
        KamokuColl.Clear()
        Dim kk As ST_KAMOKU
        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 1 Then
                If stKamoku(i).deleteflag = 1 Then
                    ' 科目マスタは削除だが、データがある場合は残す
                    flg = False
                    For j = 0 To stDenpyos - 1
                        If (stKamoku(i).id = stDenpyo(j).kamoku) Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If Not flg Then Continue For
                End If
                kk = New ST_KAMOKU
                kk.copy(stKamoku(i))
                KamokuColl.Add(kk)
            End If
        Next
        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 0 Then
                If stKamoku(i).deleteflag = 1 Then
                    ' 科目マスタは削除だが、データがある場合は残す
                    flg = False
                    For j = 0 To stDenpyos - 1
                        If (stKamoku(i).id = stDenpyo(j).kamoku) Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If Not flg Then Continue For
                End If
                kk = New ST_KAMOKU
                kk.copy(stKamoku(i))
                KamokuColl.Add(kk)
            End If
        Next

        ' The name adds the two-digit month after the four-digit year, so each month gets its own
        ' file.
        strName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal) & "\家計簿明細表_" & _
                stPerson(idxPerson).name & "_" & _
                stdTarget.year.ToString("0000") & stdTarget.month.ToString("00") & ".xls"
        Try
            FileCopy(My.Application.Info.DirectoryPath & "\tmplist2.xls", strName)
        Catch ex As Exception
            MsgBox(strName & "を作成できません。編集中の場合は閉じてください。", MsgBoxStyle.Exclamation, myName)
            Exit Sub
        End Try

        oExcel = VB.CreateObject("Excel.Application")

        oExcel.visible = False
        oExcel.displayalerts = False
        oBook = oExcel.Workbooks.Open(strName)
        oActiveBook = oExcel.activeworkbook

        OSheet = oActiveBook.Sheets("Sheet1")
        OSheet.Range("A1").Value = stdTarget.year.ToString & "年" + stdTarget.month.ToString & "月明細表"
        myRow = 3
        For Each k As ST_KAMOKU In KamokuColl
            OSheet.Range("A" & myRow.ToString).Value = k.id.ToString
            OSheet.Range("B" & myRow.ToString).Value = k.name
            If k.type = 0 Then
                OSheet.Range("C" & myRow.ToString).Value = "入金"
            Else
                OSheet.Range("C" & myRow.ToString).Value = "出金"
            End If

            Dim bb As Boolean = False
            Dim total As Integer = 0
            ' Each matching row fills columns D–F on its own sheet row, starting on the entry's
            ' header row. For example, 2 rows from row 3 fill rows 3 and 4, and the total goes in
            ' G4.
            For i = 0 To stDenpyos - 1
                If stDenpyo(i).kamoku = k.id Then
                    strDay = Cmn_GetDateString("d(W)", stDenpyo(i).ymd)
                    OSheet.Range("D" & myRow.ToString).Value = strDay
                    OSheet.Range("E" & myRow.ToString).Value = stDenpyo(i).memo
                    OSheet.Range("F" & myRow.ToString).Value = stDenpyo(i).yen.ToString

                    total += stDenpyo(i).yen
                    myRow += 1
                    bb = True
                End If
            Next
            ' After the rows come one blank row, then the next entry. An entry with no rows still
            ' uses its header row plus the blank row.
            If bb Then
                OSheet.Range("G" & (myRow - 1).ToString).Value = total.ToString
            Else
                myRow += 1
            End If
            myRow += 1
        Next

        oBook.SaveAs(strName)
        oBook.Close()
        oExcel.Application.Quit()
        OSheet = Nothing
        oActiveBook = Nothing
        oBook = Nothing
        oExcel = Nothing

        Process.Start(strName)
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim s As ST_SHIME
        ' The stored record is created when missing so that frmSeikyu has a result for stdTarget
        ' to work with.
        If web_readShime(stdTarget, s) = 0 Then  ' データがない
            updateSyuushi()     ' 登録
            '   続行 
            web_readShime(stdTarget, s)
        End If

        Dim f As New frmSeikyu
        f.CreateDlg(Me)
    End Sub

    ''' <summary>
    ''' Combines n4bak with the typed amount using the pending operator, or returns the typed amount
    ''' when none is pending.
    ''' </summary>
    Private Function get4() As Integer
        Dim l As Integer = cmn_CInt(txtKingaku.Text)

        Select Case n4Btn
            Case 1
                Try
                    ' / gives a Double that is rounded back to Integer: 10 / 4 = 2.5 becomes 2,
                    ' and 7 / 2 = 3.5 becomes 4. Dividing by 0 gives infinity, the conversion
                    ' throws, and l keeps the typed amount.
                    l = n4bak / l
                Catch ex As Exception
                End Try
            Case 2
                Try
                    ' An overflowing Integer result throws and is caught, so the typed amount is
                    ' returned unchanged.
                    l = n4bak * l
                Catch ex As Exception
                End Try
            Case 3
                Try
                    l = n4bak - l
                Catch ex As Exception
                End Try
            Case 4
                Try
                    l = n4bak + l
                Catch ex As Exception
                End Try
        End Select
        Return l
    End Function

    ''' <summary>
    ''' btn 0 works as equals: it shows the result and clears the pending state. 1–4 fold the
    ''' current result into n4bak and wait for the next number, so "100 ×", 3, "＋" leaves n4bak at
    ''' 300 and the label "300 ＋".
    ''' </summary>
    Private Sub set4(ByVal btn As Integer)
        Dim l As Integer = cmn_CInt(txtKingaku.Text)

        Select Case btn
            Case 0
                txtKingaku.Text = get4().ToString
                lbl4.Text = ""
                n4bak = 0
                n4Btn = -1
            Case 1
                n4bak = get4()
                n4Btn = btn
                txtKingaku.Text = "0"
                lbl4.Text = n4bak.ToString("#,##0") & " ÷"
            Case 2
                n4bak = get4()
                n4Btn = btn
                txtKingaku.Text = "0"
                lbl4.Text = n4bak.ToString("#,##0") & " ×"
            Case 3
                n4bak = get4()
                n4Btn = btn
                txtKingaku.Text = "0"
                lbl4.Text = n4bak.ToString("#,##0") & " －"
            Case 4
                n4bak = get4()
                n4Btn = btn
                txtKingaku.Text = "0"
                lbl4.Text = n4bak.ToString("#,##0") & " ＋"
        End Select
    End Sub

    Private Sub reset4()
        n4bak = 0
        n4Btn = -1
        lbl4.Text = ""
    End Sub

    Private Sub control4btn(ByVal btn As Integer)
        n4Btn = btn
    End Sub

    Private Sub btn4waru_Click(sender As System.Object, e As System.EventArgs) Handles btn4waru.Click
        set4(1)
    End Sub

    Private Sub btn4kakeru_Click(sender As System.Object, e As System.EventArgs) Handles btn4kakeru.Click
        set4(2)
    End Sub

    Private Sub btn4hiku_Click(sender As System.Object, e As System.EventArgs) Handles btn4hiku.Click
        set4(3)
    End Sub

    Private Sub btn4tasu_Click(sender As System.Object, e As System.EventArgs) Handles btn4tasu.Click
        set4(4)
    End Sub

    Private Sub Button17_Click(sender As System.Object, e As System.EventArgs) Handles Button17.Click
        set4(0)
    End Sub

    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click
        Dim zeinuki As Integer
        Dim zeigaku As Integer

        ' Any pending calculator operation is applied first, so the conversion works on the shown
        ' result; zero or negative amounts are left unchanged.
        set4(0)
        Dim a As Integer = cmn_CInt(txtKingaku.Text)
        If a <= 0 Then Exit Sub

        ' The returned value replaces the amount. The values written to zeigaku and zeinuki are
        ' not used.
        a = Cmn_GetZeikomi(C_TAX_OUT, 8, a, zeigaku, zeinuki)

        txtKingaku.Text = a.ToString
    End Sub
End Class
