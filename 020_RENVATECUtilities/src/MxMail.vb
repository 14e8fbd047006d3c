Imports System.Net.Mail
Imports System.IO
Imports Microsoft.Practices.EnterpriseLibrary.ExceptionHandling

Public Module MxMail
    ''' <summary>
    ''' Attach files with optional customize filename
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="attachments">Key = full file path; Value = custom filename</param>
    ''' <remarks>
    ''' If a file doesn't have a special filename, and due to filename duplication, 
    ''' additional suffix will be attached to the filename.
    ''' e.g. filename.pdf => filename_2.pdf
    ''' </remarks>
    Private Sub AddAttachments(message As System.Net.Mail.MailMessage, attachments As Dictionary(Of String, String))
        ' Only custom-named attachments are tracked in usedNames. A Nothing value attaches under
        ' the file's own name, which can still clash with another attachment.
        Dim usedNames As List(Of String)
        If attachments IsNot Nothing Then
            usedNames = New List(Of String)
            For Each keyFilePath In attachments.Keys
                If attachments(keyFilePath) IsNot Nothing Then
                    ' The custom name's extension is discarded. The extension always comes from
                    ' the file path.
                    Dim attachmentName As String = IO.Path.GetFileNameWithoutExtension(General.EliminateInvalidCharForFileName(attachments(keyFilePath), "_"))
                    Dim fullAttachmentFileName As String = attachmentName + IO.Path.GetExtension(keyFilePath)
                    Dim indexAttachment As Integer = 1
                    ' The check is case-sensitive. A custom name report repeated on three .pdf
                    ' files gives report.pdf, then report_1.pdf, then report_2.pdf.
                    Do While usedNames.Contains(fullAttachmentFileName)
                        fullAttachmentFileName = String.Format("{0}_{1}{2}", attachmentName, indexAttachment, IO.Path.GetExtension(keyFilePath))
                        indexAttachment += 1
                    Loop
                    usedNames.Add(fullAttachmentFileName)
                    Dim fileInfo As New System.Net.Mime.ContentType
                    fileInfo.Name = fullAttachmentFileName
                    message.Attachments.Add(New System.Net.Mail.Attachment(keyFilePath, fileInfo))
                Else
                    message.Attachments.Add(New System.Net.Mail.Attachment(keyFilePath))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' send email with multiple attachment and each one can be specified a name in the recipient side.
    ''' </summary>
    ''' <param name="messageBody"></param>
    ''' <param name="messageSubject"></param>
    ''' <param name="messageSender"></param>
    ''' <param name="messageRecipients"></param>
    ''' <param name="messageCCs"></param>
    ''' <param name="messageBCCs"></param>
    ''' <param name="fileAttachments">Comma separated list of file names with paths</param>
    ''' <param name="isBodyHTML"></param>
    ''' <param name="smtpServer"></param>
    ''' <remarks>
    ''' This is a legacy method with different parameter types of fileAttachments.  the fileAttachments is a simple comma separate string list of file name with paths,
    ''' instead of Dictionary(Of String,String), to retain the caller of this method, this method is invented for it.
    ''' </remarks>
    Public Sub SendEmailMessage(messageBody As String, _
               messageSubject As String, _
               messageSender As String, _
               messageRecipients As String, _
               messageCCs As String, _
               messageBCCs As String, _
               fileAttachments As String, _
        Optional isBodyHTML As Boolean = False, _
        Optional smtpServer As String = "localhost", _
        Optional customFilename As String = Nothing)
        ' Entries split on commas are not trimmed, so a space after a comma stays part of the
        ' path. A repeated path is attached only once.
        Dim attachsCollection As New Dictionary(Of String, String)
        If Not String.IsNullOrEmpty(fileAttachments) Then
            For Each keyFileName In fileAttachments.Split(CChar(","))
                If Not attachsCollection.ContainsKey(keyFileName) Then
                    ' customFilename applies only when the list holds exactly one entry. Otherwise
                    ' every file keeps its own name.
                    If fileAttachments.Split(CChar(",")).Length = 1 AndAlso Not String.IsNullOrEmpty(customFilename) Then
                        attachsCollection.Add(keyFileName, customFilename)
                    Else
                        attachsCollection.Add(keyFileName, Nothing)
                    End If
                End If
            Next
        End If
        SendEmailMessageEx(messageBody, messageSubject, messageSender, messageRecipients, messageCCs, messageBCCs, attachsCollection, isBodyHTML, smtpServer)
    End Sub
    Public Sub SendEmailMessageEx(messageBody As String, _
         messageSubject As String, _
         messageSender As String, _
         messageRecipients As String, _
         messageCCs As String, _
         messageBCCs As String, _
         attachments As Dictionary(Of String, String), _
  Optional isBodyHTML As Boolean = False, _
  Optional smtpServer As String = "localhost")
        Using smtpClient As New SmtpClient(smtpServer)
        ' Disposing the message also disposes its attachments, which releases the file handles
        ' after sending.
        Using message = New System.Net.Mail.MailMessage
            With message
                If String.IsNullOrEmpty(messageSender) Then
                    messageSender = "DoNotReply@mailer.example"
                End If
                .From = New System.Net.Mail.MailAddress(messageSender)
                AddRecipients(.To, messageRecipients)
                AddRecipients(.CC, messageCCs)
                AddRecipients(.Bcc, messageBCCs)
                .Subject = messageSubject
                .Body = messageBody
                .IsBodyHtml = isBodyHTML
            End With

            AddAttachments(message, attachments)

            Try
                smtpClient.Send(message)
            Catch ex As Exception
                ' The Service Policy decides whether the failure is rethrown as MxMailException.
                ' When it returns False, the failure is swallowed and the caller sees success.
                If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                    Throw New MxMailException("Could not send from server: " & smtpClient.Host, ex)
                End If
            End Try
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' Send the email with the specified MailMessage instance
    ''' </summary>
    ''' <param name="message"></param>
    ''' <param name="smtpServer"></param>
    ''' <remarks></remarks>
    Public Sub SendEmailMessage(message As MailMessage, smtpServer As String)
        ' The message is not disposed here, so the caller keeps ownership of it and its
        ' attachments.
        Using smtpClient = New SmtpClient(smtpServer)
        With message
            If message.From Is Nothing OrElse String.IsNullOrEmpty(message.From.ToString) Then
                message.From = New MailAddress("DoNotReply@mailer.example")
            End If
        End With
        Try
            smtpClient.Send(message)
        Catch ex As Exception
            If ExceptionPolicy.HandleException(ex, "Service Policy") Then
                Throw New MxMailException("Could not send from server: " & smtpClient.Host, ex)
            End If
        End Try
        End Using

    End Sub
    Public Sub SendEmailMessage(message As MailMessage)
        SendEmailMessage(message, "localhost")
    End Sub
    Private Sub AddRecipients(mailAddressCollection As MailAddressCollection, Recipients As String)
        If Not String.IsNullOrEmpty(Recipients) Then
            For Each aRecipient As String In Recipients.Split(CChar(","))
                ' Entries without an @ are dropped silently. The rest are trimmed and parsed by
                ' MailAddressCollection, which throws on a malformed address.
                If aRecipient.Trim <> String.Empty AndAlso aRecipient.Contains("@") Then
                    mailAddressCollection.Add(aRecipient.Trim())
                End If
            Next
        End If
    End Sub

End Module
