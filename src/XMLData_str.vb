''' <summary>
''' TweetSettings.xml の1設定分（XmlSerializer で配列として保存する）
''' </summary>
Public Class XMLData_str
    Public SettingName As String
    ''' <summary>
    ''' The key that XMLReadGUID_Spe and XMLDataCreate use to find a setting.
    ''' </summary>
    Public GUID As String
    ''' <summary>1 = MSで作成（どのマシン・ユーザーにも表示）、0 = SAで作成</summary>
    Public RightFlg As Integer
    Public CompName As String
    Public UserName As String
    Public AccessToken As String
    Public AccessTokenSecret As String
    Public Password As String
    Public Tag1 As String
    Public Tag2 As String
    ''' <summary>
    ''' Empty means the default template: frmTempSetting shows frmMain.DefTemp, and CreateTweet
    ''' falls back to it.
    ''' </summary>
    Public Temp As String
    ''' <summary>"", "bit.ly", "j.mp", "is.gd"</summary>
    Public UrlFlg As String
    Public BitlyId As String
    Public BitlyApi As String
    ''' <summary>Twitterを開く で開くページ</summary>
    Public Url As String
End Class

''' <summary>
''' 旧形式（1設定だけのファイル、ルート要素 XMLDt）
''' </summary>
Public Class XMLDt
    Public Password As String
    Public AccessToken As String
    Public AccessTokenSecret As String
    Public Tag1 As String
    Public Tag2 As String
    Public Temp As String
    Public UrlFlg As String
    Public BitlyId As String
    Public BitlyApi As String
End Class

''' <summary>
''' TwiSettings.xml（コンシューマーキーとシークレット、暗号化して保存）
''' </summary>
Public Class TwiSettings
    Public ConsumerKey As String
    Public ConsumerSecretKey As String
End Class
