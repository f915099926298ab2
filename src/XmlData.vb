' Keeps posting profiles and application consumer keys in two XML files. Profiles are stored as
' one XMLData_str array in TweetSettings.xml. Profile lookups go through XMLRead_All, profile
' writes go through XMLWrite, and a profile is found by GUID or by setting name. Token fields are
' encrypted with Encryption before they reach disk, and the single-profile readers decrypt them on
' the way out. When the file still holds one old-format XMLDt record, XMLRead_All turns it into a
' one-element array and rewrites the file. The consumer keys live in TwiSettings.xml and are
' handled by XMLConsRead and XMLConsWrite.
Imports System.Net
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class XMLData
    ''' <summary>
    ''' Both file names start as relative paths whose first character is ".". CreatePath replaces
    ''' that character with a directory, so it must run before any read or write if the files are
    ''' not in the working directory.
    ''' </summary>
    Private Shared fileName As String = "." & "\TweetSettings.xml"       '保存するファイル名称
    Private Shared cfilename As String = "." & "\TwiSettings.xml"       '保存するファイル名称
    Private Shared dirPath As String = ""
    ''' <summary>
    ''' Both values are read once, when the type is first used. XmlConver copies them into a
    ''' converted profile.
    ''' </summary>
    Private Shared machineName As String = Environment.MachineName     'コンピューター名を取得
    Private Shared userName As String = Environment.UserName           'ユーザー名を取得

    ''' <summary>
    ''' Saves one profile by GUID. It replaces the stored entry that has the same GUID, or appends
    ''' the profile when no entry matches. If the file is missing or unreadable, the profile becomes
    ''' the only entry. It returns False when the write fails or when an IOException is raised.
    ''' </summary>
    Public Shared Function XMLWriter(cls As XMLData_str)
        Try
            '暗号化が必要な項目の暗号
            If Not String.IsNullOrEmpty(cls.Password) = True Then
                cls.Password = Encryption.TripleEncryptString(cls.Password)
            End If
            If Not String.IsNullOrEmpty(cls.AccessToken) = True Then
                cls.AccessToken = Encryption.TripleEncryptString(cls.AccessToken)
            End If
            If Not String.IsNullOrEmpty(cls.AccessTokenSecret) = True Then
                cls.AccessTokenSecret = Encryption.TripleEncryptString(cls.AccessTokenSecret)
            End If

            ' The profile takes the place of the one with its GUID, or goes at the end, and the
            ' list is written as the array that XMLRead_All expects.
            Dim list As New List(Of XMLData_str)
            Dim datas As XMLData_str() = CType(XMLRead_All(), XMLData_str())
            If datas IsNot Nothing Then list.AddRange(datas)
            Dim idx As Integer = list.FindIndex(Function(d) d.GUID = cls.GUID)
            If idx < 0 Then list.Add(cls) Else list(idx) = cls
            If Not XMLWrite(list.ToArray()) Then Return False

            cls = Nothing
        Catch ex As IOException
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads the consumer key and secret from TwiSettings.xml and decrypts them. When the file is
    ''' missing or cannot be parsed, a message box is shown and a new, empty TwiSettings is
    ''' returned, so the caller never receives Nothing from this method.
    ''' </summary>
    Public Shared Function XMLConsRead()
        Dim cls As New TwiSettings()
        Dim serializer As New XmlSerializer(GetType(TwiSettings))

        Try

            Using fs As New FileStream(cfilename, FileMode.Open)
                cls = DirectCast(serializer.Deserialize(fs), TwiSettings)
            End Using

        Catch ex As System.IO.FileNotFoundException
            MsgBox("設定ファイルがありません", MsgBoxStyle.Exclamation, "＠dream")
            Return cls

        Catch ex As System.Exception
            MsgBox("設定ファイルが読めませんでした", MsgBoxStyle.Exclamation, "＠dream")
            Return cls

        End Try

        '暗号化してある項目は複合・
        If Not String.IsNullOrEmpty(cls.ConsumerKey) = True Then
            cls.ConsumerKey = Encryption.TripleDecryptString(cls.ConsumerKey)
        End If
        If Not String.IsNullOrEmpty(cls.ConsumerSecretKey) = True Then
            cls.ConsumerSecretKey = Encryption.TripleDecryptString(cls.ConsumerSecretKey)
        End If

        Return cls
    End Function

    ''' <summary>TwiSettings.xml を書き直す。キーとシークレットは XMLConsRead が読めるよう暗号化する</summary>
    Public Shared Function XMLConsWrite(ByVal cls As TwiSettings) As Boolean
        ' The encrypted values go into a fresh object, so the caller's plain-text keys are left as
        ' they were. Any other TwiSettings members are written with their default values.
        Dim enc As New TwiSettings()
        If Not String.IsNullOrEmpty(cls.ConsumerKey) Then
            enc.ConsumerKey = Encryption.TripleEncryptString(cls.ConsumerKey)
        End If
        If Not String.IsNullOrEmpty(cls.ConsumerSecretKey) Then
            enc.ConsumerSecretKey = Encryption.TripleEncryptString(cls.ConsumerSecretKey)
        End If
        Try
            ' FileMode.Create truncates an existing file, so the whole file is replaced by this
            ' one object.
            Using fs As New FileStream(cfilename, FileMode.Create)
                Dim serializer As New XmlSerializer(GetType(TwiSettings))
                serializer.Serialize(fs, enc)
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>指定された設定名のXML型データを返す</summary>
    ''' <param name="str">設定名</param>
    ''' <returns>XMLData_str</returns>
    ''' <remarks></remarks>
    Public Shared Function XMLRead_Spe(ByVal str As String)
        Try
            Dim datas As XMLData_str() = DirectCast(XMLRead_All(), XMLData_str())

            If datas IsNot Nothing Then
                For Each d As XMLData_str In datas
                    If d.SettingName = str Then
                        If Not String.IsNullOrEmpty(d.AccessToken) = True Then
                            d.AccessToken = Encryption.TripleDecryptString(d.AccessToken)
                        End If
                        If Not String.IsNullOrEmpty(d.AccessTokenSecret) = True Then
                            d.AccessTokenSecret = Encryption.TripleDecryptString(d.AccessTokenSecret)
                        End If
                        Return d
                    End If
                Next
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    Public Shared Function XMLRead_All()
        Try
            Dim serializer As New XmlSerializer(GetType(XMLData_str()))
            Dim cls() As XMLData_str = Nothing


            Dim fs2 As New FileStream(fileName, FileMode.Open)
            Dim conv As Boolean = False
            Try
                ' XmlSerializer raises InvalidOperationException when the document does not match
                ' an XMLData_str array. Here that signals the single-record XMLDt layout. Any
                ' other failure is swallowed and leaves cls as Nothing.
                cls = DirectCast(serializer.Deserialize(fs2), XMLData_str())
            Catch ex As InvalidOperationException
                conv = True
            Catch ex As System.Exception
            End Try
            ' The stream is closed before the conversion branch, because XMLRead_old opens the
            ' same file again and XMLWrite recreates it.
            fs2.Close()
            If conv = True Then
                '古い形式　ファイルが用意されていた場合は エラーが発生するのでそれを受け取る
                Try
                    Dim src_old As XMLDt = CType(XMLRead_old(), XMLDt)
                    '変換して既存ファイルに上書き
                    If Not src_old Is Nothing Then
                        ' XMLRead_old has already decrypted the tokens, and XmlConver encrypts
                        ' them again, so the rewritten file keeps the encrypted form that the
                        ' array readers expect.
                        cls = XmlConver(src_old)
                        XMLWrite(cls)
                    End If
                Catch ex As Exception
                    Return Nothing
                End Try
                Return cls
            Else
                Return cls
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the setting names in stored order. If XMLRead_All gives Nothing, the access to
    ''' i.Length throws, the exception is caught, and the method returns Nothing.
    ''' </summary>
    Public Shared Function XMLRead_Items()
        Try
            Dim i() As XMLData_str = CType(XMLRead_All(), XMLData_str())
            Dim s(i.Length - 1) As String

            For k As Integer = 1 To i.Length '取れたデータの数だけ
                s(k - 1) = i(k - 1).SettingName
            Next

            Return s
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>指定された設定名のデータを変更する
    ''' </summary>
    ''' <param name="GUIDStr">データのGUID</param>
    ''' <param name="cls">変更するデータ・GUIDで指定するならNothing</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function XMLDataCreate(ByVal GUIDStr As String, ByVal cls As XMLData_str)
        Dim idx As Integer = 0
        If Not String.IsNullOrEmpty(GUIDStr) And cls Is Nothing Then
            '単に削除のみ
            Dim ser1 As XMLData_str() = CType(XMLRead_All(), XMLData_str())
            ' Nothing to delete when the file can't be read or has no such GUID.
            If ser1 Is Nothing OrElse Not ser1.Any(Function(d) d.GUID = GUIDStr) Then Return False
            ' Deleting walks the old array and shifts later entries down by one once the match is
            ' passed. For example, with GUIDs [A, B, C] and B removed: A goes to ser2(0), B sets
            ' idx = 1, and C lands in ser2(2 - 1) = ser2(1).
            Dim ser2(ser1.Length - 2) As XMLData_str
            For k As Integer = 1 To ser1.Length
                If Not GUIDStr = ser1(k - 1).GUID Then
                    ser2(k - 1 - idx) = ser1(k - 1)
                Else
                    idx = 1
                End If
            Next
            ser1 = Nothing

            Return XMLWrite(ser2)
        ElseIf String.IsNullOrEmpty(GUIDStr) And Not cls Is Nothing Then
            '新規作成
            '暗号化が必要な項目の暗号
            If Not String.IsNullOrEmpty(cls.AccessToken) = True Then
                cls.AccessToken = Encryption.TripleEncryptString(cls.AccessToken)
            End If
            If Not String.IsNullOrEmpty(cls.AccessTokenSecret) = True Then
                cls.AccessTokenSecret = Encryption.TripleEncryptString(cls.AccessTokenSecret)
            End If

            Dim ser As XMLData_str() = CType(XMLRead_All(), XMLData_str())
            If ser Is Nothing Then
                ' With no readable file, the new profile becomes a one-element array and the old
                ' contents, if any, are overwritten.
                Dim data2(0) As XMLData_str
                data2(0) = cls
                Return XMLWrite(data2)
            Else
                ' The new array is one slot longer than the old one, so ser.Length is the index of
                ' the appended profile.
                Dim ser2(ser.Length) As XMLData_str
                Dim i As Integer = 0
                For Each d As XMLData_str In ser
                    ser2(i) = d
                    i += 1
                Next
                ser2(ser.Length) = cls

                ser = Nothing
                Return XMLWrite(ser2)
            End If
        ElseIf Not String.IsNullOrEmpty(GUIDStr) And Not cls Is Nothing Then
            '変更
            '暗号化が必要な項目の暗号
            If Not String.IsNullOrEmpty(cls.AccessToken) = True Then
                cls.AccessToken = Encryption.TripleEncryptString(cls.AccessToken)
            End If
            If Not String.IsNullOrEmpty(cls.AccessTokenSecret) = True Then
                cls.AccessTokenSecret = Encryption.TripleEncryptString(cls.AccessTokenSecret)
            End If

            Dim ser As XMLData_str() = CType(XMLRead_All(), XMLData_str())
            If ser Is Nothing Then Return False
            Dim ser2(ser.Length - 1) As XMLData_str

            For k As Integer = 1 To ser.Length '取れたデータの数だけ
                ' Every entry whose GUID matches is replaced by cls. If none matches, the file is
                ' rewritten with the same contents.
                If GUIDStr = ser(k - 1).GUID Then
                    ser2(k - 1) = cls
                Else
                    ser2(k - 1) = ser(k - 1)
                End If
            Next
            ser = Nothing
            Return XMLWrite(ser2)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Serializes the whole array over TweetSettings.xml. Returns False on any exception, and True
    ''' otherwise.
    ''' </summary>
    Public Shared Function XMLWrite(classes As XMLData_str())
        Try
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XMLData_str()))
            Dim fs As FileStream = New FileStream(fileName, FileMode.Create)
            serializer.Serialize(fs, classes)
            fs.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads the file as a single XMLDt and decrypts Password and both tokens. Returns Nothing on
    ''' any read or parse error.
    ''' </summary>
    Public Shared Function XMLRead_old()

        Dim cls As New XMLDt()
        Dim serializer As New XmlSerializer(GetType(XMLDt))

        Try

            Using fs As New FileStream(fileName, FileMode.Open)
                cls = DirectCast(serializer.Deserialize(fs), XMLDt)
            End Using

        Catch ex As System.IO.FileNotFoundException
            Return Nothing

        Catch ex As System.Exception
            Return Nothing

        End Try

        '暗号化してある項目は複合・
        If Not String.IsNullOrEmpty(cls.Password) = True Then
            cls.Password = Encryption.TripleDecryptString(cls.Password)
        End If
        If Not String.IsNullOrEmpty(cls.AccessToken) = True Then
            cls.AccessToken = Encryption.TripleDecryptString(cls.AccessToken)
        End If
        If Not String.IsNullOrEmpty(cls.AccessTokenSecret) = True Then
            cls.AccessTokenSecret = Encryption.TripleDecryptString(cls.AccessTokenSecret)
        End If

        Return cls
    End Function

    ''' <summary>
    ''' Builds a one-element array from an old record under the name "既存の設定". It copies only
    ''' non-empty fields and re-encrypts the tokens. It stamps the entry with the current machine
    ''' and user names and a new GUID, so that later calls can address it by GUID.
    ''' </summary>
    Public Shared Function XmlConver(ByVal cls_old As XMLDt) As XMLData_str()
        Try
            Dim cls(0) As XMLData_str
            cls(0) = New XMLData_str
            cls(0).SettingName = "既存の設定"
            If Not String.IsNullOrEmpty(cls_old.Tag1) = True Then
                cls(0).Tag1 = cls_old.Tag1
            End If
            If Not String.IsNullOrEmpty(cls_old.Tag2) = True Then
                cls(0).Tag2 = cls_old.Tag2
            End If
            If Not String.IsNullOrEmpty(cls_old.Temp) = True Then
                cls(0).Temp = cls_old.Temp
            End If
            If Not String.IsNullOrEmpty(cls_old.UrlFlg) = True Then
                cls(0).UrlFlg = cls_old.UrlFlg
            End If
            If Not String.IsNullOrEmpty(cls_old.BitlyId) = True Then
                cls(0).BitlyId = cls_old.BitlyId
            End If
            If Not String.IsNullOrEmpty(cls_old.BitlyApi) = True Then
                cls(0).BitlyApi = cls_old.BitlyApi
            End If

            If Not String.IsNullOrEmpty(cls_old.AccessToken) = True Then
                cls(0).AccessToken = Encryption.TripleEncryptString(cls_old.AccessToken)
            End If
            If Not String.IsNullOrEmpty(cls_old.AccessTokenSecret) = True Then
                cls(0).AccessTokenSecret = Encryption.TripleEncryptString(cls_old.AccessTokenSecret)
            End If

            'コンピュータ名とユーザー名を保存する
            cls(0).CompName = machineName
            cls(0).UserName = userName

            cls(0).GUID = System.Guid.NewGuid().ToString
            Return cls
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' appPathがセットされると内部の変数を更新するので
    ''' 呼び出し時毎回正しい値がセットされる。
    ''' </summary>
    ''' <param name="path">作成したXMLファイル等があるディレクトリ</param>
    ''' <remarks>必ず呼び出するpublic変数</remarks>
    Public Shared Sub CreatePath(ByVal path As String)
        ' Mid(…, 2) drops the first character of the current name. For example, with path
        ' "C:\app", ".\TweetSettings.xml" becomes "C:\app\TweetSettings.xml".
        fileName = path & Mid(fileName, 2) '先頭文字除く文字を連結
        cfilename = path & Mid(cfilename, 2) '先頭文字除く文字を連結
        dirPath = path

    End Sub

    Public Shared Function getDirPath()
        Return dirPath
    End Function

    ''' <summary>GUIDを元に設定名を返す</summary>
    ''' <param name="Guid">GUID</param>
    ''' <returns>設定名</returns>
    ''' <remarks></remarks>
    Public Shared Function XMLRead_Item(ByVal Guid As String)

        Try
            Dim StName As String = ""
            Dim i() As XMLData_str = CType(XMLRead_All(), XMLData_str())
            For k As Integer = 1 To i.Length '取れたデータの数だけ
                If i(k - 1).GUID = Guid Then
                    StName = i(k - 1).SettingName
                End If
            Next

            Return StName

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>GUIDで指定された設定情報を見つける</summary>
    ''' <param name="str">GUID</param>
    Public Shared Function XMLReadGUID_Spe(ByVal str As String)
        Try
            Dim datas As XMLData_str() = DirectCast(XMLRead_All(), XMLData_str())

            If datas IsNot Nothing Then
                For Each d As XMLData_str In datas
                    If d.GUID = str Then
                        If Not String.IsNullOrEmpty(d.AccessToken) = True Then
                            d.AccessToken = Encryption.TripleDecryptString(d.AccessToken)
                        End If
                        If Not String.IsNullOrEmpty(d.AccessTokenSecret) = True Then
                            d.AccessTokenSecret = Encryption.TripleDecryptString(d.AccessTokenSecret)
                        End If
                        Return d
                    End If
                Next
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Swaps the positions of the profiles named SetName and SetName2, then saves the array. It
    ''' returns False on any exception or write failure.
    ''' </summary>
    Public Shared Function XMLChange_UpDown(ByVal SetName As String, ByVal SetName2 As String)
        Try
            Dim chk As Boolean = False
            Dim idm As Integer = 0
            Dim idmcls As XMLData_str = Nothing
            Dim i() As XMLData_str = CType(XMLRead_All(), XMLData_str())


            ' The first of the two names found records its 1-based index in idm. The second one
            ' found swaps with it. For example, with names [X, R, S], SetName = "S" and SetName2 =
            ' "R": at k = 2, R sets idm = 2, and at k = 3, S swaps with i(1), giving [X, S, R].
            For k As Integer = 1 To i.Length '取れたデータの数だけ

                If i(k - 1).SettingName = SetName2 Then
                    If chk = False Then
                        'chk = False 最初（R)に当たる
                        chk = True
                        'RのIndを記録しておく
                        idm = k
                    Else
                        'クリックされたSetNameが当たる‥つまり下にあるswapする場所
                        '入れ替わる
                        idmcls = i(k - 1)
                        i(k - 1) = i(idm - 1)
                        i(idm - 1) = idmcls ''下の部分（クリックされたSetName)
                        idmcls = Nothing
                        chk = False
                        ' Assigning k = i.Length makes this the last pass of the For loop after
                        ' the swap.
                        k = i.Length
                    End If
                End If
                If i(k - 1).SettingName = SetName Then
                    If chk = False Then
                        chk = True
                        idm = k
                    Else
                        idmcls = i(k - 1)
                        i(k - 1) = i(idm - 1)
                        i(idm - 1) = idmcls
                        idmcls = Nothing
                        chk = False
                        k = i.Length
                    End If
                End If
            Next
            ' The array is written even when fewer than two names matched. In that case the order
            ' is unchanged.
            If XMLWrite(i) = True Then
                Return True
            Else
                Return False

            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
''' <summary>
''' Holds a text value before and after a change, as a pair.
''' </summary>
Public Structure urlUndo
    Dim Before As String
    Dim After As String
End Structure

''' <summary>
''' The values, apart from Undefined, are distinct powers of two, so several can be combined with Or
''' and tested with And.
''' </summary>
Public Enum TabUsageType
    Undefined = 0
    Home = 1
    Mentions = 2
    DirectMessage = 4
    Favorites = 8
    UserDefined = 16
    LocalQuery = 32
    Profile = 64
    PublicSearch = 128
    Lists = 256
End Enum
Public Enum HITRESULT
    None
    Copy
    CopyAndMark
    Move
    Exclude
End Enum
Public Enum UrlConverter
    TinyUrl
    Isgd
    Twurl
    Unu
    Bitly
    Jmp
    Nicoms
End Enum


''' <summary>
''' Abstraction for an HTTP exchange. Each call returns the status code and hands the response body
''' back through the ByRef content argument.
''' </summary>
Public Interface IHttpConnection

    Function GetContent(ByVal method As String, _
                                 ByVal requestUri As Uri, _
                                 ByVal param As Dictionary(Of String, String), _
                                 ByRef content As String, _
                                 ByVal headerInfo As Dictionary(Of String, String)) As HttpStatusCode

    ''' <summary>
    ''' This overload also takes a callback. Its ByRef code and content parameters let the callback
    ''' change the status code and body it is given.
    ''' </summary>
    Function GetContent(ByVal method As String, _
                                 ByVal requestUri As Uri, _
                                 ByVal param As Dictionary(Of String, String), _
                                 ByRef content As String, _
                                 ByVal headerInfo As Dictionary(Of String, String), _
                                 ByVal callback As CallbackDelegate) As HttpStatusCode

    ''' <summary>
    ''' Returns a Boolean for whether authentication against url succeeded. AuthUsername exposes the
    ''' user name.
    ''' </summary>
    Function Authenticate(ByVal url As String, ByVal username As String, ByVal password As String) As Boolean

    ReadOnly Property AuthUsername() As String

    Delegate Sub CallbackDelegate(sender As Object, ByRef code As HttpStatusCode, ByRef content As String)

End Interface
