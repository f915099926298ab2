''' <summary>
''' 設定変更：TwiSettings.xml のコンシューマーキーとシークレット
''' </summary>
Public Class frmPowerUser

    Private Sub frmPowerUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
        txtConsumerKey.Text = xml_Twi.ConsumerKey
        txtConsumerSecret.Text = xml_Twi.ConsumerSecretKey
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Built only from the text boxes, untrimmed, so empty boxes save empty values.
        Dim xml_Twi As New TwiSettings()
        xml_Twi.ConsumerKey = txtConsumerKey.Text
        xml_Twi.ConsumerSecretKey = txtConsumerSecret.Text
        ' A failed save is reported only by this message.
        If Not XMLData.XMLConsWrite(xml_Twi) Then
            MsgBox("設定ファイルを保存できませんでした", MsgBoxStyle.Exclamation, "＠dream")
        End If
    End Sub
End Class
