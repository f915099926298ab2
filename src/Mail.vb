' Sends one SMTP mail built from plain strings and lists. The single-address SendMail wraps its
' address in a one-entry list and calls the list overload. That overload fills To, CC, BCC and
' attachments through the two private helpers, sets encodings, HTML flag, notification options and
' priority, then sets the SmtpClient's host, port and credentials and sends. No exception is
' caught here; Logger.Out wraps its call in its own Try.
Imports System.Net
Imports System.Net.Mail
Imports System.Text

Public Class Mail

    ''' <summary>
    ''' メール送信（宛先アドレスリスト指定）
    ''' </summary>
    Public Shared Sub SendMail(ByVal smtpHostName As String, _
                               ByVal toAddressList As IList(Of String), _
                               ByVal fromAddress As String, _
                               ByVal subject As String, _
                               ByVal body As String, _
                               Optional ByVal useDefaultCredentials As Boolean = True, _
                               Optional ByVal smtpUserName As String = "", _
                               Optional ByVal smtpPassword As String = "", _
                               Optional ByVal isBodyHtml As Boolean = False, _
                               Optional ByVal bodyEncoding As String = "ISO-2022-JP", _
                               Optional ByVal subjectEncoding As String = "ISO-2022-JP", _
                               Optional ByVal deliveryNotificationOptions As Global.System.Net.Mail.DeliveryNotificationOptions = Global.System.Net.Mail.DeliveryNotificationOptions.None, _
                               Optional ByVal priority As MailPriority = MailPriority.Normal, _
                               Optional ByVal ccAddressList As IList(Of String) = Nothing, _
                               Optional ByVal bccAddressList As IList(Of String) = Nothing, _
                               Optional ByVal attachementFileNames As IList(Of String) = Nothing, _
                               Optional ByVal smtpPort As Integer = 25)

        ' Addresses, attachments and encodings are all built before connecting, so an invalid
        ' address, an unknown encoding name or a missing file throws before any SMTP traffic.
        ' All three are disposed however the send ends, which closes the attached files (the
        ' attachments on their own too, as Mono's MailMessage leaves them open).
        Using message As New MailMessage(), client As New SmtpClient(), attachments As AttachmentCollection = message.Attachments

            With message
                ' A Nothing or empty toAddressList adds no To entries. Recipients can then come
                ' only from CC or BCC.
                setAddressCollection(.To, toAddressList)
                ' The sender is required. MailAddress throws for an empty or malformed string,
                ' before any connection is made.
                .From = New MailAddress(fromAddress)
                setAddressCollection(.CC, ccAddressList)
                setAddressCollection(.Bcc, bccAddressList)
                setAttachmentCollection(.Attachments, attachementFileNames)
                .SubjectEncoding = Encoding.GetEncoding(subjectEncoding)
                .BodyEncoding = Encoding.GetEncoding(bodyEncoding)
                ' When False, the body is sent as plain text. Logger passes exception text, which
                ' contains no markup of its own.
                .IsBodyHtml = isBodyHtml
                .DeliveryNotificationOptions = deliveryNotificationOptions
                .Priority = priority
                .Subject = subject
                .Body = body
            End With

            With client
                .Host = smtpHostName
                .Port = smtpPort
                ' Set before Credentials because the two interact in SmtpClient.
                .UseDefaultCredentials = useDefaultCredentials
                If Not useDefaultCredentials Then
                    ' With useDefaultCredentials False, a credential is set even when both names
                    ' are empty strings. Logger's default settings take this path.
                    .Credentials = New NetworkCredential(smtpUserName, smtpPassword)
                End If
                ' A synchronous send, so the calling thread waits for the whole SMTP exchange or
                ' its failure.
                .Send(message)
            End With
        End Using
    End Sub

    ''' <summary>
    ''' メール送信（宛先アドレス指定）
    ''' </summary>
    Public Shared Sub SendMail(ByVal smtpHostName As String, _
                               ByVal toAddress As String, _
                               ByVal fromAddress As String, _
                               ByVal subject As String, _
                               ByVal body As String, _
                               Optional ByVal useDefaultCredentials As Boolean = True, _
                               Optional ByVal smtpUserName As String = "", _
                               Optional ByVal smtpPassword As String = "", _
                               Optional ByVal isBodyHtml As Boolean = False, _
                               Optional ByVal bodyEncoding As String = "ISO-2022-JP", _
                               Optional ByVal subjectEncoding As String = "ISO-2022-JP", _
                               Optional ByVal deliveryNotificationOptions As Global.System.Net.Mail.DeliveryNotificationOptions = Global.System.Net.Mail.DeliveryNotificationOptions.None, _
                               Optional ByVal priority As MailPriority = MailPriority.Normal, _
                               Optional ByVal ccAddressList As IList(Of String) = Nothing, _
                               Optional ByVal bccAddressList As IList(Of String) = Nothing, _
                               Optional ByVal attachementFileNames As IList(Of String) = Nothing, _
                               Optional ByVal smtpPort As Integer = 25)

        ' toAddress becomes the only To entry. A Nothing address makes MailAddress throw in
        ' setAddressCollection.
        Dim toAddressList As New List(Of String)
        toAddressList.Add(toAddress)
        SendMail(smtpHostName, toAddressList, fromAddress, subject, body, useDefaultCredentials, smtpUserName, smtpPassword, isBodyHtml, bodyEncoding, _
                 subjectEncoding, deliveryNotificationOptions, priority, ccAddressList, bccAddressList, attachementFileNames, smtpPort)
    End Sub

    ''' <summary>
    ''' アドレスリストをアドレスコレクションに設定する
    ''' </summary>
    Private Shared Sub setAddressCollection(ByVal addressCollection As MailAddressCollection, ByVal addressList As IList(Of String))
        ' Each guard returns without changes, so Nothing or empty lists simply add nothing.
        If addressCollection Is Nothing Then
            Return
        End If
        If addressList Is Nothing Then
            Return
        End If
        If addressList.Count < 1 Then
            Return
        End If

        For i As Integer = 0 To addressList.Count - 1
            ' Addresses are parsed in list order. A malformed one throws and stops the loop,
            ' leaving the earlier ones in the collection.
            addressCollection.Add(New MailAddress(addressList(i)))
        Next
    End Sub

    ''' <summary>
    ''' 添付ファイル名リストを添付ファイルコレクションに設定する
    ''' </summary>
    Private Shared Sub setAttachmentCollection(ByVal attachementCollection As AttachmentCollection, ByVal attachementFileNames As IList(Of String))
        If attachementCollection Is Nothing Then
            Return
        End If
        If attachementFileNames Is Nothing Then
            Return
        End If
        If attachementFileNames.Count < 1 Then
            Return
        End If

        For i As Integer = 0 To attachementFileNames.Count - 1
            ' Attachment opens the named file here. A missing or locked file throws before the
            ' mail is sent, and files already attached are released when the message is disposed.
            attachementCollection.Add(New Attachment(attachementFileNames(i)))
        Next
    End Sub

End Class
