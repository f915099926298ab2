' Keeps process-wide logging settings and writes level-filtered log records to a file, with
' optional console echo and optional error mail. The four level methods all call Out. Out drops
' calls when AllowLogOut is off or the level is below LogOutLevel. Otherwise it fills the level's
' template with a quoted timestamp and the message, then appends exception text from
' GetErrorInformation and an object dump built by GetObjectDump. It appends the record to
' LogFilePath under a shared lock. For ERROR calls that carry an exception, and only when
' ErrorMailSend is on, Out also mails the exception text through Mail.SendMail using the ErrorMail
' settings.
Imports System
Imports System.Web
Imports System.IO
Imports System.Text
Imports System.Net.Mail
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.Serialization.Formatters.Binary

Public Class Logger

    ''' <summary>
    ''' Out compares these numbers directly, so higher values must stay more severe. A call is
    ''' written only when its value is at least LogOutLevel.
    ''' </summary>
    Public Enum LEVEL
        DEBUG = 0
        INFO = 1
        WARN = 2
        [ERROR] = 3
    End Enum

#Region "===fields==="
    ' ログ出力レベル
    Private Shared m_logOutLevel As LEVEL = LEVEL.DEBUG
    ' ログ出力可否
    Private Shared m_allowLogOut As Boolean = True
    ' コンソール出力可否
    Private Shared m_allowLogConsoleOut As Boolean = True
    ' ログ出力先
    Private Shared m_logFilePath As String = "C:\Logger.log"
    ' ログファイルへの書き込みを一度に一つにする
    Private Shared ReadOnly m_writeLock As New Object

    ' DEBUG 出力フォーマット
    Private Shared m_Log_DEBUG_Template As String = My.Resources.Log_DEBUG_Template
    ' INFO出力フォーマット
    Private Shared m_Log_INFO_Template As String = My.Resources.Log_INFO_Template
    ' WARN出力フォーマット
    Private Shared m_Log_WARN_Template As String = My.Resources.Log_WARN_Template
    ' ERROR出力フォーマット
    Private Shared m_Log_ERROR_Template As String = My.Resources.Log_ERROR_Template

#End Region

#Region "===Properties==="


    ''' <summary>
    ''' Minimum level that Out writes. The default DEBUG (0) lets every level through, and ERROR (3)
    ''' keeps only ErrorOut calls.
    ''' </summary>
    Public Shared Property LogOutLevel() As LEVEL
        Get
            Return m_logOutLevel
        End Get
        Set(value As LEVEL)
            m_logOutLevel = value
        End Set
    End Property


    ''' <summary>
    ''' When False, Out returns at once, so no file write, console echo or error mail happens.
    ''' </summary>
    Public Shared Property AllowLogOut() As Boolean
        Get
            Return m_allowLogOut
        End Get
        Set(value As Boolean)
            m_allowLogOut = value
        End Set
    End Property

    ''' <summary>
    ''' コンソール出力可否
    ''' </summary>
    Public Shared Property AllowLogConsoleOut() As Boolean
        Get
            Return m_allowLogConsoleOut
        End Get
        Set(value As Boolean)
            m_allowLogConsoleOut = value
        End Set
    End Property


    ''' <summary>
    ''' Out opens this path in append mode on every call, and any failure to open or write it is
    ''' caught and dropped inside Out.
    ''' </summary>
    Public Shared Property LogFilePath() As String
        Get
            Return m_logFilePath
        End Get
        Set(value As String)
            m_logFilePath = value
        End Set
    End Property


    ''' <summary>
    ''' ログフォーマットを定義する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property Log_DEBUG_Template() As String
        Get
            Return m_Log_DEBUG_Template
        End Get
        Set(value As String)
            ' Out passes the template to String.Format with the quoted timestamp as {0} and the
            ' quoted message as {1}. A placeholder beyond {1} makes String.Format throw before
            ' Out's Try, so that exception reaches the caller; the same holds for the other three
            ' templates.
            m_Log_DEBUG_Template = value
        End Set
    End Property
    ''' <summary>
    ''' ログフォーマットを定義する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property Log_INFO_Template() As String
        Get
            Return m_Log_INFO_Template
        End Get
        Set(value As String)
            m_Log_INFO_Template = value
        End Set
    End Property
    ''' <summary>
    ''' ログフォーマットを定義する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property Log_WARN_Template() As String
        Get
            Return m_Log_WARN_Template
        End Get
        Set(value As String)
            m_Log_WARN_Template = value
        End Set
    End Property
    ''' <summary>
    ''' ログフォーマットを定義する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Property Log_ERROR_Template() As String
        Get
            Return m_Log_ERROR_Template
        End Get
        Set(value As String)
            m_Log_ERROR_Template = value
        End Set
    End Property


    ''' <summary>
    ''' Off by default. Even when on, mail is sent only for ErrorOut or Out(LEVEL.ERROR) calls that
    ''' pass an exception.
    ''' </summary>
    Public Shared Property ErrorMailSend() As Boolean
        Get
            Return m_errorMailSend
        End Get
        Set(value As Boolean)
            m_errorMailSend = value
        End Set
    End Property


    Public Shared Property ErrorMailsmtpHostName() As String
        Get
            Return m_errorMailsmtpHostName
        End Get
        Set(value As String)
            m_errorMailsmtpHostName = value
        End Set
    End Property


    ''' <summary>
    ''' Each string becomes one MailAddress in Mail.setAddressCollection. Nothing or an empty list
    ''' adds no To recipients.
    ''' </summary>
    Public Shared Property ErrorMailtoAddressList() As IList(Of String)
        Get
            Return m_errorMailtoAddressList
        End Get
        Set(value As IList(Of String))
            m_errorMailtoAddressList = value
        End Set
    End Property


    Public Shared Property ErrorMailfromAddress() As String
        Get
            Return m_errorMailfromAddress
        End Get
        Set(value As String)
            m_errorMailfromAddress = value
        End Set
    End Property


    Public Shared Property ErrorMailsubject() As String
        Get
            Return m_errorMailsubject
        End Get
        Set(value As String)
            m_errorMailsubject = value
        End Set
    End Property


    ''' <summary>
    ''' When False, Mail.SendMail builds a NetworkCredential from ErrorMailsmtpUserName and
    ''' ErrorMailsmtpPassword. When True, those two settings are ignored.
    ''' </summary>
    Public Shared Property ErrorMailuseDefaultCredentials() As Boolean
        Get
            Return m_errorMailuseDefaultCredentials
        End Get
        Set(value As Boolean)
            m_errorMailuseDefaultCredentials = value
        End Set
    End Property


    Public Shared Property ErrorMailsmtpUserName() As String
        Get
            Return m_errorMailsmtpUserName
        End Get
        Set(value As String)
            m_errorMailsmtpUserName = value
        End Set
    End Property


    Public Shared Property ErrorMailsmtpPassword() As String
        Get
            Return m_errorMailsmtpPassword
        End Get
        Set(value As String)
            m_errorMailsmtpPassword = value
        End Set
    End Property


    Public Shared Property ErrorMailisBodyHtml() As Boolean
        Get
            Return m_errorMailisBodyHtml
        End Get
        Set(value As Boolean)
            m_errorMailisBodyHtml = value
        End Set
    End Property


    ''' <summary>
    ''' Resolved with Encoding.GetEncoding only when a mail is sent, so an unknown name shows up at
    ''' send time and is swallowed by Out.
    ''' </summary>
    Public Shared Property ErrorMailsubjectEncoding() As String
        Get
            Return m_errorMailsubjectEncoding
        End Get
        Set(value As String)
            m_errorMailsubjectEncoding = value
        End Set
    End Property


    Public Shared Property ErrorMailbodyEncoding() As String
        Get
            Return m_errorMailbodyEncoding
        End Get
        Set(value As String)
            m_errorMailbodyEncoding = value
        End Set
    End Property


    Public Shared Property ErrorMaildeliveryNotificationOptions() As DeliveryNotificationOptions
        Get
            Return m_errorMaildeliveryNotificationOptions
        End Get
        Set(value As DeliveryNotificationOptions)
            m_errorMaildeliveryNotificationOptions = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to High here, while Mail.SendMail's own default is Normal. Out always passes this
    ''' value explicitly.
    ''' </summary>
    Public Shared Property ErrorMailpriority() As MailPriority
        Get
            Return m_errorMailpriority
        End Get
        Set(value As MailPriority)
            m_errorMailpriority = value
        End Set
    End Property


    Public Shared Property ErrorMailccAddressList() As IList(Of String)
        Get
            Return m_errorMailccAddressList
        End Get
        Set(value As IList(Of String))
            m_errorMailccAddressList = value
        End Set
    End Property


    Public Shared Property ErrorMailbccAddressList() As IList(Of String)
        Get
            Return m_errorMailbccAddressList
        End Get
        Set(value As IList(Of String))
            m_errorMailbccAddressList = value
        End Set
    End Property


    ''' <summary>
    ''' Each entry is opened as a file path when the mail is built, so a missing file stops that
    ''' mail.
    ''' </summary>
    Public Shared Property ErrorMailattachementFileNames() As IList(Of String)
        Get
            Return m_errorMailattachementFileNames
        End Get
        Set(value As IList(Of String))
            m_errorMailattachementFileNames = value
        End Set
    End Property


    ''' <summary>
    ''' Passed straight to SmtpClient.Port. The default 25 matches SendMail's own default.
    ''' </summary>
    Public Shared Property ErrorMailsmtpPort() As Integer
        Get
            Return m_errorMailsmtpPort
        End Get
        Set(value As Integer)
            m_errorMailsmtpPort = value
        End Set
    End Property

#End Region

#Region "障害通知メール  フィールド"

    ' 障害メールの通知可否
    Private Shared m_errorMailSend As Boolean = False
    ' SMTPホスト名
    Private Shared m_errorMailsmtpHostName As String = String.Empty
    ' 宛先アドレスリスト
    Private Shared m_errorMailtoAddressList As IList(Of String) = Nothing
    ' 送信元アドレス
    Private Shared m_errorMailfromAddress As String = String.Empty
    ' 件名
    Private Shared m_errorMailsubject As String = "障害通知"
    ' スマートホストに認証ユーザ、パスワードが必要な場合　＝　false
    Private Shared m_errorMailuseDefaultCredentials As Boolean = False
    ' スマートホスト認証ユーザ名
    Private Shared m_errorMailsmtpUserName As String = String.Empty
    ' スマートホスト認証パスワード
    Private Shared m_errorMailsmtpPassword As String = String.Empty
    ' 本文に HTML が含まれている場合　＝　true
    Private Shared m_errorMailisBodyHtml As Boolean = False
    ' 件名にはエンコードが必要　（デフォルトは「ISO-2022-JP」）　必要に応じ、Encoding配列　から変更してください
    Private Shared m_errorMailsubjectEncoding As String = "ISO-2022-JP"
    ' 本文にはエンコードが必要　（デフォルトは「ISO-2022-JP」）　必要に応じ、Encoding配列　から変更してください
    Private Shared m_errorMailbodyEncoding As String = "ISO-2022-JP"
    ' Deliveryステータス通知
    Private Shared m_errorMaildeliveryNotificationOptions As DeliveryNotificationOptions = DeliveryNotificationOptions.None
    ' 優先度（デフォルト：高）
    Private Shared m_errorMailpriority As MailPriority = MailPriority.High
    ' CCアドレスリスト
    Private Shared m_errorMailccAddressList As IList(Of String) = Nothing
    ' BCCアドレスリスト
    Private Shared m_errorMailbccAddressList As IList(Of String) = Nothing
    ' 添付ファイル名リスト
    Private Shared m_errorMailattachementFileNames As IList(Of String) = Nothing
    ' ポート
    Private Shared m_errorMailsmtpPort As Integer = 25


#End Region

#Region "=== メソッド ==="

#Region "=== Log出力 発動メソッド ==="


    ''' <summary>
    ''' デバッグログ出力
    ''' </summary>
    ''' <param name="message">ログ出力文字列</param>
    ''' <param name="ex">例外オブジェクト</param>
    ''' <param name="nest">入れ子レベル</param>
    Public Shared Sub DebugOut(ByVal message As String, _
                         Optional ByVal ex As Exception = Nothing, _
                         Optional ByVal obj As Object = Nothing, _
                         Optional ByVal name As String = "", _
                         Optional ByVal nest As Integer = 0)

        ' The level is fixed by the method name; filtering, formatting and writing all happen in
        ' Out.
        Out(LEVEL.DEBUG, message, ex, obj, name, nest)
    End Sub


    ''' <summary>
    ''' 情報ログ出力
    ''' </summary>
    ''' <param name="message">ログ出力文字列</param>
    ''' <param name="ex">例外オブジェクト</param>
    ''' <param name="nest">入れ子レベル</param>
    Public Shared Sub InfoOut(ByVal message As String, _
                         Optional ByVal ex As Exception = Nothing, _
                         Optional ByVal obj As Object = Nothing, _
                         Optional ByVal name As String = "", _
                         Optional ByVal nest As Integer = 0)

        Out(LEVEL.INFO, message, ex, obj, name, nest)
    End Sub

    ''' <summary>
    ''' 警告ログ出力
    ''' </summary>
    ''' <param name="message">ログ出力文字列</param>
    ''' <param name="ex">例外オブジェク</param>
    ''' <param name="nest">入れ子レベル</param>
    Public Shared Sub WarnOut(ByVal message As String, _
                         Optional ByVal ex As Exception = Nothing, _
                         Optional ByVal obj As Object = Nothing, _
                         Optional ByVal name As String = "", _
                         Optional ByVal nest As Integer = 0)

        Out(LEVEL.WARN, message, ex, obj, name, nest)
    End Sub

    ''' <summary>
    ''' エラーログ出力
    ''' </summary>
    ''' <param name="message">ログ出力文字列</param>
    ''' <param name="ex">例外オブジェク</param>
    ''' <param name="nest">入れ子レベル</param>
    Public Shared Sub ErrorOut(ByVal message As String, _
                         Optional ByVal ex As Exception = Nothing, _
                         Optional ByVal obj As Object = Nothing, _
                         Optional ByVal name As String = "", _
                         Optional ByVal nest As Integer = 0)

        ' Of the four wrappers, only this one can trigger the error mail, and only when ex is
        ' given and ErrorMailSend is on.
        Out(LEVEL.ERROR, message, ex, obj, name, nest)
    End Sub

#End Region

    ''' <summary>
    ''' ログ出力
    ''' </summary>
    ''' <param name="lv">レベル</param>
    ''' <param name="message">ログに出力するメッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub Out(ByVal lv As LEVEL, _
                          ByVal message As String, _
                          Optional ByVal ex As Exception = Nothing, _
                          Optional ByVal obj As Object = Nothing, _
                          Optional ByVal name As String = "", _
                          Optional ByVal nest As Integer = 0)

        ' ログ出力条件に合致していない場合は、終了
        If Not AllowLogOut OrElse LogOutLevel > lv Then
            ' Example: with LogOutLevel = WARN (2), InfoOut (1) gives 2 > 1 and returns here.
            ' ErrorOut (3) gives 2 > 3, which is false, so it continues.
            Return
        End If

        Dim template As String = String.Empty
        Dim errorMessage As String = String.Empty
        Dim objectMessage As String = String.Empty
        ' Case Else is reached only by values outside the four members, such as CType(7, LEVEL).
        ' These get a bare two-field layout.
        Select Case lv
            Case LEVEL.DEBUG
                template = Log_DEBUG_Template
            Case LEVEL.INFO
                template = Log_INFO_Template
            Case LEVEL.WARN
                template = Log_WARN_Template
            Case LEVEL.ERROR
                template = Log_ERROR_Template


            Case Else
                template = "{0},{1}"

        End Select
        ' Only the message gets an opening quote here; its closing quote is added after any
        ' exception and object text. Example: with template "{0},{1}" and message "abc", the
        ' record starts "TIMESTAMP","abc and later ends with one ".
        template = String.Format(template, """" + DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") + """", """" + message)
        If Not ex Is Nothing Then
            errorMessage = GetErrorInformation(ex)
            ' The exception text is kept in errorMessage because it is also the mail body further
            ' down.
            template = template + vbCrLf + errorMessage
        End If

        If Not obj Is Nothing Then
            ' nest sets how many levels of properties and elements GetObjectDump walks. The
            ' default 0 gives only the one header line for obj.
            objectMessage = GetObjectInformation(obj, name, nest)
            template = template + vbCrLf + objectMessage
        End If

        ' Closes the quoted field opened before the message, so the message, exception text and
        ' object dump all sit inside one quoted field.
        template = template + """"

        ' Anything thrown while opening or writing the file, or outside the inner mail Try, is
        ' caught by the empty Catch at the end and dropped.
        Try
            SyncLock m_writeLock
                ' True appends rather than overwrites. Text is written in the platform's default
                ' encoding, not UTF-8 explicitly.
                Using sw As New StreamWriter(LogFilePath, True, System.Text.Encoding.Default)
                    ' Calls from other threads wait for the lock, so each opens the file after the
                    ' last one has closed it.
                    Dim writer As TextWriter = TextWriter.Synchronized(sw)
                    Try
                        writer.WriteLine(template)
                        If AllowLogConsoleOut Then
                            Console.WriteLine(template)
                        End If
                        ' Flushes before the close in Finally, so the record reaches the file
                        ' before the lock is released to the next writer.
                        writer.Flush()
                    Finally
                        If Not sw Is Nothing Then
                            sw.Close()
                        End If
                    End Try
                End Using
            End SyncLock


            ' This runs after SyncLock ends, so a slow SMTP exchange does not block other threads
            ' writing to the log. The mail body is errorMessage only, without the message or
            ' object dump.
            If ex IsNot Nothing AndAlso lv = LEVEL.ERROR AndAlso ErrorMailSend Then

                ' エラー発生時に出力先にメール送信をする場合

                Try
                    ' Arguments follow SendMail's parameter order, so body encoding comes before
                    ' subject encoding. Any mail failure is caught just below and not logged.
                    Mail.SendMail(ErrorMailsmtpHostName, ErrorMailtoAddressList, ErrorMailfromAddress, ErrorMailsubject, errorMessage, ErrorMailuseDefaultCredentials, ErrorMailsmtpUserName, ErrorMailsmtpPassword, ErrorMailisBodyHtml, ErrorMailbodyEncoding, _
                         ErrorMailsubjectEncoding, ErrorMaildeliveryNotificationOptions, ErrorMailpriority, ErrorMailccAddressList, ErrorMailbccAddressList, ErrorMailattachementFileNames, ErrorMailsmtpPort)
                Catch exx As Exception

                End Try

            End If

        Catch exx As Exception

        End Try

    End Sub

    ''' <summary>
    ''' ログ用例外のメッセージ編集メソッド
    ''' </summary>
    ''' <param name="ex">例外オブジェクト</param>
    ''' <returns></returns>
    Public Shared Function GetErrorInformation(ByVal ex As Exception) As String
        ' Numbers the chain entries starting at 1. The outer exception is No:1 and each
        ' InnerException adds one.
        Dim idx As Integer = 1
        Dim sw As New StringWriter
        Try
            With sw
                Dim ex2 As Exception = ex
                ' Walks the InnerException chain until it ends. Example: an exception wrapping one
                ' inner exception gives blocks No:1 and No:2 with one separator line between them.
                Do Until (ex2 Is Nothing)
                    If (idx > 1) Then
                        ' The 50-character "=" line goes only between blocks, never before the
                        ' first one.
                        .WriteLine(StrDup(50, "="))
                    End If
                    .WriteLine("No:" & idx.ToString())
                    .WriteLine(ex2.GetType().Name)
                    .WriteLine("(呼び出しスタック)" & ex2.Source)
                    .WriteLine("(内部メッセージ  )" & ex2.Message)
                    ' TargetSite can be Nothing, for example for an exception object that was
                    ' created but never thrown. A fixed text is written instead.
                    If Not IsNothing(ex2.TargetSite) Then
                        .WriteLine("(発生メソッド　　)" & ex2.TargetSite.Name)
                    Else
                        .WriteLine("(発生メソッド　　)不明です。")
                    End If
                    .WriteLine("(スタックトレース)" & ex2.StackTrace)

                    '2007/10/18 追加情報を出力
                    If Not IsNothing(ex2.Data) Then
                        Dim datas As String = String.Empty
                        For Each de As DictionaryEntry In ex2.Data
                            ' Adds a line break only before the second and later entries. Example:
                            ' two Data pairs give two lines, and an empty Data gives the label
                            ' with nothing after it.
                            datas &= IIf(datas <> String.Empty, vbCrLf, "").ToString()
                            datas &= _
                                    String.Format("　 Key：{0} Value：{1}", de.Key, de.Value)

                        Next
                        .WriteLine("(追加情報　　　　)" & datas)
                    Else
                        .WriteLine("(追加情報　　　　)追加情報はありません。")
                    End If

                    ' Moves to the inner exception. Nothing ends the loop.
                    ex2 = ex2.InnerException
                    idx += 1
                Loop
            End With

            Return sw.ToString()

        Catch exx As Exception
            ' If building the text throws, this returns a fixed message plus the failing
            ' exception's type name instead of the partial text.
            Return "例外情報の取得に失敗しました" + vbCrLf + exx.GetType().Name
        End Try
    End Function

    ''' <summary>
    ''' オブジェクトのプロパティ一覧情報を取得を取得する
    ''' </summary>
    ''' <param name="obj">情報取得対象オブジェクト</param>
    ''' <param name="name">オブジェクト変数名。省略可能</param>
    ''' <param name="nest">
    ''' 取得を試みるの情報の深さ。省略された場合、すべてのIEnumerableインタフェースオブジェクトの
    ''' 情報とそのIEnumerableインタフェースオブジェクトが持つすべてのプロパティを取得する。
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetObjectInformation(ByVal obj As Object, ByVal name As String, ByVal nest As Integer) As String
        ' Collects the recursive dump into one string for Out to append.
        Dim sw As New StringWriter
        GetObjectDump(sw, obj, name, nest)
        Return sw.ToString()
    End Function
    ''' <summary>
    ''' オブジェクトのプロパティ一覧情報を取得を取得する
    ''' </summary>
    ''' <param name="writer">情報格納先 書式付きで書き込み可能なライター</param>
    ''' <param name="obj">情報取得対象オブジェクト</param>
    ''' <param name="name">オブジェクト変数名。省略可能</param>
    ''' <param name="nest">
    ''' 取得を試みるの情報の深さ。省略された場合、すべてのIEnumerableインタフェースオブジェクトの
    ''' 情報とそのIEnumerableインタフェースオブジェクトが持つすべてのプロパティを取得する。
    ''' </param>
    ''' <remarks>
    ''' 取得できる情報は次の通り。<br/>
    ''' ・オブジェクトが持つインデックスなしのすべてのパブリックプロパティ 値。<br/>
    ''' ただし、値の取得の際に例外が発生するか、値がNothingかブランクの場合があるため注意すること。
    ''' ・IEnumerableを実装しているすべてのオブジェクトの後続の要素<br/>
    ''' </remarks>
    Private Shared Sub GetObjectDump(ByRef writer As StringWriter, ByVal obj As Object, ByVal name As String, ByVal nest As Integer)
        With writer
            ' 自身が Nothing ではない時のみ実行

            If Not obj Is Nothing Then
                ' Writes the depth, the name, the runtime type name and the object's ToString
                ' result. Example: a List(Of Integer) named xs at depth 1 prints "(プロパティ[1])xs As
                ' List`1 = …".
                .WriteLine(String.Format("(プロパティ[{0}]){1} As {2} = {3}", New Object() {nest.ToString, name, obj.GetType().Name, obj}))
                ' nest階層ではなく、valueTypeではないならば、値の取得を試みる
                If nest > 0 AndAlso Not TypeOf obj Is ValueType Then
                    Try
                        ' すべてのパブリックプロパティの値を取得し、
                        ' インデックス付きではない場合に限り再帰処理する
                        For Each pi As System.Reflection.PropertyInfo In obj.GetType.GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                            If pi.GetIndexParameters.Length = 0 Then
                                ' If a property getter throws, control jumps to the empty Catch.
                                ' The remaining properties and elements of this object are
                                ' skipped, and lines already written stay.
                                GetObjectDump(writer, pi.GetValue(obj, Nothing), pi.Name, nest - 1)
                            Else
                                ' Properties such as Item(index) need arguments, so only their
                                ' name is written.
                                .WriteLine(String.Format("{0} はインデックス付きプロパティなので取得できません", pi.Name))
                            End If
                        Next

                        ' インデックス作を実装している要素(i = IEnumerable)ならば、その要素すべての値も取得する
                        If TypeOf obj Is IEnumerable Then
                            Dim index As Integer = 0
                            For Each lastElement As Object In DirectCast(obj, IEnumerable)
                                If Not lastElement Is Nothing Then
                                    ' Element names are the parent name plus the position, e.g.
                                    ' xs[0]. The index counts Nothing elements too.
                                    GetObjectDump(writer, lastElement, String.Format("{0}[{1}]", name, index), nest - 1)
                                Else
                                    .WriteLine(String.Format("(プロパティ[{0}]){1} = Nothing", nest.ToString, String.Format("{0}[{1}]", name, index)))
                                End If
                                index += 1

                            Next
                        End If

                    Catch ex As Exception
                    Finally

                    End Try

                Else
                End If
            Else
                ' A Nothing value, whether the top object or a property, still gets a line at its
                ' depth, without a type name.
                .WriteLine(String.Format("(プロパティ[{0}]){1} = Nothing", nest.ToString, name))
            End If
        End With
    End Sub

#End Region

End Class
