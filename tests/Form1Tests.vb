Public Class Form1Tests
    <Fact>
    Public Sub StartShowsFirstPersonAndThisMonth()
        ResetDb()
        Run(Sub()
                Dim f As Form1 = Start()
                Assert.Equal("本人", f.cboPerson.Text)
                Assert.Equal("家計簿サーバー [本人]  " & Now.Year & "年" & Now.Month & "月分", f.Text)
                Assert.Contains("本ソフトはシェアウェアです。", Texts(0))
            End Sub)
    End Sub
End Class
