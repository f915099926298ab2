''' <summary>
''' Twitter の数え方での文字数
''' </summary>
Public Class StrCount
    ''' <summary>サロゲートペアは1文字、改行（CR LF）も1文字と数える</summary>
    Public Shared Function TwiStrCnt(ByVal str As String) As Integer
        If String.IsNullOrEmpty(str) Then
            Return 0
        End If
        ' CR LF becomes one LF before counting, e.g. "a" CR LF "b" counts 3.
        Dim text As String = str.Replace(vbCrLf, vbLf)
        Dim cnt As Integer = 0
        For Each c As Char In text
            ' A surrogate pair counts once, through its high half, and a lone low surrogate counts
            ' 0.
            If Not Char.IsLowSurrogate(c) Then
                cnt += 1
            End If
        Next
        Return cnt
    End Function
End Class
