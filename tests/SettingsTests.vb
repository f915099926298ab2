Imports System.Xml.Serialization

Public Class SettingsTests
    Public Sub New()
        FreshSettings()
    End Sub

    <Fact>
    Public Sub TokensAreStoredEncryptedAndReadBackInClear()
        Dim guid As String = NewSetting()
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        cls.AccessToken = "1-plain-token"
        cls.AccessTokenSecret = "plain-secret"
        XMLData.XMLDataCreate(guid, cls)

        Dim text As String = File.ReadAllText(SettingsFile)
        Assert.DoesNotContain("plain", text)
        Assert.Contains(Encryption.TripleEncryptString("plain-secret"), text)
        Assert.Equal("1-plain-token", XMLData.XMLReadGUID_Spe(guid).AccessToken)
        Assert.Equal("plain-secret", XMLData.XMLRead_Spe("新しい設定").AccessTokenSecret)
    End Sub

    <Fact>
    Public Sub CreateRenameDeleteAndSwapKeepTheListInOrder()
        Dim first As String = NewSetting()
        Dim second As String = NewSetting()
        Dim third As String = NewSetting()
        Assert.Equal({"新しい設定", "新しい設定(1)", "新しい設定(2)"}, XMLData.XMLRead_Items())

        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(second)
        cls.SettingName = "賃貸"
        XMLData.XMLDataCreate(second, cls)
        Assert.Equal({"新しい設定", "賃貸", "新しい設定(2)"}, XMLData.XMLRead_Items())

        XMLData.XMLDataCreate(first, Nothing)
        Assert.Equal({"賃貸", "新しい設定(2)"}, XMLData.XMLRead_Items())
        Assert.Equal("新しい設定", XMLData.XMLRead_Item(NewSetting()))

        Assert.True(XMLData.XMLChange_UpDown("新しい設定", "新しい設定(2)"))
        Assert.Equal({"賃貸", "新しい設定", "新しい設定(2)"}, XMLData.XMLRead_Items())
        Assert.Equal(third, XMLData.XMLRead_Spe("新しい設定(2)").GUID)

        ' XMLWriter saves one setting in its place in the list.
        cls = XMLData.XMLReadGUID_Spe(third)
        cls.Tag1 = "物件"
        Assert.True(XMLData.XMLWriter(cls))
        Assert.Equal({"賃貸", "新しい設定", "新しい設定(2)"}, XMLData.XMLRead_Items())
        Assert.Equal("物件", XMLData.XMLReadGUID_Spe(third).Tag1)
    End Sub

    <Fact>
    Public Sub AnOldFileIsConvertedToOneSetting()
        Dim old As New XMLDt With {.Tag1 = "物件", .Tag2 = "#賃貸", .Temp = "@物件名@ @URL@", .UrlFlg = "is.gd",
                                   .BitlyId = "id", .BitlyApi = "key",
                                   .AccessToken = Encryption.TripleEncryptString("tok"),
                                   .AccessTokenSecret = Encryption.TripleEncryptString("sec")}
        Using fs As New FileStream(SettingsFile, FileMode.Create)
            Call New XmlSerializer(GetType(XMLDt)).Serialize(fs, old)
        End Using

        Assert.Equal({"既存の設定"}, XMLData.XMLRead_Items())
        Dim cls As XMLData_str = XMLData.XMLRead_Spe("既存の設定")
        Assert.False(String.IsNullOrEmpty(cls.GUID))
        Assert.Equal({"物件", "#賃貸", "@物件名@ @URL@", "is.gd", "id", "key", "tok", "sec", Environment.UserName},
                     {cls.Tag1, cls.Tag2, cls.Temp, cls.UrlFlg, cls.BitlyId, cls.BitlyApi, cls.AccessToken, cls.AccessTokenSecret, cls.UserName})
        Assert.Contains("<ArrayOfXMLData_str", File.ReadAllText(SettingsFile))
    End Sub
End Class
