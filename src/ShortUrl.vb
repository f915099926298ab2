Imports System.Net

''' <summary>
''' URL短縮（bit.ly と j.mp は bit.ly v3 API、is.gd は create.php）
''' </summary>
Public Class ShortUrl
    ''' <summary>短縮した URL を返す。できなければ "Can't convert"</summary>
    Public Shared Function Make(ByVal converterType As UrlConverter, ByVal srcUrl As String) As String
        Try
            Dim longUrl As String = New MyCommon().urlEncodeMultibyteChar(srcUrl)
            Dim api As String
            Dim param As New Dictionary(Of String, String)
            Select Case converterType
                Case UrlConverter.Bitly, UrlConverter.Jmp
                    ' Uses the bit.ly account of the setting frmMain has selected. If xml_str is
                    ' Nothing, reading BitlyId throws, and the Catch returns "Can't convert".
                    Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(My.Forms.frmMain.getValue_guid())
                    api = "http://api.bit.ly/v3/shorten"
                    param.Add("login", xml_str.BitlyId)
                    param.Add("apiKey", xml_str.BitlyApi)
                    param.Add("longUrl", longUrl)
                    ' format=txt asks for the bare short URL as the body, which the check below
                    ' relies on.
                    param.Add("format", "txt")
                    If converterType = UrlConverter.Jmp Then
                        ' j.mp uses the same API and credentials, and only this parameter differs.
                        param.Add("domain", "j.mp")
                    End If
                Case UrlConverter.Isgd
                    api = "http://is.gd/create.php"
                    param.Add("format", "simple")
                    param.Add("url", longUrl)
                Case Else
                    Return "Can't convert"
            End Select

            Dim content As String = ""
            ' Sent as GET, so Send appends param to the URL. MapUri lets appSettings redirect the
            ' host.
            If HttpConnection.Send("GET", HttpConnection.MapUri(New Uri(api)), param, content) <> HttpStatusCode.OK Then
                Return "Can't convert"
            End If
            content = content.Trim()
            ' A body that does not start with "http", such as an error word sent with status 200,
            ' counts as failure.
            If Not content.StartsWith("http") Then
                Return "Can't convert"
            End If
            Return content
        Catch ex As Exception
            Return "Can't convert"
        End Try
    End Function
End Class
