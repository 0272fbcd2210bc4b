Imports MySqlConnector

''' <summary>
''' Runs a test body on its own STA thread as the program would, against the evdavo_test
''' database. Two WinForms timers stand in for the user: one answers each MsgBox (Yes unless
''' Answers says otherwise) and records its text, the other hands the open dialog to the next
''' action in Dialogs.
''' </summary>
Module Ui
    Public Texts As New List(Of String)
    Public Answers As New Queue(Of DialogResult)
    Public Dialogs As New Queue(Of Action(Of Form))
    Private dialogError As Exception
    Public Const Conn As String = "Server=localhost;Database=evdavo_test;User ID=evdavo;Password=evdavo"

    Public Function Dir() As String
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function

    Public Sub Run(ByVal body As Action)
        Dim err As Exception = Nothing
        Texts.Clear()
        Answers.Clear()
        dialogError = Nothing
        Dim t As New Threading.Thread(
            Sub()
                Dim boxes As New Timer With {.Interval = 30}
                Dim dlgs As New Timer With {.Interval = 30}
                AddHandler boxes.Tick, AddressOf AnswerBox
                AddHandler dlgs.Tick, AddressOf RunDialog
                boxes.Start()
                dlgs.Start()
                Try
                    body()
                Catch ex As Exception
                    err = ex
                End Try
                err = If(dialogError, err)
                boxes.Dispose()
                dlgs.Dispose()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    f.Dispose()
                Next
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        Dialogs.Clear()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Private Function Top() As Form
        If Application.OpenForms.Count = 0 Then Return Nothing
        Return Application.OpenForms(Application.OpenForms.Count - 1)
    End Function

    Private Sub AnswerBox(sender As Object, e As EventArgs)
        Dim f As Form = Top()
        If f Is Nothing OrElse f.GetType().Name <> "MessageBoxForm" Then Exit Sub
        Texts.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
        f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Yes)
    End Sub

    Private Sub RunDialog(sender As Object, e As EventArgs)
        Dim f As Form = Top()
        If f Is Nothing OrElse Not f.Modal OrElse f.GetType().Name = "MessageBoxForm" OrElse Dialogs.Count = 0 Then Exit Sub
        Dim t As Timer = sender
        t.Stop()
        Try
            Dialogs.Dequeue()(f)
        Catch ex As Exception
            dialogError = ex
            f.Close()
        End Try
        t.Start()
    End Sub

    ''' <summary>
    ''' Gives the database the tables of src/evdavo.sql and nothing else, and points the
    ''' program's settings at it.
    ''' </summary>
    Public Sub ResetDb(Optional ByVal sql As String = "")
        Using cn As New MySqlConnection(Conn)
            cn.Open()
            Dim cmd As New MySqlCommand("DROP TABLE IF EXISTS person, kamoku, denpyo, shime, tekiyosub;" &
                                        IO.File.ReadAllText(IO.Path.Combine(Dir(), "evdavo.sql")) & sql, cn)
            cmd.ExecuteNonQuery()
        End Using
        IO.File.WriteAllText(IO.Path.Combine(Dir(), "evdavo.ini"), "[DB]" & vbCrLf & "database=evdavo_test" & vbCrLf)
    End Sub

    Public Function Scalar(ByVal sql As String) As Object
        Using cn As New MySqlConnection(Conn)
            cn.Open()
            Return New MySqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Starts the main window as the program does and waits until Shown has run.
    ''' </summary>
    Public Function Start() As Form1
        Dim f As New Form1
        f.Show()
        For i As Integer = 1 To 20
            Application.DoEvents()
        Next
        Return f
    End Function

    Public Sub Click(ByVal b As Button)
        b.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The date of day d in the month that lies back months before this one, as SQL text.
    ''' </summary>
    Public Function D(ByVal back As Integer, ByVal day As Integer) As String
        Return New Date(Now.Year, Now.Month, day).AddMonths(-back).ToString("yyyy-MM-dd")
    End Function
End Module
