''' <summary>
''' Modal dialog that shows the program name with the assembly version on the next line; CreateDlg
''' shows it over a form, disposes it and returns 0.
''' </summary>
Public Class frmVersion

    Private Sub frmVersion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersion.Text = myName & vbCrLf & "バージョン " & My.Application.Info.Version.ToString
    End Sub

    Public Function CreateDlg(ByVal frm As Form) As Integer
        Me.ShowDialog(frm)
        Me.Dispose()

        Return 0
    End Function

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

End Class
