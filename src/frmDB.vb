''' <summary>
''' Dialog for the MariaDB connection settings held in the data module. Loading fills the text boxes
''' from them, and the register button copies the boxes back and saves each value to the DB section
''' of evdavo.ini before closing. CreateDlg shows the dialog modally over the given form, disposes
''' it afterwards and always returns 0.
''' </summary>
Public Class frmDB

    Private Sub frmDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtServer.Text = dbServer
        txtPort.Text = dbPort
        txtDatabase.Text = dbDatabase
        txtUser.Text = dbUser
        txtPassword.Text = dbPassword
    End Sub

    Public Function CreateDlg(ByVal frm As Form) As Integer
        Me.ShowDialog(frm)
        Me.Dispose()

        Return 0
    End Function

    ' The saved settings are used from the next connection on.
    Private Sub btnToroku_Click(sender As Object, e As EventArgs) Handles btnToroku.Click
        dbServer = txtServer.Text
        dbPort = txtPort.Text
        dbDatabase = txtDatabase.Text
        dbUser = txtUser.Text
        dbPassword = txtPassword.Text
        iniWrite("DB", "server", dbServer)
        iniWrite("DB", "port", dbPort)
        iniWrite("DB", "database", dbDatabase)
        iniWrite("DB", "user", dbUser)
        iniWrite("DB", "password", dbPassword)
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

End Class
