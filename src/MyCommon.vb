Imports System.Web
Imports System.Text

Public Class MyCommon
    ' マルチバイト文字列のURLエンコード
    Public Function urlEncodeMultibyteChar(ByVal _input As String) As String
        Dim outStr As String
        Dim output As New StringBuilder(256)
        Dim baseuri As System.Uri = Nothing
        Dim chr As Char = "d"

        outStr = ""
        Try
            Dim i As Integer

            '-----------------------------------------
            ' 英数     127 まで
            ' ANSIコード 255 まで
            ' その他  65535 まで
            '-----------------------------------------

            '文字数分繰り返す（アルファベット以外の文字があるかもしれないので）
            For i = 0 To _input.Length - 1
                ' Stops at the first character above 127; empty input leaves chr as "d", so the
                ' input is returned unchanged.
                chr = _input.Chars(i)
                If (Convert.ToInt32(chr) > 127) Then Exit For
            Next

            '全てがアルファベットならそのまま
            If (Convert.ToInt32(chr) <= 127) Then Return _input

            ' エンコード前にデコード(２重エンコード対策)
            _input = HttpUtility.UrlDecode(_input)

            Do
                For Each ch As Char In _input
                    ' The first character above 127 parses the whole text as a Uri and restarts
                    ' the loop once: above 255 over PathAndQuery, 128 to 255 over the text after
                    ' scheme and authority. After that each character above 127 is written as its
                    ' UTF-8 bytes, as the Uri writes them: é (U+00E9) becomes %C3%A9.
                    If (Convert.ToInt32(ch) > 255) Then
                        If (baseuri Is Nothing) Then
                            baseuri = New Uri(_input)
                            _input = baseuri.PathAndQuery
                            output.Length = 0
                            Continue Do
                        End If
                        output.Append(Uri.EscapeDataString(ch))
                    ElseIf (Convert.ToInt32(ch) > 127) Then
                        If (baseuri Is Nothing) Then
                            baseuri = New Uri(_input)
                            _input = _input.Remove(0, baseuri.GetLeftPart(UriPartial.Authority).Length)
                            output.Length = 0
                            Continue Do
                        End If
                        output.Append(Uri.EscapeDataString(ch))
                    Else
                        output.Append(ch)
                    End If
                Next
                Exit Do
            Loop
            If (baseuri Is Nothing) Then
                outStr = output.ToString()
            Else
                outStr = baseuri.GetLeftPart(UriPartial.Authority) + output.ToString()
            End If
        Catch ex As Exception

        End Try

        ' Null input or a non-absolute URL fails inside the Try and yields "".
        Return outStr
    End Function

End Class
