Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>Against the stand-in (stubs/start.sh), reached through twiatdre.local.config.</summary>
Public Class TwitterTests
    Private Const RequestTokenUrl As String = "https://api.twitter.com/oauth/request_token"
    Private Const AuthorizeUrl As String = "https://api.twitter.com/oauth/authorize"
    Private Const AccessTokenUrl As String = "https://api.twitter.com/oauth/access_token"
    Private ReadOnly updateUri As New Uri("https://api.twitter.com/1.1/statuses/update.json")
    Private ReadOnly keys As TwiSettings

    Public Sub New()
        FreshSettings()
        keys = XMLData.XMLConsRead()
    End Sub

    ''' <summary>TryAuthChange's calls up to the browser; the PIN is read from the authorize page as a person would.</summary>
    Private Function RequestPin(ByVal con As HttpConnectionOAuth) As String
        con.Initialize(keys.ConsumerKey, keys.ConsumerSecretKey, "", "", "screen_name")
        Dim uri As Uri = Nothing
        Dim connectUrl As String = con.AuthenticatePinFlowRequest(RequestTokenUrl, AuthorizeUrl, "", uri)
        Assert.StartsWith("http://127.0.0.1:18765/oauth/authorize?oauth_token=", connectUrl)
        Dim page As String = New WebClient With {.Encoding = Text.Encoding.UTF8}.DownloadString(connectUrl)
        Return Regex.Match(page, "oauth_pin"">(\d+)<").Groups(1).Value
    End Function

    Private Function Post(ByVal con As IHttpConnection, ByVal status As String) As HttpStatusCode
        Dim content As String = ""
        Return con.GetContent("POST", updateUri, New Dictionary(Of String, String) From {{"status", status}}, content, Nothing, Nothing)
    End Function

    Private Function StoredConnection(ByVal guid As String) As HttpConnectionOAuth
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        Dim con As New HttpConnectionOAuth
        con.Initialize(keys.ConsumerKey, keys.ConsumerSecretKey, cls.AccessToken, cls.AccessTokenSecret, "screen_name")
        Return con
    End Function

    <Fact>
    Public Sub ThePinFlowStoresTokensThatPostOnceAndRefuseTheSameText()
        Dim guid As String = NewSetting()
        Dim con As New HttpConnectionOAuth
        Dim pin As String = RequestPin(con)
        Assert.True(con.AuthenticatePinFlow(AccessTokenUrl, "", pin))
        Assert.Equal("dream_test", con.AuthUsername)
        con.OAuthTokenWrite(guid)

        Dim stored As HttpConnectionOAuth = StoredConnection(guid)
        Dim id As String = System.Guid.NewGuid().ToString("N")
        Dim status As String = "テスト投稿 " & id & " #物件"
        Dim content As String = ""
        Dim called As Boolean = False
        Assert.Equal(HttpStatusCode.OK, stored.GetContent("POST", updateUri, New Dictionary(Of String, String) From {{"status", status}}, content, Nothing,
                                                          Sub(sender As Object, ByRef code As HttpStatusCode, ByRef body As String) called = True))
        Assert.True(called)
        Assert.Contains(id, content)
        Assert.Equal(HttpStatusCode.Forbidden, Post(stored, status))
    End Sub

    <Fact>
    Public Sub AWrongPinGivesFalseAndWritesNoToken()
        Dim guid As String = NewSetting()
        Dim con As New HttpConnectionOAuth
        Dim pin As String = RequestPin(con)
        Assert.False(con.AuthenticatePinFlow(AccessTokenUrl, "", If(pin = "1234567", "7654321", "1234567")))
        con.OAuthTokenWrite(guid)
        Assert.True(String.IsNullOrEmpty(XMLData.XMLReadGUID_Spe(guid).AccessToken))
    End Sub

    <Fact>
    Public Sub ATamperedSecretOrConsumerKeyGets401()
        Dim con As New HttpConnectionOAuth
        con.Initialize(keys.ConsumerKey, keys.ConsumerSecretKey, "", "", "screen_name")
        Assert.True(con.Authenticate(AccessTokenUrl, "dream_test", "dream_pass"))
        Assert.Equal("dream_test", con.AuthUsername)
        Assert.Equal(HttpStatusCode.OK, Post(con, "xAuth " & System.Guid.NewGuid().ToString("N")))

        Dim guid As String = NewSetting()
        con.OAuthTokenWrite(guid)
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        Dim tampered As New HttpConnectionOAuth
        tampered.Initialize(keys.ConsumerKey, keys.ConsumerSecretKey, cls.AccessToken, cls.AccessTokenSecret & "x", "screen_name")
        Assert.Equal(HttpStatusCode.Unauthorized, Post(tampered, "tampered " & System.Guid.NewGuid().ToString("N")))
        tampered.Initialize(keys.ConsumerKey & "x", keys.ConsumerSecretKey, "", "", "screen_name")
        Dim uri As Uri = Nothing
        Assert.Equal("", tampered.AuthenticatePinFlowRequest(RequestTokenUrl, AuthorizeUrl, "", uri))
        Assert.False(con.Authenticate(AccessTokenUrl, "dream_test", "wrong"))
    End Sub
End Class
