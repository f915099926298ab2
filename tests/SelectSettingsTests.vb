Imports System.Windows.Forms

Public Class SelectSettingsTests
    Public Sub New()
        FreshSettings()
    End Sub

    Private Function Listed(ByVal dlg As frmSelectSettings) As String()
        Return dlg.lstSettings.Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub AddRenameMoveAndDeleteShowInTheListAndTheFile()
        NewSetting()
        Using dlg As New frmSelectSettings()
            dlg.Show()
            dlg.btnNew.PerformClick()
            dlg.btnNew.PerformClick()
            Assert.Equal({"新しい設定", "新しい設定(1)", "新しい設定(2)"}, Listed(dlg))
            dlg.txtName.Text = "賃貸"
            dlg.btnRename.PerformClick()
            dlg.btnUp.PerformClick()
            Assert.Equal({"新しい設定", "賃貸", "新しい設定(1)"}, Listed(dlg))
            Assert.Equal("賃貸", XMLData.XMLRead_Item(MainForm.getValue_guid()))
            dlg.lstSettings.SelectedIndex = 0
            dlg.btnDelete.PerformClick()
            Assert.Equal({"賃貸", "新しい設定(1)"}, Listed(dlg))
            Assert.Equal("賃貸", dlg.lstSettings.Text)
            dlg.btnDown.PerformClick()
            dlg.btnOK.PerformClick()
            dlg.Close()
        End Using
        Assert.Equal({"新しい設定(1)", "賃貸"}, XMLData.XMLRead_Items())
        Assert.Equal("賃貸", XMLData.XMLRead_Item(MainForm.getValue_guid()))
    End Sub

    <Fact>
    Public Sub CancelRestoresTheSettingAndARenameToAUsedNameIsRefused()
        Dim first As String = NewSetting()
        NewSetting()
        MainForm.setValue_guid(first)
        Using dlg As New frmSelectSettings()
            dlg.Show()
            dlg.lstSettings.SelectedIndex = 1
            Assert.NotEqual(first, MainForm.getValue_guid())
            dlg.btnCancel.PerformClick()
            dlg.Close()
        End Using
        Assert.Equal(first, MainForm.getValue_guid())

        Using dlg As New frmSelectSettings()
            dlg.Show()
            dlg.lstSettings.SelectedIndex = 1
            dlg.txtName.Text = "新しい設定"
            ClosingModals(Sub() dlg.btnRename.PerformClick())
        End Using
        Assert.Equal({"新しい設定", "新しい設定(1)"}, XMLData.XMLRead_Items())
    End Sub

    <Fact>
    Public Sub TheEditorClosedOverAMissingFileLeavesANewSettingInTheCombo()
        Using frm As New frmMain()
            ClosingModals(Sub() frm.TSBtnNinsho.PerformClick())
            Assert.Equal({"新しい設定"}, XMLData.XMLRead_Items())
            Assert.Equal("新しい設定", frm.TSCmbSet.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ThePowerUserScreenSavesWhatXMLConsReadReturns()
        Dim keysFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TwiSettings.xml")
        Dim original As Byte() = File.ReadAllBytes(keysFile)
        Try
            Using dlg As New frmPowerUser()
                dlg.Show()
                Assert.Equal("stubconsumerkey0001", dlg.txtConsumerKey.Text)
                dlg.txtConsumerKey.Text = "newkey"
                dlg.txtConsumerSecret.Text = "newsecret"
                dlg.btnOK.PerformClick()
                dlg.Close()
            End Using
            Dim cls As TwiSettings = XMLData.XMLConsRead()
            Assert.Equal({"newkey", "newsecret"}, {cls.ConsumerKey, cls.ConsumerSecretKey})
            Assert.DoesNotContain("newkey", File.ReadAllText(keysFile))
        Finally
            File.WriteAllBytes(keysFile, original)
        End Try
    End Sub
End Class
