Imports System.Windows.Forms

''' <summary>Each dialog shown over the current setting, typed into, then OK or キャンセル clicked.</summary>
Public Class DialogTests
    Private ReadOnly guid As String

    Public Sub New()
        FreshSettings()
        guid = NewSetting()
    End Sub

    Private Function Saved() As XMLData_str
        Return XMLData.XMLReadGUID_Spe(guid)
    End Function

    ''' <summary>Shows the dialog, lets fill type into it, clicks the button and closes it.</summary>
    Private Sub Drive(Of T As Form)(ByVal dlg As T, ByVal fill As Action(Of T), ByVal button As Func(Of T, Button))
        Using dlg
            dlg.Show()
            fill(dlg)
            button(dlg).PerformClick()
            dlg.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TheTagDialogSavesOnOKOnly()
        Drive(New frmTagSetting(), Sub(f) f.txtTag1.Text = "賃貸", Function(f) f.btnCancel)
        Assert.Null(Saved().Tag1)
        Drive(New frmTagSetting(), Sub(f)
                                       f.txtTag1.Text = "物件"
                                       f.txtTag2.Text = "#賃貸"
                                   End Sub, Function(f) f.btnOK)
        Assert.Equal({"物件", "#賃貸"}, {Saved().Tag1, Saved().Tag2})
        Drive(New frmTagSetting(), Sub(f) Assert.Equal("#賃貸", f.txtTag2.Text), Function(f) f.btnCancel)
    End Sub

    <Fact>
    Public Sub TheTemplateDialogShowsTheDefaultAndSavesOnOKOnly()
        Drive(New frmTempSetting(), Sub(f)
                                        Assert.Equal(MainForm.DefTemp, f.txtTemp.Text)
                                        f.txtTemp.Text = "@物件名@"
                                    End Sub, Function(f) f.btnCancel)
        Assert.Null(Saved().Temp)
        Drive(New frmTempSetting(), Sub(f) f.txtTemp.Text = "@物件名@ @URL@", Function(f) f.btnOK)
        Assert.Equal("@物件名@ @URL@", Saved().Temp)
    End Sub

    <Fact>
    Public Sub TheUrlDialogSavesOnOKOnly()
        Drive(New frmUrlSetting(), Sub(f) f.cmbUrl.SelectedIndex = 3, Function(f) f.btnCancel)
        Assert.Null(Saved().UrlFlg)
        Drive(New frmUrlSetting(), Sub(f)
                                       f.cmbUrl.SelectedIndex = 3
                                       f.txtBitlyId.Text = "dreambitly"
                                       f.txtBitlyApi.Text = "R_key"
                                       f.txtUrl.Text = "https://twitter.com/dream"
                                   End Sub, Function(f) f.btnOK)
        Assert.Equal({"is.gd", "dreambitly", "R_key", "https://twitter.com/dream"}, {Saved().UrlFlg, Saved().BitlyId, Saved().BitlyApi, Saved().Url})
        Drive(New frmUrlSetting(), Sub(f) f.cmbUrl.SelectedIndex = 0, Function(f) f.btnOK)
        Assert.Equal("", Saved().UrlFlg)
    End Sub
End Class
