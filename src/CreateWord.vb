Imports System.Collections.Specialized

''' <summary>
''' コマンドライン「沿線,駅名,徒歩,物件名,特選項目,URL,フォルダ\モード」から投稿文を作る
''' </summary>
Public Class CreateWord
    ' DefTemp の @キー@ と同じ並び
    Private Shared ReadOnly itemKeys As String() = {"沿線", "駅名", "徒歩", "物件名", "特選項目", "URL"}
    ''' <summary>
    ''' Shared by all callers: DelimiterDelCom overwrites it and GetEachItem reads it, so
    ''' GetEachItem returns the result of whichever split ran last.
    ''' </summary>
    Private Shared items As String() = {"", "", "", "", "", ""}

    ''' <summary>
    ''' コマンドラインを分解して6項目を取っておく。空なら自分の Command() を使う。
    ''' ちょうど7項目のときだけ True、それ以外は全項目を空にして False
    ''' </summary>
    Public Shared Function DelimiterDelCom(ByVal com As String) As Boolean
        If String.IsNullOrEmpty(com) Then
            ' Command() returns this process's arguments as one string, so callers may pass "" to
            ' use them.
            com = Command()
        End If
        ' A comma inside a value shifts the fields. For example, a property name "A,B" gives 8
        ' fields, and the call returns False.
        Dim fields As String() = com.Split(","c)
        ' Reset before the length check, so a failed call leaves six empty items instead of the
        ' previous ones.
        items = New String() {"", "", "", "", "", ""}
        If fields.Length <> 7 Then
            Return False
        End If
        ' Only fields 0 to 5 are kept. The seventh is counted but not copied.
        Array.Copy(fields, items, items.Length)
        Return True
    End Function

    ''' <summary>最後に分解した6項目（キー：沿線 駅名 徒歩 物件名 特選項目 URL）</summary>
    Public Shared Function GetEachItem() As NameValueCollection
        Dim col As New NameValueCollection
        For i As Integer = 0 To itemKeys.Length - 1
            col.Add(itemKeys(i), items(i))
        Next
        Return col
    End Function

    ''' <summary>テンプレートの @キー@ を項目で置き換える。テンプレートが空なら frmMain.DefTemp</summary>
    Public Shared Function CreateTweet(ByVal temp As String, ByVal col As NameValueCollection) As String
        ' Nothing or "" falls back to the default template.
        If String.IsNullOrEmpty(temp) Then
            temp = My.Forms.frmMain.DefTemp
        End If
        For Each key As String In col.AllKeys
            ' Each @key@ is replaced wherever it occurs, and markers with no matching key stay as
            ' written. For example, "@駅名@ @X@" with 駅名 = "A" gives "A @X@".
            temp = temp.Replace("@" & key & "@", col(key))
        Next
        Return temp
    End Function
End Class
