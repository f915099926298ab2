Public Class ComposeTests
    Private Const Line As String = "西武池袋線,練馬駅,5,サンプルハイツ練馬,南向き角部屋,http://example.com/bukken/101,C:\twiatdre\SA"

    <Fact>
    Public Sub ASevenFieldLineGivesTheSixItems()
        Assert.True(CreateWord.DelimiterDelCom(Line))
        Dim col As Specialized.NameValueCollection = CreateWord.GetEachItem()
        Assert.Equal({"沿線", "駅名", "徒歩", "物件名", "特選項目", "URL"}, col.AllKeys)
        Assert.Equal("サンプルハイツ練馬", col("物件名"))
        Assert.Equal("http://example.com/bukken/101", col("URL"))
    End Sub

    <Fact>
    Public Sub ALineWithoutSevenFieldsGivesEmptyItems()
        Assert.True(CreateWord.DelimiterDelCom(Line))
        Assert.False(CreateWord.DelimiterDelCom("西武池袋線,練馬駅,5,サンプルハイツ練馬,南向き角部屋,C:\twiatdre\SA"))
        Dim col As Specialized.NameValueCollection = CreateWord.GetEachItem()
        Assert.All(col.AllKeys, Sub(key) Assert.Equal("", col(key)))
    End Sub

    <Fact>
    Public Sub TheTemplateOrTheDefaultIsFilled()
        CreateWord.DelimiterDelCom(Line)
        Dim col As Specialized.NameValueCollection = CreateWord.GetEachItem()
        Assert.Equal("オススメ物件です！ 西武池袋線練馬駅から徒歩5 サンプルハイツ練馬 南向き角部屋 http://example.com/bukken/101",
                     CreateWord.CreateTweet("", col))
        Assert.Equal("【サンプルハイツ練馬】練馬駅 徒歩5分 @特典@", CreateWord.CreateTweet("【@物件名@】@駅名@ 徒歩@徒歩@分 @特典@", col))
    End Sub

    <Fact>
    Public Sub ASurrogatePairAndALineBreakCountAsOneEach()
        Assert.Equal(0, StrCount.TwiStrCnt(Nothing))
        Assert.Equal(5, StrCount.TwiStrCnt("𠮷野家" & vbCrLf & "丼"))
    End Sub

    <Fact>
    Public Sub TagsAreAddedWithAHashMark()
        FreshSettings()
        Dim guid As String = NewSetting()
        Assert.Equal("本文", TwiTag.TwiTagAdd("本文"))

        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        cls.Tag1 = "物件"
        cls.Tag2 = "#賃貸"
        XMLData.XMLDataCreate(guid, cls)
        Assert.Equal("本文 #物件 #賃貸", TwiTag.TwiTagAdd("本文"))
    End Sub
End Class
