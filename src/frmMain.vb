' The main posting window. On load it reads the command line to choose the SA or MS mode and
' restores the window placement. It then loads or creates a named setting from the XML store and
' builds an OAuth connection, either from stored tokens or by running the PIN flow in the browser.
' The text box is filled by running command-line fields through a template, and URLs in it can be
' shortened. GUID is the shared key that picks the setting used by Create_Word, the token checks
' and the token writes. It is saved on close so lastGUIDRead can reselect it in MS mode, and
' httpCon is set to Con after every Initialize call.
Imports System.Threading
Imports System.Net
Imports System.Collections.Specialized
Imports System.Runtime.InteropServices

Public Class frmMain
    ''' <summary>
    ''' Before/After pairs for each URL replacement made by UrlConvert. The list is created on the
    ''' first replacement, so it stays Nothing until something has been shortened.
    ''' </summary>
    Private urlUndoBuffer As List(Of urlUndo) = Nothing

    ''' <summary>
    ''' Concrete OAuth connection that Initialize and the PIN-flow calls act on. Code that replaces
    ''' it with New must also reassign httpCon, or posts keep going through the old object.
    ''' </summary>
    Dim Con As HttpConnectionOAuth
    ''' <summary>
    ''' Interface view of Con that UpdateStatus posts through.
    ''' </summary>
    Dim httpCon As IHttpConnection
    Const SW_NORMAL As Integer = 1
    Dim Consumer_Key As String
    Dim Consumer_Secret As String
    Public DefTemp As String = "オススメ物件です！ @沿線@@駅名@から徒歩@徒歩@ @物件名@ @特選項目@ @URL@"
    ''' <summary>
    ''' True once Con holds access tokens for the current setting. Every place that enables btnPost
    ''' requires it together with a text count from 1 to 140.
    ''' </summary>
    Public auth_flg As Boolean = False
    ''' <summary>
    ''' Key of the current setting in the XML store; NewNameSetting, the combo handler and the load
    ''' code change it.
    ''' </summary>
    Dim GUID As String
    Dim settingName As String
    ''' <summary>
    ''' Base name for generated settings; NewNameSetting appends "(1)" up to "(53)" when the bare
    ''' name is taken.
    ''' </summary>
    Dim newSettingName As String = "新しい設定"
    ''' <summary>
    ''' Together with userName this marks which stored settings belong to this login when a
    ''' setting's RightFlg is not 1.
    ''' </summary>
    Dim machineName As String = Environment.MachineName
    Dim userName As String = Environment.UserName
    ''' <summary>
    ''' Shared and starting at 1; DataSet switches it to 2 when the command-line file name starts
    ''' with "MS".
    ''' </summary>
    Private Shared SAMSflg As Integer = 1  'value() 1=SA 2=MS

    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")> _
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Startup sequence: placement, mode detection, data folder, toolbar layout, then setting and
    ''' connection setup for the chosen mode, and finally the post-button state.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Routes unhandled UI-thread exceptions to ShowErrorMessage, which closes the main
            ' form.
            AddHandler Application.ThreadException, AddressOf Application_ThreadException

            'SSLを使用できるようにする
            HttpConnection.InitializeConnection(20, HttpConnection.ProxyType.IE, "", 0, 0, "")

            ' Manual start position is needed so the Location set by wndSet_SizePosi is honoured
            ' instead of a default placement.
            WindowState = FormWindowState.Normal
            StartPosition = FormStartPosition.Manual
            wndSet_SizePosi()

            ' Must run before any SAMSflg test, because it is what sets the flag from the command
            ' line.
            DataSet()
            'フォルダー作成
            XMLData.CreatePath(GetAppPath())

            ' MS mode shows the settings combo and its toolbar button; SA mode shows the drop-down
            ' menu instead and closes other running copies.
            If SAMSflg = 2 Then
                'MSのとき
                TSDdbMenu.Visible = False
                TSBtnNinsho.Visible = True
                TSCmbSet.Visible = True
                TSLbl.Visible = True
                TSBtnNinsho.Enabled = True

            ElseIf SAMSflg = 1 Then
                'SAのとき

                TSDdbMenu.Visible = True
                TSBtnNinsho.Visible = False
                TSCmbSet.Visible = False
                TSLbl.Visible = False

                'SAのとき、ツールバーのプロセスがないかどうか確認

                '二重起動確認
                ProcessCon()

            Else
                ' Reached only if the flag is neither 1 nor 2.
                Me.Close()
            End If

            ' Token-less connection, so that TryAuth and later code have an object to initialize;
            ' it is replaced below when stored tokens exist.
            Con = New HttpConnectionOAuth

            ' These exact strings are what url_btn_Click compares against.
            Combo1.Items.Add("bit.ly")
            Combo1.Items.Add("j.mp")
            Combo1.Items.Add("is.gd")
            Combo1.Text = "bit.ly"

            ' MS mode: list all stored settings, keep in the combo those with RightFlg 1 or
            ' created on this machine by this user, and create and authorise a new one if none
            ' qualify.
            If SAMSflg = 2 Then

                '設定名に基づいて認証処理
                Dim ArySetName As String()
                ArySetName = XMLData.XMLRead_Items()
                If ArySetName IsNot Nothing Then
                    ' An empty list is handled like a missing one: a fresh setting is created and
                    ' the PIN flow starts.
                    If ArySetName.Length < 1 Then
                        NewNameSetting()
                        TSCmbSet.Items.Add(XMLData.XMLRead_Item(GUID))
                        TryAuthChange()
                    Else
                        Dim xmldt As XMLData_str
                        xmldt = XMLData.XMLRead_Spe(ArySetName(0))
                        ' GUID starts as the first stored setting's key; lastGUIDRead later moves
                        ' the combo to the last used one.
                        GUID = xmldt.GUID
                        xmldt = Nothing
                        Dim RightsFlg As Boolean = False
                        For Each setname In ArySetName
                            Dim xml As XMLData_str = XMLData.XMLRead_Spe(setname)
                            ' Or is not short-circuiting, so the name comparisons are evaluated
                            ' even when RightFlg is 1; the result is the same.
                            If xml.RightFlg = 1 Or (xml.CompName = machineName And xml.UserName = userName) Then 'MSライセンスユーザであれば
                                'そのときはマシン名もユーザー名も必要無い
                                TSCmbSet.Items.Add(setname)
                                RightsFlg = True
                            Else
                                'SAライセンスユーザのとき
                            End If
                        Next
                        If RightsFlg = False Then
                            NewNameSetting()
                            TSCmbSet.Items.Add(XMLData.XMLRead_Item(GUID))
                            TryAuthChange()
                        End If
                    End If
                Else
                    NewNameSetting()
                    TSCmbSet.Items.Add(XMLData.XMLRead_Item(GUID))
                    TryAuthChange()
                End If

                ' Re-reads the record for whatever GUID ended up current and rebuilds Con with its
                ' tokens; a record that lacks either token leaves auth_flg False.
                Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
                If xml_str Is Nothing Then
                    '未出の設定ファイル
                Else
                    If String.IsNullOrEmpty(xml_str.AccessToken) Or String.IsNullOrEmpty(xml_str.AccessTokenSecret) Then
                        '認証設定ファイル書く前に設定名が残っていた場合、認証済みが選択されてしまっているので、その処理
                    Else
                        Con = New HttpConnectionOAuth
                        Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                        Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, xml_str.AccessToken, xml_str.AccessTokenSecret, "screen_name")
                        httpCon = Con
                        xml_Twi = Nothing
                        auth_flg = True
                    End If
                End If


                xml_str = Nothing                                   'xml解放
                ' Fills the text from the command-line fields and this setting's template before
                ' the post-button check below.
                TextBox1.Text = Create_Word()
                TSCmbSet.Text = XMLData.XMLRead_Item(GUID)

            ElseIf SAMSflg = 1 Then
                ' SA mode uses only the first stored setting, with no ownership filter, or creates
                ' one if there are none.
                Dim ArySetName As String()
                ArySetName = XMLData.XMLRead_Items()
                If ArySetName Is Nothing OrElse ArySetName.Length < 1 Then
                    NewNameSetting()
                    TryAuthChange()
                Else
                    Dim xmldt As XMLData_str
                    xmldt = XMLData.XMLRead_Spe(ArySetName(0))
                    ' settingName is set here for SA mode; Twibtn_Click needs it to find the
                    ' setting's URL.
                    settingName = xmldt.SettingName
                    GUID = xmldt.GUID
                End If

                Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
                If xml_str Is Nothing Then
                    TryAuth()
                    '未出の設定ファイル
                Else
                    ' A record with either token missing gets a new PIN flow instead of a
                    ' half-initialized connection.
                    If String.IsNullOrEmpty(xml_str.AccessToken) Or String.IsNullOrEmpty(xml_str.AccessTokenSecret) Then
                        '認証設定ファイル書く前に設定名が残っていた場合、認証済みが選択されてしまっているので、その処理
                        TryAuthChange()
                    Else
                        Con = New HttpConnectionOAuth
                        Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                        Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, xml_str.AccessToken, xml_str.AccessTokenSecret, "screen_name")
                        httpCon = Con
                        xml_Twi = Nothing
                        auth_flg = True
                    End If
                End If
                xml_str = Nothing                                   'xml解放
                TextBox1.Text = Create_Word()
            End If


            ' The count comes from StrCount.TwiStrCnt rather than the string length. For example,
            ' a count of 141 or 0 disables the button, and 1 to 140 enables it only when
            ' authenticated.
            Dim len As Integer = StrCount.TwiStrCnt(TextBox1.Text)
            If len <= 140 And len <> 0 And auth_flg = True Then
                btnPost.Enabled = True
            Else
                btnPost.Enabled = False
            End If

            ' Must run after TSCmbSet is filled, which only MS mode does. Setting SelectedIndex
            ' raises SelectedIndexChanged, which rebuilds the text and the connection for that
            ' setting.
            If SAMSflg = 2 Then
                lastGUIDRead()
            End If

        Catch ex As Exception
            ' Any exception during startup is reported here, and the form stays open in whatever
            ' state was reached.
            MsgBox("起動時にエラーが発生しました。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "＠dream")
        End Try

    End Sub

    ''' <summary>
    ''' Acts on the record for GUID. With no record nothing changes. With a record lacking tokens it
    ''' runs the PIN flow on the existing Con. With both tokens it just loads them into Con.
    ''' </summary>
    Sub TryAuth()
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
        If xml_str Is Nothing Then
            '未出の設定ファイル
        Else
            If String.IsNullOrEmpty(xml_str.AccessToken) Or String.IsNullOrEmpty(xml_str.AccessTokenSecret) Then
                '認証設定ファイル書く前に設定名が残っていた場合、認証済みが選択されてしまっているので、その処理
                Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, "", "", "screen_name")
                xml_Twi = Nothing
                httpCon = Con
                Dim uri As Uri = Nothing
                ' Returns the authorize page URL; an empty result means the request-token step
                ' failed, which is reported as a network problem.
                Dim connectUrl As String = Con.AuthenticatePinFlowRequest( _
                    "https://api.twitter.com/oauth/request_token", _
                    "https://api.twitter.com/oauth/authorize", _
                    "",
                    uri)
                If Not (String.IsNullOrEmpty(connectUrl)) Then
                    ' Opens the authorize page in the default browser; the user copies the PIN
                    ' shown there into frmLoginSetting.
                    Process.Start(connectUrl) 'ブラウザを開いてユーザーに認証してもらう

                    'pinコードの入力をうながす
                    Dim pin_Str As String = Nothing

                    'pinコードの画面を開く
                    Dim dlg As frmLoginSetting = New frmLoginSetting()
                    If (dlg.ShowDialog() = DialogResult.OK) Then
                        pin_Str = dlg.GetValue()
                        ' The PIN is trimmed of surrounding spaces before exchange. On success the
                        ' new tokens are stored under the current GUID so later loads skip the PIN
                        ' flow.
                        auth_flg = Con.AuthenticatePinFlow("https://api.twitter.com/oauth/access_token", "", Trim(pin_Str)) 'ユーザー認証
                        If auth_flg Then
                            Con.OAuthTokenWrite(GUID)
                        Else
                            MsgBox("入力に誤りがあります。メニューから認証設定画面を選んでやり直してください", MsgBoxStyle.Exclamation, "＠dream")
                        End If
                    Else
                        MsgBox("認証設定が未設定です。メニューから認証設定画面を選んで認証してください", MsgBoxStyle.Exclamation, "＠dream")
                    End If

                    dlg.Dispose()

                    Dim len As Integer = StrCount.TwiStrCnt(TextBox1.Text)
                    ' Re-evaluates the post button because auth_flg may have just changed.
                    If len > 140 Or len = 0 Or auth_flg = False Then
                        btnPost.Enabled = False
                    Else
                        btnPost.Enabled = True
                    End If

                Else
                    MsgBox("ネットワークに繋がっていない可能性があります。", MsgBoxStyle.Exclamation, "＠dream")
                    auth_flg = False
                End If
            Else
                Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, xml_str.AccessToken, xml_str.AccessTokenSecret, "screen_name")
                httpCon = Con
                xml_Twi = Nothing
                xml_str = Nothing                                   'xml解放
                auth_flg = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Forces a new authorisation for the current setting. It starts from a fresh token-less
    ''' connection whatever is stored, and if the PIN dialog is cancelled it falls back to the
    ''' tokens already stored for GUID. When the request-token step returns nothing it exits without
    ''' touching auth_flg or btnPost.
    ''' </summary>
    Sub TryAuthChange()
        Con = New HttpConnectionOAuth
        Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
        Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, "", "", "screen_name")
        httpCon = Con
        Dim uri As Uri = Nothing
        Dim connectUrl As String = Con.AuthenticatePinFlowRequest( _
            "https://api.twitter.com/oauth/request_token", _
            "https://api.twitter.com/oauth/authorize", _
            "",
            uri)
        If Not (String.IsNullOrEmpty(connectUrl)) Then
            Process.Start(connectUrl) 'ブラウザを開いてユーザーに認証してもらう

            'pinコードの入力をうながす
            Dim pin_Str As String = Nothing

            ' Read before the dialog so the cancel branch can restore the stored tokens.
            Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)

            'pinコードの画面を開く
            Dim dlg As New frmLoginSetting()
            dlg.StartPosition = FormStartPosition.CenterParent
            ' OK path: exchange the PIN, then set the button from both the result and the current
            ' text count.
            If dlg.ShowDialog = DialogResult.OK Then
                pin_Str = dlg.GetValue()
                auth_flg = Con.AuthenticatePinFlow("https://api.twitter.com/oauth/access_token", "", Trim(pin_Str)) 'ユーザー認証
                ' A wrong PIN leaves the tokens already stored for this setting as they are.
                If auth_flg Then
                    Con.OAuthTokenWrite(GUID)
                End If
                Dim T_len As Integer = StrCount.TwiStrCnt(TextBox1.Text)
                If auth_flg = False Then
                    MsgBox("入力に誤りがあります。メニューから認証設定画面を選んでやり直してください", MsgBoxStyle.Exclamation, "＠dream")
                    btnPost.Enabled = False
                End If
                If T_len <= 140 And T_len <> 0 And auth_flg = True Then
                    auth_flg = True
                    btnPost.Enabled = True
                Else
                    btnPost.Enabled = False
                End If
            Else
                ' Cancel path: with both stored tokens Con is re-initialized with them. auth_flg
                ' becomes True even when the text count keeps the button disabled.
                If xml_str IsNot Nothing Then
                    If Not String.IsNullOrEmpty(xml_str.AccessToken) And Not String.IsNullOrEmpty(xml_str.AccessTokenSecret) Then
                        Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, xml_str.AccessToken, xml_str.AccessTokenSecret, "screen_name")
                        xml_Twi = Nothing
                        httpCon = Con
                        Dim T_len As Integer = StrCount.TwiStrCnt(TextBox1.Text)
                        If T_len <= 140 And T_len <> 0 Then
                            auth_flg = True
                            btnPost.Enabled = True
                        Else
                            auth_flg = True
                            btnPost.Enabled = False
                        End If
                    Else
                        ' No usable tokens stored and the dialog cancelled: the setting stays
                        ' unauthenticated.
                        auth_flg = False
                        btnPost.Enabled = False
                        MsgBox("認証設定が未設定です。設定編集画面から認証してください", MsgBoxStyle.Exclamation, "＠dream")
                    End If
                Else
                    auth_flg = False
                    btnPost.Enabled = False
                    MsgBox("認証設定が未設定です。設定編集画面から認証してください", MsgBoxStyle.Exclamation, "＠dream")
                End If

            End If
            ' Disposed on both the OK and cancel paths; the early-exit path creates no dialog.
            dlg.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Posts the whole text box as a new status; reply id 0 means no in_reply_to parameter is sent.
    ''' </summary>
    Private Sub btnPost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPost.Click


        PostStatus(TextBox1.Text, 0)

    End Sub

#Region "twitter 新API用"

    Private Shared _protocol As String = "https://"
    Private Shared _twitterUrl As String = "api.twitter.com"

    ''' <summary>
    ''' Returns "" when the text is blocked or once a response status is handled, and "Err:" plus
    ''' the message when the request throws. The text box is cleared only on HTTP 200. For example,
    ''' "a@b" gives InStr 2, so the message is shown and nothing is sent.
    ''' </summary>
    Private Function PostStatus(ByVal postStr As String, ByVal reply_to As Long) As String
        If Not (InStr(postStr, "@") = 0) Then         '@があればツイートできないことにする
            MsgBox("@ﾏｰｸは使用できません。", MsgBoxStyle.Exclamation, "＠dream")
            Return ""
        End If

        ' Trimmed before tags are added, so surrounding blanks never reach the request.
        postStr = postStr.Trim
        ' Filled by reference with the response body from UpdateStatus.
        Dim postTxt As String                   '投稿文タグ付ける用
        postTxt = ""

        '投稿前にタグをくっつける
        postStr = TwiTag.TwiTagAdd(postStr)

        Dim statusCode As HttpStatusCode
        Try
            statusCode = UpdateStatus(postStr, reply_to, postTxt)
        Catch ex As Exception
            MsgBox("twitter投稿に失敗しました。正しく認証設定をし直してください。", MsgBoxStyle.Exclamation, "＠dream")
            Return ("Err:" & ex.Message)
        End Try

        ' 403 is reported as a duplicate post and 401 as an authorisation problem; every other
        ' code gets a generic failure message.
        Select Case statusCode
            Case HttpStatusCode.OK

                TextBox1.Clear() '完了したのちすべてクリア
            Case HttpStatusCode.Forbidden
                MsgBox("twitter投稿に失敗しました。同じtweetはできません。", MsgBoxStyle.Exclamation, "＠dream")
            Case HttpStatusCode.Unauthorized
                MsgBox("twitter投稿に失敗しました。正しく認証設定をし直してください。", MsgBoxStyle.Exclamation, "＠dream")
            Case Else
                MsgBox("twitter投稿に失敗しました。", MsgBoxStyle.Exclamation, "＠dream")
        End Select

        Return ("")
    End Function

    ''' <summary>
    ''' Builds the form parameters and sends them as a POST through httpCon. The response body comes
    ''' back through content and the HTTP status is returned. in_reply_to_status_id is added only
    ''' for ids above 0.
    ''' </summary>
    Private Function UpdateStatus(ByVal status As String, ByVal replyToId As Long, ByRef content As String) As HttpStatusCode
        Dim parameterTable As New Dictionary(Of String, String)
        parameterTable.Add("status", status)
        If replyToId > 0 Then
            parameterTable.Add("in_reply_to_status_id", replyToId.ToString())
        End If
        Return httpCon.GetContent( _
            "POST", _
            CreateTwitterUri("/1.1/statuses/update.json"), _
            parameterTable, _
            content, _
            Nothing, _
            Nothing)
    End Function

    '新API ここまで

#End Region

    Private Function CreateTwitterUri(ByVal path As String) As Uri
        Return New Uri(String.Format("{0}{1}{2}", _protocol, _twitterUrl, path))
    End Function

    ''' <summary>
    ''' Runs on every edit, including programmatic ones from Create_Word and UrlConvert, so the
    ''' counter and button follow any text change.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        '文字数計算

        Dim len As Integer = StrCount.TwiStrCnt(TextBox1.Text)

        Label1.Text = "140字以内でツイートしてください。" & Space(3) & "今の文字数" & len & " / 140"
        ' Over 140 turns the label red and disables posting; 0 disables without colour. For 1 to
        ' 140 the button follows auth_flg.
        If len > 140 Then
            Label1.ForeColor = Color.Red                'アラートを色で現す
            btnPost.Enabled = False
        ElseIf len = 0 Then
            Label1.ForeColor = Color.Black
            btnPost.Enabled = False
        Else
            Label1.ForeColor = Color.Black
            If auth_flg = True Then
                btnPost.Enabled = True                      '文字が140文字以内かつ空でなくなった時認証が完了していればON
            Else
                btnPost.Enabled = False                     'まだ未認証であればOFF
            End If
        End If

    End Sub

    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'プルダウンでの終了
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears only after OK is confirmed; TextChanged then disables the button because the count
    ''' drops to 0.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim resultRtn As DialogResult = MsgBox("すべてクリアします。よろしいですか？", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "＠dream")
        If resultRtn = DialogResult.OK Then
            TextBox1.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Maps the combo text to a UrlConverter; any text other than the three added at load leaves
    ''' the text box unchanged.
    ''' </summary>
    Private Sub url_btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles url_btn.Click
        'URL短縮処理
        Dim converter As UrlConverter
        If Combo1.Text = "bit.ly" Then
            converter = UrlConverter.Bitly
            UrlConvert(converter)
        ElseIf Combo1.Text = "j.mp" Then
            converter = UrlConverter.Jmp
            UrlConvert(converter)
        ElseIf Combo1.Text = "is.gd" Then
            converter = UrlConverter.Isgd
            UrlConvert(converter)
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Two paths. With a selection, the selected text must start with "http" and is replaced by its
    ''' short form. Without one, the URL field from the parsed command line is shortened and every
    ''' occurrence in the text is replaced. Returns False only when the shortener fails; a selection
    ''' that is not a URL shows a message but still returns True.
    ''' </summary>
    Private Function UrlConvert(ByVal Converter_Type As UrlConverter) As Boolean

        '短縮後のURL
        Dim Bitly_url As String = ""

        'バッファー
        Dim buffer As String

        '説明　選択されているか否か
        '選択されていれば	選択されているもの　がURLの時　そのURLを短縮する
        '			選択されているもの　がURLでなかったとき　そのテキストを無視してテンプレ順に短縮する
        '選択されていなければ	テンプレ設定を抜き出し>全てのテキストを抜き出し>ルールに従って抜き出し　URLのみ短縮
        '			short_flgfalseの時　短縮失敗
        If (TextBox1.SelectionLength > 0) Then
            buffer = TextBox1.SelectedText
            If (buffer.StartsWith("http")) Then
                Bitly_url = ShortUrl.Make(Converter_Type, buffer)

                '短縮元文字規定
                '短縮不可能処理

                If Bitly_url.Equals("Can't convert") Then
                    Call MsgBox("URL短縮できません", MsgBoxStyle.Exclamation, "＠dream")
                    Return False
                End If

                If Not (Bitly_url.StartsWith("http")) Then
                    Call MsgBox("URL短縮できません", MsgBoxStyle.Exclamation, "＠dream")
                    Return False
                End If

                If Not (String.IsNullOrEmpty(Bitly_url)) Then 'ブランクであれば置き換えない
                    '置き換え処理
                    'リンク元テキスト挿入場所指定>InsertText

                    '短縮前後をテキストの切換えが発生する前にバッファー登録 urlUndo使用
                    Dim buff As New urlUndo
                    ' Reselects the first ordinal occurrence of the selected text, which may lie
                    ' before the user's actual selection when the same URL appears twice.
                    TextBox1.Select(TextBox1.Text.IndexOf(buffer, System.StringComparison.Ordinal), buffer.Length)
                    TextBox1.SelectedText = Bitly_url
                    buff.Before = buffer
                    buff.After = Bitly_url
                    If urlUndoBuffer Is Nothing Then
                        urlUndoBuffer = New List(Of urlUndo)
                    End If
                    urlUndoBuffer.Add(buff)
                End If
            Else
                Call MsgBox("URLを正しく選択してください", MsgBoxStyle.Exclamation, "＠dream")
            End If

        Else
            ' The URL comes from CreateWord.GetEachItem, and is used only when
            ' CreateWord.DelimiterDelCom("") returns True.
            If (CreateWord.DelimiterDelCom("") = True) Then
                Dim col As NameValueCollection = CreateWord.GetEachItem()

                '短縮URL取得及び置き換え処理↓
                If Not (String.IsNullOrEmpty(col.Item("URL"))) Then
                    Bitly_url = ShortUrl.Make(Converter_Type, col.Item("URL")) '短縮URLを返す
                    If (Bitly_url.Equals("Can't convert")) Then
                        Call MsgBox("URL短縮できません", MsgBoxStyle.Exclamation, "＠dream")
                        Return False
                    End If
                End If

                If Not (String.IsNullOrEmpty(Bitly_url)) Then
                    '一度URL部分を取り出し後バッファーに登録と置き換わったテキストを貼り直し
                    Dim buff As New urlUndo
                    Dim buffre As String = TextBox1.Text
                    ' String.Replace swaps every occurrence; if the URL field no longer appears in
                    ' the text, the text is unchanged but the pair is still recorded.
                    buffre = buffre.Replace(col.Item("URL"), Bitly_url)
                    TextBox1.Text = buffre
                    buff.Before = col.Item("URL")
                    buff.After = Bitly_url
                    If urlUndoBuffer Is Nothing Then
                        urlUndoBuffer = New List(Of urlUndo)
                    End If
                    urlUndoBuffer.Add(buff)
                End If
            End If
        End If

        Return True

    End Function



    ''' <summary>
    ''' Finds another process with the same process name whose main module path matches this one
    ''' case-insensitively, returning the first match or Nothing.
    ''' </summary>
    Public Shared Function GetPreviousProcess() As Process
        Dim currentProc As Process = Process.GetCurrentProcess()
        For Each p As Process In Process.GetProcessesByName( _
            currentProc.ProcessName)
            If p.Id <> currentProc.Id Then
                If String.Compare(p.MainModule.FileName, _
                    currentProc.MainModule.FileName, True) = 0 Then
                    Return p
                End If
            End If
        Next
        Return Nothing 'もし見つからなければ
    End Function


    ''' <summary>
    ''' Clears the text, parses the command line into fields, and stops if every field is empty.
    ''' When the current setting has a UrlFlg and a URL field is present, the URL field in col is
    ''' replaced by its short form, but only if the result starts with "http".
    ''' </summary>
    Friend Sub TajuKido()

        '入力済みテキストエリアをクリア
        TextBox1.Clear()

        'コマンドライン引数を配列に格納
        Dim col As NameValueCollection = Nothing
        If (CreateWord.DelimiterDelCom(Command()) = True) Then
            col = CreateWord.GetEachItem()

            '引数が物件名だけかどうか
            Dim sub_flg As Boolean = False
            ' sub_flg becomes True as soon as any field is non-empty; only an all-empty set of
            ' fields stops the method.
            For i As Integer = 0 To col.Count - 1
                If Not (String.IsNullOrEmpty(col.Item(i))) Then
                    sub_flg = True                                  'falseであれば中止
                End If
            Next
            If sub_flg = False Then
                Exit Sub
            End If


            'XMLが読み込めればXMLからそうでなければ物件名引数のみで出力
            If Not (XMLData.XMLReadGUID_Spe(GUID) Is Nothing) Then
                Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
                If Not String.IsNullOrEmpty(xml_str.UrlFlg) And _
                    Not String.IsNullOrEmpty(col.Item("URL")) Then
                    'bitly
                    If xml_str.UrlFlg = "bit.ly" Then
                        Dim bitly_url As String = ShortUrl.Make(UrlConverter.Bitly, col.Item("URL"))
                        If bitly_url.StartsWith("http") Then
                            col.Item("URL") = bitly_url
                        End If
                    ElseIf xml_str.UrlFlg = "j.mp" Then
                        Dim bitly_url As String = ShortUrl.Make(UrlConverter.Jmp, col.Item("URL"))
                        If bitly_url.StartsWith("http") Then
                            col.Item("URL") = bitly_url
                        End If
                    ElseIf xml_str.UrlFlg = "is.gd" Then
                        Dim bitly_url As String = ShortUrl.Make(UrlConverter.Isgd, col.Item("URL"))
                        If bitly_url.StartsWith("http") Then
                            col.Item("URL") = bitly_url
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the raw command line, shows the template menu only when DelimiterDelCom accepts it,
    ''' and picks the mode from the first two characters of its file-name part. "MS" gives 2, "SA"
    ''' gives 1, and anything else leaves the flag unchanged. A file name shorter than two
    ''' characters makes Substring throw, which closes the form.
    ''' </summary>
    Friend Sub DataSet()

        Try
            Dim comName As String = Nothing
            Dim fileName As String = Nothing

            comName = Command() 'コマンドラインによる引数取得
            fileName = System.IO.Path.GetFileName(comName)          'ファイル名

            If CreateWord.DelimiterDelCom(comName) = True Then
                TSMenuTemp.Available = True
            Else
                TSMenuTemp.Available = False
            End If

            'fileName("MS" or "SA",currentDirectory(ex:"C:\twiatdre"))
            If fileName.Substring(0, 2) = "MS" Then
                SAMSflg = 2
            ElseIf fileName.Substring(0, 2) = "SA" Then
                SAMSflg = 1
            End If

        Catch ex As Exception
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Shared so it can be attached in frmMain_Load without an instance reference.
    ''' </summary>
    Public Shared Sub Application_ThreadException(ByVal sender As Object, _
    ByVal e As ThreadExceptionEventArgs)
        'エラーメッセージを表示する
        ShowErrorMessage(e.Exception, _
            "Application.ThreadExceptionによる例外通知です。")
    End Sub 'Application_ThreadException

    ''' <summary>
    ''' Closes the default frmMain instance; neither argument is used and no message is shown.
    ''' </summary>
    Public Shared Sub ShowErrorMessage(ByVal ex As Exception, _
        ByVal extraMessage As String)

        My.Forms.frmMain.Close()

    End Sub 'ShowErrorMessage

    ''' <summary>
    ''' Opens the URL stored for settingName, or the site's top page when none is set.
    ''' </summary>
    Private Sub Twibtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Twibtn.Click
        'twitterのURL  URL設定
        Dim urlclass As XMLData_str = XMLData.XMLRead_Spe(settingName)
        If String.IsNullOrEmpty(urlclass.Url) Then
            'twitterトップページ
            Process.Start("https://twitter.com/")
        Else
            Process.Start(urlclass.Url)
        End If
        urlclass = Nothing
    End Sub

    ''' <summary>
    ''' Lets other code read the current setting key; the value is returned as Object.
    ''' </summary>
    Public Function getValue_guid() As Object
        getValue_guid = GUID
    End Function
    ''' <summary>
    ''' Replaces the key only; the connection, auth_flg and text are not rebuilt.
    ''' </summary>
    Public Sub setValue_guid(ByVal strSet As String)
        GUID = strSet
    End Sub

    ''' <summary>
    ''' Picks the first free name: the base name, then base(1) to base(53), and writes a new record
    ''' for it with a fresh GUID. For example, if the base name and base(1) exist, base(2) is used.
    ''' If all 54 are taken, the record is written with an empty name and GUID keeps its old value.
    ''' </summary>
    Sub NewNameSetting()
        Dim rtnSetName As String = ""
        Dim ArySetName As String() = XMLData.XMLRead_Items
        If ArySetName Is Nothing Then
            rtnSetName = newSettingName
            GUID = System.Guid.NewGuid.ToString
        Else
            ' exist_flg is True when the candidate name is free, despite its name.
            Dim exist_flg As Boolean = True
            For Each StrSet In ArySetName
                If StrSet = newSettingName Then
                    exist_flg = False
                    Exit For
                End If
            Next
            If exist_flg Then
                rtnSetName = newSettingName
                GUID = System.Guid.NewGuid.ToString
            Else
                For i As Integer = 1 To 53
                    exist_flg = True
                    For Each StrSet In ArySetName
                        If StrSet = newSettingName & "(" & i & ")" Then
                            exist_flg = False
                            Exit For
                        End If
                    Next
                    If exist_flg Then
                        rtnSetName = newSettingName & "(" & i & ")"
                        GUID = System.Guid.NewGuid.ToString
                        ' Pushes the counter to the end so the loop stops at the first free
                        ' number.
                        i = 53
                    End If
                Next
            End If
        End If
        Dim newxml As New XMLData_str
        newxml.SettingName = rtnSetName
        ' RightFlg 1 makes the setting visible to every login in MS mode; 0 limits it to this
        ' machine and user.
        If SAMSflg = 2 Then
            newxml.RightFlg = 1
        Else
            newxml.RightFlg = 0
        End If
        newxml.CompName = machineName
        newxml.UserName = userName
        newxml.GUID = GUID
        XMLData.XMLDataCreate("", newxml)
        newxml = Nothing
    End Sub


    ''' <summary>
    ''' Builds the initial tweet from the command-line fields and the current setting. It returns ""
    ''' when every field is empty or the collection has no keys. Otherwise it fills the setting's
    ''' template, or DefTemp, and then swaps the long URL for its short form in the result. It reads
    ''' the record for GUID, so GUID must be set first.
    ''' </summary>
    Private Function Create_Word()
        Dim xml_str As XMLData_str
        xml_str = XMLData.XMLReadGUID_Spe(GUID)
        Dim bitly_url As String = ""
        Dim col As NameValueCollection = CreateWord.GetEachItem()

        '全てのテキストからコマンドキー無ければすべて設定が空のはずなので
        Dim flg As Boolean = False
        For i As Integer = 0 To col.Count - 1
            If Not (String.IsNullOrEmpty(col.Item(i))) Then
                flg = True
            End If
        Next
        If flg = False Then
            '全てのテキストが空
            Return (String.Empty)
        End If

        Dim str As String
        If col.HasKeys = True Then

            ' Shortening happens only when the setting names a shortener and a URL field exists;
            ' an unrecognised UrlFlg value skips it.
            If Not String.IsNullOrEmpty(xml_str.UrlFlg) And _
                    Not String.IsNullOrEmpty(col.Item("URL")) Then
                'bitly
                If xml_str.UrlFlg = "bit.ly" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Bitly, col.Item("URL"))
                ElseIf xml_str.UrlFlg = "j.mp" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Jmp, col.Item("URL"))
                ElseIf xml_str.UrlFlg = "is.gd" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Isgd, col.Item("URL"))
                End If
            End If

            'テキストテンプレートに当てはまる文字列を作成
            If Not String.IsNullOrEmpty(xml_str.Temp) Then
                ' テンプレート使用時
                str = CreateWord.CreateTweet(xml_str.Temp, col)
            Else
                ' デフォルトテンプレート使用
                str = CreateWord.CreateTweet(DefTemp, col)
            End If

            ' The short URL is substituted after template filling, so any text the shortener
            ' returns replaces every occurrence of the long URL in the result.
            If Not (String.IsNullOrEmpty(bitly_url)) Then
                str = str.Replace(col.Item("URL"), bitly_url)
            End If

        Else
            ' テンプレート使用無しの場合
            str = ""
        End If

        Return (str)

    End Function

    ''' <summary>
    ''' Same as Create_Word, except the short URL is written into the URL field before the template
    ''' is filled, and only if it starts with "http".
    ''' </summary>
    Private Function Create_Word_MS()
        '文字だけコマンドから取得してテンプレートに落とし込む関数
        'MSの場合
        Dim xml_str As XMLData_str
        xml_str = XMLData.XMLReadGUID_Spe(GUID)

        Dim col As NameValueCollection = CreateWord.GetEachItem()

        '全てのテキストからコマンドキー無ければすべて設定が空のはずなので
        Dim flg As Boolean = False
        For i As Integer = 0 To col.Count - 1
            If Not (String.IsNullOrEmpty(col.Item(i))) Then
                flg = True
            End If
        Next
        If flg = False Then
            '全てのテキストが空
            Return (String.Empty)
        End If

        Dim str As String
        If col.HasKeys = True Then
            Dim bitly_url As String

            If Not String.IsNullOrEmpty(xml_str.UrlFlg) And _
                    Not String.IsNullOrEmpty(col.Item("URL")) Then
                'bitly
                If xml_str.UrlFlg = "bit.ly" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Bitly, col.Item("URL"))
                    If bitly_url.StartsWith("http") Then
                        col.Item("URL") = bitly_url
                    End If
                ElseIf xml_str.UrlFlg = "j.mp" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Jmp, col.Item("URL"))
                    If bitly_url.StartsWith("http") Then
                        col.Item("URL") = bitly_url
                    End If
                ElseIf xml_str.UrlFlg = "is.gd" Then
                    bitly_url = ShortUrl.Make(UrlConverter.Isgd, col.Item("URL"))
                    If bitly_url.StartsWith("http") Then
                        col.Item("URL") = bitly_url
                    End If
                End If
            End If

            'テキストテンプレートに当てはまる文字列を作成
            If Not String.IsNullOrEmpty(xml_str.Temp) Then
                ' テンプレート使用時
                str = CreateWord.CreateTweet(xml_str.Temp, col)
            Else
                ' デフォルトテンプレート使用
                str = CreateWord.CreateTweet(DefTemp, col)
            End If

        Else
            ' テンプレート使用無しの場合
            str = ""
        End If

        Return (str)
    End Function

#Region "Menuイベント"

#Region "設定Combo"

    ''' <summary>
    ''' If both tokens are already stored, the user is asked before re-authorising; otherwise the
    ''' PIN flow starts directly.
    ''' </summary>
    Private Sub TSMenuNinsho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMenuNinsho.Click
        Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
        If xml_str IsNot Nothing Then
            If Not String.IsNullOrEmpty(xml_str.AccessToken) And Not String.IsNullOrEmpty(xml_str.AccessTokenSecret) Then
                If MsgBox("認証設定が済んでいますが、新しく認証設定を行いますか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "＠dream") = MsgBoxResult.Yes Then
                    TryAuthChange()
                Else

                End If
            Else
                TryAuthChange()
            End If
        Else
            TryAuthChange()
        End If

    End Sub

    ''' <summary>
    ''' Each settings dialog is modal, centred on this form, and disposed by Using when closed.
    ''' </summary>
    Private Sub TSMenuTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMenuTag.Click
        'TagSettingのボタンクリック
        Using form_tag As New frmTagSetting()

            'StartPositionをCenterParentにする
            form_tag.StartPosition = FormStartPosition.CenterParent

            form_tag.ShowDialog()

        End Using
    End Sub

    Private Sub TSMenuTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMenuTemp.Click
        'TempSettingのボタンクリック
        Using form_tag As New frmTempSetting()

            'StartPositionをCenterParentにする
            form_tag.StartPosition = FormStartPosition.CenterParent
            form_tag.ShowDialog()

        End Using
    End Sub

    Private Sub TSMenuUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMenuUrl.Click

        'UrlSettingのボタンクリック
        Using form_url As New frmUrlSetting()


            'StartPositionをCenterParentにする
            form_url.StartPosition = FormStartPosition.CenterParent

            form_url.ShowDialog()

        End Using

    End Sub

    Private Sub TSMenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMenuEnd.Click
        Me.Close()
    End Sub

#End Region

#End Region

#Region "functions"

    ''' <summary>
    ''' Directory of the running assembly; frmMain_Load passes it to XMLData.CreatePath.
    ''' </summary>
    Public Shared Function GetAppPath() As String
        Return System.IO.Path.GetDirectoryName( _
System.Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

#End Region

#Region "Combo"

    ''' <summary>
    ''' Switches to the selected setting: finds its GUID by name, rebuilds the text, then builds a
    ''' new connection with that setting's tokens, or a token-less one with auth_flg False. It runs
    ''' whenever SelectedIndex is set in code, as in lastGUIDRead.
    ''' </summary>
    Private Sub TSCmbSet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCmbSet.SelectedIndexChanged
        '　選択を変えると下記の処理
        '
        settingName = TSCmbSet.SelectedItem
        Dim xml_str As XMLData_str = XMLData.XMLRead_Spe(settingName)
        GUID = xml_str.GUID
        xml_str = Nothing
        TextBox1.Text = Create_Word()

        If Not (String.IsNullOrEmpty(settingName)) Then
            Dim xmlcheck As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
            ' Either token missing counts as unauthenticated.
            If String.IsNullOrEmpty(xmlcheck.AccessToken) Or String.IsNullOrEmpty(xmlcheck.AccessTokenSecret) Then
                auth_flg = False
                Con = New HttpConnectionOAuth
                Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                If xml_Twi Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If
                ' The form closes only when both consumer values are Nothing; one missing value
                ' does not close it.
                If xml_Twi.ConsumerKey Is Nothing And xml_Twi.ConsumerSecretKey Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If
                Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, "", "", "screen_name")
                httpCon = Con
                xml_Twi = Nothing
            Else
                '認証を行う
                auth_flg = True
                Con = New HttpConnectionOAuth
                Dim xml_Twi As TwiSettings = XMLData.XMLConsRead()
                If xml_Twi Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If
                If xml_Twi.ConsumerKey Is Nothing And xml_Twi.ConsumerSecretKey Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If
                Con.Initialize(xml_Twi.ConsumerKey, xml_Twi.ConsumerSecretKey, xmlcheck.AccessToken, xmlcheck.AccessTokenSecret, "screen_name")
                httpCon = Con

                xml_Twi = Nothing
            End If
            xmlcheck = Nothing
        End If


    End Sub

#End Region

#Region "toolstrip"

    ''' <summary>
    ''' Opens the settings dialog. On Cancel, if the current combo text still names a stored
    ''' setting, nothing changes. Otherwise the combo is refilled with the same ownership rule as at
    ''' load, a new setting is created if none exist, auth_flg is recomputed from GUID's tokens, and
    ''' the combo text is set to GUID's setting name.
    ''' </summary>
    Private Sub TSBtnNinsho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBtnNinsho.Click
        'MSライセンス
        Dim frmSetting As New frmSelectSettings
        frmSetting.StartPosition = FormStartPosition.CenterParent
        Dim result As DialogResult = frmSetting.ShowDialog()

        'タースオーバー後次に選ぶところを決める->この処理で上から順に数字がわりふられることに

        Dim ArySetName As String() = XMLData.XMLRead_Items()
        If result = DialogResult.Cancel AndAlso ArySetName IsNot Nothing Then
            For i As Integer = 0 To ArySetName.Length - 1
                If ArySetName(i) = TSCmbSet.Text Then
                    '現在設定されている設定を返す
                    Exit Sub
                End If
            Next
        End If

        ' Clearing before refilling keeps deleted or renamed settings from lingering in the list.
        TSCmbSet.Items.Clear()

        '設定名の配列を更新後再度掲載
        If ArySetName Is Nothing OrElse ArySetName.Length = 0 Then
            NewNameSetting()
            Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(GUID)
            TSCmbSet.Items.Add(xml_str.SettingName)
            xml_str = Nothing
        Else
            Dim RightsFlg As Boolean = False
            For Each setname In ArySetName
                Dim xml As XMLData_str = XMLData.XMLRead_Spe(setname)
                If xml.RightFlg = 1 Or (xml.CompName = machineName And xml.UserName = userName) Then 'MSライセンスユーザであれば
                    'そのときはマシン名もユーザー名も必要無い
                    TSCmbSet.Items.Add(setname)
                    RightsFlg = True
                Else
                    'SAライセンスユーザのとき
                End If
            Next
            If RightsFlg = False Then
                NewNameSetting()
                TSCmbSet.Items.Add(XMLData.XMLRead_Item(GUID))
                TryAuthChange()
            End If
        End If


        Dim xml_str_sub As XMLData_str
        xml_str_sub = XMLData.XMLReadGUID_Spe(GUID)
        If Not (xml_str_sub Is Nothing) Then
            If String.IsNullOrEmpty(xml_str_sub.AccessToken) Or String.IsNullOrEmpty(xml_str_sub.AccessTokenSecret) Then
                auth_flg = False                'まだ認証していない
            Else
                auth_flg = True                 '認証している
            End If
        Else
            ' With no record for GUID the first entry is selected, which raises
            ' SelectedIndexChanged and rebuilds GUID and the connection from that entry.
            TSCmbSet.SelectedIndex = 0          'XMLがなければ白紙状態
        End If

        TSCmbSet.Text = XMLData.XMLRead_Item(GUID)
    End Sub

    ''' <summary>
    ''' Opens the PDF manual under the data directory with the default viewer and blocks the UI
    ''' thread until that viewer exits. A missing file or missing file association raises
    ''' Win32Exception.
    ''' </summary>
    Private Sub TSBtnManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sInfo As New System.Diagnostics.ProcessStartInfo()
        Dim p As New System.Diagnostics.Process()
        Dim filename As String = XMLData.getDirPath & "\B_help\MSTwitterManual.pdf"
        Try

            sInfo.FileName = filename
            sInfo.CreateNoWindow = False
            sInfo.WindowStyle = ProcessWindowStyle.Normal
            p.StartInfo = sInfo

            '起動
            If (p.Start()) Then
                '終わるまで待つ
                p.WaitForExit()
            Else
                MsgBox("起動に失敗しました。", MsgBoxStyle.Exclamation, "＠dream")
            End If

        Catch ex As System.ComponentModel.Win32Exception
            'ファイルが見つからなかったときにスローされる例外
            MsgBox("ファイルが開けませんでした", MsgBoxStyle.Exclamation, "＠dream")
        Catch ex As System.InvalidOperationException
            MsgBox("エラーが発生しました。", MsgBoxStyle.Exclamation, "＠dream")
        End Try


    End Sub

#End Region

#Region "Window save begin"
    ''' <summary>
    ''' Stores position and size in the per-user VB settings store; ResizeEnd calls it after both
    ''' moves and resizes.
    ''' </summary>
    Private Sub wndSave_SizePosi()
        SaveSetting("TwiSetting", "WinPos", "Left", Me.Left)
        SaveSetting("TwiSetting", "WinPos", "Top", Me.Top)
        SaveSetting("TwiSetting", "WinSize", "Width", Me.Width)
        SaveSetting("TwiSetting", "WinSize", "Height", Me.Height)
    End Sub

    ''' <summary>
    ''' Restores saved size and position, defaulting to 666 by 189 centred on the primary working
    ''' area, then clamps it inside that area. For example, with a width of 1920 the default left is
    ''' 960 minus 333, which is 627. A saved left of 1500 is clamped to 1920 minus 666, which is
    ''' 1254.
    ''' </summary>
    Private Sub wndSet_SizePosi()
        Dim desktopSize As Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea

        Dim setWidth As Integer
        Dim setHeight As Integer
        Dim setLeft As Integer
        Dim setTop As Integer

        setWidth = GetSetting("TwiSetting", "WinSize", "Width", 666)
        setHeight = GetSetting("TwiSetting", "WinSize", "Height", 189)
        setLeft = GetSetting("TwiSetting", "WinPos", "Left", desktopSize.Width / 2 - setWidth / 2)
        setTop = GetSetting("TwiSetting", "WinPos", "Top", desktopSize.Height / 2 - setHeight / 2)

        If setLeft < 0 Then
            setLeft = 0
        ElseIf setLeft > desktopSize.Width - setWidth Then
            setLeft = desktopSize.Width - setWidth
        End If

        If setTop < 0 Then
            setTop = 0
        ElseIf setTop > desktopSize.Height - setHeight Then
            setTop = desktopSize.Height - setHeight
        End If

        Me.Location = New Point(setLeft, setTop)
        Me.Size = New Size(setWidth, setHeight)
    End Sub

    Private Sub frmMain_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        wndSave_SizePosi()
    End Sub

#End Region


#Region "最後に使用していたGUIDを保存"
    ''' <summary>
    ''' Called from FormClosed; an empty GUID leaves the previously saved value in place.
    ''' </summary>
    Public Sub lastGUIDSave()
        If Not String.IsNullOrEmpty(GUID) Then
            SaveSetting("TwiSetting", "WinGUID", "GUID", GUID)
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        lastGUIDSave()
    End Sub

    ''' <summary>
    ''' "0" is the marker for no saved key.
    ''' </summary>
    Private Function lastGUID()
        Dim strGUID As Object
        strGUID = GetSetting("TwiSetting", "WinGUID", "GUID", "0")
        Return strGUID
    End Function

    ''' <summary>
    ''' Selects the combo entry for the saved GUID by recounting the stored settings with the same
    ''' ownership rule used to fill the combo, so the count matches the combo index. For example,
    ''' with A kept, B filtered out and C kept, a saved C gives index 1. A missing key, an unknown
    ''' key or any exception falls back to index 0.
    ''' </summary>
    Public Sub lastGUIDRead()
        Dim savedGUID As Object
        Try
            savedGUID = lastGUID()
            If savedGUID = "0" Then
                'まったくない
                TSCmbSet.SelectedIndex = 0
                Exit Sub
            End If


            Dim xml_str As XMLData_str = XMLData.XMLReadGUID_Spe(savedGUID)

            'idx
            If xml_str Is Nothing Then
                TSCmbSet.SelectedIndex = 0
                Exit Sub
            End If

            Dim ArySetName As String()
            ArySetName = XMLData.XMLRead_Items()
            Dim rtnRightCnt As Integer = 0
            Dim cnt As Integer = 0
            For Each setname In ArySetName
                Dim xml As XMLData_str = XMLData.XMLRead_Spe(setname)
                If xml.RightFlg = 1 Or (xml.CompName = machineName And xml.UserName = userName) Then 'MSライセンスユーザであれば
                    'そのときはマシン名もユーザー名も必要無い
                    If xml_str.SettingName = setname Then
                        rtnRightCnt = cnt
                    End If
                    cnt = cnt + 1
                Else
                    'SAライセンスユーザのとき
                End If
            Next
            ' rtnRightCnt stays 0 if the saved setting is no longer visible to this login.
            TSCmbSet.SelectedIndex = rtnRightCnt

        Catch ex As Exception
            TSCmbSet.SelectedIndex = 0
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' SA mode only: asks every other process with the fixed name to close its main window.
    ''' CloseMainWindow only requests the close, so a process that ignores it keeps running.
    ''' </summary>
    Private Sub ProcessCon()
        'SAのとき、ツールバーのプロセスがないかどうか確認

        '二重起動確認
        If SAMSflg = 1 Then
            Dim ps As Process() = Process.GetProcessesByName("twiatdre")
            Dim p As System.Diagnostics.Process = Process.GetCurrentProcess
            For Each ck As Process In ps
                If ck.Id = p.Id Then
                    Continue For
                End If
                ck.CloseMainWindow()
            Next 'このプロセス以外のtwiatdreプロセスがあれば終了させる
        End If
    End Sub

    ''' <summary>
    ''' A click on the label while Ctrl, Shift and Alt are all held reveals btnPower; any other
    ''' combination does nothing.
    ''' </summary>
    Private Sub TSLbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSLbl.Click
        If ((Control.ModifierKeys And Keys.Shift) = Keys.Shift And (Control.ModifierKeys And Keys.Alt) = Keys.Alt And (Control.ModifierKeys And Keys.Control) = Keys.Control) Then
            btnPower.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the dialog modally and disposes it in Finally, even if ShowDialog throws.
    ''' </summary>
    Private Sub btnPower_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPower.Click
        Dim frm As New frmPowerUser
        Try
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox("画面を開けませんでした", MsgBoxStyle.Exclamation, "＠dream")
        Finally
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
        End Try
    End Sub

    Private Sub TSCmbSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSCmbSet.Click
    End Sub
End Class
