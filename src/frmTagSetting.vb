''' <summary>
''' ハッシュタグ設定：今の設定の Tag1、Tag2
''' </summary>
Public Class frmTagSetting
    Private guid As String

    Private Sub frmTagSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captured on load, so OK writes to the setting that was shown.
        guid = My.Forms.frmMain.getValue_guid()
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        If xml_str IsNot Nothing Then
            txtTag1.Text = xml_str.Tag1
            txtTag2.Text = xml_str.Tag2
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Read again so that other fields stay as saved, and only the tags are replaced. If the
        ' setting no longer exists, nothing is saved.
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        If xml_str IsNot Nothing Then
            xml_str.Tag1 = txtTag1.Text
            xml_str.Tag2 = txtTag2.Text
            XMLData.XMLDataCreate(guid, xml_str)
        End If
    End Sub
End Class
