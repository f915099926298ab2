''' <summary>
''' 認証ページに表示された PIN を入力する画面
''' </summary>
Public Class frmLoginSetting

    ''' <summary>入力された PIN</summary>
    Public Function GetValue() As String
        Return txtPin.Text
    End Function

End Class
