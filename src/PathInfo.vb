''' <summary>
''' The program's folder, its INI file and its error log, all named after the executable.
''' </summary>
Public Class PathInfo

    Private _Exe As String
    Private _Ini As String
    Private _Err As String

    Public Sub New(ByVal sExeName As String)
        _Exe = Application.StartupPath
        _Ini = FileUtil.CombinePath(_Exe, sExeName & ".ini")
        _Err = FileUtil.CombinePath(_Exe, sExeName & ".log")
    End Sub

    ''' <summary> 実行ファイルのフォルダ </summary>
    Public ReadOnly Property Exe() As String
        Get
            Return _Exe
        End Get
    End Property

    ''' <summary> INIファイル </summary>
    Public ReadOnly Property Ini() As String
        Get
            Return _Ini
        End Get
    End Property

    ''' <summary> エラーログ </summary>
    Public ReadOnly Property Err() As String
        Get
            Return _Err
        End Get
    End Property

End Class
