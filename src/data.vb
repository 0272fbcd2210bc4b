Imports MySqlConnector

''' <summary>
''' The account book's data layer. The web_ functions read and write MariaDB, and the dt_
''' functions work on the arrays in memory. The arrays are read again after each write, so they
''' hold what the database holds now.
''' </summary>
Module data
    <Serializable()> Public Structure ST_PERSON
        Dim id As Integer
        Dim name As String
        Dim deleteflag As Integer

        Public Sub init()
            id = 0
            name = ""
            deleteflag = 0
        End Sub

        Public Sub copy(ByVal st As ST_PERSON)
            id = st.id
            name = st.name
            deleteflag = st.deleteflag
        End Sub
    End Structure

    ''' <summary>
    ''' type 0 is income, 1 is expense.
    ''' </summary>
    <Serializable()> Public Structure ST_KAMOKU
        Dim id As Integer
        Dim name As String
        Dim type As Integer
        Dim deleteflag As Integer

        Public Sub init()
            id = 0
            name = ""
            type = 0
            deleteflag = 0
        End Sub

        Public Sub copy(ByVal st As ST_KAMOKU)
            id = st.id
            name = st.name
            type = st.type
            deleteflag = st.deleteflag
        End Sub
    End Structure

    <Serializable()> Public Structure ST_DENPYO
        Dim id As Integer
        Dim kamoku As Integer
        Dim type As Integer
        Dim yen As Integer
        Dim ymd As ST_DATE
        Dim memo As String

        Public Sub init()
            id = 0
            kamoku = 0
            type = 0
            yen = 0
            ymd.init()
            memo = ""
        End Sub
    End Structure

    <Serializable()> Public Structure ST_TEKIYOSUB
        Dim kamoku As Integer
        Dim memo As String
    End Structure

    <Serializable()> Public Structure ST_SHIME
        Dim ymd As ST_DATE
        Dim zenkuri As Integer
        Dim nyukin As Integer
        Dim syukkin As Integer
    End Structure

    Public myName As String = "家計簿サーバー"
    Public stdTarget As ST_DATE
    Public idxPerson As Integer = 0

    Public stPerson(0) As ST_PERSON
    Public stPersons As Integer
    Public stKamoku(0) As ST_KAMOKU
    Public stKamokus As Integer
    Public stKamokuOut(0) As ST_KAMOKU
    Public stKamokuOuts As Integer
    Public stKamokuIn(0) As ST_KAMOKU
    Public stKamokuIns As Integer
    Public stDenpyo(0) As ST_DENPYO
    Public stDenpyos As Integer
    Public stShime As ST_SHIME
    Dim stTekiyoSub As New List(Of ST_TEKIYOSUB)

    Public dbServer As String
    Public dbPort As String
    Public dbDatabase As String
    Public dbUser As String
    Public dbPassword As String

    '---------------------------------------------------------------- 設定ファイル evdavo.ini

    Private Function iniPath() As String
        Return IO.Path.Combine(My.Application.Info.DirectoryPath, "evdavo.ini")
    End Function

    Public Function iniRead(ByVal section As String, ByVal key As String, ByVal def As String) As String
        Dim sec As String = ""
        If Not IO.File.Exists(iniPath()) Then Return def
        For Each line As String In IO.File.ReadAllLines(iniPath())
            If line.StartsWith("[") Then
                sec = line
            ElseIf sec = "[" & section & "]" AndAlso line.StartsWith(key & "=") Then
                Return line.Substring(key.Length + 1)
            End If
        Next
        Return def
    End Function

    ''' <summary>
    ''' Replaces the line with the same key, or adds it at the end of its section. A missing section
    ''' is created at the end of the file.
    ''' </summary>
    Public Sub iniWrite(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim lines As New List(Of String)
        If IO.File.Exists(iniPath()) Then lines.AddRange(IO.File.ReadAllLines(iniPath()))
        Dim i As Integer = lines.IndexOf("[" & section & "]")
        If i < 0 Then
            lines.Add("[" & section & "]")
            i = lines.Count - 1
        End If
        i += 1
        Do While i < lines.Count AndAlso Not lines(i).StartsWith("[")
            If lines(i).StartsWith(key & "=") Then
                lines.RemoveAt(i)
                Exit Do
            End If
            i += 1
        Loop
        lines.Insert(i, key & "=" & value)
        IO.File.WriteAllLines(iniPath(), lines)
    End Sub

    Public Sub dt_readDBIni()
        dbServer = iniRead("DB", "server", "localhost")
        dbPort = iniRead("DB", "port", "3306")
        dbDatabase = iniRead("DB", "database", "evdavo")
        dbUser = iniRead("DB", "user", "evdavo")
        dbPassword = iniRead("DB", "password", "evdavo")
    End Sub

    ''' <summary>
    ''' A [TAB] key is the list's prefix and the column number: Out0, In1, Den2 and so on.
    ''' </summary>
    Private Function tabColumns(ByVal colOut() As Integer, ByVal colIn() As Integer, ByVal colDen() As Integer) As Dictionary(Of String, Integer())
        Return New Dictionary(Of String, Integer()) From {{"Out", colOut}, {"In", colIn}, {"Den", colDen}}
    End Function

    Public Sub dt_readINITab(ByVal colOut() As Integer, ByVal colIn() As Integer, ByVal colDen() As Integer)
        For Each w As KeyValuePair(Of String, Integer()) In tabColumns(colOut, colIn, colDen)
            For i As Integer = 0 To w.Value.Length - 1
                w.Value(i) = cmn_CInt(iniRead("TAB", w.Key & i, w.Value(i).ToString))
            Next
        Next
    End Sub

    Public Sub dt_writeINITabWidth(ByVal colOut() As Integer, ByVal colIn() As Integer, ByVal colDen() As Integer)
        For Each w As KeyValuePair(Of String, Integer()) In tabColumns(colOut, colIn, colDen)
            For i As Integer = 0 To w.Value.Length - 1
                iniWrite("TAB", w.Key & i, w.Value(i).ToString)
            Next
        Next
    End Sub

    '---------------------------------------------------------------- 認証

    ''' <summary>
    ''' Returns 1 when there is no key file and 2 when the key file can't be verified. 0 is never
    ''' returned.
    ''' </summary>
    Public Function dc_getActivateKey() As Integer
        If Not IO.File.Exists(IO.Path.Combine(My.Application.Info.DirectoryPath, "evdavo.key")) Then
            Return 1
        End If
        Return 2
    End Function

    Public Sub dt_activate()
        If dc_getActivateKey() <> 0 Then
            MsgBox("本ソフトはシェアウェアです。" & vbCrLf &
                   "継続して使用する場合は、使用料金を払い認証キーファイルを入手してください。" & vbCrLf &
                   "詳細は、ヘルプをご覧ください。", MsgBoxStyle.Information, myName)
        End If
    End Sub

    '---------------------------------------------------------------- MariaDB

    Private Function dbOpen() As MySqlConnection
        Dim sb As New MySqlConnectionStringBuilder
        sb.Server = dbServer
        sb.Port = CUInt(cmn_CInt(dbPort))
        sb.Database = dbDatabase
        sb.UserID = dbUser
        sb.Password = dbPassword
        Dim cn As New MySqlConnection(sb.ConnectionString)
        cn.Open()
        Return cn
    End Function

    ''' <summary>
    ''' Values are passed as @p0, @p1 and so on.
    ''' </summary>
    Private Function dbCommand(ByVal cn As MySqlConnection, ByVal sql As String, ByVal prm() As Object) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, cn)
        For i As Integer = 0 To prm.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, prm(i))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns the id that AUTO_INCREMENT gave the new row.
    ''' </summary>
    Private Function dbExec(ByVal sql As String, ByVal ParamArray prm() As Object) As Integer
        Using cn As MySqlConnection = dbOpen(), cmd As MySqlCommand = dbCommand(cn, sql, prm)
            cmd.ExecuteNonQuery()
            Return CInt(cmd.LastInsertedId)
        End Using
    End Function

    Private Function dbQuery(ByVal sql As String, ByVal ParamArray prm() As Object) As DataRowCollection
        Dim tbl As New DataTable
        Using cn As MySqlConnection = dbOpen(), cmd As MySqlCommand = dbCommand(cn, sql, prm)
            tbl.Load(cmd.ExecuteReader())
        End Using
        Return tbl.Rows
    End Function

    Private Function personID() As Integer
        Return stPerson(idxPerson).id
    End Function

    Private Function toDenpyo(ByVal r As DataRow) As ST_DENPYO
        Dim st As ST_DENPYO
        st.init()
        st.id = r("id")
        st.kamoku = r("kamoku")
        st.type = r("type")
        st.yen = r("yen")
        Cmn_DATEtoSTDATE(st.ymd, r("ymd"))
        st.memo = r("memo")
        Return st
    End Function

    ''' <summary>
    ''' Reads the people who are not deleted. Returns -1 when the database can't be reached.
    ''' </summary>
    Public Function web_readPerson() As Integer
        Dim rows As DataRowCollection
        Try
            rows = dbQuery("SELECT id, name, deleteflag FROM person WHERE deleteflag = 0 ORDER BY id")
        Catch ex As Exception
            Return -1
        End Try
        ReDim stPerson(rows.Count)
        stPersons = 0
        For Each r As DataRow In rows
            stPerson(stPersons).id = r("id")
            stPerson(stPersons).name = r("name")
            stPerson(stPersons).deleteflag = r("deleteflag")
            stPersons += 1
        Next
        Return stPersons
    End Function

    ''' <summary>
    ''' stKamoku receives every category, deleted ones included. stKamokuOut and stKamokuIn receive
    ''' the expense and income categories that are not deleted.
    ''' </summary>
    Public Sub web_readKamoku()
        Dim rows As DataRowCollection = dbQuery("SELECT id, name, type, deleteflag FROM kamoku ORDER BY id")
        ReDim stKamoku(rows.Count)
        ReDim stKamokuOut(rows.Count)
        ReDim stKamokuIn(rows.Count)
        stKamokus = 0
        stKamokuOuts = 0
        stKamokuIns = 0
        For Each r As DataRow In rows
            Dim st As ST_KAMOKU
            st.id = r("id")
            st.name = r("name")
            st.type = r("type")
            st.deleteflag = r("deleteflag")
            stKamoku(stKamokus) = st
            stKamokus += 1
            If st.deleteflag = 0 And st.type = 1 Then
                stKamokuOut(stKamokuOuts) = st
                stKamokuOuts += 1
            ElseIf st.deleteflag = 0 Then
                stKamokuIn(stKamokuIns) = st
                stKamokuIns += 1
            End If
        Next
    End Sub

    Public Sub web_readTekiyoSub()
        stTekiyoSub.Clear()
        For Each r As DataRow In dbQuery("SELECT kamoku, memo FROM tekiyosub ORDER BY kamoku, memo")
            Dim st As ST_TEKIYOSUB
            st.kamoku = r("kamoku")
            st.memo = r("memo")
            stTekiyoSub.Add(st)
        Next
    End Sub

    ''' <summary>
    ''' Called on closing. Choices that other people added are not removed, and those already
    ''' stored are left as they are.
    ''' </summary>
    Public Sub web_writeTekiyoSub()
        Try
            For Each st As ST_TEKIYOSUB In stTekiyoSub
                dbExec("INSERT IGNORE INTO tekiyosub (kamoku, memo) VALUES (@p0, @p1)", st.kamoku, st.memo)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selected person's entries for the month of std into stDenpyo, in date order.
    ''' </summary>
    Public Sub web_readDenpyo(ByVal std As ST_DATE)
        Dim stFrom As ST_DATE = std
        Dim stTo As ST_DATE = std
        stFrom.day = 1
        stTo.day = Cmn_GetMonthDays(std)
        Dim lst As New ArrayList
        web_readDenpyoEx(stFrom, stTo, lst)
        ReDim stDenpyo(lst.Count)
        stDenpyos = lst.Count
        lst.CopyTo(stDenpyo)
    End Sub

    Public Sub web_readDenpyoEx(ByVal stFrom As ST_DATE, ByVal stTo As ST_DATE, ByVal lst As ArrayList)
        For Each r As DataRow In dbQuery("SELECT id, kamoku, type, yen, ymd, memo FROM denpyo " &
                                         "WHERE person = @p0 AND ymd BETWEEN @p1 AND @p2 ORDER BY ymd, id",
                                         personID(), Cmn_STDATEtoDATE(stFrom), Cmn_STDATEtoDATE(stTo))
            lst.Add(toDenpyo(r))
        Next
    End Sub

    ''' <summary>
    ''' Reads the month's closing record into s and returns -1 when one exists. Otherwise s is
    ''' cleared and 0 is returned.
    ''' </summary>
    Public Function web_readShime(ByVal std As ST_DATE, ByRef s As ST_SHIME) As Integer
        std.day = 1
        s = New ST_SHIME
        For Each r As DataRow In dbQuery("SELECT zenkuri, nyukin, syukkin FROM shime WHERE person = @p0 AND ymd = @p1",
                                         personID(), Cmn_STDATEtoDATE(std))
            s.ymd = std
            s.zenkuri = r("zenkuri")
            s.nyukin = r("nyukin")
            s.syukkin = r("syukkin")
            Return -1
        Next
        Return 0
    End Function

    Public Sub dt_writeShime()
        Dim std As ST_DATE = stShime.ymd
        std.day = 1
        dbExec("INSERT INTO shime (person, ymd, zenkuri, nyukin, syukkin) VALUES (@p0, @p1, @p2, @p3, @p4) " &
               "ON DUPLICATE KEY UPDATE zenkuri = @p2, nyukin = @p3, syukkin = @p4",
               personID(), Cmn_STDATEtoDATE(std), stShime.zenkuri, stShime.nyukin, stShime.syukkin)
    End Sub

    Public Function dt_addDenpyo(ByRef std As ST_DENPYO) As Boolean
        Try
            std.id = dbExec("INSERT INTO denpyo (person, kamoku, type, yen, ymd, memo) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                            personID(), std.kamoku, std.type, std.yen, Cmn_STDATEtoDATE(std.ymd), std.memo)
            web_readDenpyo(stdTarget)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function dt_delDenpyo(ByVal id As Integer) As Boolean
        Try
            dbExec("DELETE FROM denpyo WHERE id = @p0", id)
            web_readDenpyo(stdTarget)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rewrites the category code in everyone's entries.
    ''' </summary>
    Public Sub dt_changeDenpyoKamoku(ByVal oldId As Integer, ByVal newId As Integer)
        dbExec("UPDATE denpyo SET kamoku = @p1 WHERE kamoku = @p0", oldId, newId)
        web_readDenpyo(stdTarget)
    End Sub

    ''' <summary>
    ''' Adds st when oldId is 0. Otherwise st replaces the category whose code is oldId.
    ''' </summary>
    Public Sub dt_writeKamoku(ByVal st As ST_KAMOKU, ByVal oldId As Integer)
        If oldId = 0 Then
            dbExec("INSERT INTO kamoku (id, name, type, deleteflag) VALUES (@p0, @p1, @p2, @p3)",
                   st.id, st.name, st.type, st.deleteflag)
        Else
            dbExec("UPDATE kamoku SET id = @p0, name = @p1, type = @p2, deleteflag = @p3 WHERE id = @p4",
                   st.id, st.name, st.type, st.deleteflag, oldId)
        End If
        web_readKamoku()
    End Sub

    ''' <summary>
    ''' Adds st when its id is 0. Otherwise only the name and the delete flag are written.
    ''' </summary>
    Public Sub dt_writePerson(ByVal st As ST_PERSON)
        If st.id = 0 Then
            dbExec("INSERT INTO person (name, deleteflag) VALUES (@p0, @p1)", st.name, st.deleteflag)
        Else
            dbExec("UPDATE person SET name = @p0, deleteflag = @p1 WHERE id = @p2", st.name, st.deleteflag, st.id)
        End If
        web_readPerson()
    End Sub

    '---------------------------------------------------------------- メモリ上の集計

    Public Function dt_getKamoku(ByVal id As Integer, ByRef st As ST_KAMOKU) As Boolean
        For i As Integer = 0 To stKamokus - 1
            If stKamoku(i).id = id Then
                st.copy(stKamoku(i))
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the category's entries of the month shown, in date order.
    ''' </summary>
    Public Function dt_getKamokuList(ByVal id As Integer, ByRef lst() As ST_DENPYO) As Integer
        Dim n As Integer = 0
        ReDim lst(stDenpyos)
        For i As Integer = 0 To stDenpyos - 1
            If stDenpyo(i).kamoku = id Then
                lst(n) = stDenpyo(i)
                n += 1
            End If
        Next
        Return n
    End Function

    Public Function dt_getKamokuKei(ByVal id As Integer) As Integer
        Dim kei As Integer = 0
        For i As Integer = 0 To stDenpyos - 1
            If stDenpyo(i).kamoku = id Then kei += stDenpyo(i).yen
        Next
        Return kei
    End Function

    ''' <summary>
    ''' Total of the category over the entries in lst that fall in the year and month of std.
    ''' </summary>
    Public Function dt_getKamokuKei(ByVal lst As ArrayList, ByVal std As ST_DATE, ByVal id As Integer) As Integer
        Dim kei As Integer = 0
        For Each st As ST_DENPYO In lst
            If st.kamoku = id And st.ymd.year = std.year And st.ymd.month = std.month Then kei += st.yen
        Next
        Return kei
    End Function

    Public Function dt_getKei(ByVal type As Integer) As Integer
        Dim kei As Integer = 0
        For i As Integer = 0 To stDenpyos - 1
            If stDenpyo(i).type = type Then kei += stDenpyo(i).yen
        Next
        Return kei
    End Function

    Public Function dt_getKei(ByVal lst As ArrayList, ByVal type As Integer) As Integer
        Dim kei As Integer = 0
        For Each st As ST_DENPYO In lst
            If st.type = type Then kei += st.yen
        Next
        Return kei
    End Function

    Public Function dt_getTekiyoSubList(ByVal id As Integer, ByRef lst() As ST_TEKIYOSUB) As Integer
        lst = stTekiyoSub.FindAll(Function(st) st.kamoku = id).ToArray()
        Return lst.Length
    End Function

    ''' <summary>
    ''' An empty memo, or one the category already has, is not added.
    ''' </summary>
    Public Sub dt_addTekiyoSub(ByVal id As Integer, ByVal memo As String)
        If memo.Length = 0 Then Exit Sub
        If stTekiyoSub.Exists(Function(st) st.kamoku = id And st.memo = memo) Then Exit Sub
        Dim stn As ST_TEKIYOSUB
        stn.kamoku = id
        stn.memo = memo
        stTekiyoSub.Add(stn)
    End Sub
End Module
