' Validation helpers for form-style input: byte width under Shift_JIS, digit strings, letter and
' identifier strings, dates, HH:MM times, Boolean text, color codes, candidate lists, and regex
' matching that can treat full-width and half-width characters alike. Each predicate returns a
' Boolean, and each matching "Ex" function returns the input when it is valid or a caller-supplied
' default otherwise. IsNothingEx turns Nothing, DBNull and empty values into a default and feeds
' IsNumber. IsNumber in turn backs IsNumberEx, IsHHMM and IsColor. IsMatch_Regex builds its
' pattern through Make_Pattern before matching. Every method rethrows any exception unchanged to
' its caller.
Imports System.Text

''' <summary>
''' All members are Shared and the class holds no mutable state, so calls need no instance and can
''' come in any order.
''' </summary>
Public Class CheckUtil

#Region "Const"

    ''' <summary>
    ''' Shift_JIS is the byte measure. In it ASCII and half-width katakana take one byte and
    ''' full-width characters take two, which is what IsWide, IsHalf and IsLengthByte count.
    ''' </summary>
    Private Const C_ENC_SJIS As String = "Shift_JIS"

#End Region

#Region "Method"

#Region "文字列"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 指定された文字列がすべて全角か？
    ''' </summary>
    ''' <param name="Expression">文字列</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=全角・False=全角以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsWide(ByVal Expression As String, Optional ByVal LengthByte As Integer = -1) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim enc As Encoding = Encoding.GetEncoding(CheckUtil.C_ENC_SJIS)
            ' A Nothing argument makes GetByteCount throw, and the Catch rethrows that to the
            ' caller.
            Dim iByteLen As Integer = enc.GetByteCount(Expression)
            ' Full width is judged from totals: the string passes only when its Shift_JIS byte
            ' count is exactly twice its character count. For example "ＡＢ" has 2 characters and 4
            ' bytes and passes, while "Aあ" has 2 characters and 3 bytes and fails. An empty string
            ' gives 0 = 0 and passes.
            If (Expression.Length * 2) = iByteLen Then
                ' -1 means no limit; any other value caps the byte total, so "ＡＢ" with LengthByte
                ' 3 fails because 4 > 3.
                If LengthByte = -1 Then
                    'バイト数指定なし
                    bResult = True
                Else
                    'バイト数指定あり
                    If iByteLen <= LengthByte Then
                        bResult = True
                    End If
                End If
            End If
            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 指定された文字列がすべて半角か？
    ''' </summary>
    ''' <param name="Expression">文字列</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=半角・False=半角以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsHalf(ByVal Expression As String, Optional ByVal LengthByte As Integer = -1) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim enc As Encoding = Encoding.GetEncoding(CheckUtil.C_ENC_SJIS)
            Dim iByteLen As Integer = enc.GetByteCount(Expression)
            ' Passes only when every character costs one byte, such as ASCII or half-width
            ' katakana. "ｱA" gives 2 characters and 2 bytes and passes, while "Aあ" gives 2 against
            ' 3 and fails. An empty string passes with 0 = 0.
            If Expression.Length = iByteLen Then
                ' Here the byte count equals the character count, so the limit caps both; -1
                ' leaves it open.
                If LengthByte = -1 Then
                    'バイト数指定なし
                    bResult = True
                Else
                    'バイト数指定あり
                    If iByteLen <= LengthByte Then
                        bResult = True
                    End If
                End If
            End If
            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "数値"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 数値であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=数値・False以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsNumber(ByVal Expression As Object, Optional ByVal LengthByte As Integer = -1) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim sExp As String = CheckUtil.IsNothingEx(Expression, String.Empty)
            ' IsNothingEx maps Nothing, DBNull and any value whose ToString is empty to "", so
            ' those inputs end here. Exit Function leaves the Boolean result at its default,
            ' False.
            If sExp.Length = 0 Then
                Exit Function
            Else
                Dim sChar As String
                ' Every character must lie in "0" to "9". A sign, decimal point or space ends with
                ' False, so "-1" and "1.5" fail and only unsigned digit strings of any length
                ' pass.
                For Each sChar In sExp
                    Select Case sChar
                        Case "0" To "9"
                            Continue For
                        Case Else
                            Exit Function
                    End Select
                Next
            End If

            ' The limit is compared with the character count of the converted string; -1 means no
            ' limit.
            If LengthByte = -1 Then
                'バイト数指定なし
                bResult = True
            Else
                'バイト数指定あり
                If sExp.Length <= LengthByte Then
                    bResult = True
                End If
            End If
            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 数値であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="iDefault">不正な場合のデフォルト値</param>
    ''' <returns>数値・不正な場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsNumberEx(ByVal Expression As Object, ByVal iDefault As Integer) As Integer
        ' Leading zeros are dropped, so "007" gives 7. A digit string beyond Integer.MaxValue,
        ' such as "3000000000", passes IsNumber but not TryParse, and returns iDefault.
        Try
            Dim iValue As Integer
            'チェック
            If (CheckUtil.IsNumber(Expression)) AndAlso Integer.TryParse(Expression.ToString(), iValue) Then
                Return iValue
            Else
                Return iDefault
            End If

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "アルファベット"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' アルファベットであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=アルファベット・False以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsAlphabet(ByVal Expression As String, Optional ByVal LengthByte As Integer = -1) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim sExp As String = Expression
            ' VB's = treats Nothing as equal to String.Empty, so a Nothing argument returns False
            ' here instead of throwing on the loop.
            If (sExp = String.Empty) Then
                Exit Function
            Else
                Dim sChar As String
                ' Only ASCII letters pass. Digits, spaces and full-width letters end the function
                ' with False, for example "abc" passes and "ａｂｃ" fails.
                For Each sChar In sExp
                    Select Case sChar
                        Case "A" To "Z"
                            Continue For
                        Case "a" To "z"
                            Continue For
                        Case Else
                            Exit Function
                    End Select
                Next
            End If

            ' The limit counts characters; each accepted letter is a single Shift_JIS byte, so
            ' this also equals the byte count.
            If LengthByte = -1 Then
                'バイト数指定なし
                bResult = True
            Else
                'バイト数指定あり
                If sExp.Length <= LengthByte Then
                    bResult = True
                End If
            End If
            Return bResult
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' アルファベットであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="sDefault">不正な場合のデフォルト値</param>
    ''' <returns>アルファベット・不正な場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsAlphabetEx(ByVal Expression As String, ByVal sDefault As String) As String
        Try
            Dim sResult As String = sDefault

            'チェック
            If (CheckUtil.IsAlphabet(Expression)) Then
                sResult = Expression
            End If

            Return sResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 英数アンダースコアであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=英数アンダースコア・False以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsAlphabetNumber(ByVal Expression As String, Optional ByVal LengthByte As Integer = -1) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim sExp As String = Expression
            If (sExp = String.Empty) Then
                Exit Function
            Else
                Dim sChar As String
                ' The rules are the same as in IsAlphabet, plus ASCII digits and the underscore.
                ' For example "user_01" passes and "user-01" fails on the hyphen.
                For Each sChar In sExp
                    Select Case sChar
                        Case "A" To "Z"
                            Continue For
                        Case "a" To "z"
                            Continue For
                        Case "0" To "9"
                            Continue For
                        Case "_"
                            Continue For
                        Case Else
                            Exit Function
                    End Select
                Next
            End If

            ' -1 means no limit; otherwise the character count must not exceed LengthByte, so
            ' "ab_1" passes with 4 and fails with 3.
            If LengthByte = -1 Then
                'バイト数指定なし
                bResult = True
            Else
                'バイト数指定あり
                If sExp.Length <= LengthByte Then
                    bResult = True
                End If
            End If
            Return bResult
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 英数アンダースコアであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="sDefault">不正な場合のデフォルト値</param>
    ''' <returns>英数アンダースコア・不正な場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsAlphabetNumberEx(ByVal Expression As String, ByVal sDefault As String) As String
        Try
            Dim sResult As String = sDefault

            'チェック
            If (CheckUtil.IsAlphabetNumber(Expression)) Then
                sResult = Expression
            End If

            Return sResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "日付"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 正しい日付であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <returns>True=正しい日付・False以外</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsYYYYMMDD(ByVal Expression As String) As Boolean
        Try
            Dim sWork As String = Expression

            ' Only an 8-character value is reshaped, with slashes inserted after its 4th and 6th
            ' characters (YYYYMMDD to YYYY/MM/DD) so IsDate can judge it. "abcdefgh" becomes
            ' "abcd/ef/gh" and fails. Any other length goes to IsDate unchanged. A Nothing
            ' argument throws on .Length and is rethrown.
            Select Case sWork.Length
                Case 8
                    sWork = sWork.Substring(0, 4) & "/" & sWork.Substring(4, 2) & "/" & sWork.Substring(6, 2)
            End Select

            Return IsDate(sWork)

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "バイト数"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 指定されたバイト数以内であるか？
    ''' </summary>
    ''' <param name="Expression">文字列</param>
    ''' <param name="LengthByte">バイト数</param>
    ''' <returns>True=バイト数以内・False=バイト数超過</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsLengthByte(ByVal Expression As String, ByVal LengthByte As Integer) As Boolean
        Try
            Dim bResult As Boolean = False

            'チェック
            Dim enc As Encoding = Encoding.GetEncoding(CheckUtil.C_ENC_SJIS)
            ' "あA" costs 3 bytes, so it passes with LengthByte 3 and fails with 2. There is no -1
            ' sentinel here: a negative limit fails every string, and 0 accepts only an empty one.
            If enc.GetByteCount(Expression) <= LengthByte Then
                bResult = True
            End If
            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "時刻"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' HH:MMの形式であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <returns>True=HH:MM・False=HH:MMではない</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsHHMM(ByVal Expression As String) As Boolean
        Try
            Dim bResult As Boolean = False

            ' Len returns 0 for Nothing, so Nothing and any value not exactly 5 characters long
            ' return False before the Substring calls, which would throw on shorter input.
            If Len(Expression) <> 5 Then
                Exit Function
            End If

            ' Characters 0–1 are the hour, 3–4 the minute and 2 the separator, as in "09:30".
            Dim sHH As String = Expression.Substring(0, 2)
            Dim sMM As String = Expression.Substring(3, 2)
            ' The digit checks come before the Integer.Parse calls below, so Parse only ever sees
            ' two ASCII digits and cannot throw.
            If IsNumber(sHH) = False Then
                Exit Function
            End If
            If IsNumber(sMM) = False Then
                Exit Function
            End If

            If Expression.Substring(2, 1) <> ":" Then
                Exit Function
            End If

            ' Hours 00 to 24 and minutes 00 to 59 pass. For example "09:60" fails on minutes, and
            ' "9:05" has already failed on length.
            If Integer.Parse(sHH) > 24 Then
                Exit Function
            End If
            If Integer.Parse(sMM) > 59 Then
                Exit Function
            End If

            bResult = True

            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "その他"

#Region "Boolean"

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Boolean型の文字列表記であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <returns>True=Boolean型の文字列表記である・False=Boolean型の文字列表記でない</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsBoolean(ByVal Expression As String) As Boolean
        Try
            Dim bResult As Boolean = False

            ' UCase makes the match case-insensitive, so "true" and "False" pass, while "yes", "1"
            ' and " true" with a leading space fail. The empty TRUE/FALSE branch falls through to
            ' setting the result True.
            Select Case UCase(Expression)
                Case "TRUE", "FALSE"
                Case Else
                    Exit Function
            End Select

            bResult = True

            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Boolean型の文字列表記であるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="bDefault">不正な場合のデフォルト値</param>
    ''' <returns>Boolean値・不正な場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsBooleanEx(ByVal Expression As String, ByVal bDefault As Boolean) As Boolean
        Try
            Dim bResult As Boolean = bDefault

            ' Any other text keeps bDefault. For example ("false", True) gives False, while ("0",
            ' True) gives True.
            Select Case UCase(Expression)
                Case "TRUE"
                    bResult = True
                Case "FALSE"
                    bResult = False
            End Select

            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

#End Region

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 色コードであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <returns>True=色コード・False以外</returns>
    ''' <remarks>&amp;H　または　数値(色コード値)　の形式で色コード値が設定されている場合 True を返す</remarks>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsColor(ByVal Expression As String) As Boolean
        Try
            Dim bResult As Boolean = False
            ' Upper-casing lets the "&h" prefix and the hex letters a–f be written in either case.
            Dim sWk As String = UCase(Expression)

            ' Without the prefix, a plain digit string of any length, such as "16777215", passes
            ' through IsNumber. Anything else, including an empty value, returns False.
            If Left(sWk, 2) <> "&H" Then
                If IsNumber(sWk) Then
                    Return True
                End If
                Exit Function
            End If

            ' The prefixed form must be exactly 8 characters, "&H" plus six hex digits. For
            ' example "&hff00cc" becomes "&HFF00CC" and passes, while "&H123" fails on length.
            If sWk.Length <> 8 Then
                'Hex Length
                Exit Function
            End If

            '&H以降の16進チェック
            Dim sHexBS As String = sWk.Substring(2)
            Dim sChar As String
            ' Each of the six characters after the prefix must be 0–9 or A–F, so "&HFF00CG" fails
            ' on the G.
            For Each sChar In sHexBS
                Select Case sChar
                    Case "0" To "9"
                        Continue For
                    Case "A" To "F"
                        Continue For
                    Case Else
                        Exit Function
                End Select
            Next

            bResult = True

            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 色コードであるか？
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="sDefault">不正な場合のデフォルト値</param>
    ''' <returns>色コード・不正な場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsColorEx(ByVal Expression As String, ByVal sDefault As String) As String
        Try
            Dim sResult As String = sDefault


            ' On success the caller's own Expression is returned, not the upper-cased copy IsColor
            ' checked, so "&hff00cc" comes back in lower case.
            If CheckUtil.IsColor(Expression) Then
                sResult = Expression
            End If

            Return sResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 値候補のどれかと等しい場合は、その値を返す
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="sCheck">サンプル文字列(,区切り)</param>
    ''' <param name="sDefault">不正な場合のデフォルト値</param>
    ''' <returns>一致した値・一致しない場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsSampleEx(ByVal Expression As String, _
                                      ByVal sCheck As String, _
                                      ByVal sDefault As String) _
                                      As String
        Try
            Dim sResult As String = sDefault

            'チェック
            Dim sWk() As String = Split(sCheck, ",")
            If (sWk Is Nothing = False) Then
                For Each swSample As String In sWk
                    ' The first exact match ends the loop. An empty candidate, from ",," or a
                    ' trailing comma, lets an empty Expression match and be returned instead of
                    ' sDefault.
                    If (Expression = swSample) Then
                        sResult = Expression
                        Exit For
                    End If
                Next
            End If

            Return sResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Null,Empty,DBNullの場合はデフォルト値
    ''' 上記NULL値以外は文字列を返す
    ''' </summary>
    ''' <param name="Expression">オブジェクト</param>
    ''' <param name="sDefault">NULL値の場合のデフォルト値</param>
    ''' <returns>文字列・NULL値の場合はデフォルト値</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsNothingEx(ByVal Expression As Object, _
                                       Optional ByVal sDefault As String = "") _
                                       As String
        Try
            'チェック
            If (Expression Is Nothing) Then
                'Is Nothing
                Return sDefault
            End If
            ' DBNull is tested both by reference to DBNull.Value and by type, and either one
            ' returns sDefault.
            If (Expression Is DBNull.Value) Then
                'Is DBNull.Value
                Return sDefault
            End If
            If (TypeOf Expression Is DBNull) Then
                'Typeof Is DBNull
                Return sDefault
            End If
            ' Any other value whose ToString is empty, such as "", also maps to sDefault.
            If (Expression.ToString.Length = 0) Then
                'Char=0
                Return sDefault
            End If

            ' A non-empty value is converted through ToString, so integer 0 gives "0" and a
            ' whitespace-only string such as " " is returned as is.
            Return Expression.ToString()

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' String2がString1に一致するか？
    ''' </summary>
    ''' <param name="String1">文字列</param>
    ''' <param name="String2">文字列(正規表現)</param>
    ''' <param name="bWide">True=特殊記号をエスケープする、False=1文字ずつ全角・半角どちらにも一致させる</param>
    ''' <param name="bUpLow">文字の大小を区別する、False=文字の大小を区別しない</param>
    ''' <returns>True=一致・False=一致しない</returns>
    ''' <remarks>正規表現を取り扱う</remarks>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function IsMatch_Regex(ByVal String1 As String, ByVal String2 As String, _
                                        ByVal bWide As Boolean, ByVal bUpLow As Boolean) _
                                        As Boolean
        Try
            ' The pattern comes from Make_Pattern, so bWide picks between literal escaping and
            ' width-insensitive matching before the Regex is built.
            Dim sExp As String = Make_Pattern(String2, bWide)
            Dim bResult As Boolean = False

            Dim swRegex As System.Text.RegularExpressions.Regex = Nothing
            ' With bUpLow False, IgnoreCase is added, so "ABC" also matches "abc".
            If bUpLow = False Then
                '文字の大小を区別しない
                swRegex = _
                    New System.Text.RegularExpressions.Regex( _
                        sExp, _
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Else
                '文字の大小を区別する
                swRegex = _
                    New System.Text.RegularExpressions.Regex( _
                        sExp)
            End If

            ' Match searches anywhere in String1 and is not anchored, so pattern "abc" matches
            ' "xxabcxx". Only success is reported, and a Nothing String1 makes Match throw, which
            ' is rethrown.
            Dim swMatch As System.Text.RegularExpressions.Match = swRegex.Match(String1)
            bResult = swMatch.Success
            swRegex = Nothing
            swMatch = Nothing

            Return bResult

        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '''--------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' IsMatch_Regex の検索文字列を正規表現パターンにする
    ''' </summary>
    ''' <param name="String2">文字列(正規表現)</param>
    ''' <param name="bWide">True=特殊記号をエスケープする、False=1文字ずつ全角・半角どちらにも一致させる</param>
    ''' <returns>正規表現パターン</returns>
    '''--------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function Make_Pattern(ByVal String2 As String, ByVal bWide As Boolean) As String
        Try
            Dim sExp As String = String2

            'チェック
            'Mos添付ファイル名()
            '1．*.xls|*.xlsx|*.csv
            '2．[0-9a-zA-Z-_]*

            '[ReplaceString]
            '\をエスケープ
            '?をエスケープ
            '*をエスケープ
            '+をエスケープ
            '.をエスケープ
            '{をエスケープ
            '}をエスケープ
            '[をエスケープ
            ']をエスケープ
            '(をエスケープ
            ')をエスケープ


            '正規表現生成

            If bWide Then
                '正規表現のための特殊記号をエスケープ
                Dim sEsc As String = sExp
                ' The backslash must be escaped first. Done later, it would double the backslashes
                ' the other replacements insert and turn "\?" into "\\?".
                sEsc = Replace(sEsc, "\", "\\")
                sEsc = Replace(sEsc, "?", "\?")
                sEsc = Replace(sEsc, "*", "\*")
                sEsc = Replace(sEsc, "+", "\+")
                sEsc = Replace(sEsc, ".", "\.")
                sEsc = Replace(sEsc, "{", "\{")
                sEsc = Replace(sEsc, "}", "\}")
                sEsc = Replace(sEsc, "[", "\[")
                sEsc = Replace(sEsc, "]", "\]")
                sEsc = Replace(sEsc, "(", "\(")
                sEsc = Replace(sEsc, ")", "\)")
                ' "|" is left unescaped, so "*.xls|*.csv" becomes "\*\.xls|\*\.csv" and matches
                ' either literal name.
                sExp = sEsc

            Else
                '1文字ずつ全角半角

                Dim sWk As Char() = sExp.ToCharArray
                Dim swHalf As String = ""
                Dim swWide As String = ""
                Dim swkThis As String
                Dim oBuild As New System.Text.StringBuilder

                ' Each character becomes a class of its narrow and wide forms, so either width
                ' matches. For example "A1" gives "[AＡ][1１]" and "." gives "[\.．]".
                For Each achr As Char In sWk
                    swHalf = StrConv(achr.ToString, VbStrConv.Narrow, 0)
                    swWide = StrConv(achr.ToString, VbStrConv.Wide, 0)

                    '正規表現のための特殊記号をエスケープ
                    swHalf = Replace(swHalf, "\", "\\")
                    ' Only the narrow form is escaped, because the wide forms are full-width
                    ' characters that have no special meaning inside a class.
                    swHalf = Replace(swHalf, "?", "\?")
                    swHalf = Replace(swHalf, "*", "\*")
                    swHalf = Replace(swHalf, "+", "\+")
                    swHalf = Replace(swHalf, ".", "\.")
                    swHalf = Replace(swHalf, "{", "\{")
                    swHalf = Replace(swHalf, "}", "\}")
                    swHalf = Replace(swHalf, "[", "\[")
                    swHalf = Replace(swHalf, "]", "\]")
                    swHalf = Replace(swHalf, "(", "\(")
                    swHalf = Replace(swHalf, ")", "\)")
                    ' A caret first in a class would negate it: "^" becomes "[\^＾]", not "[^＾]".
                    swHalf = Replace(swHalf, "^", "\^")

                    swkThis = "[" & swHalf & swWide & "]"
                    ' A voiced kana's narrow form is two characters (ガ → ｶﾞ), so it is an alternative, not a class.
                    If StrConv(achr.ToString, VbStrConv.Narrow, 0).Length > 1 Then swkThis = "(?:" & swHalf & "|" & swWide & ")"

                    ' Plain ASCII "|" is appended bare so it still separates alternatives, while
                    ' full-width "｜" takes the class path as "[|｜]". A character whose narrow and
                    ' wide forms are equal, such as a kanji, has no width variant and is appended
                    ' as its escaped self.
                    If achr.ToString = "|" Then
                        oBuild.Append(swHalf)
                    ElseIf StrConv(achr.ToString, VbStrConv.Narrow, 0) = StrConv(achr.ToString, VbStrConv.Wide, 0) Then
                        '全角半角で同じ文字の場合は、全角半角変換を行わない
                        oBuild.Append(swHalf)
                    Else
                        '片方の文字が他方と一致しない場合
                        oBuild.Append(swkThis)
                    End If
                Next
                ' An empty String2 yields an empty pattern, which matches any String1 in
                ' IsMatch_Regex.
                sExp = oBuild.ToString
            End If

            Return sExp

        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

#End Region

End Class
