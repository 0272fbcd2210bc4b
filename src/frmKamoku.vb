''' <summary>
''' Edits the account items held in stKamoku/stKamokus through a modal dialog. resetListbox puts an
''' "追加" row first, so list row n maps to stKamoku(n-1). Selecting a row stores it in idxNow and
''' fills the fields, and btnToroku and btnDel act on idxNow. Each save or delete goes through
''' dt_writeKamoku and then rebuilds the list, which moves the selection back to the add row.
''' </summary>
Public Class frmKamoku

    ''' <summary>
    ''' List row of the current selection: 0 means add mode, otherwise the record is stKamoku(idxNow
    ''' - 1).
    ''' </summary>
    Private idxNow As Integer = 0

    Private Sub resetListbox()

        Dim i As Integer
        Dim strBuf As String

        ListBox1.Items.Clear()
        ListBox1.Items.Add("追加")

        For i = 0 To stKamokus - 1

            If stKamoku(i).deleteflag = 1 Then
                strBuf = "削 "
            Else
                strBuf = ""
            End If

            If stKamoku(i).type = 0 Then
                strBuf = strBuf + "【入】"
            Else
                strBuf = strBuf + "【出】"
            End If

            ' For example, a flagged type-0 item with id 12 shows as "削 【入】0012 " followed by its
            ' name.
            strBuf = strBuf + stKamoku(i).id.ToString("0000") + " " + stKamoku(i).name

            ListBox1.Items.Add(strBuf)

        Next i

        ' Selecting row 0 raises SelectedIndexChanged, which clears the fields into add mode.
        ListBox1.SelectedIndex = 0

    End Sub


    Private Sub frmKamoku_Load(sender As Object, e As EventArgs) Handles Me.Load

        resetListbox()

    End Sub

    Public Function CreateDlg(ByVal frm As Form) As Integer
        ' ダイアログ表示
        Me.ShowDialog(frm)
        ' The form is disposed once the dialog closes, so an instance can be shown only once, and
        ' the result is always 0.
        Me.Dispose()

        Return 0
    End Function

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub


    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim idx As Integer
        idx = ListBox1.SelectedIndex
        idxNow = idx

        ' The list holds stKamokus + 1 rows, so valid rows are 0 to stKamokus, and the index is -1
        ' while the list is cleared.
        If idx < 0 Or idx > stKamokus Then Exit Sub
        If idx = 0 Then
            '追加モード
            TextBox1.Text = ""
            txtKamoku.Text = ""
            btnDel.Enabled = False
            btnToroku.Enabled = True
            btnToroku.Text = "追加"
            RadioButton1.Checked = True

            Exit Sub
        End If

        idx = idx - 1

        TextBox1.Text = stKamoku(idx).id.ToString
        txtKamoku.Text = stKamoku(idx).name


        btnDel.Enabled = True
        btnToroku.Enabled = True
        btnToroku.Text = "変更"
        If stKamoku(idx).type = 0 Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If

    End Sub

    Private Sub btnToroku_Click(sender As Object, e As EventArgs) Handles btnToroku.Click
        Dim idx As Integer
        Dim i As Integer
        Dim st As ST_KAMOKU

        st.init()
        st.id = cmn_CInt(TextBox1.Text)
        st.name = cmn_SanitizeSQL(txtKamoku.Text)
        ' RadioButton1 gives type 1, matching the selection handler, which checks RadioButton2 for
        ' type 0.
        If RadioButton1.Checked Then
            st.type = 1
        End If

        If st.id = 0 Then
            MsgBox("科目CDを設定してください。")
            Exit Sub
        End If

        If st.name.Length = 0 Then
            MsgBox("科目名称を設定してください。")
            Exit Sub
        End If

        If idxNow = 0 Then
            '追加モード

            For i = 0 To stKamokus - 1
                If stKamoku(i).id = st.id Then
                    MsgBox("科目CDは既に登録済みです。別なコードを設定してください。")
                    Exit Sub
                End If
            Next i

            If MsgBox("追加します。よろしいですか?", vbYesNo, myName) <> vbYes Then
                Exit Sub
            End If

            dt_writeKamoku(st, 0)
        Else

            idx = idxNow - 1
            ' The edited record itself is skipped, so saving it under its own code is allowed.
            For i = 0 To stKamokus - 1
                If i <> idx Then
                    If stKamoku(i).id = st.id Then
                        MsgBox("科目CDは既に登録済みです。別なコードを設定してください。")
                        Exit Sub
                    End If
                End If
            Next i


            If stKamoku(idx).id <> st.id Then

                ' If the code changes, existing slips are moved to the new code before the item is
                ' written, and answering No cancels the whole save.
                If MsgBoxResult.Yes <> MsgBox("科目CDが変更されています。既存伝票データ内の科目CDも書き換えます。", vbYesNo, myName) Then
                    Exit Sub
                End If
                dt_changeDenpyoKamoku(stKamoku(idx).id, st.id)
            End If

            ' The delete flag is kept, so editing does not undelete an item.
            st.deleteflag = stKamoku(idx).deleteflag
            ' The record's old id is passed here, while adding passes 0.
            dt_writeKamoku(st, stKamoku(idx).id)

        End If


        resetListbox()


    End Sub

    Private Sub btnDel_Click(sender As Object, e As EventArgs) Handles btnDel.Click
        Dim idx As Integer

        If MsgBoxResult.Yes = MsgBox("削除します。よろしいですか？", vbYesNo, myName) Then
            idx = idxNow - 1

            ' Deleting only sets the flag, so the item stays listed with a "削 " prefix.
            stKamoku(idx).deleteflag = 1
            dt_writeKamoku(stKamoku(idx), stKamoku(idx).id)
            resetListbox()
        End If

    End Sub

End Class
