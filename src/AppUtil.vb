Imports System.Text

''' <summary>
''' Holds application identity, the trial-period state and the registration state as shared members.
''' Init must run first, because every other member uses _Path, sRegistryKey and frmVersion, which
''' only Init sets.
''' </summary>
Public Class AppUtil
    ''' <summary>
    ''' Number of months added to the start date in Check_Limit to get the trial expiry date shown
    ''' in INFO.Limit.
    ''' </summary>
    Public Const C_AddMonth As Integer = 1
    ''' <summary>
    ''' Inserted between the exe name and Resu when Check_ResuSsap builds the string that Ssap must
    ''' match.
    ''' </summary>
    Public Const C_SoftNo As String = "0"
    Private Const C_RegistryRoot As String = "HKEY_CURRENT_USER\Software\Microsoft\MSworks"
    ''' <summary>
    ''' The V, D, N and DL values are written through String_CtoA and read back through String_AtoC.
    ''' The U and P values are stored as plain text.
    ''' </summary>
    Private Const C_V_Version As String = "V"
    Private Const C_V_Date As String = "D"
    Private Const C_V_Name As String = "N"
    Private Const C_V_Date_LAST As String = "DL"
    Private Const C_R_USER As String = "U"
    Private Const C_R_PASS As String = "P"
    Private Const C_R_SOFT As String = "S"
    Public Enum SoftwareType
        Free = 0
        Share = 2
    End Enum
    Private Shared frmVersion As FormVersion
    ''' <summary>
    ''' Tsiger is set only by Check_ResuSsap, and only to True when Ssap matches the value derived
    ''' from Resu.
    ''' </summary>
    Public Structure typeInfo
        Dim Resu As String
        Dim Ssap As String
        Dim Limit As String
        Dim Tsiger As Boolean        ' レジストキー一致
    End Structure
    ''' <summary>
    ''' Shared by Init, Show_FormVersion, Check_Limit and Set_VersionInfo. Each of them reads or
    ''' overwrites these fields in place.
    ''' </summary>
    Public Shared INFO As typeInfo
    ''' <summary>
    ''' Built in Init from C_RegistryRoot and the short exe name, and empty until then.
    ''' </summary>
    Private Shared sRegistryKey As String

    ' 各アプリ情報
    Private Shared _Title As String
    Public Shared ReadOnly Property Title() As String
        Get
            Return _Title
        End Get
    End Property
    Private Shared _Version As String
    Public Shared ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property
    Private Shared _ExeName As String
    Public Shared ReadOnly Property ExeName() As String
        Get
            Return _ExeName
        End Get
    End Property
    Private Shared _ExeShortName As String
    Public Shared ReadOnly Property ExeShortName() As String
        Get
            Return _ExeShortName
        End Get
    End Property
    Private Shared _Type As SoftwareType
    Public Shared ReadOnly Property Type() As SoftwareType
        Get
            Return _Type
        End Get
    End Property
    Private Shared _Path As PathInfo
    Public Shared ReadOnly Property Path() As PathInfo
        Get
            Return _Path
        End Get
    End Property

    Public Shared Function Init(ByVal frmMain As System.Windows.Forms.Form) As Boolean
        Dim iRet As Integer
        Try
            _Title = My.Application.Info.Title
            _Version = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build
            _ExeName = My.Application.Info.AssemblyName
            ' With no configured short name, it is built from the uppercase ASCII letters of the
            ' assembly name, so "MyTool" gives "MT". A name with no such letters leaves it empty,
            ' and the registry key then ends in "\".
            If ApplicationInfo.ExeShortName.Length = 0 Then
                For Each odCh As String In _ExeName
                    If Asc(odCh) >= Asc("A") And Asc(odCh) <= Asc("Z") Then
                        _ExeShortName &= odCh
                    End If
                Next
            Else
                _ExeShortName = ApplicationInfo.ExeShortName
            End If
            _Type = ApplicationInfo.Type
            _Path = New PathInfo(_ExeName)
            sRegistryKey = C_RegistryRoot & "\" & _ExeShortName

            'Main画面
            frmMain.Text = _Title

            'バージョン情報画面
            frmVersion = New FormVersion
            frmVersion.ShowInTaskbar = True
            frmVersion.ShowIcon = True

            ' Cleared so the dialog shows no expiry unless Check_Limit sets one or an error case
            ' puts in the placeholder.
            INFO.Limit = ""
            ' グローバル情報
            Get_GrobalInfo_Ini()
            Check_ResuSsap()
            If INFO.Tsiger = False Then
                Get_GrobalInfo()
                Check_ResuSsap()
            End If
            ' Only this first call passes frmMain, so the dialog takes the main form's icon. Later
            ' calls just refresh the fields from INFO.
            Set_VersionInfo(frmMain)

            ' Only the Share type goes through the trial checks. Free, or any registered copy,
            ' skips straight to the storage step below.
            If _Type = SoftwareType.Share Then
                If INFO.Tsiger = False Then
                    ' レジストリから版数を取得
                    Dim sVersion As String = String_AtoC(My.Computer.Registry.GetValue(sRegistryKey, C_V_Version, ""))

                    ' シェアウェア制限チェック
                    iRet = Check_Limit()
                    If iRet = 0 Then
                        Set_VersionInfo()
                        Dim bOpenForm As Boolean = False
                        ' On a successful trial check, the dialog opens on a first run (no ini
                        ' file yet) or when the stored version differs from the running one.
                        If My.Computer.FileSystem.FileExists(AppUtil.Path.Ini) = False Then bOpenForm = True
                        If sVersion <> _Version Then bOpenForm = True
                        If bOpenForm Then
                            Show_FormVersion(True)
                        End If
                    Else
                        ' Codes come from Check_Limit: 1 expired, 2 last-run date in the future, 3
                        ' inconsistent stored data.
                        Select Case iRet
                            Case 1
                                ' 使用期限超過
                                My.Computer.Registry.SetValue(sRegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Case 2
                                MessageBox.Show("最終起動日が未来日付に設定されています。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' The computed expiry cannot be relied on here, so the dialog
                                ' shows a placeholder instead of a date.
                                INFO.Limit = "----/--/--"
                            Case 3
                                MessageBox.Show("ソフトウェア情報に相違が発見されました。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                INFO.Limit = "----/--/--"
                            Case Else
                                MessageBox.Show("シェアウェアの試用期限が過ぎました。[Code=" & iRet.ToString & "]", _Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Select
                        Set_VersionInfo()
                        ' The modal dialog gives the user a chance to register. Init returns
                        ' False, and so stops startup, only if Tsiger is still False afterwards.
                        Show_FormVersion(True)
                        If INFO.Tsiger = False Then
                            Return False
                        End If
                    End If
                End If
            End If

            ' An unregistered copy records its version and today's last-run date, which
            ' Check_Limit reads next time. A registered copy instead persists its credentials to
            ' the ini file.
            If INFO.Tsiger = False Then
                ' レジストリに版数と使用開始日を格納
                My.Computer.Registry.SetValue(sRegistryKey, C_V_Version, String_CtoA(_Version))
                My.Computer.Registry.SetValue(sRegistryKey, C_V_Date_LAST, String_CtoA(Now.ToShortDateString))
            Else
                Set_GrobalInfo_Ini()
            End If

            ' 画面操作
            frmVersion.ShowInTaskbar = False
            frmVersion.ShowIcon = False
            Return True
        Catch ex As Exception
            ' After logging, the function ends without a Return, so VB yields the default False.
            ErrException(ex)
        End Try
    End Function

    Public Shared Sub Show_FormVersion(Optional ByVal bCenterScreen As Boolean = False)
        ' Tsiger is captured before the dialog opens. A copy already registered at that point
        ' takes none of the actions after it closes.
        Dim bTsiger As Boolean = INFO.Tsiger
        With frmVersion
            Dim StartPos As System.Windows.Forms.FormStartPosition = .StartPosition
            If bCenterScreen = True Then
                .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            End If
            .ShowDialog()
            If bTsiger = False Then
                If _Type = SoftwareType.Share Then
                    INFO.Resu = .Resu
                    INFO.Ssap = .Ssap

                    ' Credentials are checked only when both were entered. Otherwise INFO keeps
                    ' whatever the dialog returned, which may be empty.
                    If INFO.Resu.Length > 0 AndAlso INFO.Ssap.Length > 0 Then
                        ' チェック
                        Check_ResuSsap()
                        If INFO.Tsiger = True Then
                            ' バージョンウィンドウに結果を反映
                            Set_VersionInfo()
                        Else
                            ' The rejected pair is cleared, so Set_GrobalInfo writes nothing and
                            ' the ini file receives empty values.
                            INFO.Resu = ""
                            INFO.Ssap = ""
                            MessageBox.Show("レジストキーが不正です。", _Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                    .StartPosition = StartPos
                    ' The registry write skips empty pairs, while the ini write always happens, so
                    ' the ini can be emptied here.
                    Set_GrobalInfo()
                    Set_GrobalInfo_Ini()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Appends the date, the message and the stack trace to the error file in the system default
    ''' encoding, then shows the message. It relies on _Path having been set by Init.
    ''' </summary>
    Public Shared Sub ErrException(ByVal ex As Exception)
        Dim sb As New StringBuilder

        sb.AppendLine(Now.ToShortDateString)
        sb.AppendLine("   " & ex.Message)
        sb.AppendLine(ex.StackTrace)

        My.Computer.FileSystem.WriteAllText(_Path.Err, sb.ToString, True, System.Text.Encoding.Default)
        MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    ''' <summary>
    ''' Copies the current INFO fields and the exe name into the dialog. The icon is copied only
    ''' when a form is passed.
    ''' </summary>
    Private Shared Sub Set_VersionInfo(Optional ByVal frmMain As Form = Nothing)
        With frmVersion
            If Not frmMain Is Nothing Then
                .Icon = frmMain.Icon
            End If

            .Tsiger = INFO.Tsiger
            .Resu = INFO.Resu
            .Ssap = INFO.Ssap
            .RegistSoft = _ExeName
            .Limit = INFO.Limit
        End With
    End Sub

    ''' <summary>
    ''' Reads the raw (not encoded) user and pass values. IsNothingEx supplies "" when a value is
    ''' absent.
    ''' </summary>
    Private Shared Sub Get_GrobalInfo()
        INFO.Resu = CheckUtil.IsNothingEx(My.Computer.Registry.GetValue(sRegistryKey, C_R_USER, ""), "")
        INFO.Ssap = CheckUtil.IsNothingEx(My.Computer.Registry.GetValue(sRegistryKey, C_R_PASS, ""), "")
    End Sub
    ''' <summary>
    ''' The ini section name is the exe name, with the same U and P keys as the registry.
    ''' </summary>
    Private Shared Sub Get_GrobalInfo_Ini()
        INFO.Resu = IniUtil.GetString(_ExeName, C_R_USER, "", _Path.Ini)
        INFO.Ssap = IniUtil.GetString(_ExeName, C_R_PASS, "", _Path.Ini)
    End Sub

    Private Shared Sub Set_GrobalInfo()
        If INFO.Resu.Length > 0 AndAlso INFO.Ssap.Length > 0 Then
            My.Computer.Registry.SetValue(sRegistryKey, C_R_USER, INFO.Resu)
            My.Computer.Registry.SetValue(sRegistryKey, C_R_PASS, INFO.Ssap)
        End If
    End Sub
    Private Shared Sub Set_GrobalInfo_Ini()
        IniUtil.SetString(_ExeName, C_R_USER, INFO.Resu, _Path.Ini)
        IniUtil.SetString(_ExeName, C_R_PASS, INFO.Ssap, _Path.Ini)
    End Sub

    ''' <summary>
    ''' Returns 0 while the trial is valid, 1 after expiry, 2 if the last-run date is later than
    ''' today, and 3 if any stored value is inconsistent. As a side effect it sets INFO.Limit.
    ''' </summary>
    Private Shared Function Check_Limit() As Integer
        Dim bRet As Boolean = True
        Dim iRet As Integer = -1
        Dim dtToday As Date
        Dim dtLimit As Date

        Dim sExeName As String = String_AtoC(My.Computer.Registry.GetValue(sRegistryKey, C_V_Name, ""))
        Dim sVersion As String = String_AtoC(My.Computer.Registry.GetValue(sRegistryKey, C_V_Version, ""))
        Dim sDate As String = String_AtoC(My.Computer.Registry.GetValue(sRegistryKey, C_V_Date, ""))
        Dim sDateToday As String = String_AtoC(My.Computer.Registry.GetValue(sRegistryKey, C_V_Date_LAST, ""))

        ' With neither N nor D stored, this counts as a first run. It writes the name and start
        ' date, treats today as the last-run date in memory only, and clears any loaded
        ' credentials.
        If sExeName = "" And sDate = "" Then
            ' 使用開始 今日を使用開始日に設定
            sExeName = _ExeName
            sVersion = _Version
            sDate = Now.ToShortDateString
            sDateToday = Now.ToShortDateString
            My.Computer.Registry.SetValue(sRegistryKey, C_V_Name, String_CtoA(_ExeName))
            My.Computer.Registry.SetValue(sRegistryKey, C_V_Date, String_CtoA(sDate))
            INFO.Resu = ""
            INFO.Ssap = ""
        End If

        ' A different exe name, or a version that is not numeric once its dots are removed, marks
        ' the data as inconsistent (code 3).
        If sExeName <> _ExeName Then bRet = False
        If Not IsNumeric(Replace(sVersion, ".", "")) Then bRet = False

        If IsDate(sDate) Then
            ' Despite its name, dtToday holds the expiry date, which is the start date plus
            ' C_AddMonth months. dtLimit holds the last-run date.
            dtToday = CDate(sDate).AddMonths(AppUtil.C_AddMonth)
            INFO.Limit = dtToday.ToShortDateString
        Else
            bRet = False
        End If

        If IsDate(sDateToday) Then
            dtLimit = CDate(sDateToday)
        Else
            bRet = False
        End If

        If bRet = False Then
            iRet = 3
        Else
            ' A future last-run date is tested before expiry, so a moved-back clock reports 2 even
            ' when the trial has also run out. Comparing against Now.Date keeps the expiry day
            ' itself valid.
            If dtLimit > Now.Date Then
                iRet = 2
            ElseIf dtToday < Now.Date Then
                iRet = 1
            Else
                iRet = 0
            End If
        End If

        Return iRet
    End Function

    ''' <summary>
    ''' Sets INFO.Tsiger from INFO.Resu and INFO.Ssap. Any missing value, or a Resu without ".",
    ''' leaves it False.
    ''' </summary>
    Private Shared Sub Check_ResuSsap()
        Dim sResu As String = INFO.Resu
        Dim sSsap As String = INFO.Ssap
        Dim sSoftNo As String = C_SoftNo

        INFO.Tsiger = False
        If sResu Is Nothing Then Exit Sub
        If sSsap Is Nothing Then Exit Sub
        If sResu.IndexOf(".") < 0 Then Exit Sub

        ' Check Number Of Software
        sResu = CheckUtil.IsNothingEx(Replace(sResu, vbNewLine, ""), "")
        sSsap = CheckUtil.IsNothingEx(Replace(sSsap, vbNewLine, ""), "")
        ' Ssap must equal the String_CtoA encoding of the exe name, C_SoftNo and Resu joined in
        ' that order.
        If String_CtoA(_ExeName & sSoftNo & sResu) = sSsap Then
            INFO.Tsiger = True
        End If
    End Sub

    ''' <summary>
    ''' 文字列の変換（数字列 → 文字列）
    ''' </summary>
    ''' <param name="Expression">変換元文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>
    ''' 文字列の変換<br/>
    ''' 全角未対応<br/>
    ''' </remarks>
    Private Shared Function String_AtoC(ByVal Expression As Object) As String
        Dim sTemp As String = ""
        Dim sCtgr As String = ""
        Dim sReturn As String
        Dim sExpression As String
        ' 初期値設定
        sReturn = ""
        String_AtoC = ""
        ' パラメーターチェック
        If Expression Is Nothing Then
            ' エラーの場合
            Exit Function
        Else
            Dim i As Integer = 0
            Dim iStart As Integer = 0
            Dim j As Integer = 0
            Try
                ' 文字列取得
                sExpression = Expression.ToString
                ' 初期設定
                iStart = 1          ' 開始文字
                ' Each group of the input is one digit giving the length of a character code, then
                ' that many digits. "265266" decodes to "AB".
                Do While Len(sExpression)
                    ' A first character that is not a digit throws on conversion. The catch below
                    ' then leaves the result as "".
                    i = Mid(sExpression, 1, 1)
                    ' 取得
                    sExpression = Mid(sExpression, 2)
                    ' 文字列取得
                    For j = iStart To i
                        ' Collects the i digits that follow the length digit. sCtgr ends up as the
                        ' last of them, which the IsNumeric test checks.
                        sCtgr = Mid(sExpression, j, 1)
                        sTemp = sTemp & sCtgr
                    Next
                    '  数字チェック
                    If IsNumeric(sCtgr) Then
                        sReturn = sReturn & Chr(CInt(sTemp))
                        sTemp = ""
                    End If
                    ' Drops the digits just consumed, so the loop starts the next group at its
                    ' length digit.
                    sExpression = Mid(sExpression, i + 1)
                Loop
                ' 返却
                String_AtoC = sReturn
                ' エラーの場合
            Catch ex As Exception
                ' Any failure returns "", because the result is only assigned after the whole
                ' input decodes.
                Err.Clear()
            End Try
        End If
    End Function
    ''' <summary>
    ''' 文字列の変換（文字列 → 数字列）
    ''' </summary>
    ''' <param name="Expression">変換元文字列</param>
    ''' <returns>変換後文字列</returns>
    ''' <remarks>
    ''' 文字列の変換<br/>
    ''' 全角未対応<br/>
    ''' </remarks>
    Private Shared Function String_CtoA(ByVal Expression As String) As String
        Dim sBefore As String = ""
        Dim sCtgr As String = ""
        Dim sReturn As String = ""
        Dim strzBefore As String
        Dim iLen As Integer = 0
        Dim iStart As Integer = 0
        Dim i As Integer = 0
        String_CtoA = ""
        Try
            ' 文字列取得
            strzBefore = Expression
            iLen = Len(strzBefore)
            ' 数字チェック
            If iLen = 0 Then Exit Function
            sReturn = ""
            For i = 1 To iLen
                ' 文字取得
                sBefore = Asc(Mid(strzBefore, i, 1)).ToString
                iStart = Len(sBefore)
                sCtgr = sCtgr & iStart & sBefore
            Next
            sReturn = sCtgr
            ' 返却
            String_CtoA = sReturn
            ' エラーの場合
        Catch ex As Exception
            Err.Clear()
        End Try
    End Function
End Class
