''' <summary>
''' URL自動短縮設定：今の設定の UrlFlg（なし、bit.ly、j.mp、is.gd）、bit.ly の ID と APIキー、Twitterを開く の URL
''' </summary>
Public Class frmUrlSetting
    Private guid As String

    Private Sub frmUrlSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        guid = My.Forms.frmMain.getValue_guid()
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        ' Index 0 means no shortening. It stays selected when UrlFlg is empty or not among the
        ' items.
        cmbUrl.SelectedIndex = 0
        If xml_str IsNot Nothing Then
            ' A setting never saved here has no UrlFlg, and Mono's IndexOf refuses Nothing.
            Dim idx As Integer = cmbUrl.Items.IndexOf(If(xml_str.UrlFlg, ""))
            ' idx > 0 also excludes -1 for a value the list does not contain.
            If idx > 0 Then
                cmbUrl.SelectedIndex = idx
            End If
            txtBitlyId.Text = xml_str.BitlyId
            txtBitlyApi.Text = xml_str.BitlyApi
            txtUrl.Text = xml_str.Url
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Read again, so fields not on this form keep their saved values.
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        If xml_str IsNot Nothing Then
            ' 「なし」は空
            xml_str.UrlFlg = If(cmbUrl.SelectedIndex > 0, cmbUrl.Text, "")
            xml_str.BitlyId = txtBitlyId.Text
            xml_str.BitlyApi = txtBitlyApi.Text
            xml_str.Url = txtUrl.Text
            XMLData.XMLDataCreate(guid, xml_str)
        End If
    End Sub
End Class
