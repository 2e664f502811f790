''' <summary>
''' Captures the clipboard contents into two instance fields and later writes them back, so GetData
''' must run on the same instance before SetData. The fields pair a format code (0 audio, 1 file
''' list, 2 image, 3 text) with data of that kind, or hold -1 and Nothing when nothing was captured.
''' </summary>
Public Class ClipBoardUtil

    '********************************************************************************************************************************
    ' クラス内変数定義
    '********************************************************************************************************************************
    Private iClipFormat As Integer = -1
    ''' <summary>
    ''' SetData casts this object according to iClipFormat, so the two fields must be set as a pair,
    ''' as GetData does.
    ''' </summary>
    Private oClipData As Object = Nothing

    '********************************************************************************************************************************
    ' クラス内関数定義
    '********************************************************************************************************************************
    Public Sub GetData()
        iClipFormat = -1
        oClipData = Nothing

        ' Select Case True takes the first format found, in the order audio, file list, image,
        ' text. Clipboard data that offers several formats keeps only the first, and other formats
        ' leave -1.
        Select Case True
            Case Clipboard.ContainsAudio()
                iClipFormat = 0
                oClipData = Clipboard.GetAudioStream()
                ' The clipboard contains audio data.
            Case Clipboard.ContainsFileDropList()
                iClipFormat = 1
                oClipData = Clipboard.GetFileDropList()
                ' The clipboard contains a list of files
            Case Clipboard.ContainsImage()
                iClipFormat = 2
                oClipData = Clipboard.GetImage()
                ' The clipboard contains image data.
            Case Clipboard.ContainsText()
                iClipFormat = 3
                oClipData = Clipboard.GetText()
                ' The clipboard contains text data.
        End Select


    End Sub

    Public Sub SetData()
        '前のクリップボードクリア
        Clipboard.Clear()

        ' The clipboard is already cleared, so with code -1 SetData simply leaves it empty.
        Select Case iClipFormat
            Case 0
                Clipboard.SetAudio(CType(oClipData, System.IO.Stream))
            Case 1
                Clipboard.SetFileDropList(CType(oClipData, System.Collections.Specialized.StringCollection))
            Case 2
                Clipboard.SetImage(CType(oClipData, Image))
            Case 3
                Clipboard.SetText(CStr(oClipData))
            Case Else

        End Select
    End Sub

End Class
