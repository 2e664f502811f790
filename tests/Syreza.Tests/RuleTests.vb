''' <summary> The rules that search and replace rest on. </summary>
Public Class RuleTests

    ''' <summary> Make_Regex: width and case unless asked, "|" for several conditions, the text as a pattern in regex mode. </summary>
    <Fact>
    Public Sub MakeRegexFollowsWidthCaseAndRegexOptions()
        Make_Regex("ａｐｐｌｅ", False, False, False, False)
        Assert.True(oRegExp.IsMatch("An APPLE"))
        Make_Regex("ａｐｐｌｅ", True, False, False, False)
        Assert.False(oRegExp.IsMatch("An APPLE"))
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

End Class
