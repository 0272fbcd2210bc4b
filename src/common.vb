' Shared helpers for a Windows desktop program: dates with Japanese era support, consumption-tax
' arithmetic, parsing and splitting of strings, text escaping, Base64, password-based encryption
' and a few Win32 calls. Dates travel in the ST_DATE structure: the string parsers fill it,
' Cmn_isDate validates it, Cmn_GetWarekiData adds the weekday and era fields, and
' Cmn_GetDateString formats it. The difference and shift routines are built on Cmn_GetForeDay,
' Cmn_GetBackDay and ymdcmp. Width-aware routines judge single- and double-byte characters through
' isCharSingleByte, and several parsers take their fields from Cmn_GetStringCSV. The module-level
' era table and its counter are shared state: Cmn_InitWarekiData resets the counter and
' Cmn_SetWarekiBaseData appends rows, while EncryptString and DecryptString only work together
' because both derive key and IV through GenerateKeyFromPassword with the same settings.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography

Module common
    Public Const PATHSIZE As Long = 1024
    ''' <summary>
    ''' Caps the number of rows Cmn_SetWarekiBaseData accepts. wareki_base is declared with this as
    ''' its upper bound, so it has indexes 0 to 10, but rows stop being added once index 9 is
    ''' filled.
    ''' </summary>
    Private Const WAREKI_MAXINDEX As Integer = 10

    ''' <summary>
    ''' Packed layout holding exactly one privilege: the count, the 64-bit LUID that
    ''' LookupPrivilegeValue writes, and its attribute flags. AdjustToken passes it ByRef to
    ''' AdjustTokenPrivileges.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As Integer
        Public Luid As Long
        Public Attributes As Integer
    End Structure

    ''' <summary>
    ''' Date and time plus derived calendar fields. week is the weekday numbered 1 for Sunday to 7
    ''' for Saturday, and gengo, gen and nen hold the era name, the era letter and the year within
    ''' the era. Cmn_GetWarekiData fills all four, and none of the plain setters do. Being a
    ''' Structure, assignment and ByVal parameters copy it, and the date helpers rely on this when
    ''' they advance a local copy.
    ''' </summary>
    <Serializable()> Public Structure ST_DATE
        Dim year As Integer
        Dim month As Integer
        Dim day As Integer
        Dim week As Integer
        Dim gengo As String
        Dim gen As String
        Dim nen As Integer
        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer

        ''' <summary>
        ''' Clears only the six date and time fields. week, gengo, gen and nen keep whatever they
        ''' held, the same as with Cmn_ClearDateStructure.
        ''' </summary>
        Public Sub init()
            year = 0
            month = 0
            day = 0
            hour = 0
            minute = 0
            second = 0
        End Sub
    End Structure

    Public Structure ST_TIME
        Dim hour As Integer
        Dim minute As Integer
        Dim second As Integer
    End Structure

    ''' <summary>
    ''' One row of the era table filled by Cmn_SetWarekiBaseData: the first day of an era in year,
    ''' month and day, the era name in gengo and its short form in gen.
    ''' </summary>
    Public Structure ST_WAREKI
        Dim year As Integer
        Dim month As Integer
        Dim day As Integer
        Dim gengo As String
        Dim gen As String
    End Structure

    ''' <summary>
    ''' Each value is divided by 10 and added before truncation toward zero. Omission adds 0,
    ''' RoundOff adds 0.5 and Upvaluation adds 0.9, so 113.4 gives 113, 113 and 114.
    ''' </summary>
    Public Enum FractionalPart As Byte
        Omission = 0
        RoundOff = 5
        Upvaluation = 9
    End Enum

    ''' <summary>
    ''' Flag values for the uFlags argument of ExitWindowsEx. They are bits and can be combined with
    ''' Or, for example EWX_SHUTDOWN Or EWX_FORCE.
    ''' </summary>
    Public Enum ExitWindows
        EWX_LOGOFF = &H0
        EWX_SHUTDOWN = &H1
        EWX_REBOOT = &H2
        EWX_POWEROFF = &H8
        EWX_RESTARTAPPS = &H40
        EWX_FORCE = &H4
        EWX_FORCEIFHUNG = &H10
    End Enum

    Declare Function MessageBeep Lib "user32" (ByVal wType As Integer) As Integer
    ''' <summary>
    ''' ANSI entry point. The caller passes as lpReturnedString a string already padded to nSize
    ''' characters for the API to write into, and the return value is the number of characters
    ''' written.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" _
        Alias "GetPrivateProfileStringA" _
        (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' uFlags takes the SND_ constants below, combined with Or. SND_ASYNC returns at once instead
    ''' of waiting for the sound to finish.
    ''' </summary>
    Declare Function sndPlaySound Lib "winmm.dll" _
        Alias "sndPlaySoundA" ( _
            ByVal lpszSoundName As String, _
            ByVal uFlags As Integer _
    ) As Integer
    Public Const C_SOUND_PONNE = 0
    Public Const SND_ASYNC = &H1
    Public Const SND_LOOP = &H8
    Public Const SND_NODEFAULT = &H2
    ''' <summary>
    ''' Value for the wType argument of MessageBeep.
    ''' </summary>
    Public Const MB_ICONEXCLAMATION As Long = &H30

    Declare Function WritePrivateProfileString Lib "kernel32" _
        Alias "WritePrivateProfileStringA" _
    (ByVal lpApplicationName As String, _
     ByVal lpKeyName As String, _
     ByVal lpString As String, _
     ByVal lpFileName As String) _
     As Integer

    ''' <summary>
    ''' Takes ExitWindows flags. Shutdown, restart and power-off need the shutdown privilege that
    ''' AdjustToken enables on this process's token.
    ''' </summary>
    Declare Function ExitWindowsEx Lib "user32" ( _
        ByVal uFlags As Integer, _
        ByVal dwReserved As Integer _
    ) As Integer

    Declare Sub Sleep Lib "kernel32" ( _
        ByVal dwMilliseconds As Integer _
    )
    ''' <summary>
    ''' Tax classes read by Cmn_GetZeikomi. OUT adds tax on top of the amount, IN extracts tax
    ''' already contained in it, and NONE has no tax. C_TAX_ZUMI has no case of its own and falls
    ''' into Case Else, which computes it like C_TAX_IN.
    ''' </summary>
    Public Const C_TAX_OUT As Integer = 0
    Public Const C_TAX_IN As Integer = 1
    Public Const C_TAX_NONE As Integer = 2
    Public Const C_TAX_ZUMI As Integer = 3

    ''' <summary>
    ''' Start date of the 8 percent rate, compared by both Cmn_GetZei overloads: dates on or after
    ''' it give 8, earlier dates give 5.
    ''' </summary>
    Public Const C_PRODUCT_ZEI_8_Y As Integer = 2014
    Public Const C_PRODUCT_ZEI_8_M As Integer = 4
    Public Const C_PRODUCT_ZEI_8_D As Integer = 1

    ''' <summary>
    ''' Era table written by Cmn_SetWarekiBaseData and reset by Cmn_InitWarekiData. wareki_entry is
    ''' both the next free index and the number of rows stored.
    ''' </summary>
    Dim wareki_base(WAREKI_MAXINDEX) As ST_WAREKI
    Dim wareki_entry As Integer

    ''' <summary>
    ''' Ten hiragana rows, indexed 0 to 9, for Cmn_isTargetKanaGyou. Voiced and semi-voiced kana sit
    ''' in the same row as their base kana, and the last row is padded with full-width spaces to
    ''' five characters.
    ''' </summary>
    Dim kana_gyou() As String = {"あいうえお", "かきくけこがぎぐげご", "さしすせそざじずぜぞ", "たちつてとだぢづでど", "なにぬねの", "はひふへほばびぶべぼぱぴぷぺぽ", "まみむめも", "やゐゆゑよ", "らりるれろ", "わをん　　"}

    ''' <summary>
    ''' Shows str in an information box and always returns False.
    ''' </summary>
    Public Function Com_Debug(ByVal str As String) As Boolean
        MsgBox(str, MsgBoxStyle.Information, "Debug Message")
        Com_Debug = False
    End Function

    ''' <summary>
    ''' Shows str in a critical-error box and always returns False.
    ''' </summary>
    Public Function Com_CriticalMessage(ByVal str As String) As Boolean
        MsgBox(str, MsgBoxStyle.Critical, "重大なエラー")
        Com_CriticalMessage = False
    End Function

    'dValue を切り捨て／四捨五入した値を返す
    '
    'dValue     [in]   元となる値
    'iDigits    [in]   小数桁数
    'Cmn_ToHalfAdjust   返り値   切り捨て／四捨五入の結果
    Public Function Cmn_ToHalfAdjust(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim iRound As Double

        ' Scales the value so that the wanted digit becomes the units digit. It adds or subtracts
        ' 0.5 by sign, then uses Floor or Ceiling, which rounds halves away from zero. With 1
        ' digit, 1.25 gives Floor(13.0)/10 = 1.3 and -1.25 gives Ceiling(-13.0)/10 = -1.3. A
        ' negative iDigits rounds to tens, hundreds and so on: 123 with -1 gives 120, and zero
        ' takes the Else branch and stays 0.
        iRound = 10 ^ (iDigits)
        If dValue > 0# Then
            Return Math.Floor(dValue * iRound + 0.5) / iRound
        Else
            Return Math.Ceiling(dValue * iRound - 0.5) / iRound
        End If
    End Function


    ''' <summary>
    ''' Multiplies by 1 + rate/100, adds the FractionalPart offset and then truncates. Amount 105 at
    ''' 8 percent is 113.4, which gives 113 with Omission or RoundOff and 114 with Upvaluation.
    ''' </summary>
    Public Function Cmn_TaxIncluded(ByVal Amount As Decimal _
                                    , ByVal TaxRate As Double _
                                    , ByVal FractionalPartValue As FractionalPart _
                                    ) As Decimal
        Return Fix(Amount * (1 + (TaxRate / 100)) + (CByte(FractionalPartValue) / 10))
    End Function
    ''' <summary>
    ''' Same offset-then-truncate rounding as Cmn_TaxIncluded, without the tax factor, returned as
    ''' Integer. For example, 74.07 with Omission gives 74.
    ''' </summary>
    Public Function Cmn_RoundControl(ByVal Amount As Double _
                                    , ByVal FractionalPartValue As FractionalPart _
                                    ) As Integer
        Return Fix(Amount + (CByte(FractionalPartValue) / 10))
    End Function

    ''' <summary>
    ''' Returns the tax-inclusive total. Through the ByRef arguments it also returns the tax and the
    ''' pre-tax amount, all by truncation with FractionalPart.Omission. zei is a whole percentage
    ''' such as 8.
    ''' </summary>
    Public Function Cmn_GetZeikomi(ByVal Zeikubun As Integer, ByVal zei As Integer, ByVal Kingaku As Long, ByRef zeigaku As Long, ByRef zeinuki As Long) As Long
        Dim Zk As Long = 0
        Dim workTaxRate As Double = zei
        Dim dKingaku As Double = Kingaku
        Select Case Zeikubun
            ' Kingaku already contains the tax. At 8 percent, 1000 gives 1000 - 1000/1.08 = 74.07,
            ' so zeigaku is 74, zeinuki is 926 and the return is 1000.
            Case C_TAX_IN
                zeigaku = Cmn_RoundControl(((dKingaku) - (dKingaku / ((workTaxRate / 100) + 1))), FractionalPart.Omission)
                Zk = Kingaku
                zeinuki = Kingaku - zeigaku
            ' Tax is added on top. At 8 percent, 1234 gives 98.72, so zeigaku is 98, zeinuki is
            ' 1234 and the return is 1332.
            Case C_TAX_OUT
                zeigaku = Cmn_RoundControl(((workTaxRate / 100) * (dKingaku)), FractionalPart.Omission)
                Zk = Kingaku + zeigaku
                zeinuki = Kingaku
            Case C_TAX_NONE
                zeigaku = 0
                Zk = Kingaku
                zeinuki = Kingaku
            ' Every class not listed above, including C_TAX_ZUMI, is computed exactly as C_TAX_IN.
            Case Else
                zeigaku = Cmn_RoundControl(((dKingaku) - (dKingaku / ((workTaxRate / 100) + 1))), FractionalPart.Omission)
                Zk = Kingaku
                zeinuki = Kingaku - zeigaku
        End Select
        Cmn_GetZeikomi = Zk
    End Function

    ''' <summary>
    ''' Only the year, month and day of st are compared, and the result is the rate as a whole
    ''' percentage.
    ''' </summary>
    Public Function Cmn_GetZei(ByVal st As ST_DATE) As Integer
        If (ymdcmp(st.year, st.month, st.day, C_PRODUCT_ZEI_8_Y, C_PRODUCT_ZEI_8_M, C_PRODUCT_ZEI_8_D) >= 0) Then
            Return 8
        Else
            Return 5
        End If
    End Function

    ''' <summary>
    ''' Applies the same test to today's date, read through Cmn_GetDate.
    ''' </summary>
    Public Function Cmn_GetZei() As Integer
        Dim st As ST_DATE

        Call Cmn_GetDate(st)

        If ymdcmp(st.year, st.month, st.day, C_PRODUCT_ZEI_8_Y, C_PRODUCT_ZEI_8_M, C_PRODUCT_ZEI_8_D) >= 0 Then
            Return 8
        Else
            Return 5
        End If
    End Function


    ''' <summary>
    ''' Any failed conversion, such as empty or non-numeric text or a value outside Integer range,
    ''' is swallowed and returns 0. A result of 0 therefore can also mean the text could not be
    ''' read.
    ''' </summary>
    Public Function cmn_CInt(ByVal val As String) As Integer
        Try
            Return CType(val, Integer)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ' 金額の入力の場合は、数字のみを通し ,はなど負荷の原因は排除
    Public Function cmn_getKingaku(ByVal str As String) As Integer

        Dim i, n, m As Integer

        m = 1
        n = 0

        Dim buf As String
        buf = StrConv(str, VbStrConv.Narrow)
        ' After StrConv narrows full-width digits, every digit is appended in order and every
        ' other character is ignored. A '-' anywhere makes the result negative, so "￥１,２３４-" gives
        ' -1234 and "1.5" gives 15.
        For i = 1 To Len(buf)
            If Mid(buf, i, 1) >= "0" And Mid(buf, i, 1) <= "9" Then
                n *= 10
                n += Val(Mid(buf, i, 1))
            End If
            If Mid(buf, i, 1) = "-" Then
                m = -1
            End If
        Next i

        cmn_getKingaku = m * n
    End Function

    ''' <summary>
    ''' Writes each UTF-16 code unit as uppercase hex without padding, each followed by a comma, so
    ''' "Aあ" becomes "41,3042,". Cmn_DecodeHex reverses it.
    ''' </summary>
    Public Function Cmn_EncodeHex(ByVal str As String) As String
        Dim i As Integer
        Dim buf As String = ""

        For i = 1 To str.Length
            buf = buf + Hex(AscW(Mid(str, i, 1))) + ","
        Next
        Return buf
    End Function

    Public Function Cmn_DecodeHex(ByVal str As String) As String
        Dim i As Integer
        Dim buf As String = ""
        Dim buf2 As String

        i = 1
        ' Reads comma fields 1, 2, 3 and on through Cmn_GetStringCSV until one comes back empty,
        ' so "41,3042," decodes to "Aあ". An empty field in the middle, as in "41,,42", ends
        ' decoding after the first field. Convert.ToInt32 raises FormatException for a field that
        ' is not hex.
        While Cmn_GetStringCSV(str, buf2, i, ",") <> 0
            i += 1
            buf += ChrW(Convert.ToInt32(buf2, 16))
        End While
        Return buf
    End Function

    ' VALはcintと異なり、英数字混在時は数字部のみを整数化
    Public Function cmn_toInt(ByRef v As String) As Integer
        Dim ret As Integer
        Try
            ' Val reads only the leading numeric part, so "12abc" gives 12 and "abc12" gives 0.
            ' The Double it returns is then rounded to Integer by the assignment, with halves
            ' going to the even neighbour.
            ret = Val(v)
        Catch ex As Exception
            ret = 0
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Checks each character against '0' to '9'. An empty string passes and returns True, and a
    ''' sign or a decimal point fails.
    ''' </summary>
    Public Function Com_IsDigit(ByVal str As String) As Boolean
        Dim i As Integer
        For i = 1 To Len(str)
            If (Mid(str, i, 1)) < "0" Or (Mid(str, i, 1)) > "9" Then
                Com_IsDigit = False
                Exit Function
            End If
        Next i
        Com_IsDigit = True
    End Function

    ''' <summary>
    ''' Accepts an optional leading '-', digits and at most one '.', with at least one digit. "",
    ''' "-" and "." return False, and exponents and thousands separators are rejected.
    ''' </summary>
    Public Function Com_IsSingle(ByVal str As String) As Boolean
        Dim i As Integer
        Dim ptnum As Integer

        ptnum = 0
        For i = 1 To Len(str)
            ' A '-' is accepted only as the first character, by jumping to ss. A '-' anywhere else
            ' fails the digit test below.
            If (i = 1 And Left(str, 1) = "-") Then
                GoTo ss
            End If
            If (Mid(str, i, 1)) < "0" Or (Mid(str, i, 1)) > "9" Then
                If (Mid(str, i, 1)) = "." Then
                    ' ptnum counts decimal points, so a second '.' returns False at once.
                    If ptnum Then
                        Com_IsSingle = False
                        Exit Function
                    Else
                        ptnum = ptnum + 1
                    End If
                Else
                    Com_IsSingle = False
                    Exit Function
                End If
            End If
ss:
        Next i
        ' The check "-." gives 2 - 1 - 1 = 0, so it returns False even though each character on
        ' its own was accepted.
        Com_IsSingle = (Len(str) - ptnum - IIf(Left(str, 1) = "-", 1, 0) > 0)
    End Function

    ''' <summary>
    ''' Narrows full-width characters, then parses by hand. Digits before '.' build the integer
    ''' part, and later digits add d/10, d/100 and so on. A '-' anywhere flips the sign, and the
    ''' first character of any other kind ends parsing, so "-3.25円" gives -3.25 and "" gives 0.
    ''' </summary>
    Public Function Com_GetDouble(ByVal buf As String) As Double
        Dim strval As String
        strval = StrConv(buf, VbStrConv.Narrow)


        Dim pointsw As Boolean = False
        Dim lp As Integer
        Dim num As Double = 0
        Dim dbl As Double = 0
        Dim sgn As Integer = 1
        Dim base As Integer = 10
        For lp = 1 To Len(strval)
            If Mid(strval, lp, 1) = "-" Then
                sgn = -1
            ElseIf Mid(strval, lp, 1) = "　" Then

            ElseIf Mid(strval, lp, 1) = "." Then
                pointsw = True
            ElseIf Mid(strval, lp, 1) >= "0" And Mid(strval, lp, 1) <= "9" Then
                If pointsw = False Then
                    dbl = dbl * 10
                    dbl = dbl + Val(Mid(strval, lp, 1))
                Else
                    ' base is the place value of the next fractional digit: for 3.25 the loop adds
                    ' 2/10 and then 5/100.
                    dbl = dbl + (Val(Mid(strval, lp, 1)) / base)
                    base = base * 10
                End If
            Else
                Exit For
            End If
        Next
        Return dbl * sgn
    End Function

    ' Clm=0   小数点を入力しない変数
    ' Clm=0.1 小数点ひとけた 小数点は１つ
    ', Clm=1 1けた , Clm=n n+1けた
    ' clm<0 subscript out of range
    Public Function Com_CheckClm(ByVal str As String, ByVal clm As Long) As Boolean
        Dim ret As Boolean
        Dim temp As Double
        Dim strval As Double

        ret = True
        ' The check applies only to a clm of 1 or more on text that passes Com_IsSingle; anything
        ' else returns True. It returns False when the magnitude is below 10^(clm + 1), so with
        ' clm 2, "999" and "-999" give False and "1000" gives True.
        If (clm >= 1) Then
            If (Com_IsSingle(str) = True) Then
                strval = str
                If (strval < 0) Then
                    strval = strval * -1
                End If
                temp = 10 ^ (clm + 1)
                If strval < temp Then
                    ret = False
                End If
            End If
        End If
        Return ret
    End Function


' サブルーチン名：Cmn_ClearDateStructure	
' 機能：日付構造体をクリアする関数

    Public Sub Cmn_ClearDateStructure(ByRef st As ST_DATE)
        ' Zeroes only the date and time fields. week and the era fields keep their old text until
        ' Cmn_GetWarekiData runs again.
        st.year = 0
        st.month = 0
        st.day = 0
        st.hour = 0
        st.minute = 0
        st.second = 0
    End Sub

' サブルーチン名：Cmn_GetDate	
' 機能：システム日時を取得し，日付構造体に設定する関数
    Public Function Cmn_GetDate(ByRef st As ST_DATE) As Boolean
        ' Now is read once so all six fields come from the same instant. Reading it once per field
        ' could mix values across a second or midnight boundary.
        Dim tm As Date = Now
        st.year = Year(tm)
        st.month = Month(tm)
        st.day = Microsoft.VisualBasic.Day(tm)
        st.hour = Hour(tm)
        st.minute = Minute(tm)
        st.second = Second(tm)
        ' Returns False only for dates before 1868-09-08.
        Cmn_GetDate = Cmn_GetWarekiData(st)
    End Function

    Public Function Cmn_GetDateYear() As Integer
        Return Year(Now)
    End Function

    Public Function Cmn_GetDateDay() As Integer
        Return Microsoft.VisualBasic.Day(Now)
    End Function

' サブルーチン名：Cmn_isDate	
' 機能：年月日 を チェックする関数
' 戻り値：False　ｴﾗｰ

    Public Function Cmn_isDate(ByVal st As ST_DATE) As Boolean
        ' Checks only year, month and day and ignores the time fields. Accepted years run from
        ' 1901 to 2999, and February follows the Gregorian leap rule, so 2000-02-29 passes and
        ' 2100-02-29 fails.
        Dim leap As Boolean
        ' Index 0 is a placeholder so that months 1 to 12 index the tables directly.
        Dim days() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapdays() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

        Cmn_isDate = False
        If (st.year <= 1900 Or st.year > 2999) Then Exit Function
        If (st.month <= 0 Or st.month > 12) Then Exit Function
        If (st.day <= 0 Or st.day > 31) Then Exit Function

        If (st.year Mod 4 = 0 And (st.year Mod 100) <> 0) Or st.year Mod 400 = 0 Then
            leap = True
        Else
            leap = False
        End If

        If (leap = True) Then
            If (st.day > leapdays(st.month)) Then Exit Function
        Else
            If (st.day > days(st.month)) Then Exit Function
        End If
        Cmn_isDate = True
    End Function

' サブルーチン名：Cmn_isHMS	
' 機能：時、分、秒を チェックする関数
' 戻り値：False　ｴﾗｰ
	
    Public Function Cmn_isHMS(ByVal hh As Integer, ByVal mm As Integer, ByVal ss As Integer) As Boolean
        ' The ranges are inclusive: hours 0 to 23, minutes 0 to 59 and seconds 0 to 59, so a
        ' second value of 60 fails.
        If (hh >= 0 And hh <= 23 _
            And mm >= 0 And mm <= 59 _
            And ss >= 0 And ss <= 59 _
        ) Then
            Cmn_isHMS = True
        Else
            Cmn_isHMS = False
        End If
    End Function

    ''' <summary>
    ''' Same range check as Cmn_isHMS, applied to the time fields of st. The date fields are not
    ''' checked.
    ''' </summary>
    Public Function Cmn_isTime(ByVal st As ST_DATE) As Boolean
        Cmn_isTime = False
        If (st.hour < 0 Or st.hour > 23) Then Exit Function
        If (st.minute < 0 Or st.minute > 59) Then Exit Function
        If (st.second < 0 Or st.second > 59) Then Exit Function
        Cmn_isTime = True
    End Function


' サブルーチン名：Cmn_isLeap	
' 機能：年の うるう年 を調べる関数
    Public Function Cmn_isLeap(ByVal year As Integer) As Boolean
        ' Gregorian rule: divisible by 4 and not by 100, or divisible by 400. So 2024 and 2000 are
        ' leap years and 1900 is not.
        If (year Mod 4 = 0 And (year Mod 100) <> 0) Or year Mod 400 = 0 Then
            Cmn_isLeap = True
        Else
            Cmn_isLeap = False
        End If
    End Function

' サブルーチン名：Cmn_GetYearDays	
' 機能：年の日数を調べる関数

    Public Function Cmn_GetYearDays(ByVal year As Integer) As Integer
        ' Same leap rule as Cmn_isLeap, giving 366 or 365.
        If (year Mod 4 = 0 And (year Mod 100) <> 0) Or year Mod 400 = 0 Then
            Cmn_GetYearDays = 366
        Else
            Cmn_GetYearDays = 365
        End If
    End Function

' サブルーチン名：Cmn_GetRengeDays	
' 機能：年月日 の ２つの間の経過日数を取得する関数

    Public Function Cmn_GetRengeDays(ByVal std1 As ST_DATE _
    , ByVal std2 As ST_DATE) As Integer

        Dim n As Integer

        ' Counts days by stepping std1 forward one day at a time until it passes std2, which
        ' counts both ends: equal dates give 1 and consecutive days give 2. Invalid dates, or std1
        ' later than std2, give 0. The time of day plays no part because ymdcmp compares only the
        ' date.
        If (Cmn_isDate(std1) = False Or Cmn_isDate(std2) = False) Then
            Cmn_GetRengeDays = 0
            Exit Function
        End If
        If (ymdcmp(std1, std2) > 0) Then
            Cmn_GetRengeDays = 0
            Exit Function
        End If
        n = 0
        Do While (True)
            Cmn_GetForeDay(std1.year, std1.month, std1.day, 1)
            n += 1
            If (ymdcmp(std1, std2) > 0) Then
                Exit Do

            End If
        Loop
        Cmn_GetRengeDays = n
    End Function

' サブルーチン名：Cmn_GetMonthDays	
' 機能：月の日数を取得する関数
    Public Function Cmn_GetMonthDays(ByVal y As Integer, ByVal m As Integer) As Integer
        ' m indexes the table directly, so m = 0 returns 0 and a value above 12 raises
        ' IndexOutOfRangeException.
        Dim days() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapdays() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

        If (y Mod 4 = 0 And (y Mod 100) <> 0) Or y Mod 400 = 0 Then
            Cmn_GetMonthDays = leapdays(m)
        Else
            Cmn_GetMonthDays = days(m)
        End If
    End Function

    Public Function Cmn_GetMonthDays(ByVal std As ST_DATE) As Integer
        Cmn_GetMonthDays = Cmn_GetMonthDays(std.year, std.month)
    End Function

' サブルーチン名：Cmn_GetTotalDays	
' 機能：指定日の１月1日 からの日数を求める関数
    Public Function Cmn_GetTotalDays(ByVal std1 As ST_DATE) As Integer
        ' Gives the day of the year, counting from 1: the lengths of the months before std1.month
        ' plus the day. For 2024-03-01 that is 31 + 29 + 1 = 61, and an invalid date gives 0.
        Dim n As Integer
        Dim i As Integer

        n = 0
        If (Cmn_isDate(std1) = False) Then
            Cmn_GetTotalDays = 0
            Exit Function
        End If
        For i = 1 To std1.month - 1
            n = n + Cmn_GetMonthDays(std1.year, i)
        Next i
        n = n + std1.day
        Cmn_GetTotalDays = n
    End Function
    ' サブルーチン名：Cmn_GetPastDaysByMD
    ' 機能：指定日の１月1日 からの日数を求める関数
    Public Function Cmn_GetPastDaysByMD(ByVal m As Integer, ByVal d As Integer _
        , ByVal leap As Boolean) As Integer
        ' Same day-of-year count, with the leap flag supplied by the caller. The day is not
        ' checked against the length of its month, so month 2, day 31 gives 62.
        Dim i As Integer
        Dim days() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapdays() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

        If (m < 1 Or m > 12 Or d < 1 Or d > 31) Then
            ' Returning False from an Integer function yields 0, the same value Cmn_GetTotalDays
            ' gives for an invalid date.
            Return False
        End If

        Cmn_GetPastDaysByMD = 0
        i = 1
        Do While (True)
            If (i = m) Then
                Cmn_GetPastDaysByMD += d
                Exit Function
            End If
            If (leap = True) Then
                Cmn_GetPastDaysByMD += leapdays(i)
            Else
                Cmn_GetPastDaysByMD += days(i)
            End If
            i += 1
        Loop
    End Function

    Public Function Cmn_GetPastDaysByYMD(ByVal y As Integer, ByVal m As Integer _
        , ByVal d As Integer) As Integer
        Return Cmn_GetPastDaysByMD(m, d, Cmn_isLeap(y))
    End Function

' サブルーチン名：ymdcmp	
' 機能：年月日の比較関数

    Public Function ymdcmp(ByVal year1 As Integer, ByVal month1 As Integer, ByVal day1 As Integer _
    , ByVal year2 As Integer, ByVal month2 As Integer, ByVal day2 As Integer) As Integer
        ' Returns 1, 0 or -1 by comparing year, then month, then day. The fields are not
        ' validated, so out-of-range values are simply compared as numbers.
        If (year1 = year2 And month1 = month2 And day1 = day2) Then
            ymdcmp = 0
        ElseIf (year1 > year2 Or (year1 = year2 And month1 > month2) _
            Or (year1 = year2 And month1 = month2 And day1 > day2)) Then
            ymdcmp = 1
        Else
            ymdcmp = -1
        End If
    End Function
    Public Function ymdcmp(ByVal st1 As ST_DATE, ByVal st2 As ST_DATE) As Integer
        Return ymdcmp(st1.year, st1.month, st1.day, st2.year, st2.month, st2.day)
    End Function

' サブルーチン名：hmscmp	
' 機能：時、分、秒の比較関数

    Public Function hmscmp(ByVal hour1 As Integer, ByVal minute1 As Integer, ByVal second1 As Integer _
    , ByVal hour2 As Integer, ByVal minute2 As Integer, ByVal second2 As Integer) As Integer
        ' Same three-way result as ymdcmp, comparing hour, then minute, then second.
        If (hour1 = hour2 And minute1 = minute2 And second1 = second2) Then
            hmscmp = 0
        ElseIf (hour1 > hour2 Or (hour1 = hour2 And minute1 > minute2) _
            Or (hour1 = hour2 And minute1 = minute2 And second1 > second2)) Then
            hmscmp = 1
        Else
            hmscmp = -1

        End If
    End Function

    Public Function hmscmp(ByVal st1 As ST_DATE, ByVal st2 As ST_DATE) As Integer
        Return hmscmp(st1.hour, st1.minute, st1.second, st2.hour, st2.minute, st2.second)
    End Function


    ''' <summary>
    ''' Full ordering of two ST_DATE values: the date decides unless it is equal, and then the time
    ''' of day decides.
    ''' </summary>
    Public Function datecmp(ByVal d1 As ST_DATE, ByVal d2 As ST_DATE) As Integer
        Dim ret As Integer

        ret = ymdcmp(d1.year, d1.month, d1.day, d2.year, d2.month, d2.day)
        If (ret <> 0) Then Return ret
        Return hmscmp(d1.hour, d1.minute, d1.second, d2.hour, d2.minute, d2.second)
    End Function


' サブルーチン名：Cmn_GetWeekSpellKanji	
' 機能：月曜，火曜のように月，火をかえす

    Public Function Cmn_GetWeekSpellKanji(ByVal iweek As Integer) As String
        ' iweek uses the 1 (Sunday) to 7 (Saturday) numbering of ST_DATE.week, and 8 also gives
        ' Sunday. Mid raises ArgumentException for 0 or below.
        Return Mid("日月火水木金土日", iweek, 1)
    End Function

    ''' <summary>
    ''' Returns the same 1 (Sunday) to 7 numbering as ST_DATE.week. It builds a date string for
    ''' CDate, which raises InvalidCastException when the fields do not form a date.
    ''' </summary>
    Public Function Cmn_GetWeekNo(ByVal st As ST_DATE) As Integer
        Return Weekday(CDate(Str(st.year) + "/" + Str(st.month) + "/" + Str(st.day)) _
                       , FirstDayOfWeek.Sunday)
    End Function

    ''' <summary>
    ''' The string starts at the sign for years divisible by 12, so year Mod 12 + 1 picks the
    ''' character. For 2020 that is 4 + 1 = 5, the fifth character.
    ''' </summary>
    Public Function Cmn_Get12SpellKanji(ByVal year As Integer) As String
        year = (year Mod 12) + 1
        Return Mid("申酉戌亥子丑寅卯辰巳午未", year, 1)
    End Function
' サブルーチン名：Cmn_GetPastTime	
' 機能：時、分、秒をもとに差を求める関数

    Public Function Cmn_GetPastTime(ByVal hour1 As Integer, ByVal minute1 As Integer, ByVal second1 As Integer _
    , ByVal hour2 As Integer, ByVal minute2 As Integer, ByVal second2 As Integer) As Integer
        Dim tm1, tm2 As Integer

        ' Gives the seconds from the first time to the second within one day, negative when the
        ' second time is earlier. 10:00:00 to 11:30:15 gives 41415 - 36000 = 5415.
        tm1 = hour1 * 60 * 60 + minute1 * 60 + second1
        tm2 = hour2 * 60 * 60 + minute2 * 60 + second2
        Cmn_GetPastTime = tm2 - tm1
    End Function

    ''' <summary>
    ''' Returns -1 for an invalid date and 0 for equal instants. Otherwise it returns the absolute
    ''' difference in seconds, after swapping the arguments so that std1 is the earlier one. Instead
    ''' of converting both instants to counts, it advances a copy greedily: whole days, then hours,
    ''' then minutes, then seconds.
    ''' </summary>
    Public Function Cmn_GetPastTimeSecond(ByVal std1 As ST_DATE, ByVal std2 As ST_DATE) As Integer
        Dim secs, secs2 As Integer
        Dim std_save As ST_DATE

        secs = 0
        If (Cmn_isDate(std1) = False Or Cmn_isDate(std2) = False) Then
            Cmn_GetPastTimeSecond = -1
            Exit Function
        End If
        secs2 = datecmp(std1, std2)
        If (secs2 > 0) Then
            std_save = std1
            std1 = std2
            std2 = std_save

        ElseIf (secs2 = 0) Then
            Cmn_GetPastTimeSecond = 0
            Exit Function
        End If
        secs = 0

        ' Each step is tried on std_save and kept in std1 only when it does not pass std2. For
        ' 23:59:30 to 00:00:10 on the next day, the day, hour and minute loops each overshoot at
        ' once, and the seconds loop counts 40 steps.
        While True
            std_save = std1
            Cmn_GetForeDay(std_save, 1)
            If (datecmp(std_save, std2) > 0) Then Exit While
            secs = secs + 86400
            std1 = std_save
        End While

        While True
            std_save = std1
            ' Hour 23 rolls into hour 0 of the next day through Cmn_GetForeDay, which handles
            ' month and year ends. The minute and second loops below carry the same way.
            If (std_save.hour = 23) Then
                Cmn_GetForeDay(std_save, 1)
                std_save.hour = 0
            Else
                std_save.hour = std_save.hour + 1
            End If
            If (datecmp(std_save, std2) > 0) Then Exit While
            secs = secs + 3600
            std1 = std_save
        End While
        While True
            std_save = std1
            If (std_save.minute = 59) Then
                If (std_save.hour = 23) Then
                    Cmn_GetForeDay(std_save, 1)
                    std_save.hour = 0
                Else
                    std_save.hour = std_save.hour + 1
                End If
                std_save.minute = 0
            Else
                std_save.minute = std_save.minute + 1
            End If
            If (datecmp(std_save, std2) > 0) Then Exit While
            secs = secs + 60
            std1 = std_save
        End While

        While True
            std_save = std1
            If (std_save.second = 59) Then
                If (std_save.minute = 59) Then
                    If (std_save.hour = 23) Then
                        Cmn_GetForeDay(std_save, 1)
                        std_save.hour = 0
                    Else
                        std_save.hour = std_save.hour + 1
                    End If
                    std_save.minute = 0
                Else
                    std_save.minute = std_save.minute + 1
                End If
                std_save.second = 0
            Else
                std_save.second = std_save.second + 1
            End If
            If (datecmp(std_save, std2) > 0) Then Exit While
            secs = secs + 1
            std1 = std_save

        End While

        Cmn_GetPastTimeSecond = secs
    End Function
' サブルーチン名：Cmn_GetPastTimeMinute	
' 機能：２つの日付 をもとに差を求める関数

    Public Function Cmn_GetPastTimeMinute(ByVal std1 As ST_DATE, ByVal std2 As ST_DATE) As Integer
        ' Handles its arguments like Cmn_GetPastTimeSecond: -1 for an invalid date, 0 for equal
        ' instants, and a swap so std1 is earlier. Seconds are ignored, and the count is built
        ' arithmetically rather than step by step.
        Dim mins, mins2 As Integer
        Dim std_save As ST_DATE

        mins = 0
        If (Cmn_isDate(std1) = False Or Cmn_isDate(std2) = False) Then
            Cmn_GetPastTimeMinute = -1
            Exit Function
        End If
        mins2 = datecmp(std1, std2)
        If (mins2 > 0) Then
            std_save = std1
            std1 = std2
            std2 = std_save
        ElseIf (mins2 = 0) Then
            Cmn_GetPastTimeMinute = 0
            Exit Function
        End If
        mins = 0


        ' When the date and hour are the same, the result is the plain difference of the minutes.
        If (std1.year = std2.year And std1.month = std2.month _
        And std1.day = std2.day And std1.hour = std2.hour) Then
            Cmn_GetPastTimeMinute = std2.minute - std1.minute
            Exit Function
        End If

        ' Moves std1 to the next full hour, with hour 24 rolling to 00:00 of the next day. For
        ' 10:45 to 12:10 on one day this adds 15, std1 becomes 11:00, and the result is 15 + 60 +
        ' 10 = 85.
        mins = mins + (60 - std1.minute)
        std1.minute = 0
        std1.hour = std1.hour + 1
        If (std1.hour = 24) Then
            std1.hour = 0
            Cmn_GetForeDay(std1, 1)
        End If
        If (std1.year = std2.year And std1.month = std2.month _
                       And std1.day = std2.day) Then
            Cmn_GetPastTimeMinute = mins + ((std2.hour - std1.hour) * 60) + std2.minute
            Exit Function
        End If
        ' Otherwise it adds the rest of the day and then steps one day at a time. For 22:30 to
        ' 01:05 two days later: 30 minutes to 23:00, 60 to midnight, 1440 for the middle day, then
        ' 60 + 5, giving 1595.
        mins = mins + ((24 - std1.hour) * 60)
        std1.hour = 0
        Cmn_GetForeDay(std1, 1)
        Do While (True)
            If (std1.year = std2.year And std1.month = std2.month _
                       And std1.day = std2.day) Then
                Cmn_GetPastTimeMinute = mins + (std2.hour * 60) + std2.minute
                Exit Function
            End If
            mins = mins + (24 * 60)
            Cmn_GetForeDay(std1, 1)
        Loop

    End Function

    ''' <summary>
    ''' Only resets the count. Old rows stay in wareki_base until the next Cmn_SetWarekiBaseData
    ''' calls overwrite them.
    ''' </summary>
    Public Sub Cmn_InitWarekiData()
        wareki_entry = 0
    End Sub

    ''' <summary>
    ''' Counts whole years from st1 to st2 by raising st1's year one at a time while the result does
    ''' not pass st2. 2000-05-10 to 2003-05-10 gives 3, and to 2003-05-09 gives 2. Invalid dates, or
    ''' st1 not before st2, give 0.
    ''' </summary>
    Public Function Cmn_GetPastYear(ByVal st1 As ST_DATE, ByVal st2 As ST_DATE) As Integer
        Dim n As Integer

        If (Cmn_isDate(st1) = False Or Cmn_isDate(st2) = False) Then
            Cmn_GetPastYear = 0
            Exit Function
        End If
        If (ymdcmp(st1, st2) >= 0) Then
            Cmn_GetPastYear = 0
            Exit Function
        End If

        n = 0
        While True
            st1.year = st1.year + 1
            If (ymdcmp(st1, st2) > 0) Then Exit While
            n = n + 1

        End While
        Cmn_GetPastYear = n
    End Function

    ''' <summary>
    ''' Gives the day difference in either order, swapping the arguments when needed, and returns -1
    ''' for an invalid date. It walks the later date back one year at a time: it adds the days
    ''' elapsed in that year and moves the date to December 31 of the previous year. Once both dates
    ''' share a year, their day-of-year values are subtracted.
    ''' </summary>
    Public Function Cmn_GetPastDays(ByVal st1 As ST_DATE, ByVal st2 As ST_DATE) As Integer
        Dim n, t1, t2 As Integer
        Dim std_save As ST_DATE

        If (Cmn_isDate(st1) = False Or Cmn_isDate(st2) = False) Then
            Cmn_GetPastDays = -1
            Exit Function
        End If

        If (ymdcmp(st1, st2) > 0) Then
            std_save = st2
            st2 = st1
            st1 = std_save
        End If
        n = 0
        While (True)
            If (st2.year = st1.year) Then
                t1 = Cmn_GetPastDaysByYMD(st1.year, st1.month, st1.day)
                t2 = Cmn_GetPastDaysByYMD(st2.year, st2.month, st2.day)
                n = n + (t2 - t1)
                Exit While
            Else

                ' A December 31 counts as the whole year. For 2023-12-30 to 2024-01-02, the days
                ' of 2024 add 2, then 365 - 364 = 1 within 2023, giving 3.
                If (st2.month = 12 And st2.day = 31) Then
                    n = n + Cmn_GetYearDays(st2.year)
                Else
                    n = n + Cmn_GetPastDaysByYMD(st2.year, st2.month, st2.day)
                End If
                st2.year = st2.year - 1
                st2.month = 12
                st2.day = 31

            End If
        End While
        Cmn_GetPastDays = n
    End Function
    ''' <summary>
    ''' Inverse of Cmn_GetPastDaysByMD. It subtracts month lengths until the remainder fits, so 60
    ''' gives February 29 in a leap year and March 1 otherwise. A count beyond the length of the
    ''' year returns False and leaves m and d unchanged.
    ''' </summary>
    Public Function Cmn_GetMDbyPastDays(ByVal days As Integer, ByVal leap As Boolean, ByRef m As Integer, ByRef d As Integer) As Boolean
        Dim daysArray() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapArray() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        If leap Then
            If days > 366 Then
                Return False
            End If
        Else
            If days > 365 Then
                Return False
            End If
        End If
        m = 1

        Do While (True)
            If (leap = True) Then
                If (days <= leapArray(m)) Then
                    d = days
                    Exit Do
                Else
                    days = days - leapArray(m)
                End If
            Else
                If (days <= daysArray(m)) Then
                    d = days
                    Exit Do
                Else
                    days = days - daysArray(m)
                End If
            End If
            m = m + 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Appends one era start row. It returns 0 when the table already holds WAREKI_MAXINDEX rows.
    ''' On success it returns the Boolean True converted to Integer, which is -1.
    ''' </summary>
    Public Function Cmn_SetWarekiBaseData(ByVal ymd As String, ByVal gengo As String, ByVal gengo2 As String) As Integer
        If wareki_entry = WAREKI_MAXINDEX Then Return 0
        ' A 10-character value is read by position as year, month and day, whatever the separator
        ' characters are.
        If (Len(ymd) = 10) Then
            ' "2012/02/01"
            wareki_base(wareki_entry).year = CInt(Val(Left(ymd, 4)))
            wareki_base(wareki_entry).month = CInt(Val(Mid(ymd, 6, 2)))
            wareki_base(wareki_entry).day = CInt(Val(Right(ymd, 2)))
        Else ' "20120201" "840706"
            ' Any other value starts with a two-digit year that pivots at 80, so "840706" becomes
            ' 1984-07-06 and "190501" becomes 2019-05-01.
            If (Val(Left(ymd, 2)) >= 80) Then
                wareki_base(wareki_entry).year = CInt(Val(Left(ymd, 2)) + 1900)
            Else
                wareki_base(wareki_entry).year = CInt(Val(Left(ymd, 2)) + 2000)
            End If
            wareki_base(wareki_entry).month = CInt(Val(Mid(ymd, 3, 2)))
            wareki_base(wareki_entry).day = CInt(Val(Right(ymd, 2)))
        End If


        wareki_base(wareki_entry).gengo = gengo
        wareki_base(wareki_entry).gen = gengo2
        wareki_entry = wareki_entry + 1
        Cmn_SetWarekiBaseData = True
    End Function

    ''' <summary>
    ''' Fills week (1 = Sunday to 7 = Saturday) and, from the five-entry table, gengo, gen and nen.
    ''' Only indexes 0–4 of these arrays are read. For dates before 1868-09-08 it returns
    ''' False and leaves gengo, gen and nen as they were. CDate raises InvalidCastException when
    ''' year, month and day do not form a date.
    ''' </summary>
    Public Function Cmn_GetWarekiData(ByRef st As ST_DATE) As Boolean
        Dim gyear() As Integer = {1868, 1912, 1926, 1989, 2019, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim gmonth() As Integer = {9, 7, 12, 1, 5, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim gday() As Integer = {8, 30, 25, 8, 1, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim ggengo() As String = {"明治", "大正", "昭和", "平成", "令和", 31, 30, 31, 31, 30, 31, 30, 31}
        Dim ggen() As String = {"M", "T", "S", "H", "R", 31, 30, 31, 31, 30, 31, 30, 31}
        Dim i As Integer
        Cmn_GetWarekiData = True
        st.week = Weekday(CDate(Str(st.year) + "/" + Str(st.month) + "/" + Str(st.day)) _
                       , FirstDayOfWeek.Sunday)
        ' Scans from the latest entry back. A date belongs to entry i from that entry's first
        ' day on. nen = year - (start year - 1), so 1990-04-01 falls in entry 3 with nen 1990 -
        ' 1988 = 2.
        For i = 4 To 0 Step -1
            If ymdcmp(st.year, st.month, st.day _
                      , gyear(i), gmonth(i), gday(i)) >= 0 Then

                st.gengo = ggengo(i)
                st.gen = ggen(i)
                st.nen = st.year - (gyear(i) - 1)
                Exit Function
            End If
        Next i
        Cmn_GetWarekiData = False
    End Function

    ''' <summary>
    ''' Converts st.gen and st.nen to a Gregorian year as the era's start year + nen - 1, so H with
    ''' nen 2 gives 1989 + 1 = 1990. An unknown letter or an invalid result returns False and leaves
    ''' st unchanged. On success the copy has its week and era fields refilled by Cmn_GetWarekiData
    ''' before it is written back to st.
    ''' </summary>
    Public Function Cmn_GetSeirekiData(ByRef st As ST_DATE) As Boolean
        Dim gyear() As Integer = {1868, 1912, 1926, 1989, 2019, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim ggen() As String = {"M", "T", "S", "H", "R", 31, 30, 31, 31, 30, 31, 30, 31}
        Dim i As Integer
        Dim sttemp As ST_DATE

        sttemp = st
        Cmn_GetSeirekiData = False
        For i = 4 To 0 Step -1
            If ggen(i) = sttemp.gen Then

                Cmn_GetSeirekiData = True
                sttemp.year = gyear(i) + sttemp.nen - 1
            End If
        Next i
        If (Cmn_GetSeirekiData = False) Then Exit Function
        If (Cmn_isDate(sttemp) = False) Then
            Return False

        End If
        Call Cmn_GetWarekiData(sttemp)
        st = sttemp
        Return True
    End Function

    ''' <summary>
    ''' 2024 gives 24 and 1999 gives 99, and values below 1900 pass through unchanged.
    ''' </summary>
    Public Function Cmn_GetShortYear(ByVal yy As Integer) As Integer
        If (yy >= 2000) Then Return yy - 2000
        If (yy >= 1900) Then Return yy - 1900
        Return yy
    End Function

    ''' <summary>
    ''' Moves the date back n days, one at a time. Stepping back from day 1 takes the length of the
    ''' previous month, and January rolls to December 31 of the prior year. n = 0 leaves the date
    ''' unchanged.
    ''' </summary>
    Public Sub Cmn_GetBackDay(ByRef y As Integer, ByRef m As Integer, ByRef d As Integer, ByVal n As Integer)
        Dim days() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapdays() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

        Do While (True)
            If (n = 0) Then Return
            n -= 1
            d -= 1
            If (d = 0) Then
                If (m = 1) Then
                    y -= 1
                    m = 12
                    d = 31
                Else
                    m -= 1
                    If (y Mod 4 = 0 And (y Mod 100) <> 0) Or y Mod 400 = 0 Then
                        d = leapdays(m)
                    Else
                        d = days(m)
                    End If
                End If
            End If
        Loop
    End Sub
    Public Sub Cmn_GetBackDay(ByRef std As ST_DATE, ByVal n As Integer)
        Cmn_GetBackDay(std.year, std.month, std.day, n)
    End Sub

    ''' <summary>
    ''' Moves the date forward n days, one at a time, using the current month's length and the
    ''' Gregorian leap rule. 2024-02-28 plus 2 gives 2024-02-29 and then 2024-03-01. m must be 1 to
    ''' 12 for the table lookup.
    ''' </summary>
    Public Sub Cmn_GetForeDay(ByRef y As Integer, ByRef m As Integer, ByRef d As Integer, ByVal n As Integer)
        Dim days() As Integer = {0, 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim leapdays() As Integer = {0, 31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim day As Integer

        Do While (True)
            If (n = 0) Then Return
            n -= 1
            If (y Mod 4 = 0 And (y Mod 100) <> 0) Or y Mod 400 = 0 Then
                day = leapdays(m)
            Else
                day = days(m)
            End If
            d += 1
            If (d > day) Then
                If (m = 12) Then
                    y += 1
                    m = 1
                Else
                    m += 1
                End If
                d = 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Changes only the year, month and day of std. The time fields, week and era fields are left
    ''' as they were.
    ''' </summary>
    Public Sub Cmn_GetForeDay(ByRef std As ST_DATE, ByVal n As Integer)
        Cmn_GetForeDay(std.year, std.month, std.day, n)
    End Sub

    '-------------------------------
    ' サブルーチン名：Cmn_GetBackTime	
    ' 機能：std指定時刻よりmin分過去の年月日時分秒データを返す関数
    '-----------------------------------------------

    Public Sub Cmn_GetBackTime(ByRef std As ST_DATE, ByVal min As Integer)
        Dim r As Integer

        ' Works in minutes of the day. While min exceeds the minutes since midnight, it drops back
        ' to 23:59 of the previous day; then it subtracts what is left. 00:10 minus 30 leaves 19
        ' after the first step and ends at 23:40 of the previous day. Seconds are not touched.
        Do While (True)
            r = (std.hour * 60) + std.minute
            If (r < min) Then
                ' Stepping from 00:00 back to 23:59 takes one more minute.
                min = min - r - 1
                Cmn_GetBackDay(std, 1)
                std.hour = 23
                std.minute = 59
            Else
                r = r - min
                std.hour = r \ 60
                std.minute = r Mod 60
                min = 0
            End If
            If (min <= 0) Then Exit Do
        Loop
    End Sub


    '-------------------------------
    ' サブルーチン名：Cmn_GetForeTime	
    ' 機能：std指定時刻よりmin分経過後の年月日時分秒データを返す関数
    '-----------------------------------------------
    Public Sub Cmn_GetForeTime(ByRef std As ST_DATE, ByVal min As Integer)
        Dim r As Integer

        ' Adds min minutes in three passes: whole days of 1440, then hours, then single minutes,
        ' each carrying into the next day through Cmn_GetForeDay. 23:50 plus 1450 adds one day and
        ' then 10 minutes, ending at 00:00 two days after the start. A min of zero or less changes
        ' nothing, and seconds are not touched.
        r = min
        Do While (True)
            If (r < 1440) Then Exit Do
            Cmn_GetForeDay(std, 1)
            r = r - 1440
        Loop
        Do While (True)
            If (r < 60) Then Exit Do
            std.hour = std.hour + 1
            If (std.hour >= 24) Then
                std.hour = 0
                Cmn_GetForeDay(std, 1)
            End If
            r = r - 60
        Loop
        Do While (True)
            If (r <= 0) Then Exit Do
            std.minute = std.minute + 1
            If (std.minute >= 60) Then
                std.minute = 0
                std.hour = std.hour + 1
                If (std.hour >= 24) Then
                    std.hour = 0
                    Cmn_GetForeDay(std, 1)
                End If
            End If
            r = r - 1
        Loop
    End Sub

    ''' <summary>
    ''' Returns the year of the following month when fyear is True and its month otherwise. December
    ''' rolls to January of the next year, so 2024 and 12 give 2025 or 1.
    ''' </summary>
    Public Function Cmn_GetNextMonth(ByVal y As Integer, ByVal m As Integer, ByVal fyear As Boolean) As Integer
        If (m = 12) Then
            m = 1
            y = y + 1
        Else
            m = m + 1
        End If

        If (fyear = True) Then Return y
        Return m
    End Function
    Public Function Cmn_GetNextMonth(ByVal st As ST_DATE, ByVal fyear As Boolean) As Integer
        Return Cmn_GetNextMonth(st.year, st.month, fyear)
    End Function

    ''' <summary>
    ''' Works like Cmn_GetNextMonth going backwards, but y and m are ByRef. The caller's variables,
    ''' or st through the overload below, are therefore moved to the previous month as well as
    ''' returned.
    ''' </summary>
    Public Function Cmn_GetPrevMonth(ByRef y As Integer, ByRef m As Integer, ByVal fyear As Boolean) As Integer
        If (m = 1) Then
            m = 12
            y -= 1
        Else
            m -= 1
        End If

        If (fyear = True) Then Return y
        Return m
    End Function
    Public Function Cmn_GetPrevMonth(ByRef st As ST_DATE, ByVal fyear As Boolean) As Integer
        Return Cmn_GetPrevMonth(st.year, st.month, fyear)
    End Function
    ' 指定月前、後の年月日を返す
    '  st      [in,out]    過去、未来に遡上する年月日
    '  nmonth  [in]        1以上なら 未来月を返す これより小なら過去月を返す
    Public Sub Cmn_GetSideDate(ByRef st As ST_DATE, ByVal nmonth As Integer)
        ' Moves st by nmonth months, one at a time. The day is not adjusted, so January 31 plus 1
        ' gives a structure with month 2 and day 31, which Cmn_isDate rejects. The week and era
        ' fields are not refreshed.
        If (nmonth < 0) Then
            While (True)
                If (nmonth = 0) Then Exit Sub
                If (st.month = 1) Then
                    st.month = 12
                    st.year = st.year - 1
                Else
                    st.month -= 1
                End If
                nmonth += 1
            End While
        Else
            While (True)
                If (nmonth = 0) Then Exit Sub
                If (st.month = 12) Then
                    st.month = 1
                    st.year += 1
                Else
                    st.month += 1
                End If
                nmonth -= 1
            End While
        End If

    End Sub


    ' 日付データをフォーマットに従い取り出す関数
    '  type    [in]    フォーマットタイプ
    '  st      [in]    日付データ

    Public Function Cmn_GetDateString(ByVal type As String, _
        ByRef st As ST_DATE) As String

        Dim tp As String
        Dim sw As Integer
        Dim buf As String

        ' Builds text from a pattern of one-letter codes and copies any other character as is; an
        ' invalid date gives "". Because Cmn_GetWarekiData runs first on the ByRef st, the
        ' caller's week and era fields are updated as a side effect. For 2024-04-01, "y/M/D(W)"
        ' gives "2024/04/01(月)" and "gN" gives "R06".
        If (Cmn_isDate(st) = False) Then
            Cmn_GetDateString = ""
            Exit Function
        End If
        Call Cmn_GetWarekiData(st)

        buf = ""
        For sw = 1 To Len(type)

            tp = Mid(type, sw, 1)
            Select Case tp
                Case "y"
                    buf = buf + Format(st.year, "0000")
                Case "m"
                    buf = buf + Format(st.month, "0")
                Case "M"
                    buf = buf + Format(st.month, "00")
                ' "o" and "a" pad with a space instead of a zero, giving " 4" for April.
                Case "o"
                    If (st.month < 10) Then
                        buf = buf + " " + Format(st.month, "0")
                    Else
                        buf = buf + Format(st.month, "00")
                    End If
                Case "d"
                    buf = buf + Format(st.day, "0")
                Case "D"
                    buf = buf + Format(st.day, "00")
                Case "a"
                    If (st.day < 10) Then
                        buf = buf + " " + Format(st.day, "0")
                    Else
                        buf = buf + Format(st.day, "00")
                    End If

                Case "h"
                    buf = buf + Format(st.hour, "0")
                Case "H"
                    buf = buf + Format(st.hour, "00")
                Case "t"
                    buf = buf + Format(st.minute, "0")
                Case "T"
                    buf = buf + Format(st.minute, "00")
                Case "s"
                    buf = buf + Format(st.second, "0")
                Case "S"
                    buf = buf + Format(st.second, "00")
                Case "G"
                    buf = buf + st.gengo
                Case "g"
                    buf = buf + st.gen
                Case "n"
                    buf = buf + Format(st.nen, "0")
                Case "N"
                    buf = buf + Format(st.nen, "00")
                Case "W"
                    buf = buf + Cmn_GetWeekSpellKanji(st.week)
                Case Else
                    buf = buf + tp
            End Select
        Next sw
        Cmn_GetDateString = buf
    End Function
    ''' <summary>
    ''' The time fields stay 0 in the local structure, so h, H, t, T, s and S print zeros.
    ''' </summary>
    Public Function Cmn_GetDateString(ByVal type As String, _
    ByVal yy As Integer, _
    ByVal mm As Integer, _
    ByVal dd As Integer) As String
        Dim st As ST_DATE
        st.year = yy
        st.month = mm
        st.day = dd
        Return Cmn_GetDateString(type, st)
    End Function

    ''' <summary>
    ''' Formats the current date and time.
    ''' </summary>
    Public Function Cmn_GetDateString(ByVal type As String) As String
        Dim st As ST_DATE

        Call Cmn_GetDate(st)
        Return Cmn_GetDateString(type, st)
    End Function


    ''' <summary>
    ''' Applies CDate to a zero-padded year/month/day string, so the time is midnight. It raises
    ''' InvalidCastException when the parts do not form a date.
    ''' </summary>
    Public Function Cmn_YMDtoDATE(ByVal y As Integer, ByVal m As Integer, ByVal d As Integer _
        ) As Date
        Return CDate(Format(y, "0000") + "/" + Format(m, "00") + "/" + Format(d, "00"))
    End Function

    Public Function Cmn_STDATEtoDATE(ByRef st As ST_DATE) As Date
        Return CDate(Format(st.year, "0000") + "/" + Format(st.month, "00") + "/" + Format(st.day, "00"))
    End Function
    ''' <summary>
    ''' Copies the six date and time fields and always returns True. The week and era fields are not
    ''' filled.
    ''' </summary>
    Public Function Cmn_DATEtoSTDATE(ByRef st As ST_DATE, ByVal dt As Date) As Boolean
        st.year = dt.Year
        st.month = dt.Month
        st.day = dt.Day
        st.hour = dt.Hour
        st.minute = dt.Minute
        st.second = dt.Second
        Return True
    End Function

    ''' <summary>
    ''' Empty text, text shorter than 8 characters, or text starting with a year below 1850 is
    ''' treated as no date: st is cleared and True is returned. Exactly 14 characters are read by
    ''' position as yyyyMMddHHmmss, so "20240401093000" gives 09:30:00 on 2024-04-01. Other text
    ''' goes through CDate, and a failed parse also clears st and returns True. Otherwise the result
    ''' is Cmn_isDate, which does not look at the time.
    ''' </summary>
    Public Function Cmn_GetYMDHMSFromString(ByVal str As String, ByRef st As ST_DATE) As Boolean
        Dim buf As String
        Dim dt As Date

        If (str = "" Or Len(str) < 8) Then
            Call Cmn_ClearDateStructure(st)
            Return True
        End If

        If (Val(Left(str, 4)) < 1850) Then
            Call Cmn_ClearDateStructure(st)
            Return True
        End If

        If (Len(str) = 14) Then
            buf = Left(str, 4)
            ' Each slice is converted by implicit String-to-Integer conversion, which raises
            ' InvalidCastException for a slice that is not numeric.
            st.year = buf
            buf = Mid(str, 5, 2)
            st.month = buf
            buf = Mid(str, 7, 2)
            st.day = buf

            buf = Mid(str, 9, 2)
            st.hour = buf
            buf = Mid(str, 11, 2)
            st.minute = buf
            buf = Mid(str, 13, 2)
            st.second = buf
            Return Cmn_isDate(st)
        Else
            Try
                dt = CDate(str)
            Catch ex As Exception
                Call Cmn_ClearDateStructure(st)
                Return True
            End Try
            st.year = dt.Year
            st.month = dt.Month
            st.day = dt.Day
            st.hour = dt.Hour
            st.minute = dt.Minute
            st.second = dt.Second
            Return Cmn_isDate(st)
        End If
    End Function

    ''' <summary>
    ''' Unlike Cmn_GetYMDHMSFromString, text that CDate cannot parse returns False. st is cleared
    ''' first, so a failure leaves it zeroed.
    ''' </summary>
    Public Function Cmn_GetYMDHMSFromString2(ByVal str As String, ByRef st As ST_DATE) As Boolean
        Dim dt As Date

        Call Cmn_ClearDateStructure(st)
        On Error GoTo err
        dt = CDate(str)

        On Error GoTo 0
        st.year = dt.Year
        st.month = dt.Month
        st.day = dt.Day
        st.hour = dt.Hour
        st.minute = dt.Minute
        st.second = dt.Second
        If (Cmn_isDate(st) = False) Then Return False
        Return True
err:
        Return False
    End Function


    ' S51 msrのデータから年月日を取り出す
    Public Function Cmn_GetYMDFromString(ByVal str As String, ByRef st As ST_DATE) As Boolean
        Dim i As Integer
        Dim buf As String
        Dim buf2 As String
        Dim buf3 As String
        Dim ch As String
        ' Normalizes the text: it narrows and uppercases it, removes spaces, replaces era names by
        ' their letters and replaces 年, 月 and 日 by '.'. It then reads either an era date or a
        ' Gregorian date. On success year, month, day, week and the era fields are all set, and
        ' the time fields are cleared.
        buf = StrConv(str, VbStrConv.Narrow)
        buf = StrConv(buf, VbStrConv.Uppercase)
        buf3 = ""
        For i = 1 To Len(buf)
            If Mid(buf, i, 1) <> " " Then
                buf3 = buf3 + Mid(buf, i, 1)
            End If
        Next i
        buf3 = Replace(buf3, "明治", "M")
        buf3 = Replace(buf3, "大正", "T")
        buf3 = Replace(buf3, "昭和", "S")
        buf3 = Replace(buf3, "平成", "H")
        buf3 = Replace(buf3, "令和", "R")
        buf3 = Replace(buf3, "年", ".")
        buf3 = Replace(buf3, "月", ".")
        buf3 = Replace(buf3, "日", ".")

        If (buf3 = "") Then Return False
        buf = buf3
        buf3 = ""
        buf2 = Left(buf, 1)
        ' Keeps only digits, turning each run of other characters after a digit into one '.'. A
        ' leading R, H, S, T or M is skipped here and kept in buf2, so "H2.4.1." becomes "2.4.1.".
        For i = 1 To Len(buf)
            ch = Mid(buf, i, 1)
            If (i = 1 And (ch = "R" Or ch = "H" Or ch = "S" Or ch = "T" Or ch = "M")) Then
                Continue For
            End If
            If (ch >= "0" And ch <= "9") Then
                buf3 = buf3 + ch
            Else
                If (Len(buf3) > 0 AndAlso (Right(buf3, 1) >= "0" And Right(buf3, 1) <= "9")) Then
                    buf3 = buf3 + "."
                End If
            End If
        Next i
        Call Cmn_ClearDateStructure(st)
        If (buf2 = "R" Or buf2 = "H" Or buf2 = "S" Or buf2 = "T" Or buf2 = "M") Then
            ' A first field of six digits is read as nnMMdd; otherwise the fields are nen, month
            ' and day. So "平成2年4月1日" becomes "H2.4.1." and reads nen 2, month 4 and day 1, which
            ' Cmn_GetSeirekiData turns into 1990.
            If (Len(buf3) < 2) Then Return False
            buf = buf3
            Cmn_GetStringCSV(buf, buf3, 1, ".")
            If (Len(buf3) = 6) Then
                st.nen = Val(Left(buf3, 2))
                st.month = Val(Mid(buf3, 3, 2))
                st.day = Val(Right(buf3, 2))
            Else
                st.nen = Val(buf3)
                Cmn_GetStringCSV(buf, buf3, 2, ".")
                st.month = Val(buf3)
                Cmn_GetStringCSV(buf, buf3, 3, ".")
                st.day = Val(buf3)
            End If
            st.gen = buf2
            Return Cmn_GetSeirekiData(st)
        Else
            buf = buf3
            Cmn_GetStringCSV(buf, buf3, 1, ".")
            ' Eight digits are read as yyyyMMdd; otherwise year, month and day are the first three
            ' fields. A leading letter other than R, H, S, T or M was dropped as a non-digit, and the
            ' rest is read this way.
            If (Len(buf3) = 8) Then
                st.year = Val(Left(buf3, 4))
                st.month = Val(Mid(buf3, 5, 2))
                st.day = Val(Right(buf3, 2))
            Else
                st.year = Val(buf3)
                Cmn_GetStringCSV(buf, buf3, 2, ".")
                st.month = Val(buf3)
                Cmn_GetStringCSV(buf, buf3, 3, ".")
                st.day = Val(buf3)
            End If
            If (Cmn_isDate(st) = False) Then
                Return False

            End If
            Return Cmn_GetWarekiData(st)
        End If

    End Function

    ''' <summary>
    ''' Returns UTF-16 little-endian bytes, two per character, without a byte order mark.
    ''' </summary>
    Public Function cmn_UnicodeStringToBytes(ByVal str As String) As Byte()
        Return System.Text.Encoding.Unicode.GetBytes(str)
    End Function
    ' サブルーチン名：cmn_sepName	
    ' 機能：文字列str内の文字列を順にbufに入れる
    ' 戻り値：bufの個数
    Public Function cmn_sepName(ByVal name As String, ByRef buf() As String) As Integer
        Dim space_c As String
        Dim s() As String
        Dim s2 As String
        Dim wk As String

        space_c = name.Replace("　", " ")
        Dim i As Integer
        wk = space_c.Trim()
        ' Repeats until no double space remains, because one pass of Replace turns three spaces
        ' into two.
        Do
            wk = wk.Replace("  ", " ")
        Loop While wk.IndexOf("  ") >= 0
        s = wk.Split(" "c)

        ReDim buf(2)

        For i = 0 To 2
            buf(i) = ""
        Next
        i = 0
        For Each s2 In s
            buf(i) = s2
            i = i + 1
            If (i > 2) Then Exit For
        Next
        Return i
    End Function
    ' 文字列中の スペースを切る
    Public Sub Com_CutSpace(ByRef buf As String, ByVal str As String)
        ' Removes only half-width spaces; full-width spaces and other whitespace are kept.
        Dim i As Integer
        buf = ""
        For i = 1 To Len(str)
            If (Mid(str, i, 1) <> " ") Then
                buf = buf + Mid(str, i, 1)
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Counts bytes in Shift_JIS, where half-width characters take 1 byte and full-width ones 2, so
    ''' "aあ" gives 3.
    ''' </summary>
    Public Function cmn_LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    'str中、先頭から左にlバイト(半角バイト)の文字列を返す
    'str    [in]    対象文字列
    'l      [in]    バイト数
    Public Function Com_LeftB(ByVal str As String, ByVal l As Integer) As String
        Dim sw As Integer
        Dim size As Integer
        Dim buf As String

        size = 0
        buf = ""
        ' Appends characters while adding their width, 1 for a single-byte character and 2
        ' otherwise as judged by isCharSingleByte. It stops once the running width equals l, so
        ' "あいう" with l = 4 gives "あい". The loop reads at most l characters.
        For sw = 1 To l
            buf = buf & Mid(str, sw, 1)
            If (isCharSingleByte(Mid(str, sw, 1)) = True) Then
                size = size + 1
            Else
                size = size + 2
            End If
            If (l = size) Then
                Exit For
            End If
        Next sw
        Return buf
    End Function


    ' サブルーチン名：mmtop	
    ' 機能：mmをポイントにかえす関数
    ' 戻り値：ポイント
    Public Function mmtop(ByVal val As Single)
        Dim i As Single
        ' Converts millimetres to points through twips: 56.7 twips per millimetre, divided by 20
        ' twips per point, so 10 mm gives 28.35.
        i = (val * 56.7)
        mmtop = i / 20
    End Function

    ' サブルーチン名：ptotwip	
    ' 機能：ポイントをツイップにかえす関数
    ' 戻り値：ツイップ
    Public Function ptotwip(ByVal val As Integer) As Integer
        ' There are 20 twips per point.
        ptotwip = val * 20
    End Function

    ''' <summary>
    ''' Tests only the first character, counting its bytes in Encoding.Default, so the result
    ''' depends on the process's default encoding. An empty string counts 0 bytes and gives False.
    ''' </summary>
    Public Function isCharSingleByte(ByVal str As String) As Boolean
        If (System.Text.Encoding.Default.GetByteCount(Mid(str, 1, 1)) = 1) Then
            Return True
        End If
        Return False
    End Function
    ' true なら半角文字のみ
    Public Function isStringSingleByte(ByVal Str As String) As Boolean
        Dim lp As Integer
        ' Each character is tested on its own, and an empty string gives True.
        For lp = 1 To Str.Length
            If (Not isCharSingleByte(Mid(Str, lp, 1))) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Tells whether the first character of kana belongs to row gyou (0 to 9) of kana_gyou; a gyou
    ''' outside that range returns False. Row 9 also accepts an empty kana and any first character
    ''' found in no row, so "さくら" matches row 2 and "x" matches row 9.
    ''' </summary>
    Public Function Cmn_isTargetKanaGyou(ByVal gyou As Integer, ByVal kana As String) As Boolean
        ' 50音 "あいうえお","かきくけこが..."
        ' １文字目  ==> 音判定
        ' ひらかなのみ入力が条件
        Dim l As Integer
        Dim i As Integer
        Dim flg As Boolean
        Dim kana2 As String

        If (gyou < 0 Or gyou > 9) Then
            Return False
        End If
        kana2 = StrConv(kana, VbStrConv.Hiragana Or VbStrConv.Wide)
        l = Len(kana2)
        If (l < 1) Then
            If (gyou = 9) Then
                Return True
            Else
                Return False
            End If
        End If
        flg = False
        For i = 0 To 9
            For l = 1 To kana_gyou(i).Length
                If (Mid(kana, 1, 1) = Mid(kana_gyou(i), l, 1)) Then
                    flg = True
                    If (gyou = i) Then Return True
                End If
            Next l
        Next i
        If (flg = False And gyou = 9) Then
            Return True
        End If
        Return False
    End Function
    ' サブルーチン名：Cmn_GetStringCSV	
    ' 機能：CSV区切り文字列中の項目をベツの文字列に取り出す関数
    ' 戻り値：取り出し文字列長

    Public Function Cmn_GetStringCSV(ByVal str As String, ByRef buf As String _
    , ByVal no As Integer, ByVal sep As String) As Integer
        Dim fdq As Boolean
        Dim i, n As Integer
        Dim buf2 As String
        Dim lbuf As Integer

        ' Copies field no (counting from 1) of str into buf and returns its length. Separators
        ' inside double quotes do not split, and a field longer than two characters that starts
        ' and ends with a quote loses those quotes. Field 2 of a,"b,c",d is therefore b,c with
        ' length 3. A no below 1, a no past the last field, or an empty field all give "" and 0.
        buf = ""
        lbuf = 0
        If (no >= 1) Then
            buf2 = ""
            n = 1

            fdq = False
            i = 1
            ' The first pass counts unquoted separators to find where field no starts, and leaves
            ' i on its first character.
            While (True)
                If (no = n) Then Exit While
                If (i > Len(str)) Then Exit While
                If (Mid(str, i, 1) = Chr(34)) Then
                    If (fdq = True) Then
                        fdq = False
                    Else
                        fdq = True
                    End If
                End If
                If (Mid(str, i, 1) = sep And fdq = False) Then
                    n = n + 1
                End If
                i = i + 1
            End While
            If (n = no) Then
                fdq = False
                ' The second pass copies up to the next unquoted separator or the end, keeping any
                ' quotes for the check below.
                Do While (True)

                    If (i > Len(str)) Then Exit Do
                    If (Mid(str, i, 1) = Chr(34)) Then
                        If (fdq = True) Then
                            fdq = False
                        Else
                            fdq = True
                        End If
                    End If
                    If (Mid(str, i, 1) = sep And fdq = False) Then Exit Do
                    buf2 = buf2 + Mid(str, i, 1)
                    i = i + 1
                Loop
                If (Len(buf2) > 2 And Left(buf2, 1) = Chr(34) And Right(buf2, 1) = Chr(34)) Then
                    buf = Mid(buf2, 2, Len(buf2) - 2)
                Else
                    buf = buf2
                End If

                lbuf = Len(buf)
            End If
        End If
        Return lbuf
    End Function

    ''' <summary>
    ''' Splits on sep without quote handling, converts each field with Val and stores it into arg,
    ''' which the caller must size. A trailing separator adds no entry, but an inner empty field
    ''' stores 0, so "1,2,,3" stores 1, 2, 0 and 3 and returns 4. With max above 0 it stops after
    ''' max fields.
    ''' </summary>
    Public Function Cmn_GetStringCSV_INT(ByVal str As String, _
    ByVal sep As String, _
    ByRef arg() As Integer, _
    Optional ByVal max As Integer = 0) As Integer

        Dim i, no As Integer
        Dim buf As String

        no = 0
        i = 1
        buf = ""
        Do
            If (i > Len(str)) Then
                If (buf = "") Then Exit Do
                arg(no) = CInt(Val(buf))
                no = no + 1
                Exit Do
            End If

            If (Mid(str, i, 1) = sep) Then

                arg(no) = CInt(Val(buf))
                no = no + 1
                buf = ""
                If (max > 0 And max = no) Then Exit Do

            Else
                buf = buf + Mid(str, i, 1)
            End If
            i = i + 1
        Loop

        Return no
    End Function

    ''' <summary>
    ''' Splits the same way as the Integer version, but stores the raw text of each field.
    ''' </summary>
    Public Function Cmn_GetStringCSV_STRING(ByVal str As String, _
    ByVal sep As String, _
    ByRef arg() As String, _
    Optional ByVal max As Integer = 0) As Integer

        Dim i, no As Integer
        Dim buf As String

        no = 0
        i = 1
        buf = ""
        Do

            If (i > Len(str)) Then

                If (buf = "") Then Exit Do

                arg(no) = buf
                no = no + 1
                Exit Do


            End If

            If (Mid(str, i, 1) = sep) Then

                arg(no) = buf
                no = no + 1
                buf = ""

                If (max > 0 And max = no) Then Exit Do

            Else
                buf = buf + Mid(str, i, 1)
            End If
            i = i + 1
        Loop

        Return no


    End Function


    ''' <summary>
    ''' Each field is parsed by Cmn_GetYMDHMSFromString, whose return value is not used, so a field
    ''' it cannot read leaves a cleared entry. There is no max limit, so arg must hold every field.
    ''' </summary>
    Public Function Cmn_GetStringCSV_YMDHMS(ByVal str As String, _
    ByVal sep As String, _
    ByRef arg() As ST_DATE) As Integer

        Dim i, no As Integer
        Dim buf As String

        no = 0
        i = 1
        buf = ""
        Do
            If (i > Len(str)) Then
                If (buf = "") Then Exit Do
                Call Cmn_GetYMDHMSFromString(buf, arg(no))
                no = no + 1
                Exit Do
            End If

            If (Mid(str, i, 1) = sep) Then

                Call Cmn_GetYMDHMSFromString(buf, arg(no))
                no += 1
                buf = ""

            Else
                buf = buf + Mid(str, i, 1)
            End If
            i = i + 1

        Loop

        Return no

    End Function


    ' サブルーチン名：Cmn_GetStringCSV_STRING	
    ' 機能：CSV区切り文字列中の項目をベツの文字列に取り出す関数
    ' 戻り値：取り出し項目数

    Public Function Cmn_GetStringCSV_STRING(ByVal str As String, _
    ByVal sep As String, _
    ByRef arg As ArrayList) As Integer

        Dim i, no As Integer
        Dim buf As String

        ' Clears arg first and then adds every field. Otherwise it works like the array version
        ' with no limit.
        arg.Clear()

        no = 0
        i = 1
        buf = ""
        Do
            If (i > Len(str)) Then
                If (buf = "") Then Exit Do
                arg.Add(buf)
                no = no + 1
                Exit Do
            End If

            If (Mid(str, i, 1) = sep) Then
                arg.Add(buf)
                no += 1
                buf = ""

            Else
                buf = buf + Mid(str, i, 1)
            End If
            i = i + 1

        Loop

        Return no

    End Function

    ''' <summary>
    ''' Adds only the fields that cmn_CInt turns into a value above 0, but counts every field. So
    ''' "3,0,x,5" puts 3 and 5 in arg and returns 4, and the return value can exceed arg.Count.
    ''' </summary>
    Public Function Cmn_GetStringCSV_INT(ByVal str As String, _
    ByVal sep As String, _
    ByRef arg As ArrayList) As Integer

        Dim i, no As Integer
        Dim buf As String

        arg.Clear()
        no = 0
        i = 1
        buf = ""
        Dim ret As Integer
        Do
            If (i > Len(str)) Then
                If (buf = "") Then Exit Do
                ret = cmn_CInt(buf)
                If (ret > 0) Then
                    arg.Add(cmn_CInt(buf))
                End If
                no = no + 1
                Exit Do
            End If

            If (Mid(str, i, 1) = sep) Then
                ret = cmn_CInt(buf)
                If (ret > 0) Then
                    arg.Add(cmn_CInt(buf))
                End If
                no += 1
                buf = ""

            Else
                buf = buf + Mid(str, i, 1)
            End If
            i = i + 1

        Loop
        Return no

    End Function

    ' サブルーチン名：Cmn_GetStringCSVtoEnd	
    ' 機能：CSV区切り文字列中の項目をベツの文字列に取り出す関数
    '       n番目からの残りをすべて取り出す
    ' 戻り値：取り出し文字列長

    Public Function Cmn_GetStringCSVtoEnd(ByVal str As String, ByRef buf As String _
    , ByVal no As Integer, ByVal sep As String) As Integer

        Dim fdq As Boolean
        Dim i, n As Integer

        buf = ""

        ' Finds field no the same way as Cmn_GetStringCSV and returns everything from it to the
        ' end, separators and quotes included, so field 2 of "a,b,c" gives "b,c".
        If (no < 1) Then Return 0

        fdq = False
        n = 1
        i = 1

        Do
            If (no = n) Then Exit Do
            If (i > Len(str)) Then Exit Do
            If (Mid(str, i, 1) = Chr(34)) Then
                If (fdq = True) Then
                    fdq = False
                Else
                    fdq = True
                End If
            End If
            If (Mid(str, i, 1) = sep And fdq = False) Then
                n += 1
            End If
            i += 1
        Loop

        If (n = no) Then
            buf = Mid(str, i)
        Else
            Return 0
        End If

        Return Len(buf)

    End Function

    ' サブルーチン名：cmn_SearchKeyString	
    ' 機能：key=value,のvalueを取り出す
    Public Function cmn_SearchKeyString(ByVal szprm As String, ByVal key As String) As String
        Dim sw As Integer
        Dim buf As String

        buf = ""
        ' Returns the text after the first occurrence of key followed by '=', up to the next comma
        ' or the end. "id=5,mode=x" with key "mode" gives "x", and a missing key gives "".
        sw = InStr(1, szprm, key + "=")
        If (sw < 1) Then Return ""
        sw = sw + Len(key) + 1
        Do While (True)
            If (sw > Len(szprm)) Then Exit Do
            If (Mid(szprm, sw, 1) = ",") Then Exit Do
            buf = buf + Mid(szprm, sw, 1)
            sw = sw + 1
        Loop
        Return buf

    End Function

    ' temple命令では
    ' from,       最終行を参照した時にEof(eof)="true" となる
    ' to,         読み込みを終了する行オフセット
    ' 1行目を0とする
    Public Function Cmn_GetLineStrings(ByVal str As String, ByRef buf As String _
    , ByVal size As Integer, ByVal line As Integer) As Integer

        Dim i, sw As Integer
        Dim buf2 As String

        buf = ""

        ' Returns line number line, counting the first line as 1, and its length. Lines end at CR,
        ' LF characters are dropped, and a line longer than size characters is cut so the rest
        ' counts as the next line. With size 3, "abcde" has the lines "abc" and "de". A line past
        ' the end gives "" and 0.
        sw = 1
        i = 1

        While True
            buf2 = ""
            While True
                If (sw > Len(str)) Then Exit While
                If (Mid(str, sw, 1) = Chr(13)) Then
                    sw += 1
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(10)) Then
                    sw += 1
                Else
                    buf2 = buf2 + Mid(str, sw, 1)
                    sw += 1
                    If (Len(buf2) >= size) Then
                        Exit While
                    End If
                End If
            End While
            If (line = i) Then
                buf = buf2
                Exit While
            End If
            If (sw > Len(str)) Then Exit While
            i += 1
        End While

        Return Len(buf)

    End Function
    ' サブルーチン名：Cmn_GetLineStrings	
    ' 機能：１行を越える場合に基本２行以降の１行目に １行文字列をsize指定による
    ' 取り出し。複数行対応のGetSetof....でしようする
    ' 戻り値：仕様行数を返す
    ' エスケープ文字\n　 改行コード(０A)。
    ' Chr13  キャリッジリターン(０D)

    Public Function Cmn_GetLineStrings(ByVal str As String, ByRef buf() As String _
    , ByVal size As Integer, ByVal max As Integer, ByVal bKinsoku As Boolean) As Integer

        Dim i, sw As Integer
        Dim buf2 As String
        Dim bEofFlg As Boolean
        Dim bNextFlg As Boolean

        ' Wraps str into buf, up to max lines of size characters each, and returns the number of
        ' lines stored; buf must hold at least max elements. Lines end at CR and LF is dropped,
        ' and a CR right after a line filled to size is consumed when more text follows, so it
        ' adds no empty line. With bKinsoku, a '。' right after a full line is stepped over and not
        ' copied. A final empty segment is not stored.
        For i = 0 To max - 1
            buf(i) = ""
        Next i

        sw = 1
        i = 0
        bEofFlg = False

        While (True)
            buf2 = ""
            bNextFlg = False
            While True
                If (sw > Len(str)) Then
                    bEofFlg = True
                    Exit While
                End If

                If (Mid(str, sw, 1) = Chr(13)) Then
                    sw += 1
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(10)) Then
                    sw += 1
                Else
                    buf2 = buf2 + Mid(str, sw, 1)
                    sw += 1

                    If (Len(buf2) >= size) Then
                        If (bKinsoku = True And sw <= Len(str) And (Mid(str, sw, 1)) = "。") Then
                            sw += 1
                        End If
                        bNextFlg = True
                        Exit While
                    End If
                End If
            End While
            If (bNextFlg = True And sw < Len(str) And (Mid(str, sw, 1)) = Chr(13)) Then
                sw += 1
            End If

            If bEofFlg = True Then
                If buf2 <> "" Then
                    buf(i) = buf2
                    i += 1

                End If
                Exit While
            Else
                buf(i) = buf2
                i += 1
                If (i >= max) Then Exit While
            End If


        End While

        Return i

    End Function

    ''' <summary>
    ''' Wraps without the '。' rule.
    ''' </summary>
    Public Function Cmn_GetLineStrings(ByVal str As String, ByRef buf() As String _
    , ByVal size As Integer, ByVal max As Integer) As Integer

        Return Cmn_GetLineStrings(str, buf, size, max, False)
    End Function


    ' サブルーチン名：Cmn_GetLineStringsHalf	
    ' 機能：１行を越える場合に基本２行以降の１行目に １行文字列をsize指定による
    ' 取り出し。複数行対応のGetSetof....でしようする
    ' 戻り値：仕様行数を返す
    ' エスケープ文字\n　 改行コード(他は無視)

    Public Function Cmn_GetLineStringsHalf(ByVal str As String, ByRef buf() As String _
    , ByVal size As Integer, ByVal max As Integer) As Integer

        Dim i, sw As Integer
        Dim buf2 As String
        Dim bEofFlg As Boolean
        Dim bNextFlg As Boolean
        Dim bsw As Boolean
        Dim iLen As Integer

        ' Like Cmn_GetLineStrings, but size counts full-width columns: a single-byte character
        ' counts as half a column, tracked by bsw, so two of them fill one. When a line fills on
        ' an odd single-byte character, the next single-byte character is taken too, keeping pairs
        ' together. With size 2, "abcdef" gives "abcd" and "ef".
        For i = 0 To max - 1
            buf(i) = ""
        Next i

        sw = 1
        i = 0
        bEofFlg = False
        While True
            buf2 = ""
            bNextFlg = False
            iLen = 0
            bsw = False
            While True

                If (sw > Len(str)) Then
                    bEofFlg = True
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(13)) Then
                    sw += 1
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(10)) Then
                    sw += 1
                Else
                    If (isCharSingleByte(Mid(str, sw, 1)) = True) Then
                        If (bsw = True) Then
                            bsw = False
                            buf2 = buf2 + Mid(str, sw, 1)
                        Else
                            bsw = True
                            buf2 = buf2 + Mid(str, sw, 1)
                            iLen = iLen + 1
                        End If
                    Else
                        buf2 = buf2 + Mid(str, sw, 1)
                        iLen = iLen + 1
                    End If
                    sw = sw + 1
                    If (iLen >= size) Then

                        ' Only a single-byte character is pulled in this way; a CR, an LF or a
                        ' double-byte character starts the next line instead.
                        If (bsw = True And sw <= Len(str) _
                        ) Then
                            If Not (Mid(str, sw, 1) = Chr(13) _
                                Or Mid(str, sw, 1) = Chr(10) _
                                Or isCharSingleByte(Mid(str, sw, 1)) = False) Then
                                buf2 = buf2 + Mid(str, sw, 1)
                                sw += 1
                            End If
                        End If
                        bNextFlg = True
                        Exit While
                    End If
                End If
            End While
            If (bNextFlg = True And sw < Len(str) And (Mid(str, sw, 1)) = Chr(13)) Then
                sw += 1
            End If
            If (bEofFlg = True) Then
                If (buf2 <> "") Then
                    buf(i) = buf2
                    i += 1
                End If
                Exit While
            Else
                buf(i) = buf2
                i += 1
                If (i >= max) Then Exit While
            End If
        End While

        Return i

    End Function

    ''' <summary>
    ''' Same as Cmn_GetLineStringsHalf with one more step. After a full line, one following closing
    ''' mark from the list below is appended, so the next line does not begin with it. The line can
    ''' then exceed size by that one character.
    ''' </summary>
    Public Function Cmn_GetLineStringsHalfKinsoku(ByVal str As String, ByRef buf() As String _
    , ByVal size As Integer, ByVal max As Integer) As Integer

        Dim i, sw As Integer
        Dim buf2 As String
        Dim bEofFlg As Boolean
        Dim bNextFlg As Boolean
        Dim bsw As Boolean
        Dim iLen As Integer

        For i = 0 To max - 1
            buf(i) = ""
        Next i

        sw = 1
        i = 0
        bEofFlg = False
        While True
            buf2 = ""
            bNextFlg = False
            iLen = 0
            bsw = False
            While True

                If (sw > Len(str)) Then
                    bEofFlg = True
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(13)) Then
                    sw += 1
                    Exit While
                End If
                If (Mid(str, sw, 1) = Chr(10)) Then
                    sw += 1
                Else
                    If (isCharSingleByte(Mid(str, sw, 1)) = True) Then
                        If (bsw = True) Then
                            bsw = False
                            buf2 = buf2 + Mid(str, sw, 1)
                        Else
                            bsw = True
                            buf2 = buf2 + Mid(str, sw, 1)
                            iLen = iLen + 1
                        End If
                    Else
                        buf2 = buf2 + Mid(str, sw, 1)
                        iLen = iLen + 1
                    End If
                    sw = sw + 1
                    If (iLen >= size) Then

                        If (bsw = True And sw <= Len(str) _
                        ) Then
                            If Not (Mid(str, sw, 1) = Chr(13) _
                                Or Mid(str, sw, 1) = Chr(10) _
                                Or isCharSingleByte(Mid(str, sw, 1)) = False) Then
                                buf2 = buf2 + Mid(str, sw, 1)
                                sw += 1
                            End If
                        End If
                        If (sw <= Len(str) _
                            And (Mid(str, sw, 1) = "。" Or Mid(str, sw, 1) = "｡" _
                                Or Mid(str, sw, 1) = "、" Or Mid(str, sw, 1) = "､" _
                                Or Mid(str, sw, 1) = "ﾟ" Or Mid(str, sw, 1) = "ﾞ" _
                                Or Mid(str, sw, 1) = "）" Or Mid(str, sw, 1) = "」") _
                            ) Then
                            buf2 = buf2 + Mid(str, sw, 1)
                            sw += 1
                        End If

                        bNextFlg = True
                        Exit While
                    End If
                End If
            End While
            If (bNextFlg = True And sw < Len(str) And (Mid(str, sw, 1)) = Chr(13)) Then
                sw += 1
            End If
            If (bEofFlg = True) Then
                If (buf2 <> "") Then
                    buf(i) = buf2
                    i += 1
                End If
                Exit While
            Else
                buf(i) = buf2
                i += 1
                If (i >= max) Then Exit While
            End If
        End While

        Return i

    End Function


    ' フルパスからファイル名を取り除く
    Public Function Cmn_DeleteFileNameInFullPath(ByVal str As String) As String
        Dim i As Integer

        ' Returns the text before the last backslash, so "C:\work\a.txt" gives "C:\work".
        For i = Len(str) To 1 Step -1
            If (Mid(str, i, 1) = "\") Then
                Return Left(str, i - 1)
            End If
        Next i
    End Function

    ' 住所の取り出し
    Public Function Cmn_SepAddress(ByVal addr As String, ByVal size As Integer, ByRef buf() As String) As Integer
        Dim l As Integer
        Dim sw As Integer
        Dim sw2 As Integer
        Dim sw3 As Integer
        Dim buf2 As String

        sw3 = 0
        For sw = 0 To 1
            buf(sw) = ""
        Next

        ' Splits an address into at most two lines of about size characters in buf(0) and buf(1),
        ' which the caller provides, and returns how many lines hold text. Text that fits gives
        ' one line, and text over twice size is cut so that its last size characters form the
        ' second line. Otherwise it tries the first run of spaces, then the end of the last 号, 番,
        ' 丁目, 村, 町, 区 or 市, and takes the first split whose first line fits. Failing all of these,
        ' it cuts after size characters.
        l = Len(addr)

        If (l = 0) Then Return 0
        If l > (size * 2) Then
            buf(0) = Left(addr, l - size)
            buf(1) = Right(addr, size)
            Return 2
        End If

        If (Len(addr) <= size) Then
            buf(0) = addr
            Return 1
        End If

        If (addr.Length > size) Then
            sw2 = 0
            sw3 = 0
            Dim sep(3) As String
            sep(0) = ""
            sep(1) = ""

            ' Characters before the first space go to sep(0) and the rest to sep(1). Spaces before
            ' any text and the run right after the first part are dropped, and later spaces are
            ' kept. With size 5, "A市 B町1" gives "A市" and "B町1".
            For sw = 1 To addr.Length
                If (Mid(addr, sw, 1) = " " Or Mid(addr, sw, 1) = "　") Then
                    If (sep(0).Length) Then
                        sw3 = 1
                        If sep(1).Length Then
                            sep(sw3) += Mid(addr, sw, 1)
                        End If
                    End If
                Else
                    sep(sw3) += Mid(addr, sw, 1)
                End If
            Next

            If sep(0).Length > size _
                Or sep(1).Length > size _
            Then
            Else
                buf(0) = sep(0)
                buf(1) = sep(1)
                If (buf(1).Length > 0) Then
                    Return 2
                ElseIf buf(0).Length > 0 Then
                    Return 1
                Else
                    Return 0
                End If

            End If

        End If

        buf2 = ""

        ' buf2 is addr reversed, so InStr finds the last occurrence in addr, and sw3 - 1 is the
        ' number of characters after that marker. With size 8, "X市Y町1丁目2番3号" is not split at 号 or
        ' 番, which leave first lines of 11 and 9 characters. 丁目, found as "目丁" at reversed
        ' position 5, splits it into "X市Y町1丁目" and "2番3号".
        For sw = l To 1 Step -1
            buf2 = buf2 + Mid(addr, sw, 1)
        Next

        sw3 = InStr(buf2, "号")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))

            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)

                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            Else
                ' If the first line ending at the last 号 is still too long, the next-to-last 号 is
                ' tried once.
                If (sw3 < Len(buf2)) Then
                    sw3 = InStr(sw3 + 1, buf2, "号")

                    If (sw3 > 0) Then
                        buf(0) = Left(addr, Len(addr) - (sw3 - 1))
                        If (Len(buf(0)) <= size) Then
                            buf(1) = Right(addr, sw3 - 1)

                            If (Len(buf(1)) > 0) Then
                                Return 2
                            Else
                                Return 1
                            End If
                        End If
                    End If
                End If

            End If
        End If

        sw3 = InStr(buf2, "番")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        sw3 = InStr(buf2, "目丁")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        sw3 = InStr(buf2, "村")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        sw3 = InStr(buf2, "町")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        sw3 = InStr(buf2, "区")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        sw3 = InStr(buf2, "市")
        If (sw3 > 0) Then
            buf(0) = Left(addr, Len(addr) - (sw3 - 1))
            If (Len(buf(0)) <= size) Then
                buf(1) = Right(addr, sw3 - 1)
                If (Len(buf(1)) > 0) Then
                    Return 2
                Else
                    Return 1
                End If
            End If
        End If

        ' Fallback used when no marker gives a first line short enough.
        buf(0) = Left(addr, size)
        buf(1) = Mid(addr, size + 1)
        Return 2


    End Function

    '無作為数を生成するコード
    '  最大値 NumSides 未満の 0 以上の値を返す
    Public Function RollDice(ByVal NumSides As Integer) As Integer
        'RNGCryptoServiceProviderオブジェクトを作成
        Dim rnd As RNGCryptoServiceProvider = _
            New RNGCryptoServiceProvider()

        '1バイトの配列を用意する
        Dim randomNumber As Byte() = New Byte(0) {}
        '乱数を発生
        rnd.GetBytes(randomNumber)

        '0以上NumSides未満に変換して戻す
        Return Convert.ToInt32(randomNumber(0)) Mod NumSides
    End Function

    'パスワードを生成するコード
    '  パスワードの長さ
    Public Function GeneratePassword(ByVal length As Integer) As String
        '生成に使用する文字（大文字・小文字・数字）
        Dim chars As String = _
            "ABCDEFGHIJKLNMOPQRSTUVWXYZabcdefghijklnmopqrstuvwxyz0123456789"
        ' Each of the length characters is drawn on its own by RollDice over the 62-character
        ' alphabet; a length of 0 or less returns "".
        Dim password As String = ""
        For i As Integer = 0 To length - 1
            password &= chars(RollDice(chars.Length))
        Next
        Return password

    End Function

    ' HTMLサニタイズ
    ' より安全に…
    Public Function cmn_SanitizeHTMLMore(ByVal str As String) As String
        Dim i, j As Integer
        Dim k, cnt As Integer
        Dim llt As Integer
        Dim buf As String
        Dim bufa As String
        Dim bufb As String
        Dim s As String


        llt = 0
        buf = ""

        ' Tag names are matched on the lowercased copy s, while output characters come from str,
        ' so the original case is kept. Only the '<' of a flagged tag is replaced, and the rest of
        ' the tag is copied as is.
        s = StrConv(str, VbStrConv.Lowercase)
        For i = 1 To s.Length
            bufa = Mid(str, i, 1)
            If (bufa = "<") Then
                llt = 1
                ' The listed tags keep llt = 1, and their '<' becomes the full-width '＜'. <img
                ' sets llt = 2 and is checked below, and any other '<' is kept unless it carries an
                ' event handler. Matching is by prefix, so "<link" also catches longer names that
                ' start with it.
                If Mid(s, i, 7) = "<applet" Then
                ElseIf Mid(s, i, 5) = "<body" Then
                ElseIf Mid(s, i, 6) = "<embed" Then
                ElseIf Mid(s, i, 6) = "<frame" Then
                ElseIf Mid(s, i, 7) = "<script" Then
                ElseIf Mid(s, i, 9) = "<frameset" Then
                ElseIf Mid(s, i, 7) = "<iframe" Then
                ElseIf Mid(s, i, 6) = "<style" Then
                ElseIf Mid(s, i, 6) = "<layer" Then
                ElseIf Mid(s, i, 5) = "<link" Then
                ElseIf Mid(s, i, 5) = "<meta" Then
                ElseIf Mid(s, i, 7) = "<ilayer" Then
                ElseIf Mid(s, i, 7) = "<object" Then
                ElseIf Mid(s, i, 4) = "<img" Then
                    llt = 2
                Else
                    llt = 0
                End If
                ' Any tag whose text up to the next '>' carries an event handler attribute such as
                ' onerror= is treated as a listed one.
                If RegularExpressions.Regex.IsMatch(Split(Mid(s, i + 1), ">")(0), "[\s/""']on[a-z]+\s*=") Then
                    llt = 1
                End If
                If (llt = 1) Then
                    bufa = "＜"
                End If
                ' For <img, the text after "<img" up to '>' is checked as written. If it mentions
                ' both "java" and "script", or contains none of .jpeg, .jpg, .bmp, .gif or .png,
                ' the '<' becomes '＜'.
                If (llt = 2) Then
                    bufb = ""
                    For j = i + 4 To s.Length - 1
                        If (Mid(str, j, 1) = ">") Then Exit For
                        bufb += Mid(str, j, 1)
                    Next
                    If (InStr(bufb, "java") > 0 And InStr(bufb, "script") > 0) Then
                        bufa = "＜"
                    End If
                    If (InStr(bufb, ".jpeg") > 0 Or InStr(bufb, ".jpg") > 0 Or _
                        InStr(bufb, ".bmp") > 0 Or InStr(bufb, ".gif") > 0 Or InStr(bufb, ".png") > 0 _
                        ) Then
                    Else
                        bufa = "＜"
                    End If

                End If
            End If
            buf = buf + bufa
        Next
        ' In a second pass over the lowercased text, when an '<a' appears and no later '/a' closes
        ' it after a '<' and before a '>', one "</a>" is appended. So "<a href=x>t" gets "</a>",
        ' while "<a href=x>t</a>" gets nothing added.
        cnt = 1
        bufa = s
        While (True)
            cnt = InStr(bufa, "<a")
            If (cnt <= 0) Then Exit While
            llt = 1
            k = InStr(bufa, "/a")
            If (k > 1) Then
                For i = 1 To k
                    If (Mid(bufa, i, 1) = ">") Then llt = 0
                    If (Mid(bufa, i, 1) = "<") Then llt = 1
                Next i
                If (llt = 0) Then
                    buf = buf + "</a>"
                    Exit While
                Else
                    llt = 0
                    For i = k To bufa.Length
                        If (Mid(bufa, i, 1) = ">") Then
                            bufa = Mid(bufa, i)
                            llt = 1
                            Exit For
                        End If
                        If (Mid(bufa, i, 1) = "<") Then
                            buf = buf + "</a>"
                            GoTo jmp0
                        End If
                    Next i
                    If (llt = 0) Then
                        buf = buf + "</a>"
                        Exit While
                    End If
                End If
            Else
                buf = buf + "</a>"
                Exit While
            End If
        End While
jmp0:
        cmn_SanitizeHTMLMore = buf

    End Function


    ' HTML関連の置き換え
    '   html,js,java 解釈される要素をすべて(・)抹殺
    '    &lt; <  改行文字(Enter)
    '    &gt; >  改行文字(Enter)
    '   置き換え配列  対処文字  &lt; &gt; &amp; &#39;  &quot;
    '                          <   >   &    '      "
    Public Function cmn_DeSanitizeHTML(ByVal str As String) As String
        Dim buf As String

        buf = str
        buf = buf.Replace("&amp;", "&")
        buf = buf.Replace("&lt;", "<")
        buf = buf.Replace("&gt;", ">")
        buf = buf.Replace("&quot;", Chr(34))
        buf = buf.Replace("&#39;", "'")
        buf = buf.Replace("&#92;", "\")
        buf = buf.Replace("&#9;", "　　")
        ' Entities are decoded first, so any tag they spelled out is then screened by
        ' cmn_SanitizeHTMLMore. "&#9;" becomes two full-width spaces here, not a tab, and "</>" is
        ' always appended.
        cmn_DeSanitizeHTML = cmn_SanitizeHTMLMore(buf) & "</>"
    End Function

    ''' <summary>
    ''' Reverses the seven entities that cmn_Sanitize writes, turning "&amp;#9;" back into a tab.
    ''' </summary>
    Public Function cmn_DeSanitize(ByVal str As String) As String
        Dim buf As String


        buf = str
        buf = buf.Replace("&amp;", "&")
        buf = buf.Replace("&lt;", "<")
        buf = buf.Replace("&gt;", ">")
        buf = buf.Replace("&quot;", Chr(34))
        buf = buf.Replace("&#39;", "'")
        buf = buf.Replace("&#92;", "\")
        buf = buf.Replace("&#9;", Chr(9))

        cmn_DeSanitize = buf
    End Function

    ''' <summary>
    ''' Escapes the seven characters &amp;, &lt;, &gt;, double quote, single quote, backslash and
    ''' tab as entities, so "a&lt;b" becomes "a&amp;lt;b".
    ''' </summary>
    Public Function cmn_Sanitize(ByVal str As String) As String
        Dim buf As String

        buf = str
        ' '&' must go first; replaced later, it would also turn the '&' of "&lt;" and the other
        ' entities into "&amp;".
        buf = buf.Replace("&", "&amp;")
        buf = buf.Replace("<", "&lt;")
        buf = buf.Replace(">", "&gt;")
        buf = buf.Replace(Chr(34), "&quot;")
        buf = buf.Replace("'", "&#39;")
        buf = buf.Replace("\", "&#92;")
        buf = buf.Replace(Chr(9), "&#9;")

        cmn_Sanitize = buf
    End Function

    '   置き換え配列  対処文字  &lt; &gt; &amp; &#39;  &quot;
    '                          <   >   &    '      "
    ' サブルーチン名：cmn_SanitizeLine	
    ' 機能：１行の書き込み禁止文字を全角文字にかえる
    Public Function cmn_SanitizeLine(ByVal str As String) As String
        Dim buf As String

        ' Replaces the same characters with full-width look-alikes instead of entities, and a tab
        ' becomes two full-width spaces. Both kinds of quote become ’, so cmn_DeSanitize cannot
        ' turn them back.
        buf = str
        buf = buf.Replace("&", "＆")
        buf = buf.Replace("<", "＜")
        buf = buf.Replace(">", "＞")
        buf = buf.Replace(Chr(34), "’")
        buf = buf.Replace("'", "’")
        buf = buf.Replace("\", "￥")
        buf = buf.Replace(Chr(9), "　　")

        cmn_SanitizeLine = buf
    End Function


    ''' <summary>
    ''' Same replacement as cmn_SanitizeLine, plus ',' and '|', so the result holds none of these
    ''' half-width characters.
    ''' </summary>
    Public Function cmn_SanitizeSQL(ByVal str As String) As String
        Dim buf As String
        buf = str
        buf = buf.Replace(",", "，")
        buf = buf.Replace("|", "｜")
        buf = buf.Replace("&", "＆")
        buf = buf.Replace("<", "＜")
        buf = buf.Replace(">", "＞")
        buf = buf.Replace(Chr(34), "’")
        buf = buf.Replace("'", "’")
        buf = buf.Replace("\", "￥")
        buf = buf.Replace(Chr(9), "　　")

        cmn_SanitizeSQL = buf
    End Function


    ''' <summary>
    ''' Returns the UTF-8 bytes of str as Base64.
    ''' </summary>
    Public Function cmn_encode64(ByVal str As String) As String
        Dim go As MyBase64str
        go = New MyBase64str("UTF-8")
        cmn_encode64 = go.Encode(str)
    End Function

    ''' <summary>
    ''' Reads str as Base64 and decodes the bytes as UTF-8; text that is not valid Base64 raises
    ''' FormatException.
    ''' </summary>
    Public Function cmn_decode64(ByVal str As String) As String
        Dim go As MyBase64str
        go = New MyBase64str("UTF-8")
        cmn_decode64 = go.Decode(str)
    End Function

    ''' <summary>
    ''' Holds one Encoding chosen by name in the constructor, and Encode and Decode convert text to
    ''' and from Base64 through it. Both sides must therefore use the same encoding name.
    ''' </summary>
    Public Class MyBase64str
        Dim enc As Encoding

        ''' <summary>
        ''' GetEncoding raises ArgumentException for a name it does not know.
        ''' </summary>
        Public Sub New(ByVal encStr As String)
            enc = Encoding.GetEncoding(encStr)
        End Sub

        Public Function Encode(ByVal str As String) As String
            Dim bs As Byte() = enc.GetBytes(str)
            Return Convert.ToBase64String(bs)
        End Function

        Public Function Decode(ByVal str As String) As String
            Dim byteArray As Byte() = Convert.FromBase64String(str)
            Return enc.GetString(byteArray)
        End Function
    End Class

    ''' <summary>
    ''' Enables SeShutdownPrivilege on the current process token so that ExitWindowsEx can shut down
    ''' or restart. On platforms other than Win32NT it does nothing.
    ''' </summary>
    Public Sub AdjustToken()
        Dim hProcess As IntPtr
        Dim Token As IntPtr
        Dim TP As TOKEN_PRIVILEGES

        ' NT系かどうかチェック
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
            'SeShutdownPrivilegeは、NT系のみなので、実行しない
        Else
            hProcess = GetCurrentProcess() '現在のプロセスを取得

            ' プロセスの特権を有効にする
            OpenProcessToken(hProcess, &H28, Token)

            ' Builds one privilege entry. LookupPrivilegeValue writes its LUID into TP.Luid before
            ' AdjustTokenPrivileges applies it.
            TP = New TOKEN_PRIVILEGES()
            TP.Attributes = 2
            TP.PrivilegeCount = 1
            LookupPrivilegeValue(Nothing, "SeShutdownPrivilege", TP.Luid)
            AdjustTokenPrivileges(Token, False, TP, 0, IntPtr.Zero, IntPtr.Zero)

        End If
        Return
    End Sub

    ''' <summary>
    ''' Returns a pseudo-handle that stands for the current process.
    ''' </summary>
    <DllImport("kernel32.dll")> _
    Private Function GetCurrentProcess() As IntPtr
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)> _
    Public Function OpenProcessToken(ByVal ProcessHandle As IntPtr, _
        ByVal DesiredAccess As Integer, _
        ByRef TokenHandle As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Writes the LUID for lpName into lpLuid; Nothing as the system name means the local system.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function LookupPrivilegeValue(ByVal lpSystemName As String, _
        ByVal lpName As String, _
        ByRef lpLuid As Long) As Boolean
    End Function

    ''' <summary>
    ''' With BufferLength 0 and null pointers, the previous privilege state is not returned.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr, _
        ByVal DisableAllPrivileges As Boolean, _
        ByRef NewState As TOKEN_PRIVILEGES, _
        ByVal BufferLength As Integer, _
        ByVal PreviousState As IntPtr, _
        ByVal ReturnLength As IntPtr) As Boolean
    End Function

#Region "暗号化と復号化"

    '文字列を暗号化する
    Public Function EncryptString(sourceString As String, password As String) As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成
        Dim key As Byte(), iv As Byte()
        ' Key and IV both come from the password alone, through GenerateKeyFromPassword with the
        ' instance's KeySize and BlockSize, which by default are 256 and 128 bits for
        ' RijndaelManaged. This is what lets DecryptString rebuild them. The output is the Base64
        ' of the encrypted UTF-8 bytes.
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に変換する
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)

        '対称暗号化オブジェクトの作成
        Dim encryptor As ICryptoTransform = rijndael.CreateEncryptor()

        '暗号化する
        Dim encBytes As Byte() = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        'リソースを解放する
        encryptor.Dispose()

        'バイト型配列を文字列に変換して返す
        Return System.Convert.ToBase64String(encBytes)
    End Function

    '暗号化された文字列を復号化する
    Public Function DecryptString(sourceString As String, password As String) As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New RijndaelManaged()

        'パスワードから共有キーと初期化ベクタを作成
        Dim key As Byte(), iv As Byte()
        ' Must derive key and IV with the same sizes and inputs as EncryptString, because a change
        ' on one side alone leaves stored ciphertext unreadable. Input that is not valid Base64
        ' raises FormatException.
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイト型配列に戻す
        Dim strBytes As Byte() = System.Convert.FromBase64String(sourceString)

        '対称暗号化オブジェクトの作成
        Dim decryptor As ICryptoTransform = rijndael.CreateDecryptor()

        '復号化する
        Dim decBytes As Byte() = decryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        'リソースを解放する
        decryptor.Dispose()

        'バイト型配列を文字列に戻して返す
        Return System.Text.Encoding.UTF8.GetString(decBytes)
    End Function

    'パスワードから共有キーと初期化ベクタを生成する
    Private Sub GenerateKeyFromPassword(password As String, keySize As Integer, ByRef key As Byte(), blockSize As Integer, ByRef iv As Byte())
        'ソルトは8バイト以上must
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")

        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim deriveBytes As New Rfc2898DeriveBytes(password, salt)
        ' Key bytes are taken before IV bytes from the same derived stream, so with the default
        ' sizes the key is the first 32 bytes and the IV the next 16. Changing that order, the
        ' iteration count or the salt changes both and breaks decryption of stored data.
        deriveBytes.IterationCount = 1000

        'キーを取得
        key = deriveBytes.GetBytes(keySize \ 8)
        'IVを取得
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

#End Region
End Module
