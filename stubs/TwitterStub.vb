' STAND-IN, not the real services: a small HTTP server on 127.0.0.1 that answers the calls twiatdre makes
' to the Twitter API (OAuth 1.0a request token, authorize page with a PIN, access token by PIN or xAuth,
' statuses/update.json), to bit.ly (v3 shorten) and to is.gd (create.php), so the program can be run and
' tested on a machine without those services. twiatdre reaches it through its appSettings (twiatdre.local.config).
' Usage: mono TwitterStub.exe <port> <consumerKey> <consumerSecret> <account> <password> <bitlyLogin> <bitlyApiKey>
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization

Module TwitterStub
    Private consumerKey, consumerSecret, account, password, bitlyLogin, bitlyApiKey As String

    ' 発行したトークン → シークレット、PIN（リクエストトークンのみ）
    Private ReadOnly requestTokens As New Dictionary(Of String, String())
    Private ReadOnly accessTokens As New Dictionary(Of String, String)
    Private ReadOnly posted As New HashSet(Of String)
    Private ReadOnly shortCodes As New Dictionary(Of String, String)
    Private ReadOnly rand As New Random()
    Private lastStatusId As Long = 1000

    Sub Main(ByVal args As String())
        consumerKey = args(1)
        consumerSecret = args(2)
        account = args(3)
        password = args(4)
        bitlyLogin = args(5)
        bitlyApiKey = args(6)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Reply(ctx, 500, ex.Message)
            End Try
        Loop
    End Sub

    Private Sub Handle(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim form As Specialized.NameValueCollection
        Using sr As New StreamReader(req.InputStream, Encoding.UTF8)
            form = HttpUtility.ParseQueryString(sr.ReadToEnd())
        End Using
        Dim rawQuery As String = If(req.RawUrl.Contains("?"), req.RawUrl.Substring(req.RawUrl.IndexOf("?"c) + 1), "")
        Dim query As Specialized.NameValueCollection = HttpUtility.ParseQueryString(rawQuery)
        Dim oauth As Specialized.NameValueCollection = ParseAuthorization(req.Headers("Authorization"))

        Select Case req.Url.AbsolutePath
            Case "/oauth/request_token"
                If Not Verify(req, oauth, form, query, "") OrElse oauth("oauth_callback") <> "oob" Then
                    Reply(ctx, 401, "Failed to validate oauth signature and token")
                    Return
                End If
                Dim token As String = NewSecret(), pin As String = rand.Next(1000000, 9999999).ToString()
                requestTokens(token) = {NewSecret(), pin}
                Reply(ctx, 200, "oauth_token=" & token & "&oauth_token_secret=" & requestTokens(token)(0) & "&oauth_callback_confirmed=true")

            Case "/oauth/authorize"
                If Not requestTokens.ContainsKey(If(query("oauth_token"), "")) Then
                    Reply(ctx, 404, "<html><body>This page is no longer valid.</body></html>", "text/html")
                    Return
                End If
                ' Shows the PIN at once for any live request token, while Twitter first makes the
                ' user sign in and approve.
                Reply(ctx, 200, "<html><body><p>@" & account & " をアプリと連携しました。アプリに次のPINを入力してください。</p><code id=""oauth_pin"">" & requestTokens(query("oauth_token"))(1) & "</code></body></html>", "text/html")

            Case "/oauth/access_token"
                If form("x_auth_mode") = "client_auth" Then
                    If Not Verify(req, oauth, form, query, "") OrElse form("x_auth_username") <> account OrElse form("x_auth_password") <> password Then
                        Reply(ctx, 401, "Invalid user name or password")
                        Return
                    End If
                Else
                    Dim token As String = If(oauth("oauth_token"), "")
                    If Not requestTokens.ContainsKey(token) OrElse Not Verify(req, oauth, form, query, requestTokens(token)(0)) OrElse oauth("oauth_verifier") <> requestTokens(token)(1) Then
                        Reply(ctx, 401, "Invalid request token or PIN")
                        Return
                    End If
                    requestTokens.Remove(token)
                End If
                Dim accessToken As String = "1-" & NewSecret()
                accessTokens(accessToken) = NewSecret()
                Console.WriteLine("access token issued to @" & account)
                ' user_id is always 1 here, while Twitter returns the account's real numeric ID.
                Reply(ctx, 200, "oauth_token=" & accessToken & "&oauth_token_secret=" & accessTokens(accessToken) & "&user_id=1&screen_name=" & account)

            Case "/1.1/statuses/update.json"
                Dim token As String = If(oauth("oauth_token"), "")
                If Not accessTokens.ContainsKey(token) OrElse Not Verify(req, oauth, form, query, accessTokens(token)) Then
                    Reply(ctx, 401, "{""errors"":[{""code"":32,""message"":""Could not authenticate you.""}]}", "application/json")
                    Return
                End If
                Dim status As String = If(form("status"), "")
                If Not posted.Add(account & vbLf & status) Then
                    Reply(ctx, 403, "{""errors"":[{""code"":187,""message"":""Status is a duplicate.""}]}", "application/json")
                    Return
                End If
                lastStatusId += 1
                Console.WriteLine("status " & lastStatusId & " by @" & account & ": " & status)
                ' Returns only id and text, while Twitter returns the whole tweet object,
                ' including user and creation time. Length is not checked here either, while
                ' Twitter rejects over-long statuses.
                Reply(ctx, 200, New JavaScriptSerializer().Serialize(New Dictionary(Of String, Object) From {{"id", lastStatusId}, {"text", status}}), "application/json")

            Case "/v3/shorten"
                If query("login") <> bitlyLogin OrElse query("apiKey") <> bitlyApiKey Then
                    Reply(ctx, 500, "INVALID_APIKEY")
                ElseIf Not IsHttp(query("longUrl")) Then
                    Reply(ctx, 500, "INVALID_URI")
                Else
                    Reply(ctx, 200, Shorten(If(query("domain") = "j.mp", "j.mp", "bit.ly"), query("longUrl")) & vbLf)
                End If

            Case "/create.php"
                If Not IsHttp(query("url")) Then
                    Reply(ctx, 406, "Error: Please enter a valid URL to shorten")
                Else
                    Reply(ctx, 200, Shorten("is.gd", query("url")))
                End If

            Case Else
                Reply(ctx, 404, "Not found")
        End Select
    End Sub

    ' 同じ長い URL には同じコードを返す
    Private Function Shorten(ByVal domain As String, ByVal longUrl As String) As String
        If Not shortCodes.ContainsKey(longUrl) Then
            shortCodes(longUrl) = NewSecret().Substring(0, 7)
        End If
        Dim result As String = "http://" & domain & "/" & shortCodes(longUrl)
        Console.WriteLine("short url " & result & " for " & longUrl)
        Return result
    End Function

    Private Function IsHttp(ByVal url As String) As Boolean
        Return url IsNot Nothing AndAlso (url.StartsWith("http://") OrElse url.StartsWith("https://"))
    End Function

    Private Function NewSecret() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    ' Authorization: OAuth k="v", ... の値（復号したもの）
    Private Function ParseAuthorization(ByVal header As String) As Specialized.NameValueCollection
        Dim result As New Specialized.NameValueCollection
        If header Is Nothing OrElse Not header.StartsWith("OAuth ") Then
            Return result
        End If
        For Each part As String In header.Substring(6).Split(","c)
            Dim kv As String() = part.Trim().Split({"="c}, 2)
            If kv.Length = 2 Then
                result(Uri.UnescapeDataString(kv(0))) = Uri.UnescapeDataString(kv(1).Trim(""""c))
            End If
        Next
        Return result
    End Function

    ' HMAC-SHA1 の署名を、届いたリクエストから作り直して比べる
    Private Function Verify(ByVal req As HttpListenerRequest, ByVal oauth As Specialized.NameValueCollection, ByVal form As Specialized.NameValueCollection, ByVal query As Specialized.NameValueCollection, ByVal tokenSecret As String) As Boolean
        ' oauth_timestamp and oauth_nonce are signed but never checked here, so old or repeated
        ' requests pass. Twitter rejects timestamps far from its clock.
        If oauth("oauth_consumer_key") <> consumerKey OrElse oauth("oauth_signature_method") <> "HMAC-SHA1" OrElse oauth("oauth_signature") Is Nothing Then
            Return False
        End If
        Dim pairs As New List(Of String())
        For Each col As Specialized.NameValueCollection In {oauth, form, query}
            For Each key As String In col.AllKeys.Where(Function(k) k IsNot Nothing AndAlso k <> "oauth_signature")
                pairs.Add({Encode(key), Encode(col(key))})
            Next
        Next
        Dim normalized As String = String.Join("&", pairs.OrderBy(Function(p) p(0), StringComparer.Ordinal).ThenBy(Function(p) p(1), StringComparer.Ordinal).Select(Function(p) p(0) & "=" & p(1)))
        Dim signed As String = req.HttpMethod & "&" & Encode(req.Url.GetLeftPart(UriPartial.Path)) & "&" & Encode(normalized)
        Using hmac As New HMACSHA1(Encoding.ASCII.GetBytes(Encode(consumerSecret) & "&" & Encode(tokenSecret)))
            Return Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(signed))) = oauth("oauth_signature")
        End Using
    End Function

    ' RFC 3986 の符号化（非予約文字のほかは UTF-8 の %XX）
    Private Function Encode(ByVal value As String) As String
        Return String.Concat(Encoding.UTF8.GetBytes(value).Select(Function(b) If(Char.IsLetterOrDigit(ChrW(b)) AndAlso b < 128 OrElse "-._~".Contains(ChrW(b)), ChrW(b).ToString(), "%" & b.ToString("X2"))))
    End Function

    Private Sub Reply(ByVal ctx As HttpListenerContext, ByVal code As Integer, ByVal body As String, Optional ByVal contentType As String = "text/plain")
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
        ctx.Response.StatusCode = code
        ctx.Response.ContentType = contentType & "; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub
End Module
