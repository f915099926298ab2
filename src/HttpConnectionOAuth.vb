Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' OAuth 1.0a（HMAC-SHA1）で署名して送る Twitter との接続
''' </summary>
Public Class HttpConnectionOAuth
    Inherits HttpConnection
    Implements IHttpConnection

    Private consumerKey As String = ""
    Private consumerSecret As String = ""
    ''' <summary>
    ''' The access token pair that signs every GetContent call. GetAccessToken empties it first and
    ''' refills it only on success.
    ''' </summary>
    Private token As String = ""
    Private tokenSecret As String = ""
    ' アクセストークンの応答でアカウント名の入っている項目（"screen_name"）
    Private userIdentKey As String = ""
    Private authorizedUsername As String = ""
    ' PIN 認証の途中のリクエストトークン
    Private requestToken As String = ""
    Private requestTokenSecret As String = ""

    ''' <summary>
    ''' Only stores values and sends nothing. userIdentKey names the access-token response field
    ''' that ends up in AuthUsername.
    ''' </summary>
    Public Sub Initialize(ByVal consumerKey As String, ByVal consumerSecret As String, ByVal accessToken As String, ByVal accessTokenSecret As String, ByVal userIdentKey As String)
        Me.consumerKey = consumerKey
        Me.consumerSecret = consumerSecret
        Me.token = accessToken
        Me.tokenSecret = accessTokenSecret
        Me.userIdentKey = userIdentKey
    End Sub

    ''' <summary>
    ''' リクエストトークンを取り、認証ページのアドレス（?oauth_token=…）を返す。取れなければ ""。
    ''' requestTokenQuery は呼び出し側がいつも "" なので使わない（AuthenticatePinFlow も同じ）
    ''' </summary>
    Public Function AuthenticatePinFlowRequest(ByVal requestTokenUrl As String, ByVal authorizeUrl As String, ByVal requestTokenQuery As String, ByRef authUri As Uri) As String
        Dim content As String = ""
        ' oauth_callback "oob" selects the PIN flow. As an extra it is signed and sent in the
        ' Authorization header, and the body stays empty.
        Dim extra As New Dictionary(Of String, String) From {{"oauth_callback", "oob"}}
        Try
            ' Signed with an empty token and token secret, since no token exists yet.
            If SignedSend("POST", New Uri(requestTokenUrl), Nothing, content, "", "", extra) <> HttpStatusCode.OK Then
                Return ""
            End If
            Dim res As Specialized.NameValueCollection = ParseQuery(content)
            ' Missing keys give Nothing. The pair stays on the instance for AuthenticatePinFlow.
            requestToken = res("oauth_token")
            requestTokenSecret = res("oauth_token_secret")
            If String.IsNullOrEmpty(requestToken) Then
                Return ""
            End If
            ' The authorize page also goes through MapUri, so it opens on the same configured
            ' origin as the token calls.
            authUri = MapUri(New Uri(authorizeUrl & "?oauth_token=" & UrlEncode(requestToken)))
            Return authUri.AbsoluteUri
        Catch ex As Exception
            ' Any failure, including a network exception from Send, returns "" and leaves authUri
            ' unassigned.
            Return ""
        End Try
    End Function

    ''' <summary>PIN（oauth_verifier）でアクセストークンを取る。取れたらトークンとアカウント名を持っておく</summary>
    Public Function AuthenticatePinFlow(ByVal accessTokenUrl As String, ByVal requestTokenQuery As String, ByVal pin As String) As Boolean
        Dim extra As New Dictionary(Of String, String) From {{"oauth_verifier", pin}}
        ' Signed with the stored request token pair, and the PIN is sent as oauth_verifier in the
        ' header.
        Return GetAccessToken(New Uri(accessTokenUrl), Nothing, requestToken, requestTokenSecret, extra)
    End Function

    ''' <summary>xAuth（ユーザー名とパスワード）でアクセストークンを取る</summary>
    Public Function Authenticate(ByVal url As String, ByVal username As String, ByVal password As String) As Boolean Implements IHttpConnection.Authenticate
        ' The xAuth values go in the POST body and also into the signature base string through
        ' param.
        Dim param As New Dictionary(Of String, String) From {{"x_auth_mode", "client_auth"}, {"x_auth_username", username}, {"x_auth_password", password}}
        Return GetAccessToken(New Uri(url), param, "", "", Nothing)
    End Function

    Public ReadOnly Property AuthUsername() As String Implements IHttpConnection.AuthUsername
        Get
            Return authorizedUsername
        End Get
    End Property

    ''' <summary>持っているアクセストークンとシークレットを、GUID の設定に書き込む</summary>
    Public Sub OAuthTokenWrite(ByVal guid As String)
        ' Does nothing if the GUID has no setting. Otherwise it saves the current pair, which is
        ' empty after a failed GetAccessToken.
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        If cls Is Nothing Then
            Return
        End If
        cls.AccessToken = token
        cls.AccessTokenSecret = tokenSecret
        XMLData.XMLDataCreate(guid, cls)
    End Sub

    Public Function GetContent(ByVal method As String, ByVal requestUri As Uri, ByVal param As Dictionary(Of String, String), ByRef content As String, ByVal headerInfo As Dictionary(Of String, String)) As HttpStatusCode Implements IHttpConnection.GetContent
        Return GetContent(method, requestUri, param, content, headerInfo, Nothing)
    End Function

    Public Function GetContent(ByVal method As String, ByVal requestUri As Uri, ByVal param As Dictionary(Of String, String), ByRef content As String, ByVal headerInfo As Dictionary(Of String, String), ByVal callback As IHttpConnection.CallbackDelegate) As HttpStatusCode Implements IHttpConnection.GetContent
        ' Always signs with the stored access token. An exception from Send, such as a timeout, is
        ' not caught here, and the callback is then skipped.
        Dim code As HttpStatusCode = SignedSend(method, requestUri, param, content, token, tokenSecret, Nothing)
        If callback IsNot Nothing Then
            callback(Me, code, content)
        End If
        Return code
    End Function

    ' アクセストークンを取って持っておく。取れなければトークンを空にして False
    Private Function GetAccessToken(ByVal url As Uri, ByVal param As Dictionary(Of String, String), ByVal reqToken As String, ByVal reqTokenSecret As String, ByVal extra As Dictionary(Of String, String)) As Boolean
        ' Cleared first, so a failed attempt leaves no older token or name behind.
        token = ""
        tokenSecret = ""
        authorizedUsername = ""
        Dim content As String = ""
        Try
            If SignedSend("POST", url, param, content, reqToken, reqTokenSecret, extra) <> HttpStatusCode.OK Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Dim res As Specialized.NameValueCollection = ParseQuery(content)
        ' An OK reply that lacks either value still counts as failure, with the fields already
        ' empty.
        If String.IsNullOrEmpty(res("oauth_token")) OrElse String.IsNullOrEmpty(res("oauth_token_secret")) Then
            Return False
        End If
        token = res("oauth_token")
        tokenSecret = res("oauth_token_secret")
        ' Nothing when the response has no field named userIdentKey.
        authorizedUsername = res(userIdentKey)
        Return True
    End Function

    ' MapUri した先に合わせて署名し、Authorization ヘッダーを付けて送る
    Private Function SignedSend(ByVal method As String, ByVal requestUri As Uri, ByVal param As Dictionary(Of String, String), ByRef content As String, ByVal tkn As String, ByVal tknSecret As String, ByVal extra As Dictionary(Of String, String)) As HttpStatusCode
        ' The signature uses the mapped URI, and the request also goes there, so the receiving
        ' server checks the same URL that was signed.
        Dim target As Uri = MapUri(requestUri)
        Dim oauth As New Dictionary(Of String, String) From {
            {"oauth_consumer_key", consumerKey},
            {"oauth_nonce", Guid.NewGuid().ToString("N")},
            {"oauth_signature_method", "HMAC-SHA1"},
            {"oauth_timestamp", CLng((DateTime.UtcNow - New DateTime(1970, 1, 1)).TotalSeconds).ToString()},
            {"oauth_version", "1.0"}}
        If Not String.IsNullOrEmpty(tkn) Then
            oauth.Add("oauth_token", tkn)
        End If
        If extra IsNot Nothing Then
            For Each kv As KeyValuePair(Of String, String) In extra
                ' Add throws ArgumentException if extra repeats a name already present, such as
                ' "oauth_token".
                oauth.Add(kv.Key, kv.Value)
            Next
        End If

        ' 署名の元：oauth_* と param のすべてを符号化して名前、値の順に並べる
        Dim all As New List(Of KeyValuePair(Of String, String))(oauth)
        If param IsNot Nothing Then
            all.AddRange(param)
        End If
        ' Sorted by encoded name and then by the whole encoded pair, both ordinal, so equal names
        ' are ordered by value. Repeated names from param are all kept. For example,
        ' oauth_consumer_key=… comes before status=….
        Dim normalized As String = String.Join("&", all.Select(Function(kv) UrlEncode(kv.Key) & "=" & UrlEncode(kv.Value)).OrderBy(Function(p) p.Substring(0, p.IndexOf("="c)), StringComparer.Ordinal).ThenBy(Function(p) p, StringComparer.Ordinal))
        ' Each part is encoded again, so "&" and "=" inside normalized become %26 and %3D.
        ' GetLeftPart(Path) drops any query from the URL part.
        Dim baseString As String = method.ToUpper() & "&" & UrlEncode(target.GetLeftPart(UriPartial.Path)) & "&" & UrlEncode(normalized)
        ' The key is the encoded consumer secret, then "&", then the encoded token secret. With no
        ' token it ends in "&".
        Using hmac As New HMACSHA1(Encoding.ASCII.GetBytes(UrlEncode(consumerSecret) & "&" & UrlEncode(tknSecret)))
            oauth.Add("oauth_signature", Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(baseString))))
        End Using

        ' Only oauth_* values, including the signature, go in the header. param is left for Send
        ' to put in the body or query.
        Dim header As String = "OAuth " & String.Join(",", oauth.Select(Function(kv) UrlEncode(kv.Key) & "=""" & UrlEncode(kv.Value) & """"))
        Return Send(method, target, param, content, header)
    End Function
End Class
