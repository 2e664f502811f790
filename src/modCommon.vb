''' <summary>
''' State shared by Form1, clsSearch, clsReplace and frmOption: the options, the hand-over from the
''' main window to the search and replace loops, the compiled search pattern and the last folders.
''' </summary>
Public Module modCommon

    ''' <summary> 置換対象1件 </summary>
    Public Structure typeReplace
        Dim Path As String
        Dim Name As String
        Dim Target As String
        Dim Value As String
        Dim RepValue As String
        Dim Row As Integer
        Dim Position As String
        Dim Result As Boolean
    End Structure

    ''' <summary> 検索・置換処理への受け渡し </summary>
    Public Structure typeBgw
        Dim cmbSearch As String
        Dim cmbReplace As String
        Dim chkUpLow As Boolean
        Dim chkWide As Boolean
        Dim chkRegEx As Boolean
        Dim cboUpDown As Integer
        Dim aFile As ArrayList
        Dim bCancel As Boolean
        Dim sResultMsg As String
        Dim chkBackup As Boolean
        Dim chkReplaceBC As Boolean
        Dim cReplaceBC As Color
        Dim chkListDelete As Boolean
        Dim chkReadOnlyRep As Boolean
        Dim tReplace() As typeReplace
        Dim tReplaceIndex As Integer
    End Structure

    ''' <summary> 検索結果1件：Position は段落番号、シェイプ名、または "表,行,列" </summary>
    Public Structure typeWordFile
        Dim Path As String
        Dim Name As String
        Dim Target As String
        Dim Value As String
        Dim Position As String
    End Structure

    ' 結果リストの行の色
    Public ReadOnly C_ROW_NORMAL As Color = SystemColors.Window
    Public ReadOnly C_ROW_REPLACE As Color = Color.LightSkyBlue
    Public ReadOnly C_ROW_ERROR As Color = Color.LightPink

    Public Setting As New clsSetting
    Public tBgw As typeBgw
    Public typWord As typeWordFile
    Public oRegExp As System.Text.RegularExpressions.Regex

    ' 前回のフォルダ
    Public sWordDir As String
    Public sWordFile As String
    Public sTemplateFile As String

    ''' <summary>
    ''' Compiles oRegExp. In regex mode the text is the pattern itself; otherwise it is made a pattern
    ''' by the rules of CheckUtil.IsMatch_Regex, where "|" separates several conditions.
    ''' </summary>
    ''' <param name="sSearch">検索文字列</param>
    ''' <param name="bWide">True=全角半角を区別する</param>
    ''' <param name="bUpLow">True=大文字小文字を区別する</param>
    ''' <param name="bMultiLine">True=^と$を行ごとに一致させる</param>
    ''' <param name="bRegEx">True=正規表現</param>
    Public Sub Make_Regex(ByVal sSearch As String, ByVal bWide As Boolean, ByVal bUpLow As Boolean, _
                          ByVal bMultiLine As Boolean, ByVal bRegEx As Boolean)
        Dim oOptions As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.None

        If Not bRegEx Then sSearch = CheckUtil.Make_Pattern(sSearch, bWide)
        If Not bUpLow Then oOptions = oOptions Or System.Text.RegularExpressions.RegexOptions.IgnoreCase
        If bMultiLine Then oOptions = oOptions Or System.Text.RegularExpressions.RegexOptions.Multiline

        ' An invalid pattern throws ArgumentException here, and the callers show it.
        oRegExp = New System.Text.RegularExpressions.Regex(sSearch, oOptions)
    End Sub

End Module
