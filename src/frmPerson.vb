''' <summary>
''' A modal dialog that manages the shared stPerson array, whose first stPersons entries are shown
''' after a fixed "追加" entry at list position 0. Choosing an entry stores its position in idxNow,
''' which the register and delete buttons use, minus one, as the index into stPerson. Every change
''' is saved through dt_writePerson, and the list is rebuilt afterwards. Deleting only sets
''' deleteflag, so the record stays in the array.
''' </summary>
Public Class frmPerson
    Private Sub resetListbox()
        Me.ListBox1.Items.Clear()
        Me.ListBox1.Items.Add("追加")
        For idx As Integer = 0 To stPersons - 1
            Me.ListBox1.Items.Add(stPerson(idx).name)
        Next
        ' Selecting position 0 raises SelectedIndexChanged, which clears the name box and puts the
        ' buttons back into add mode.
        Me.ListBox1.SelectedIndex = 0
    End Sub
    Private Sub frmPerson_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        resetListbox()
    End Sub
    Public Function CreateDlg(ByVal frm As System.Windows.Forms.Form) As Integer
        Me.ShowDialog(frm)

        ' The form is disposed once the modal dialog returns, so it cannot be shown again, and the
        ' function always returns 0.
        Me.Dispose()

        Return (0)
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim index As Integer = Me.ListBox1.SelectedIndex
        ' idxNow is stored before the range check, so a position of -1 (no selection) is kept, and
        ' btnDel_Click then exits on its own range check.
        idxNow = index
        If index < 0 Or index > stPersons Then
            Exit Sub
        End If
        If index = 0 Then
            Me.txtName.Text = ""
            Me.btnToroku.Enabled = True
            Me.btnToroku.Text = "追加"
            Me.btnDel.Enabled = False
        Else
            ' Position 2 maps to stPerson(1) because the add entry takes position 0.
            index -= 1
            Me.txtName.Text = stPerson(index).name
            Me.btnToroku.Enabled = True
            Me.btnToroku.Text = "変更"
            Me.btnDel.Enabled = True
        End If

    End Sub
    Dim idxNow As Integer = 0
    Private Sub btnToroku_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToroku.Click
        Dim stX As ST_PERSON
        stX.init()
        stX.name = cmn_SanitizeSQL(Me.txtName.Text)

        If stX.name.Length = 0 Then
            MsgBox("氏名を入力してください。", MsgBoxStyle.OkOnly, myName)
            Exit Sub
        End If
        If idxNow = 0 Then
            Dim msg As Microsoft.VisualBasic.MsgBoxResult = MsgBox("追加します。よろしいですか?", MsgBoxStyle.YesNo, myName)
            If Microsoft.VisualBasic.MsgBoxResult.Yes <> msg Then
                Exit Sub
            End If
            dt_writePerson(stX)
        Else
            Dim idx As Integer = idxNow - 1
            stX.copy(stPerson(idx))
            ' The name is assigned again after the copy, so the edited text is the name that gets
            ' written.
            stX.name = cmn_SanitizeSQL(Me.txtName.Text)
            dt_writePerson(stX)
        End If
        resetListbox()
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim idx As Integer = idxNow - 1
        Dim ii As Integer
        Dim enabledCount As Integer = 0

        If idx < 0 Or idx >= stPersons Then
            Exit Sub
        End If

        '全員の削除を防ぐ
        For ii = 0 To stPersons - 1
            If idx <> ii Then
                If stPerson(ii).deleteflag = 0 Then
                    enabledCount += 1
                End If
            End If
        Next

        If enabledCount = 0 Then
            MsgBox("１名以上登録する必要があります。", MsgBoxStyle.OkOnly, myName)
            Exit Sub
        End If
        Dim msg As Microsoft.VisualBasic.MsgBoxResult = MsgBox("削除します。よろしいですか?", MsgBoxStyle.YesNo, myName)


        If msg = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            ' The record stays in stPerson with its flag set, and the rebuilt list still shows it.
            stPerson(idx).deleteflag = 1
            dt_writePerson(stPerson(idx))
            resetListbox()
        End If
    End Sub
End Class
