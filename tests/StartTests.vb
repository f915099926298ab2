''' <summary>frmMain's start. The test host's command line names no "MS" mode, so it starts in SA mode.</summary>
Public Class StartTests
    <Fact>
    Public Sub AnSAStartIsQuietOnAStoredTokenAndMakesASettingOnAnEmptyList()
        FreshSettings()
        Dim guid As String = NewSetting()
        Dim cls As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        cls.AccessToken = "1-token"
        cls.AccessTokenSecret = "secret"
        XMLData.XMLDataCreate(guid, cls)
        LetLoadSetThePaths()
        Using frm As New frmMain()
            Assert.Empty(ClosingModals(Sub() frm.Show()))
            Assert.True(frm.auth_flg)
            frm.Close()
        End Using

        XMLData.XMLWrite(New XMLData_str() {})
        LetLoadSetThePaths()
        Using frm As New frmMain()
            ' On this machine the start stops at the browser (Process.Start), and says so.
            Assert.Equal({"＠dream"}, ClosingModals(Sub() frm.Show()))
            Assert.Equal({"新しい設定"}, XMLData.XMLRead_Items())
            frm.Close()
        End Using
    End Sub
End Class
