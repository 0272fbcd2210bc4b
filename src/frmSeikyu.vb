''' <summary>
''' Builds a monthly invoice workbook for the person at idxPerson and the month in stdTarget, both
''' read from shared values. On load the form shows that month and name and takes its issue date
''' from Cmn_GetDate, and CreateDlg shows it modally. The register button reads entries, orders the
''' categories, copies an Excel template to the user's Documents folder and fills its named ranges
''' through late-bound Excel automation. Sheet1 gets names, dates, category subtotals and balance
''' figures, and Sheet2 onward get the itemised lines, continued from sheet to sheet. The saved
''' workbook is then opened with its associated program.
''' </summary>
Public Class frmSeikyu

    Private idxNow As Integer = 0

    'ロードイベント
    Private Sub frmSeikyu_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The heading joins the target month in the "Gn" era format with the selected person's
        ' name.
        lblName.Text = Cmn_GetDateString("Gn年m月分 ", stdTarget) & stPerson(idxPerson).name

        Dim stim As ST_DATE '請求書発効日設定
        Call Cmn_GetDate(stim)
        ' The picker starts at the date from Cmn_GetDate, and its value becomes the issue date
        ' written to the sheet.
        DateTimePicker1.Value = Cmn_STDATEtoDATE(stim)

    End Sub

    'モーダルでの生成
    Function CreateDlg(frm As Form) As Integer

        ' ShowDialog blocks until the form closes, and the form is disposed right after, so one
        ' instance serves one call.
        Me.ShowDialog(frm)
        Me.Dispose()

    End Function

    'キャンセルする
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub


    Private Sub setMacro()

    End Sub


    Private Sub btnToroku_Click(sender As Object, e As EventArgs) Handles btnToroku.Click

        Dim stim As ST_DATE '請求書発効日設定
        Call dt_activate()
        Call Cmn_DATEtoSTDATE(stim, DateTimePicker1.Value)

        '全伝票
        Dim arlistDenpyo As New ArrayList
        '対象科目
        Dim arlistKamoku As ArrayList
        '明細の金額
        Dim arlistKingaku As ArrayList
        '科目計
        Dim arlistSyokei As ArrayList
        '明細の内容
        Dim arlistNaiyou As ArrayList
        Dim i As Integer
        Dim moto As Integer
        Dim motoSub As Integer
        Dim Rng As Object
        Dim temp As Integer
        Dim temp2 As String
        Dim strTemplate As String
        Dim sheetNo As Integer
        Dim strName As String

        Dim oBook As Object

        '全伝票を読み込む
        Dim stFrom As ST_DATE = stdTarget
        ' Entries are read from 1 January of the target year to the last day of the target month,
        ' so the deleted-category check below looks at year-to-date entries.
        stFrom.month = 1
        stFrom.day = 1
        Dim stTo As ST_DATE = stdTarget
        stTo.day = Cmn_GetMonthDays(stdTarget)
        Call web_readDenpyoEx(stFrom, stTo, arlistDenpyo)

        '科目別集計
        arlistKamoku = New ArrayList
        arlistKamoku.Clear()
        Dim stm As ST_KAMOKU '作業用科目
        ' The first pass takes categories whose type is not 0 and the second takes those whose
        ' type is not 1, so type-1 categories come before type-0 ones in arlistKamoku.
        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 0 Then
                ' A deleted category is kept only if at least one loaded entry still refers to it,
                ' otherwise the GoTo skips it.
                If stKamoku(i).deleteflag = 1 Then  '項目削除済み
                    Dim flg As Boolean = False
                    '該当伝票はあるかを調べる
                    For Each std As ST_DENPYO In arlistDenpyo
                        If stKamoku(i).id = std.kamoku Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If flg = False Then GoTo loop_end
                End If
                stm = New ST_KAMOKU
                stm.copy(stKamoku(i))
                arlistKamoku.Add(stm)
            End If
loop_end:
        Next

        For i = 0 To stKamokus - 1
            If stKamoku(i).type <> 1 Then
                If stKamoku(i).deleteflag = 1 Then  '項目削除済み
                    Dim flg As Boolean = False
                    '該当伝票はあるかを調べる
                    For Each std As ST_DENPYO In arlistDenpyo
                        If stKamoku(i).id = std.kamoku Then
                            flg = True
                            Exit For
                        End If
                    Next
                    If flg = False Then GoTo loop_end2
                End If
                stm = New ST_KAMOKU
                stm.copy(stKamoku(i))
                arlistKamoku.Add(stm)
            End If
loop_end2:
        Next

        strTemplate = ""
        ' A workbook named after the person in the program folder overrides the shared
        ' seikyusyo.xls template.
        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & stPerson(idxPerson).name & ".xls") = True Then
            strTemplate = My.Application.Info.DirectoryPath & "\" & stPerson(idxPerson).name & ".xls"
        Else
            strTemplate = My.Application.Info.DirectoryPath & "\seikyusyo.xls"
        End If
        ' The output name holds the target year, month and person, so running again for the same
        ' month overwrites the same file.
        strName = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & stdTarget.year & "年" & stdTarget.month & "月分請求書_" & stPerson(idxPerson).name & ".xls"
        Try
            ' FileCopy fails if the target is open in Excel or the template is missing, and then
            ' nothing further is done.
            FileCopy(strTemplate, strName)
        Catch ex As Exception
            MsgBox(strName & "を作成できません。編集中の場合は閉じてください。" & vbCrLf & "または、" & strTemplate & "を確認してください。", MsgBoxStyle.Exclamation, myName)
            Exit Sub
        End Try

        Dim oExcel As Object
        ' Excel is late-bound through CreateObject, so every member call on these Object variables
        ' is resolved at run time.
        oExcel = CreateObject("Excel.Application")
        oExcel.visible = False
        ' Suppressing alerts lets SaveAs overwrite strName without a prompt.
        oExcel.displayalerts = False
        oBook = oExcel.Workbooks.Open(strName)

        Dim oActiveBook As Object
        oActiveBook = oExcel.activeworkbook
        Dim OSheet As Object
        OSheet = oActiveBook.Sheets("Sheet1")

        '氏名の矯正
        Try
            ' Each named-range write has its own Try with an empty Catch, so a template without
            ' that name skips the field and the rest is still filled.
            OSheet.Range("name").Value = stPerson(idxPerson).name
        Catch ex As Exception

        End Try
        '発行日の矯正
        Try
            ' The "gmd" and "ymd" fields take the picker's issue date, while "gm" and "ym" below
            ' take the target month.
            OSheet.Range("gmd").Value = Cmn_GetDateString("Gn年m月d日", stim)
        Catch ex As Exception

        End Try
        Try
            OSheet.Range("ymd").Value = Cmn_GetDateString("y年m月d日", stim)
        Catch ex As Exception

        End Try
        Try
            OSheet.Range("gm").Value = Cmn_GetDateString("Gn年m月", stdTarget)
        Catch ex As Exception

        End Try
        Try
            OSheet.Range("ym").Value = Cmn_GetDateString("y年m月", stdTarget)
        Catch ex As Exception

        End Try

        moto = 0
        arlistSyokei = New ArrayList
        arlistSyokei.Clear()
        Try
            ' Each "kamokus" cell takes the next category whose month total is nonzero, so
            ' zero-total categories leave no gap. arlistSyokei keeps the totals in the same order
            ' for "syokeis". When categories run out, loop_end3 leaves both loops.
            For Each Rng In OSheet.Range("kamokus")
                Do
                    If arlistKamoku.Count <= moto Then
                        GoTo loop_end3
                    End If
                    stm = CType(arlistKamoku(moto), ST_KAMOKU)
                    temp = dt_getKamokuKei(arlistDenpyo, stdTarget, stm.id)
                    If temp <> 0 Then Exit Do
                    moto += 1
                Loop
                Rng.Value = stm.name
                arlistSyokei.Add(temp)
                moto += 1
            Next
        Catch ex As Exception

        End Try
loop_end3:
        Try
            moto = 0
            For Each Rng In OSheet.Range("syokeis")
                If arlistSyokei.Count <= moto Then
                    GoTo loop_end4
                End If
                ' The ArrayList item is converted to Integer on assignment and then written with
                ' thousands separators.
                temp = arlistSyokei(moto)
                Rng.Value = temp.ToString("#,##0")
                moto += 1
            Next
        Catch ex As Exception

        End Try
loop_end4:

        '請求書（今月使用分）の集計
        Dim stShime As ST_SHIME
        Call web_readShime(stdTarget, stShime)
        ' A positive difference gets a ▲ prefix: nyukin 8000 and syukkin 5000 give "▲3,000", while
        ' nyukin 5000 and syukkin 8000 give "3,000".
        temp = stShime.nyukin - stShime.syukkin
        temp2 = ""
        If temp > 0 Then
            temp2 = "▲" & Math.Abs(temp).ToString("#,##0")
        Else
            temp2 = Math.Abs(temp).ToString("#,##0")
        End If
        Try
            OSheet.Range("goukei").Value = temp2
        Catch ex As Exception

        End Try


        '前繰りが０でなければ計上する
        If stShime.zenkuri > 0 Then
            ' The carried-over amount follows the same sign rule, with the ▲ prefix for values
            ' above zero.
            temp2 = "▲" & Math.Abs(stShime.zenkuri).ToString("#,##0")
        Else
            temp2 = Math.Abs(stShime.zenkuri).ToString("#,##0")
        End If
        Try
            OSheet.Range("kurikoshi").Value = temp2
        Catch ex As Exception

        End Try

        ' The billed amount adds the carry-over: zenkuri 1000, nyukin 0 and syukkin 4000 give
        ' -3000, shown as "3,000".
        temp = stShime.zenkuri + stShime.nyukin - stShime.syukkin
        If temp > 0 Then
            temp2 = "▲" & Math.Abs(temp).ToString("#,##0")
        Else
            temp2 = Math.Abs(temp).ToString("#,##0")
        End If
        Try
            OSheet.Range("seikyuugaku").Value = temp2
        Catch ex As Exception

        End Try

        arlistNaiyou = New ArrayList
        arlistNaiyou.Clear()
        arlistKingaku = New ArrayList
        arlistKingaku.Clear()
        Dim stk As ST_KAMOKU
        Dim kei As Boolean

        ' The itemised list reads stDenpyo, not arlistDenpyo. Each category with entries adds a
        ' header row with a blank amount, so arlistNaiyou and arlistKingaku always have equal
        ' counts.
        For Each stk In arlistKamoku
            kei = False
            ' kei makes the category name header go in once, before the first entry of that
            ' category.
            For i = 0 To stDenpyos - 1
                If stDenpyo(i).kamoku = stk.id Then
                    If kei = False Then
                        arlistNaiyou.Add(stk.name)
                        arlistKingaku.Add("")

                        kei = True
                    End If
                    arlistNaiyou.Add(Cmn_GetDateString("　m/D ", stDenpyo(i).ymd) & stDenpyo(i).memo)
                    arlistKingaku.Add(stDenpyo(i).yen.ToString("#,##0"))
                End If
            Next
        Next

        ' Detail sheets are filled from Sheet2 upward until a sheet name is not found or the item
        ' list runs out.
        sheetNo = 2
        moto = 0
        Do
            Try
                OSheet = oActiveBook.Sheets("Sheet" & sheetNo.ToString)
            Catch ex As Exception
                Exit Do
            End Try
            '氏名の矯正
            Try
                OSheet.Range("name").Value = stPerson(idxPerson).name
            Catch ex As Exception

            End Try

            Try
                OSheet.Range("gm").Value = Cmn_GetDateString("Gn年m月", stdTarget)
            Catch ex As Exception

            End Try
            Try
                OSheet.Range("ym").Value = Cmn_GetDateString("y年m月", stdTarget)
            Catch ex As Exception

            End Try


            ' Both columns start from the same index, so each description stays on the same row as
            ' its amount.
            motoSub = moto
            Try
                For Each Rng In OSheet.Range("mnaiyou")
                    If arlistNaiyou.Count <= motoSub Then
                        GoTo loop_end5
                    End If
                    Rng.Value = arlistNaiyou(motoSub)
                    motoSub += 1
                Next
            Catch ex As Exception

            End Try
loop_end5:
            motoSub = moto
            Try
                ' Running out of items here jumps to loop_end6, which leaves the sheet loop as
                ' well.
                For Each Rng In OSheet.Range("mkingaku")
                    If arlistKingaku.Count <= motoSub Then
                        GoTo loop_end6
                    End If
                    Rng.Value = arlistKingaku(motoSub)
                    motoSub += 1
                Next
            Catch ex As Exception

            End Try
            sheetNo += 1
            ' The next sheet continues from where this sheet's mkingaku cells stopped: with 20
            ' cells on Sheet2 and 30 items, Sheet3 starts at item 20.
            moto = motoSub
        Loop
loop_end6:

        ' With alerts off, SaveAs writes over the copied file without a prompt, and Quit then ends
        ' the hidden Excel instance.
        oBook.SaveAs(strName)

        oBook.Close()
        oExcel.Application.Quit()

        OSheet = Nothing
        oActiveBook = Nothing
        oBook = Nothing
        oExcel = Nothing

        ' The finished workbook is opened with the program associated with .xls files.
        System.Diagnostics.Process.Start(strName)

    End Sub

End Class
