''' <summary>
''' The options that IniUtil.Get_OptionSetting and Set_OptionSetting keep in the INI file's "Setting"
''' section, one property a key. Properties named like a control of frmOption are shown and saved by
''' that window.
''' </summary>
Public Class clsSetting

    ' テンプレート初期値 (frmOptionの初期値ボタンと共通)。Pairs are replaced in list order, so the voiced kana
    ' come first: "ｶﾞ" must become "ガ" before "ｶ" alone becomes "カ".
    Public Const C_WKANA As String = "ガ|ギ|グ|ゲ|ゴ|ザ|ジ|ズ|ゼ|ゾ|ダ|ヂ|ヅ|デ|ド|バ|ビ|ブ|ベ|ボ|パ|ピ|プ|ペ|ポ|ア|イ|ウ|エ|オ|カ|キ|ク|ケ|コ|サ|シ|ス|セ|ソ|タ|チ|ツ|テ|ト|ナ|ニ|ヌ|ネ|ノ|ハ|ヒ|フ|ヘ|ホ|マ|ミ|ム|メ|モ|ヤ|ユ|ヨ|ラ|リ|ル|レ|ロ|ワ|ヲ|ン|ァ|ィ|ゥ|ェ|ォ|ッ|ャ|ュ|ョ|ー|、|。"
    Public Const C_SKANA As String = "ｶﾞ|ｷﾞ|ｸﾞ|ｹﾞ|ｺﾞ|ｻﾞ|ｼﾞ|ｽﾞ|ｾﾞ|ｿﾞ|ﾀﾞ|ﾁﾞ|ﾂﾞ|ﾃﾞ|ﾄﾞ|ﾊﾞ|ﾋﾞ|ﾌﾞ|ﾍﾞ|ﾎﾞ|ﾊﾟ|ﾋﾟ|ﾌﾟ|ﾍﾟ|ﾎﾟ|ｱ|ｲ|ｳ|ｴ|ｵ|ｶ|ｷ|ｸ|ｹ|ｺ|ｻ|ｼ|ｽ|ｾ|ｿ|ﾀ|ﾁ|ﾂ|ﾃ|ﾄ|ﾅ|ﾆ|ﾇ|ﾈ|ﾉ|ﾊ|ﾋ|ﾌ|ﾍ|ﾎ|ﾏ|ﾐ|ﾑ|ﾒ|ﾓ|ﾔ|ﾕ|ﾖ|ﾗ|ﾘ|ﾙ|ﾚ|ﾛ|ﾜ|ｦ|ﾝ|ｧ|ｨ|ｩ|ｪ|ｫ|ｯ|ｬ|ｭ|ｮ|ｰ|､|｡"
    Public Const C_WEISU As String = "Ａ|Ｂ|Ｃ|Ｄ|Ｅ|Ｆ|Ｇ|Ｈ|Ｉ|Ｊ|Ｋ|Ｌ|Ｍ|Ｎ|Ｏ|Ｐ|Ｑ|Ｒ|Ｓ|Ｔ|Ｕ|Ｖ|Ｗ|Ｘ|Ｙ|Ｚ|ａ|ｂ|ｃ|ｄ|ｅ|ｆ|ｇ|ｈ|ｉ|ｊ|ｋ|ｌ|ｍ|ｎ|ｏ|ｐ|ｑ|ｒ|ｓ|ｔ|ｕ|ｖ|ｗ|ｘ|ｙ|ｚ|１|２|３|４|５|６|７|８|９|０"
    Public Const C_SEISU As String = "A|B|C|D|E|F|G|H|I|J|K|L|M|N|O|P|Q|R|S|T|U|V|W|X|Y|Z|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z|1|2|3|4|5|6|7|8|9|0"

    ' 検索オプション表示
    Public Property bolSearchOption As Boolean = False
    ' 検索対象
    Public Property chkSearchWord As Boolean = True
    Public Property chkSearchShape As Boolean = True
    Public Property chkSearchTable As Boolean = True
    ' 全般
    Public Property chkTaskIcon As Boolean = False
    Public Property txtPassword As String = ""
    ' 置換
    Public Property chkReplaceBC As Boolean = False
    Public Property cReplaceBC As Color = Color.FromArgb(255, 128, 128)
    Public Property chkBackup As Boolean = False
    Public Property chkListDelete As Boolean = False
    Public Property chkReadOnlyRep As Boolean = False
    Public Property chkFinishMsg As Boolean = True
    ' 検索結果を読み取り専用で開く
    Public Property chkReadOnlyBC As Boolean = False
    Public Property cReadOnlyBC As Color = Color.FromArgb(255, 128, 128)
    ' テンプレート
    Public Property txtWkana As String = C_WKANA
    Public Property txtSkana As String = C_SKANA
    Public Property txtWeisu As String = C_WEISU
    Public Property txtSeisu As String = C_SEISU

End Class
