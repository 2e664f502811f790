''' <summary>
''' The program's folder (where its assembly lies), its INI file and its error log, named after it.
''' </summary>
Public Class PathInfo

    Private _Exe As String
    Private _Ini As String
    Private _Err As String

    Public Sub New(ByVal sExeName As String)
        _Exe = System.IO.Path.GetDirectoryName(GetType(PathInfo).Assembly.Location)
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
