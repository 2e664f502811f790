''' <summary>
''' Shared helpers wrap My.Computer.FileSystem and the Windows Forms file dialogs to check, create,
''' read, write, copy, move and list files and folders. Most methods first test the path with
''' DirectoryExists or FileExists and return a neutral value ("", False or an empty list) when it is
''' absent. Most of them rethrow any exception unchanged, while CopyFile, MoveFile and IsOpenFile
''' turn a failure into their return value. GetCommandLine sends each argument through GetFileList,
''' which calls GetFileExtension for single-file paths. The dialog helpers seed their folder and
''' name from GetParentPath and GetFileName, and fall back to the application startup folder. No
''' state is kept between calls.
''' </summary>
Public Class FileUtil
    '===============================================================================
    ' フォルダーがあるかどうかを返す
    '===============================================================================
    Public Shared Function DirectoryExists(ByVal sPath As String) As Boolean
        ' The Catch only rethrows, so an exception from the framework call reaches the caller with
        ' its original stack trace; every method built the same way adds no handling of its own.
        Try
            ' Gives False, rather than an error, for a path that is missing or that names a file;
            ' FileExists is the counterpart for files.
            DirectoryExists = My.Computer.FileSystem.DirectoryExists(sPath)
        Catch ex As Exception
            Throw
        End Try
    End Function

    '===============================================================================
    ' ファイルがあるかどうかを返す
    '===============================================================================
    Public Shared Function FileExists(ByVal sPath As String) As Boolean
        Try
            ' Gives True only for a file, so a folder path returns False here; GetParentPath and
            ' GetFileList check both kinds of path for that reason.
            FileExists = My.Computer.FileSystem.FileExists(sPath)
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' フォルダーを作成する。作成した場合、True を返す。
    '==============================================================================
    Public Shared Function CreateDirectory(ByVal sPath As String) As Boolean
        Try
            ' The result tells "created now" apart from "already there": an existing folder
            ' returns False without touching the disk, and only a new creation returns True.
            CreateDirectory = False
            If DirectoryExists(sPath) = False Then
                My.Computer.FileSystem.CreateDirectory(sPath)
                CreateDirectory = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' ファイルを削除する。
    '==============================================================================
    Public Shared Function DeleteFile(ByVal sPath As String) As Boolean
        Try
            ' A missing file also ends in True, so the result does not show whether anything was
            ' deleted; failures come back as exceptions, not as False.
            If FileExists(sPath) Then
                My.Computer.FileSystem.DeleteFile(sPath)
            End If
            DeleteFile = True
        Catch ex As Exception
            Throw
        End Try
    End Function

    '===============================================================================
    ' テキストを書き込む
    '===============================================================================
    Public Shared Function WriteAllText(ByVal sPath As String _
                                        , ByVal sText As String _
                                        , ByVal bAppend As Boolean _
                                        , Optional ByVal bCrlf As Boolean = False) As Boolean
        Try
            WriteAllText = False
            ' An empty path skips the write and returns False.
            If sPath.Length > 0 Then
                Dim sWrite As String = sText
                ' bCrlf appends one CR LF after the text, so repeated append calls build one line
                ' per call; "abc" is written as "abc" followed by CR LF.
                If bCrlf Then
                    sWrite = sWrite & vbCrLf
                End If
                ' bAppend True adds to the end of an existing file and False replaces its content;
                ' Encoding.Default matches ReadAllText, so text written here reads back the same.
                My.Computer.FileSystem.WriteAllText(sPath, sWrite, bAppend, System.Text.Encoding.Default)
                WriteAllText = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' テキストを読み込む
    '==============================================================================
    Public Shared Function ReadAllText(ByVal sPath As String) As String
        Try
            ReadAllText = ""
            ' A missing file gives "" instead of an exception, so the result alone does not tell a
            ' missing file from an empty one.
            If FileExists(sPath) Then
                ReadAllText = My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.Default)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' ファイルをコピーする
    '==============================================================================
    Public Shared Function CopyFile(ByVal sFromPath As String _
                                    , ByVal sToPath As String _
                                    , Optional ByVal bOverWrite As Boolean = False) As Boolean
        Try
            ' Unlike most methods here, any failure is caught and reported as False, for example a
            ' target that exists while bOverWrite is False; the exception details are not passed
            ' on.
            My.Computer.FileSystem.CopyFile(sFromPath, sToPath, bOverWrite)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '==============================================================================
    ' ファイルを移動する
    '==============================================================================
    Public Shared Function MoveFile(ByVal sFromPath As String _
                                    , ByVal sToPath As String _
                                    , Optional ByVal bOverWrite As Boolean = False) As Boolean
        Try
            ' Same contract as CopyFile: True on success and False on any exception, including an
            ' existing destination when bOverWrite is False.
            My.Computer.FileSystem.MoveFile(sFromPath, sToPath, bOverWrite)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '===============================================================================
    ' コマンドラインからファイル/フォルダーのリストを作る
    '===============================================================================
    Public Shared Function GetCommandLine(ByVal sCommandLineArgs As _
       System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal sExtension() As String) As String()
        Try
            ' Stays Nothing, not an empty array, when there are no arguments or none of them
            ' yields a file, so callers must test for Nothing.
            GetCommandLine = Nothing
            If sCommandLineArgs.Count > 0 Then
                ' The array's upper bound is Count - 1, so it holds exactly Count elements for
                ' CopyTo.
                Dim sArgs(sCommandLineArgs.Count - 1) As String
                sCommandLineArgs.CopyTo(sArgs, 0)
                Dim cList As New List(Of String)
                For Each sPath As String In sArgs
                    ' Each argument may be a folder, which is searched with all its subfolders, or
                    ' a single file, which is kept only if it matches sExtension; a path that is
                    ' neither adds nothing, because GetFileList returns an empty list for it.
                    cList.AddRange(GetFileList(sPath, True, sExtension))
                Next
                If cList.Count > 0 Then
                    GetCommandLine = cList.ToArray
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' 上位パスを返す
    '==============================================================================
    Public Shared Function GetParentPath(ByVal sPath As String) As String
        Try
            GetParentPath = ""
            ' The parent is looked up only when the path exists as a file or a folder; any other
            ' path gives "". An existing "C:\Data\x.csv" gives "C:\Data".
            Dim bExists As Boolean = False
            If FileExists(sPath) Then
                bExists = True
            Else
                If DirectoryExists(sPath) Then
                    bExists = True
                End If
            End If
            If bExists Then
                GetParentPath = My.Computer.FileSystem.GetParentPath(sPath)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' ファイル名（拡張子有無オプション）を返す
    '==============================================================================
    Public Shared Function GetFileName(ByVal sPath As String, _
                                       Optional ByVal bExten As Boolean = True) As String
        Try
            GetFileName = ""
            ' An empty path returns "" before GetFileInfo is called.
            If sPath.Length > 0 Then
                ' GetFileInfo works on the path string, so the file itself is not opened;
                ' Extension includes the leading dot.
                Dim sExten As String = My.Computer.FileSystem.GetFileInfo(sPath).Extension
                Dim sName As String = My.Computer.FileSystem.GetFileInfo(sPath).Name
                If bExten Then
                    GetFileName = sName
                Else
                    ' Cutting Extension's length from the end removes the dot as well:
                    ' "report.tar.gz" has Extension ".gz" and gives "report.tar"; a name with no
                    ' extension has Extension "" and is returned whole.
                    GetFileName = sName.Substring(0, sName.Length - sExten.Length)
                End If

            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' パスを結合する
    '==============================================================================
    Public Shared Function CombinePath(ByVal sPath As String, ByVal sFile As String) As String
        Try
            CombinePath = My.Computer.FileSystem.CombinePath(sPath, sFile)
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' 指定パス以下のパスのリストを返す
    ' Option 無指定の場合の全てのディレクトリに対してとなる。
    '==============================================================================
    Public Shared Function GetFileList(ByVal sPath As String _
                                       , ByVal bSubDir As Boolean _
                                       , Optional ByVal sExten As String() = Nothing) As List(Of String)
        Try
            GetFileList = Nothing
            Dim cList As New List(Of String)
            Dim so As FileIO.SearchOption
            ' bSubDir chooses between all subfolders and the top folder only; it has no effect
            ' when sPath is a single file.
            If bSubDir Then
                so = FileIO.SearchOption.SearchAllSubDirectories
            Else
                so = FileIO.SearchOption.SearchTopLevelOnly
            End If
            If DirectoryExists(sPath) Then
                ' With no patterns given, an empty wildcard array is passed, so every file in the
                ' searched folders is listed.
                If sExten Is Nothing Then
                    For Each sFilePath As Object In My.Computer.FileSystem.GetFiles(sPath, _
                           so, New String() {})
                        cList.Add(sFilePath.ToString)
                    Next
                Else
                    ' In the folder case, GetFiles itself matches the patterns, so any wildcard
                    ' form such as "a*.txt" works here.
                    For Each sFilePath As Object In My.Computer.FileSystem.GetFiles(sPath, _
                           so, sExten)
                        cList.Add(sFilePath.ToString)
                    Next
                End If

            Else
                ' A single file cannot be searched with GetFiles, so its extension is compared
                ' with each pattern by hand below.
                If FileExists(sPath) Then
                    If sExten Is Nothing Then
                        cList.Add(sPath)
                    Else
                        For Each sEx As String In sExten
                            ' Only patterns with exactly one dot are used: "*.txt" splits into "*"
                            ' and "txt", while "txt" or "*.tar.gz" give another part count and are
                            ' skipped. The part before the dot is ignored here.
                            Dim sPart() As String = Split(sEx, ".")
                            If sPart.Length = 2 Then
                                ' The comparison ignores case and puts the dot back, so file
                                ' "Note.TXT" and pattern "*.txt" both become ".TXT".
                                If UCase(GetFileExtension(sPath)) = "." & UCase(sPart(1)) Then
                                    cList.Add(sPath)
                                Else
                                    ' A "*" extension, as in "*.*", accepts any file. A file that
                                    ' matches several patterns is added once per match, so
                                    ' {"*.txt", "*.*"} lists a .txt file twice.
                                    If UCase(sPart(1)) = "*" Then
                                        cList.Add(sPath)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' A path that exists as neither kind gives an empty list, never Nothing, so
            ' GetCommandLine's AddRange always gets a list.
            GetFileList = cList
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' パスを文字列の後ろにバックスラッシュがあるパスに変換する
    '==============================================================================
    Public Shared Function AddBackSlash(ByVal sPath As String) As String
        Try
            AddBackSlash = ""
            ' An empty path returns "", not "\". "C:\Work" becomes "C:\Work\", and "C:\Work\" is
            ' returned unchanged.
            If sPath.Length > 0 Then
                If sPath.Substring(sPath.Length - 1, 1) = "\" Then
                    AddBackSlash = sPath
                Else
                    AddBackSlash = sPath & "\"
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' ファイルパスから拡張子を返す
    '==============================================================================
    Public Shared Function GetFileExtension(ByVal sPath As String, _
                                            Optional ByVal bDot As Boolean = True) As String
        Try
            GetFileExtension = ""
            ' Only an existing file gets an extension; folders and missing paths return "" even
            ' when the string contains one.
            If FileExists(sPath) Then
                Dim sString As String = My.Computer.FileSystem.GetFileInfo(sPath).Extension
                If bDot = False Then
                    ' bDot False drops the dot, so ".csv" becomes "csv"; the length check keeps a
                    ' file with no extension at "".
                    If sString.Length > 0 Then
                        sString = sString.Substring(1)
                    End If
                End If
                GetFileExtension = sString
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' パス中の環境変数をパスにする
    '==============================================================================
    Public Shared Function EnvPathToFullPath(ByVal sPath As String) As String
        Try
            EnvPathToFullPath = sPath
            Dim iP1, iP2 As Integer
            iP1 = sPath.IndexOf("%")
            iP2 = -1
            If iP1 >= 0 Then
                ' The search for the closing % starts just after the first one. The test below
                ' holds only when a closing % was found, because IndexOf returns -1 otherwise, so
                ' a path with a single % is returned unchanged.
                iP2 = sPath.IndexOf("%", iP1 + 1)
                If iP1 < iP2 Then
                    Dim sEnv As String = sPath.Substring(iP1 + 1, iP2 - iP1 - 1)
                    Dim myDic As System.Collections.IDictionary
                    ' The name between the % signs is looked up in this process's environment
                    ' variables.
                    myDic = System.Environment.GetEnvironmentVariables()
                    Dim sInEnv As String = myDic(sEnv).ToString()
                    ' Only the first %NAME% pair is expanded; text before and after it is kept.
                    ' With TEMP set to C:\Tmp, "%TEMP%\a.txt" gives "C:\Tmp\a.txt".
                    EnvPathToFullPath = sPath.Substring(0, iP1) & sInEnv & sPath.Substring(iP2 + 1)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' 読み込み専用かどうか
    '==============================================================================
    Public Shared Function IsReadOnly(ByVal sPath As String) As Boolean
        Try
            IsReadOnly = False
            ' Missing files and folders give False, since only a path that passes FileExists
            ' reaches GetFileInfo.
            If FileExists(sPath) Then
                IsReadOnly = My.Computer.FileSystem.GetFileInfo(sPath).IsReadOnly
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' 開いているファイルかどうか
    '==============================================================================
    Public Shared Function IsOpenFile(ByVal sPath As String) As Boolean
        Try
            ' Reading the whole file serves as a probe: if the read succeeds the result is False,
            ' and any exception is reported as True.
            My.Computer.FileSystem.ReadAllBytes(sPath)
            IsOpenFile = False
        Catch ex As Exception
            Return True
        End Try
    End Function

    '==============================================================================
    ' バイナリファイル？
    '==============================================================================
    Public Shared Function IsBinaryFile(ByVal sPath As String) As Boolean
        Try
            If FileExists(sPath) Then
                ' The whole file is loaded into memory, and the scan ends at the first byte below
                ' 0x09. Text that holds only tabs, CR and LF returns False, while a single 0x00
                ' byte gives True. A missing file also returns False.
                Dim bByte() As Byte = My.Computer.FileSystem.ReadAllBytes(sPath)
                For Each cVal As Byte In bByte
                    '0x09～0x0D(HT, LF, CR)
                    'NULL(0x00)から通常の文字コードは出現しない
                    If cVal < &H9 Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' PATHがあれば、overwriteするかを聞いてpathを返す。
    '==============================================================================
    Public Shared Function CheckSaveFile(ByVal sPath As String _
                                         , Optional ByVal sFilter As String = "すべてのファイル|*.*") As String
        Try
            CheckSaveFile = ""
            ' A path that does not exist yet is returned at once, without asking.
            If FileExists(sPath) = False Then
                CheckSaveFile = sPath
            Else
                ' Yes keeps the existing path, No opens a save dialog to choose another name, and
                ' Cancel returns "", the same value as a cancelled dialog.
                Select Case MessageBox.Show(sPath & " は既に存在しています。" & vbCrLf & "上書きしますか？", "ファイルの保存", _
                                       MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    Case System.Windows.Forms.DialogResult.Yes
                        Return sPath
                    Case System.Windows.Forms.DialogResult.No
                        Using myFileD As New SaveFileDialog()
                            With myFileD
                                ' The dialog opens in the existing file's folder with its name
                                ' filled in. The chosen name is returned as it is and does not go
                                ' back through the check above.
                                .InitialDirectory = GetParentPath(sPath)
                                .FileName = My.Computer.FileSystem.GetFileInfo(sPath).Name
                                .Filter = sFilter
                                .Title = "名前を付けて保存"
                                If .ShowDialog() = DialogResult.OK Then
                                    Return .FileName
                                Else
                                    Return ""
                                End If
                            End With
                        End Using
                    Case System.Windows.Forms.DialogResult.Cancel
                        Return ""
                End Select
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' SaveFileDialog
    '==============================================================================
    Public Shared Function ShowSaveFileDialog(ByRef sFilePath As String _
                                        , ByVal sFilter As String _
                                        , Optional ByRef iFilterIndex As Integer = 0) As Boolean
        Try
            ' When sFilePath does not exist, GetParentPath gives "" and the check below falls back
            ' to the startup folder. GetFileName still works on the string, so the name is still
            ' suggested.
            Dim sPath As String = GetParentPath(sFilePath)
            Dim sFile As String = GetFileName(sFilePath)
            If DirectoryExists(sPath) = False Then
                sPath = Application.StartupPath
            End If

            Using myFileD As New SaveFileDialog()
                With myFileD
                    .InitialDirectory = sPath
                    .FileName = sFile
                    .Filter = sFilter
                    .Title = "名前を付けて保存"
                    ' Cancel or an empty name leaves through Exit Function with the default result
                    ' False, and sFilePath and iFilterIndex stay unchanged; only OK writes both
                    ' ByRef arguments.
                    If .ShowDialog() <> DialogResult.OK OrElse .FileName = "" Then
                        Exit Function
                    End If
                    sFilePath = .FileName
                    ' FilterIndex is 1-based, so it names the filter entry the user had selected.
                    iFilterIndex = .FilterIndex
                End With
            End Using
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    '==============================================================================
    ' OpenFileDialog
    '==============================================================================
    Public Shared Function ShowOpenFileDialog(ByRef sFilePath As String _
                                        , ByVal sFilter As String _
                                        , Optional ByRef iFilterIndex As Integer = 0 _
                                        , Optional ByVal bSetFileName As Boolean = True) As Boolean
        Try
            Dim sPath As String = GetParentPath(sFilePath)
            Dim sFile As String = ""
            ' A name is filled in only when bSetFileName is True and the file exists; otherwise
            ' the box starts empty, unlike ShowSaveFileDialog, which always suggests the name.
            If bSetFileName Then
                If FileExists(sFilePath) Then
                    sFile = GetFileName(sFilePath)
                End If
            Else
                sFile = ""
            End If
            If DirectoryExists(sPath) = False Then
                sPath = Application.StartupPath
            End If

            Using myFileD As New System.Windows.Forms.OpenFileDialog()
                With myFileD
                    .InitialDirectory = sPath
                    .FileName = sFile
                    .Filter = sFilter
                    .Title = "ファイルの選択"
                    ' Cancel returns False and leaves both ByRef arguments untouched.
                    If .ShowDialog() <> DialogResult.OK Then
                        Exit Function
                    End If
                    sFilePath = .FileName
                    iFilterIndex = .FilterIndex
                End With
            End Using
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function


End Class
