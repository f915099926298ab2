''' <summary>
''' つぶやく設定編集（MS）：この端末・ユーザーに見える設定の一覧と、その追加・名前変更・削除・並べ替え、
''' 選んだ設定の認証・ハッシュタグ・テンプレート・URL の設定。選んだ設定は frmMain に渡し、キャンセルなら元に戻す。
''' </summary>
Public Class frmSelectSettings
    ' 開いたときの frmMain の GUID
    Private startGUID As String
    ' 一覧の行ごとの GUID
    Private guids As New List(Of String)

    Private Sub frmSelectSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept for FormClosed, because every row selection changes frmMain's GUID at once.
        startGUID = My.Forms.frmMain.getValue_guid()
        ShowList(startGUID)
    End Sub

    Private Sub frmSelectSettings_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Any close other than OK, including the window's close button, restores the original
        ' GUID. Renames, deletes and moves already written to the file stay.
        If Me.DialogResult <> DialogResult.OK Then
            My.Forms.frmMain.setValue_guid(startGUID)
        End If
    End Sub

    ''' <summary>frmMain と同じ条件で見える設定を並べ、guid の行（無ければ先頭）を選ぶ</summary>
    Private Sub ShowList(ByVal guid As String)
        ' Both lists are rebuilt together, so index i in guids always matches row i, which
        ' SelectedGUID depends on.
        guids.Clear()
        lstSettings.Items.Clear()
        Dim datas As XMLData_str() = XMLData.XMLRead_All()
        If datas IsNot Nothing Then
            For Each xml As XMLData_str In datas
                ' Or and And evaluate both sides. A Nothing CompName or UserName compares as ""
                ' and does not match.
                If xml.RightFlg = 1 Or (xml.CompName = Environment.MachineName And xml.UserName = Environment.UserName) Then
                    guids.Add(xml.GUID)
                    lstSettings.Items.Add(xml.SettingName)
                End If
            Next
        End If
        If guids.Count > 0 Then
            ' IndexOf gives -1 for a GUID that is no longer listed, and Max turns that into row 0.
            ' After Clear the index was -1, so this assignment raises SelectedIndexChanged and
            ' updates frmMain.
            lstSettings.SelectedIndex = Math.Max(guids.IndexOf(guid), 0)
        End If
    End Sub

    Private Function SelectedGUID() As String
        If lstSettings.SelectedIndex < 0 Then
            Return ""
        End If
        Return guids(lstSettings.SelectedIndex)
    End Function

    Private Sub lstSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSettings.SelectedIndexChanged
        If lstSettings.SelectedIndex >= 0 Then
            ' frmMain follows every row change, so the dialogs opened below, which read frmMain's
            ' GUID, edit the row shown here.
            My.Forms.frmMain.setValue_guid(SelectedGUID())
            txtName.Text = lstSettings.Text
        End If
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        My.Forms.frmMain.NewNameSetting()
        ' Reselects whatever GUID frmMain holds after NewNameSetting.
        ShowList(My.Forms.frmMain.getValue_guid())
    End Sub

    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim guid As String = SelectedGUID()
        Dim newName As String = txtName.Text.Trim()
        ' Both sides are evaluated, and nothing happens without a selected row and a non-blank
        ' name.
        If guid = "" Or newName = "" Then
            Return
        End If
        Dim names As String() = XMLData.XMLRead_Items()
        ' The comparison is exact and case-sensitive, so renaming a row to its current name is
        ' also refused.
        If names IsNot Nothing AndAlso names.Contains(newName) Then
            MsgBox("その設定名は既に使われています", MsgBoxStyle.Exclamation, "＠dream")
            Return
        End If
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(guid)
        xml_str.SettingName = newName
        XMLData.XMLDataCreate(guid, xml_str)
        ShowList(guid)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim idx As Integer = lstSettings.SelectedIndex
        If idx < 0 Then
            Return
        End If
        ' The neighbour's GUID is taken from guids before ShowList rebuilds it. Deleting index 1
        ' of 3 selects old index 2, and deleting the last of 3 selects index 1. Deleting the only
        ' row passes its own GUID, which is no longer listed, so nothing is selected.
        XMLData.XMLDataCreate(guids(idx), Nothing)
        ' 次の行、最後の行なら前の行を選ぶ
        ShowList(guids(If(idx + 1 < guids.Count, idx + 1, Math.Max(idx - 1, 0))))
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        MoveSelected(-1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        MoveSelected(1)
    End Sub

    ''' <summary>選んだ設定を一覧の隣（offset = -1 上、1 下）と入れ替える</summary>
    Private Sub MoveSelected(ByVal offset As Integer)
        Dim idx As Integer = lstSettings.SelectedIndex
        ' Or evaluates every check. The move stops at the top row for up and at the bottom row for
        ' down.
        If idx < 0 Or idx + offset < 0 Or idx + offset >= guids.Count Then
            Return
        End If
        Dim guid As String = guids(idx)
        ' Passes the two rows' setting names, not GUIDs. The list is then reread, and the same
        ' GUID is reselected at its new index.
        XMLData.XMLChange_UpDown(lstSettings.Items(idx), lstSettings.Items(idx + offset))
        ShowList(guid)
    End Sub

    Private Sub btnAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAuth.Click
        ' frmMain already holds this row's GUID, so the authentication applies to the selected
        ' row.
        If SelectedGUID() <> "" Then
            My.Forms.frmMain.TryAuthChange()
        End If
    End Sub

    Private Sub btnTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTag.Click
        OpenSetting(New frmTagSetting())
    End Sub

    Private Sub btnTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemp.Click
        OpenSetting(New frmTempSetting())
    End Sub

    Private Sub btnUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUrl.Click
        OpenSetting(New frmUrlSetting())
    End Sub

    ''' <summary>選んだ設定の設定画面を開く</summary>
    Private Sub OpenSetting(ByVal dlg As Form)
        ' Using disposes the dialog even when no row is selected and it is never shown.
        Using dlg
            If SelectedGUID() <> "" Then
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.ShowDialog(Me)
            End If
        End Using
    End Sub
End Class
