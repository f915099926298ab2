Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' 通信の共通部分。プログラムのリクエストはすべてここを通る。
''' App.config の appSettings にコードの書いたオリジン（例 https://api.twitter.com）をキーとする値があれば、
''' そのオリジンへ送る（MapUri）。キーが無ければそのまま。
''' </summary>
Public Class HttpConnection
    Public Enum ProxyType
        None
        ''' <summary>システムのプロキシ</summary>
        IE
        Specified
    End Enum

    ''' <summary>
    ''' In milliseconds, passed as HttpWebRequest.Timeout on each Send. It stays 20 seconds until
    ''' InitializeConnection runs.
    ''' </summary>
    Private Shared connectionTimeout As Integer = 20000
    ''' <summary>
    ''' Shared by every Send. Nothing means a direct connection with no proxy.
    ''' </summary>
    Private Shared proxy As IWebProxy = WebRequest.DefaultWebProxy

    ''' <param name="timeout">秒</param>
    Public Shared Sub InitializeConnection(ByVal timeout As Integer, ByVal proxyType As ProxyType, ByVal proxyAddress As String, ByVal proxyPort As Integer, ByVal proxyUser As String, ByVal proxyPassword As String)
        ' Seconds to milliseconds, e.g. 30 gives 30000.
        connectionTimeout = timeout * 1000
        Select Case proxyType
            Case ProxyType.None
                proxy = Nothing
            Case ProxyType.IE
                proxy = WebRequest.GetSystemWebProxy()
        End Select
    End Sub

    ''' <summary>appSettings に代わりのオリジンがあれば、それに置き換えたアドレスを返す</summary>
    Public Shared Function MapUri(ByVal requestUri As Uri) As Uri
        Dim origin As String = ConfigurationManager.AppSettings(requestUri.GetLeftPart(UriPartial.Authority))
        If String.IsNullOrEmpty(origin) Then
            Return requestUri
        End If
        Return New Uri(origin.TrimEnd("/"c) & requestUri.PathAndQuery)
    End Function

    ''' <summary>
    ''' requestUri（MapUri したもの）へ送り、ステータスコードを返す。401 などのエラーも例外にせず返し、本文は content に入る。
    ''' param は POST なら本文、それ以外ならクエリに付ける。authorization があれば Authorization ヘッダーにする。
    ''' </summary>
    Public Shared Function Send(ByVal method As String, ByVal requestUri As Uri, ByVal param As Dictionary(Of String, String), ByRef content As String, Optional ByVal authorization As String = Nothing) As HttpStatusCode
        Dim query As String = ""
        If param IsNot Nothing Then
            ' Pairs keep the dictionary's order, and names and values go through UrlEncode, e.g.
            ' {status: "a b"} gives "status=a%20b". A Nothing param leaves query empty.
            query = String.Join("&", param.Select(Function(kv) UrlEncode(kv.Key) & "=" & UrlEncode(kv.Value)))
        End If
        ' For methods other than POST, the parameters go into the URL, joined with "&" when the
        ' URI already has a query.
        If method <> "POST" AndAlso query <> "" Then
            requestUri = New Uri(requestUri.AbsoluteUri & If(requestUri.Query = "", "?", "&") & query)
        End If

        Dim req As HttpWebRequest = DirectCast(WebRequest.Create(requestUri), HttpWebRequest)
        req.Method = method
        req.Timeout = connectionTimeout
        req.Proxy = proxy
        ' HttpConnectionOAuth passes its signed OAuth header here. ShortUrl passes none.
        If Not String.IsNullOrEmpty(authorization) Then
            req.Headers.Add("Authorization", authorization)
        End If
        ' POST sends the encoded string as a form body, and an empty one gives ContentLength 0.
        If method = "POST" Then
            Dim body As Byte() = Encoding.UTF8.GetBytes(query)
            req.ContentType = "application/x-www-form-urlencoded"
            req.ContentLength = body.Length
            Using st As Stream = req.GetRequestStream()
                st.Write(body, 0, body.Length)
            End Using
        End If

        Dim res As HttpWebResponse
        Try
            ' GetResponse throws WebException on 4xx and 5xx. The filter catches only exceptions
            ' that carry a response, so their status and body are returned. Timeouts and
            ' connection failures have no response and reach the caller.
            res = DirectCast(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            res = DirectCast(ex.Response, HttpWebResponse)
        End Try
        Using res
            ' The body is always read as UTF-8, whatever charset the response declares.
            Using sr As New StreamReader(res.GetResponseStream(), Encoding.UTF8)
                content = sr.ReadToEnd()
            End Using
            ' Returned inside Using, so the response is disposed after StatusCode is read.
            Return res.StatusCode
        End Using
    End Function

    ''' <summary>
    ''' "a=1&amp;b=2" を名前と値（復号したもの）に分ける。
    ''' （Mono の HttpUtility.ParseQueryString は、テストホストでは appSettings を読めなくしてしまう）
    ''' </summary>
    Protected Shared Function ParseQuery(ByVal query As String) As Specialized.NameValueCollection
        Dim result As New Specialized.NameValueCollection
        ' A leading "?" is dropped, and empty segments such as the middle of "a=1&&b=2" are
        ' skipped.
        For Each pair As String In query.TrimStart("?"c).Split({"&"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Splits at the first "=" only, so values may contain "=", and a pair with no "=" gets
            ' "". "+" becomes a space before unescaping, while "%2B" stays "+". For a repeated
            ' name, the indexer keeps the last value.
            Dim kv As String() = pair.Split({"="c}, 2)
            result(Uri.UnescapeDataString(kv(0).Replace("+", " "))) = If(kv.Length = 2, Uri.UnescapeDataString(kv(1).Replace("+", " ")), "")
        Next
        Return result
    End Function

    ''' <summary>RFC 3986 の非予約文字のほかは UTF-8 の %XX にする（OAuth の署名と同じ符号化）</summary>
    Protected Shared Function UrlEncode(ByVal str As String) As String
        Dim sb As New StringBuilder()
        For Each b As Byte In Encoding.UTF8.GetBytes(If(str, ""))
            ' Each UTF-8 byte is tested as a char. Bytes of 0x80 and above never match the ranges,
            ' so non-ASCII text becomes %XX per byte: "あ" gives "%E3%81%82", and a space gives
            ' "%20", not "+".
            Dim c As Char = ChrW(b)
            If (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse "-._~".IndexOf(c) >= 0 Then
                sb.Append(c)
            Else
                sb.Append("%" & b.ToString("X2"))
            End If
        Next
        Return sb.ToString()
    End Function
End Class
