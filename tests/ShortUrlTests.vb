''' <summary>Against the stand-in (stubs/start.sh), which knows the bit.ly login dreambitly.</summary>
Public Class ShortUrlTests
    Private ReadOnly guid As String

    Public Sub New()
        FreshSettings()
        guid = NewSetting()
        SetBitlyKey("R_0123456789abcdef")
    End Sub

    Private Sub SetBitlyKey(ByVal key As String)
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        cls.BitlyId = "dreambitly"
        cls.BitlyApi = key
        XMLData.XMLDataCreate(guid, cls)
    End Sub

    <Fact>
    Public Sub EachShortenerGivesAUrlOfItsDomain()
        Assert.Matches("^http://bit\.ly/\w+$", ShortUrl.Make(UrlConverter.Bitly, "http://example.com/bukken/101"))
        Assert.Matches("^http://j\.mp/\w+$", ShortUrl.Make(UrlConverter.Jmp, "http://example.com/bukken/102"))
        Assert.Matches("^http://is\.gd/\w+$", ShortUrl.Make(UrlConverter.Isgd, "http://example.com/bukken/103"))
    End Sub

    <Fact>
    Public Sub AWrongKeyABadUrlOrAnotherConverterCantConvert()
        Assert.Equal("Can't convert", ShortUrl.Make(UrlConverter.TinyUrl, "http://example.com/bukken/101"))
        Assert.Equal("Can't convert", ShortUrl.Make(UrlConverter.Isgd, "ftp://example.com/bukken/101"))
        SetBitlyKey("R_wrong")
        Assert.Equal("Can't convert", ShortUrl.Make(UrlConverter.Bitly, "http://example.com/bukken/101"))
    End Sub

    <Fact>
    Public Sub AMultibyteUrlReachesTheShortenerEncoded()
        ' The stand-in gives one code per long URL as it receives it.
        Dim encoded As String = ShortUrl.Make(UrlConverter.Bitly, "http://example.com/%E7%89%A9%E4%BB%B6/201")
        Assert.Equal(encoded, ShortUrl.Make(UrlConverter.Bitly, "http://example.com/物件/201"))
        Assert.NotEqual(encoded, ShortUrl.Make(UrlConverter.Bitly, "http://example.com/物件/202"))
        ' An accented letter first, then kanji: all of it in UTF-8.
        Assert.Equal(ShortUrl.Make(UrlConverter.Bitly, "http://example.com/caf%C3%A9/%E7%89%A9%E4%BB%B6"),
                     ShortUrl.Make(UrlConverter.Bitly, "http://example.com/café/物件"))
    End Sub
End Class
