''' <summary> The rules that search and replace rest on. </summary>
Public Class RuleTests

    ''' <summary> Make_Regex: width and case unless asked, "|" for several conditions, the text as a pattern in regex mode. </summary>
    <Fact>
    Public Sub MakeRegexFollowsWidthCaseAndRegexOptions()
        Make_Regex("ａｐｐｌｅ", False, False, False, False)
        Assert.True(oRegExp.IsMatch("An APPLE"))
        Make_Regex("ａｐｐｌｅ", True, False, False, False)
        Assert.False(oRegExp.IsMatch("An APPLE"))
        Make_Regex("ガイド", False, False, False, False)
        Assert.Equal("ｶﾞｲﾄﾞ", oRegExp.Match("Signed: ｶﾞｲﾄﾞ ｺｰﾎﾟ").Value)
        Make_Regex("1^2", False, False, False, False)
        Assert.Equal("1＾2", oRegExp.Match("1x2 1＾2").Value)
        Make_Regex("apple", True, True, False, False)
        Assert.False(oRegExp.IsMatch("An APPLE"))
        Make_Regex("pie|a.b", True, False, False, False)
        Assert.True(oRegExp.IsMatch("apple pie"))
        Assert.False(oRegExp.IsMatch("axb"))
        Make_Regex("^a.b$", True, False, False, True)
        Assert.True(oRegExp.IsMatch("axb"))
    End Sub

    <Fact>
    Public Sub MakeRegexRefusesAnInvalidPatternOnlyInRegexMode()
        Make_Regex("(x", False, False, False, False)
        Assert.True(oRegExp.IsMatch("(x"))
        Assert.Throws(Of ArgumentException)(Sub() Make_Regex("(x", False, False, False, True))
    End Sub

    ''' <summary> A document that Word can't open shows the program's message and ends the search. </summary>
    <Fact>
    Public Sub SearchEndsAtADocumentWordCannotOpen()
        Dim sDir = Docs.Folder()
        Dim sOld = Path.Combine(sDir, "old.doc")
        File.WriteAllText(sOld, "apple")
        Ui.Run(Sub() Ui.StartProgram(Sub(f) Ui.Search(f, "apple"), sDir))
        Assert.Equal({"Wordファイルを開けません。" & vbCrLf & sOld}, Ui.Messages)
    End Sub

End Class
