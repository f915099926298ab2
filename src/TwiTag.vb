''' <summary>
''' 投稿文に今の設定のハッシュタグを付ける
''' </summary>
Public Class TwiTag
    ''' <summary>空でない Tag1、Tag2 をスペースの後に付ける。"#" が無ければ前に付ける</summary>
    Public Shared Function TwiTagAdd(ByVal str As String) As String
        ' Uses the setting frmMain has selected. If none is found, the text comes back unchanged.
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(My.Forms.frmMain.getValue_guid())
        If xml_str Is Nothing Then
            Return str
        End If
        For Each tag As String In New String() {xml_str.Tag1, xml_str.Tag2}
            If Not String.IsNullOrEmpty(tag) Then
                If Not tag.StartsWith("#") Then
                    tag = "#" & tag
                End If
                ' For example, "hi" with Tag1 "abc" and Tag2 "#x" gives "hi #abc #x".
                str = str & " " & tag
            End If
        Next
        Return str
    End Function
End Class
