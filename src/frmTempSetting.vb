''' <summary>
''' テンプレート設定：今の設定の Temp（無ければ frmMain.DefTemp を表示）
''' </summary>
Public Class frmTempSetting
    Private guid As String

    Private Sub frmTempSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        guid = My.Forms.frmMain.getValue_guid()
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        ' With no setting or an empty Temp, the default is shown. Pressing OK then stores that
        ' default text as this setting's Temp.
        If xml_str Is Nothing OrElse String.IsNullOrEmpty(xml_str.Temp) Then
            txtTemp.Text = My.Forms.frmMain.DefTemp
        Else
            txtTemp.Text = xml_str.Temp
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Read again so that only Temp changes, and nothing is saved if the setting no longer
        ' exists.
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        If xml_str IsNot Nothing Then
            xml_str.Temp = txtTemp.Text
            XMLData.XMLDataCreate(guid, xml_str)
        End If
    End Sub
End Class
