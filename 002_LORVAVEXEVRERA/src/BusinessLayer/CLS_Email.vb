' Sends e-mail over SMTP with System.Net.Mail, and also has helpers that send through the local
' Outlook application, open a mailto link and check address syntax. The many SendEmailMessage
' overloads take one recipient, an array or a list, and check that the required text arguments are
' present. They filter list recipients through IsValidEmailAddress and attachment paths through
' File.Exists, then pass arrays to one of two workers: one sends a separate message to each
' recipient, the other sends one message with all recipients and a CC list. A third path takes a
' CLS_EmailSenderInfo, checks it with IsValidForSend, and is what SendEmailBySendGrid fills in and
' calls. SendNotificationEmail builds an iCalendar meeting request and adds it as a text/calendar
' alternate view. Failures reach callers only as exceptions, and the returned Integer is left at
' 0.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports LORVAVEX.EVRERA.EntityObjects

Namespace BusinessLayer
''' <summary>
''' Everything here is shared except SendEmailMessage(CLS_EmailSenderInfo) and IsValidForSend, which
''' need an instance; SendEmailBySendGrid creates one for that purpose.
''' </summary>
Public Class CLS_Email

#Region "Public Properties"
    ''' <summary>
    ''' These are process-wide connection defaults kept in public shared fields: the Gmail SMTP host
    ''' and port 587, the submission port on which SmtpClient upgrades to TLS with STARTTLS when
    ''' EnableSsl is on.
    ''' </summary>
    Public Shared LorvavexSmtpServer As String = "smtp.gmail.com"
    Public Shared LorvavexSmtpPort As Integer = 587
    ''' <summary>
    ''' Login and password are computed once, when the class's shared fields are initialized, by
    ''' CLS_Encryption.AES256_Decrypt. An exception thrown there surfaces as a
    ''' TypeInitializationException the first time CLS_Email is used.
    ''' </summary>
    Public Shared LorvavexSmtpLogin As String = CLS_Encryption.AES256_Decrypt("")
    Public Shared LorvavexSmtpPass As String = CLS_Encryption.AES256_Decrypt("")

#End Region

    ''' <summary>
    ''' Sends one message to a single recipient that carries both the plain body and an iCalendar
    ''' meeting request, so calendar-aware clients show it as an invitation. There is no Try block,
    ''' so address, connection and authentication errors reach the caller unchanged. The credentials
    ''' are always applied, even when login or password is empty.
    ''' </summary>
    Public Shared Function SendNotificationEmail(ByVal SMTPServer As String, ByVal SMTPort As Integer, ByVal SMTP_Login As String, ByVal SMT_Pass As String, ByVal EnableSSL As Boolean,
                                                ByVal SrtFrom As String, ByVal srTo As String, ByVal displayNameFrom As String, ByVal srtSubjet As String, ByVal srtMessage As String,
                                                ByVal StartDate As Date, ByVal EndDate As Date, ByVal Location As String) As Integer

        ' nOK is never assigned, so the function returns 0 whenever it returns at all.
        Dim nOK As Integer

        Dim loginInfo = New System.Net.NetworkCredential(SMTP_Login, SMT_Pass)

        Dim sendClient = New System.Net.Mail.SmtpClient(SMTPServer)

        ' SmtpClient supports only explicit TLS (STARTTLS), not the implicit TLS expected on port
        ' 465. So with SSL on, a port of 465 is not applied and the client keeps its default port,
        ' while any other port, such as 587, is used as given. Without SSL the port is always
        ' applied.
        If (EnableSSL) Then
            If (SMTPort <> 465) Then
                sendClient.Port = SMTPort
            End If
        Else
            sendClient.Port = SMTPort
        End If

        sendClient.Credentials = loginInfo
        sendClient.EnableSsl = EnableSSL

        ' The plain Body is what clients without calendar support show; the calendar text is added
        ' later as an alternate view of the same message.
        Dim maillMSG As New System.Net.Mail.MailMessage()
        maillMSG.From = New System.Net.Mail.MailAddress(SrtFrom, displayNameFrom)
        ' MailAddress throws FormatException here when srTo is not a well-formed address, before
        ' any calendar text is built.
        maillMSG.To.Add(New System.Net.Mail.MailAddress(srTo))
        maillMSG.Subject = srtSubjet
        maillMSG.Body = srtMessage

        ' See also: http://www.codeproject.com/KB/dotnet/MailCalendar.aspx and http://www.ietf.org/rfc/rfc2445.txt
        Dim meetingDetails As New System.Text.StringBuilder
        ' The VCALENDAR block is built line by line. AppendLine ends each line with the
        ' environment newline, which is CRLF on Windows and matches the line ending iCalendar
        ' requires.
        meetingDetails.AppendLine("BEGIN:VCALENDAR")
        meetingDetails.AppendLine("PRODID:-//SampleVendor")
        meetingDetails.AppendLine("VERSION:2.0")
        ' METHOD:REQUEST matches the method parameter put on the content type below; together they
        ' mark the part as an invitation that expects a reply rather than a plain published event.
        meetingDetails.AppendLine("METHOD:REQUEST")
        meetingDetails.AppendLine("BEGIN:VEVENT")
        ' T and Z are literal characters in this format, and ToUniversalTime converts first. For
        ' example, a local 09:30:00 in a zone five hours behind UTC is written with the time part
        ' T143000Z.
        meetingDetails.AppendLine(String.Format("DTSTART:{0:yyyyMMddTHHmmssZ}", StartDate.ToUniversalTime))
        meetingDetails.AppendLine(String.Format("DTSTAMP:{0:yyyyMMddTHHmmssZ}", DateTime.SpecifyKind(Now, DateTimeKind.Utc)))
        meetingDetails.AppendLine(String.Format("DTEND:{0:yyyyMMddTHHmmssZ}", EndDate.ToUniversalTime))
        meetingDetails.AppendLine(String.Format("LOCATION: {0}", Location))
        ' A new GUID on each call makes every send a separate event in the recipient's calendar;
        ' sending again for the same meeting does not update an earlier entry.
        meetingDetails.AppendLine(String.Format("UID:{0}", Guid.NewGuid.ToString))
        ' A line break inside a value is written as "\n" (RFC 2445, 4.3.11), so a message of several lines stays one property.
        Dim descripcion As String = srtMessage.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, "\n")
        meetingDetails.AppendLine(String.Format("DESCRIPTION:{0}", descripcion))
        ' X-ALT-DESC repeats the escaped description with an HTML media type, for clients that
        ' read that extension property.
        meetingDetails.AppendLine(String.Format("X-ALT-DESC;FMTTYPE=text/html:{0}", descripcion))
        ' SUMMARY reuses the mail subject, so the calendar entry and the message carry the same
        ' title.
        meetingDetails.AppendLine(String.Format("SUMMARY:{0}", maillMSG.Subject))
        meetingDetails.AppendLine(String.Format("ORGANIZER:MAILTO:{0}", SrtFrom))
        meetingDetails.AppendLine(String.Format("ATTENDEE;CN ="))
        ' The attendee is read back from the MailAddress built from srTo above; RSVP=TRUE asks the
        ' receiving client to send a reply.
        meetingDetails.AppendLine(String.Format("ATTENDEE;CN=""{0}"";RSVP=TRUE:mailto:{1}", maillMSG.To(0).DisplayName, maillMSG.To(0).Address))

        ' adding reminder
        meetingDetails.AppendLine("BEGIN:VALARM")
        ' The alarm fires 15 minutes before DTSTART; the leading minus in the ISO 8601 duration
        ' means before the start.
        meetingDetails.AppendLine("TRIGGER:-PT15M")
        meetingDetails.AppendLine("ACTION:DISPLAY")
        meetingDetails.AppendLine("DESCRIPTION:Reminder")
        meetingDetails.AppendLine("END:VALARM")
        meetingDetails.AppendLine("END:VEVENT")
        meetingDetails.AppendLine("END:VCALENDAR")

        ' The method=REQUEST parameter repeats the iCalendar METHOD on the MIME part. The body and
        ' this view go out as alternatives of one multipart message.
        Dim textContetType As New Net.Mime.ContentType("text/calendar")
        textContetType.Parameters.Add("method", "REQUEST")
        Dim calendarView As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(meetingDetails.ToString, textContetType)
        maillMSG.AlternateViews.Add(calendarView)

        ' Send is synchronous: it blocks until the server accepts the message or an exception is
        ' thrown.
        sendClient.Send(maillMSG)

        Return nOK
    End Function

    ''' <summary>
    ''' Send and Email Message using the GMail
    ''' </summary>
    ''' <param name="SMTPServer"></param>
    ''' <param name="SMTPPort"></param>
    ''' <param name="SMTP_Login"></param>
    ''' <param name="SMTP_Pass"></param>
    ''' <param name="strFrom"></param>
    ''' <param name="displayNameFrom"></param>
    ''' <param name="strTo"></param>
    ''' <param name="strSubject"></param>
    ''' <param name="strMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String) As Integer
        ' This single-recipient form checks every text argument except login and password. It
        ' wraps strTo in a one-element array and hands off to the per-recipient worker with normal
        ' priority, an HTML body, no attachments and SSL off. nOK is never assigned, so the result
        ' is 0.
        Dim nOK As Integer

        Try
            ' Login and password are not checked here. The worker sets credentials only when both
            ' are non-empty, so leaving either empty sends without authentication.
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                Not String.IsNullOrEmpty(strTo) AndAlso Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo As String()
                strsTo = {strTo}

                ' With a String() in seventh place and 13 arguments, overload resolution picks the
                ' worker that sends one message per recipient; Nothing is accepted there for the
                ' attachment array.
                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
            Else
                ' Any missing argument lands here. The exception is caught just below and thrown
                ' again, so the caller receives this message.
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    ''' <summary>
    ''' Send and Email Message using the GMail
    ''' </summary>
    ''' <param name="SMTPServer"></param>
    ''' <param name="SMTPPort"></param>
    ''' <param name="SMTP_Login"></param>
    ''' <param name="SMTP_Pass"></param>
    ''' <param name="strFrom"></param>
    ''' <param name="displayNameFrom"></param>
    ''' <param name="strsTo"></param>
    ''' <param name="strSubject"></param>
    ''' <param name="strMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal strsTo As String(), ByVal strSubject As String, ByVal strMessage As String) As Integer
        ' The checks match the single-address form, but here the array must be non-Nothing and
        ' non-empty. Its entries are passed on unfiltered: an empty entry is skipped by the
        ' worker, and a malformed one fails there.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                strsTo IsNot Nothing AndAlso strsTo.Length > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String) As Integer
        ' In this list form, only entries that are non-empty and pass IsValidEmailAddress are
        ' kept, trimmed, so invalid addresses are dropped without an error.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso ToList.Count > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                ' strsTo(-1) declares an array with upper bound -1, which means zero elements, and
                ' the loop grows it by one slot per accepted address. If no entry survives, the
                ' worker receives an empty array and sends nothing, still without an exception.
                Dim strsTo(-1) As String

                For Each _Temp In ToList
                    If (Not String.IsNullOrEmpty(_Temp) AndAlso IsValidEmailAddress(_Temp)) Then
                        Array.Resize(strsTo, strsTo.Length + 1)
                        strsTo(strsTo.Length - 1) = _Temp.Trim
                    End If
                Next

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, False, True, Nothing, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    ''' <summary>
    ''' Send and Email Message using the GMail
    ''' </summary>
    ''' <param name="SMTPServer"></param>
    ''' <param name="SMTPPort"></param>
    ''' <param name="SMTP_Login"></param>
    ''' <param name="SMTP_Pass"></param>
    ''' <param name="strFrom"></param>
    ''' <param name="displayNameFrom"></param>
    ''' <param name="strTo"></param>
    ''' <param name="strSubject"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="HighPriority"></param>
    ''' <param name="UseHTML"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
        ' This single-recipient form takes caller-chosen priority and HTML flags; otherwise it
        ' behaves like the shorter form, with no attachments and SSL off.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                Not String.IsNullOrEmpty(strTo) AndAlso Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo As String()
                strsTo = {strTo}

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal strsTo As String(), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
        ' This array form takes priority and HTML flags; the entries go to the worker unfiltered.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                strsTo IsNot Nothing AndAlso strsTo.Length > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                           ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean) As Integer
        ' This list form takes priority and HTML flags; recipients are filtered exactly as in the
        ' shorter list form.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso ToList.Count > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo(-1) As String

                For Each _Temp In ToList
                    If (Not String.IsNullOrEmpty(_Temp) AndAlso IsValidEmailAddress(_Temp)) Then
                        Array.Resize(strsTo, strsTo.Length + 1)
                        strsTo(strsTo.Length - 1) = _Temp.Trim
                    End If
                Next

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, Nothing, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String)) As Integer
        ' Adds attachments to the single-recipient form. Paths that are empty or name no existing
        ' file are dropped before the worker, where the Attachment constructor would throw on
        ' them.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
               Not String.IsNullOrEmpty(strTo) AndAlso Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then
                Dim strsTo As String()
                strsTo = {strTo}

                ' New String(-1) {} is an empty array, so both a Nothing list and an empty list
                ' send with no attachments.
                Dim _Files As String() = New String(-1) {}

                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                    For Each _fileTemp In AttachFileList
                        If (Not String.IsNullOrEmpty(_fileTemp) AndAlso System.IO.File.Exists(_fileTemp)) Then
                            ' ReDim Preserve, with the current Length as the new upper bound,
                            ' grows the array by one and keeps its contents. For example, 0
                            ' elements (upper bound -1) become 1 element (upper bound 0), and the
                            ' new last slot receives the path.
                            ReDim Preserve _Files(_Files.Length)
                            _Files(_Files.Length - 1) = _fileTemp
                        End If
                    Next
                End If

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, _Files, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String)) As Integer
        ' This form takes list recipients and list attachments, both filtered as in the forms
        ' above; SSL stays off.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso ToList.Count > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo(-1) As String

                For Each _Temp In ToList
                    If (Not String.IsNullOrEmpty(_Temp) AndAlso IsValidEmailAddress(_Temp)) Then
                        Array.Resize(strsTo, strsTo.Length + 1)
                        strsTo(strsTo.Length - 1) = _Temp.Trim
                    End If
                Next

                Dim _Files As String() = New String(-1) {}

                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                    For Each _fileTemp In AttachFileList
                        If (Not String.IsNullOrEmpty(_fileTemp) AndAlso System.IO.File.Exists(_fileTemp)) Then
                            ReDim Preserve _Files(_Files.Length)
                            _Files(_Files.Length - 1) = _fileTemp
                        End If
                    Next
                End If

                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, _Files, False)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                           ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String), ByVal EnableSSL As Boolean) As Integer
        ' This is the fullest list form without CC: the caller's EnableSSL is passed through
        ' instead of False.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso ToList.Count > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo(-1) As String

                For Each _Temp In ToList
                    If (Not String.IsNullOrEmpty(_Temp) AndAlso IsValidEmailAddress(_Temp)) Then
                        Array.Resize(strsTo, strsTo.Length + 1)
                        strsTo(strsTo.Length - 1) = _Temp.Trim
                    End If
                Next

                Dim _Files As String() = New String(-1) {}

                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                    For Each _fileTemp In AttachFileList
                        If (Not String.IsNullOrEmpty(_fileTemp) AndAlso System.IO.File.Exists(_fileTemp)) Then
                            ReDim Preserve _Files(_Files.Length)
                            _Files(_Files.Length - 1) = _fileTemp
                        End If
                    Next
                End If

                ' There are 13 arguments and a String() recipient array, so this call goes to the
                ' per-recipient worker.
                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, _Files, EnableSSL)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    ''' <summary>
    ''' Send and Email Message using the GMail
    ''' </summary>
    ''' <param name="SmtpServer"></param>
    ''' <param name="SmtpPort"></param>
    ''' <param name="SmtpLogin"></param>
    ''' <param name="SmtpPass"></param>
    ''' <param name="strFrom"></param>
    ''' <param name="displayNameFrom"></param>
    ''' <param name="strTo"></param>
    ''' <param name="strSubject"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="HighPriority"></param>
    ''' <param name="UseHTML"></param>
    ''' <param name="AttachFileList"></param>
    ''' <param name="EnableSSL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendEmailMessage(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String,
                                            ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String(), ByVal strSubject As String,
                                            ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As String(), ByVal EnableSSL As Boolean) As Integer
        ' In this per-recipient worker, every non-empty entry of strTo gets its own MailMessage
        ' and its own SmtpClient, so recipients do not see one another and each send is a separate
        ' SMTP session. Server and port are checked first. Sender, display name, subject and body
        ' are trimmed but not checked, so a Nothing among them raises inside the loop and is
        ' recorded as each recipient's failure.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SmtpServer)) Then
                If (SmtpPort > 0) Then
                    ' A recipient that fails does not stop the others; the last failure is thrown once all were tried.
                    Dim fallo As Exception = Nothing
                    ' The entries are gone through in order; an empty array finishes without
                    ' sending anything and without an exception.
                    For Each strT In strTo
                        Try
                            If (Not String.IsNullOrEmpty(strT)) Then
                                Dim _mailMessage As New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(strFrom.Trim, displayNameFrom.Trim), New System.Net.Mail.MailAddress(strT.Trim))
                                ' Encoding.Default is the machine's active ANSI code page on .NET
                                ' Framework, so how non-ASCII text in the body is encoded depends
                                ' on the sending machine.
                                _mailMessage.BodyEncoding = System.Text.Encoding.Default
                                _mailMessage.Subject = strSubject.Trim
                                _mailMessage.Body = strMessage.Trim & vbNewLine
                                If (HighPriority) Then
                                    _mailMessage.Priority = System.Net.Mail.MailPriority.High
                                End If
                                _mailMessage.IsBodyHtml = UseHTML

                                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Length > 0) Then
                                    ' Attachments are opened again for every recipient, so each
                                    ' message holds its own file streams.
                                    For Each strAtt As String In AttachFileList
                                        If (strAtt IsNot Nothing AndAlso strAtt <> "") Then
                                            ' The Attachment constructor opens the file by path. A
                                            ' missing or locked file throws, which counts as a
                                            ' failure for this recipient only.
                                            Dim _Attachment As New System.Net.Mail.Attachment(strAtt)
                                            _mailMessage.Attachments.Add(_Attachment)
                                        End If
                                    Next
                                End If

                                Dim _smtp As New System.Net.Mail.SmtpClient()
                                _smtp.Host = SmtpServer

                                ' The same port rule applies as in SendNotificationEmail: with SSL
                                ' on, 465 is not applied and the client default stays.
                                If (EnableSSL) Then
                                    If (SmtpPort <> 465) Then
                                        _smtp.Port = SmtpPort
                                    End If
                                Else
                                    _smtp.Port = SmtpPort
                                End If


                                _smtp.EnableSsl = EnableSSL

                                ' Credentials are set only when both login and password are
                                ' non-empty; otherwise the client sends without authentication.
                                If (Not String.IsNullOrEmpty(SmtpLogin) AndAlso Not String.IsNullOrEmpty(SmtpPass)) Then
                                    Dim _smtpCredentials As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                                    _smtp.Credentials = _smtpCredentials
                                End If

                                _smtp.Send(_mailMessage)
                                ' Disposing the attachments and the message releases the file
                                ' streams opened above, so the files can be moved or deleted
                                ' afterwards. These lines run only after Send has returned.
                                _mailMessage.Attachments.Dispose()
                                _mailMessage.Dispose()


                            End If
                        Catch ex As Exception
                            ' Only the latest exception is kept. For example, with three
                            ' recipients where the first and third fail, the second is still sent
                            ' and the caller sees the third's error.
                            fallo = ex
                        End Try
                    Next
                    If fallo IsNot Nothing Then Throw fallo
                Else
                    ' A port of 0 or below is rejected before any message is built.
                    Throw New Exception(String.Format("No se ha especificado Puerto de SMTP ({0}).", SmtpPort.ToString))
                End If
            Else
                Throw New Exception("No recibí el SmtpServer.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return nOK
    End Function

    Public Shared Function SendEmailMessage(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal SMTP_Login As String, ByVal SMTP_Pass As String, ByVal strFrom As String,
                                            ByVal displayNameFrom As String, ByVal ToList As List(Of String), ByVal strSubject As String, ByVal strMessage As String, ByVal HighPriority As Boolean,
                                            ByVal UseHTML As Boolean, ByVal AttachFileList As List(Of String), ByVal EnableSSL As Boolean, ByVal ToListCC As List(Of String)) As Integer
        ' This list form adds a CC list. To and CC entries are filtered through
        ' IsValidEmailAddress and trimmed, and existing attachment paths are kept. Everything then
        ' goes to the single-message worker, so every recipient sees the whole To and CC lists.
        ' ToListCC must not be Nothing.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SMTPServer) AndAlso Not String.IsNullOrEmpty(strFrom) AndAlso Not String.IsNullOrEmpty(displayNameFrom) AndAlso
                ToList IsNot Nothing AndAlso ToList.Count > 0 AndAlso ToListCC IsNot Nothing AndAlso ToList.Count > 0 AndAlso
                 Not String.IsNullOrEmpty(strMessage) AndAlso Not String.IsNullOrEmpty(strSubject)) Then

                Dim strsTo(-1) As String
                For Each _Temp In ToList
                    If (Not String.IsNullOrEmpty(_Temp) AndAlso IsValidEmailAddress(_Temp)) Then
                        Array.Resize(strsTo, strsTo.Length + 1)
                        strsTo(strsTo.Length - 1) = _Temp.Trim
                    End If
                Next

                Dim strsToCC(-1) As String
                For Each _TempCC In ToListCC
                    If (Not String.IsNullOrEmpty(_TempCC) AndAlso IsValidEmailAddress(_TempCC)) Then
                        Array.Resize(strsToCC, strsToCC.Length + 1)
                        strsToCC(strsToCC.Length - 1) = _TempCC.Trim
                    End If
                Next

                Dim _Files As String() = New String(-1) {}

                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                    For Each _fileTemp In AttachFileList
                        If (Not String.IsNullOrEmpty(_fileTemp) AndAlso System.IO.File.Exists(_fileTemp)) Then
                            ReDim Preserve _Files(_Files.Length)
                            _Files(_Files.Length - 1) = _fileTemp
                        End If
                    Next
                End If

                ' The fourteenth argument, strsToCC, selects the single-message worker that adds
                ' CC recipients.
                CLS_Email.SendEmailMessage(SMTPServer, SMTPPort, SMTP_Login, SMTP_Pass, strFrom,
                                displayNameFrom, strsTo, strSubject, strMessage, HighPriority, UseHTML, _Files, EnableSSL, strsToCC)
            Else
                Throw New Exception("SendEmailMessage: No recibí los parámetros completos.")
            End If
        Catch ex As Exception
            Throw ex
        End Try


        Return nOK
    End Function

    ''' <summary>
    ''' Send and Email Message using the GMail
    ''' </summary>
    ''' <param name="SmtpServer"></param>
    ''' <param name="SmtpPort"></param>
    ''' <param name="SmtpLogin"></param>
    ''' <param name="SmtpPass"></param>
    ''' <param name="strFrom"></param>
    ''' <param name="displayNameFrom"></param>
    ''' <param name="strTo"></param>
    ''' <param name="strSubject"></param>
    ''' <param name="strMessage"></param>
    ''' <param name="HighPriority"></param>
    ''' <param name="UseHTML"></param>
    ''' <param name="AttachFileList"></param>
    ''' <param name="EnableSSL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SendEmailMessage(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String,
                                           ByVal strFrom As String, ByVal displayNameFrom As String, ByVal strTo As String(), ByVal strSubject As String,
                                           ByVal strMessage As String, ByVal HighPriority As Boolean, ByVal UseHTML As Boolean, ByVal AttachFileList As String(),
                                           ByVal EnableSSL As Boolean, ByVal strToCC As String()) As Integer
        ' This single-message worker builds one MailMessage addressed to every entry of strTo plus
        ' the CC entries, and sends it through one SmtpClient. Unlike the per-recipient worker,
        ' one bad address stops the whole send before any message goes out.
        Dim nOK As Integer

        Try
            If (Not String.IsNullOrEmpty(SmtpServer)) Then
                If (SmtpPort > 0) Then
                    ' The first address is the one given to the constructor. If that first entry
                    ' is empty, nothing is built or sent and the method returns normally.
                    If (Not String.IsNullOrEmpty(strTo(0))) Then
                        Dim _mailMessage As New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(strFrom.Trim, displayNameFrom.Trim), New System.Net.Mail.MailAddress(strTo(0).Trim))
                        For Each strT In strTo.Skip(1)
                            _mailMessage.To.Add(New System.Net.Mail.MailAddress(strT.Trim))
                        Next
                        ' CC entries are used as given, without Trim; a malformed one makes
                        ' MailAddress throw FormatException before anything is sent.
                        For Each _TempCC In strToCC

                            Dim _addressCC As New System.Net.Mail.MailAddress(_TempCC)

                            _mailMessage.CC.Add(_addressCC)
                        Next
                        _mailMessage.BodyEncoding = System.Text.Encoding.Default
                        _mailMessage.Subject = strSubject.Trim
                        _mailMessage.Body = strMessage.Trim & vbNewLine
                        If (HighPriority) Then
                            _mailMessage.Priority = System.Net.Mail.MailPriority.High
                        End If
                        _mailMessage.IsBodyHtml = UseHTML

                        If (AttachFileList IsNot Nothing AndAlso AttachFileList.Length > 0) Then
                            For Each strAtt As String In AttachFileList
                                If (strAtt IsNot Nothing AndAlso strAtt <> "") Then
                                    Dim _Attachment As New System.Net.Mail.Attachment(strAtt)
                                    _mailMessage.Attachments.Add(_Attachment)
                                End If
                            Next
                        End If

                        Dim _smtp As New System.Net.Mail.SmtpClient()
                        _smtp.Host = SmtpServer


                        ' The same port rule applies: with SSL on, 465 is not applied.
                        If (EnableSSL) Then
                            If (SmtpPort <> 465) Then
                                _smtp.Port = SmtpPort
                            End If
                        Else
                            _smtp.Port = SmtpPort
                        End If

                        _smtp.EnableSsl = EnableSSL

                        If (Not String.IsNullOrEmpty(SmtpLogin) AndAlso Not String.IsNullOrEmpty(SmtpPass)) Then
                            Dim _smtpCredentials As New System.Net.NetworkCredential(SmtpLogin, SmtpPass)
                            _smtp.Credentials = _smtpCredentials
                        End If

                        ' The attachments and the message are disposed only after Send returns,
                        ' which releases the files opened above.
                        _smtp.Send(_mailMessage)
                        _mailMessage.Attachments.Dispose()
                        _mailMessage.Dispose()
                    End If
                Else
                    Throw New Exception(String.Format("No se ha especificado Puerto de SMTP ({0}).", SmtpPort.ToString))
                End If
            Else
                Throw New Exception("No recibí el SmtpServer.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return nOK
    End Function

    ''' <summary>
    ''' This instance sender is driven by a CLS_EmailSenderInfo. IsValidForSend throws on the first
    ''' missing setting; after that, each address in ReceiverList gets its own message and
    ''' SmtpClient. There is no per-recipient Try, so the first failure stops the loop: addresses
    ''' before it have already been sent and later ones are not tried.
    ''' </summary>
    Public Function SendEmailMessage(ByVal EmailConfiguration As CLS_EmailSenderInfo) As Integer
        Dim nOK As Integer

        Try
            ' IsValidForSend either returns True or throws, so the body of this If runs whenever
            ' no exception was raised.
            If (IsValidForSend(EmailConfiguration)) Then
                With EmailConfiguration

                    For Each strTo In .ReceiverList
                        ' Using disposes the message, and with it its attachments, even when Send
                        ' throws, so the attachment files are released on every path.
                        Using _MailMessage As New System.Net.Mail.MailMessage(New System.Net.Mail.MailAddress(.Sender, .DisplayName), New System.Net.Mail.MailAddress(strTo))
                            _MailMessage.BodyEncoding = System.Text.Encoding.Default
                            _MailMessage.Subject = .Subject
                            _MailMessage.Body = .Body & vbNewLine
                            If (.HighPriority) Then
                                _MailMessage.Priority = System.Net.Mail.MailPriority.High
                            End If
                            _MailMessage.IsBodyHtml = .UseHtml

                            ' Attachment paths are not checked for existence here; a missing file
                            ' throws from the Attachment constructor and ends the whole send.
                            If (.AttachmentList IsNot Nothing AndAlso .AttachmentList.Count > 0) Then
                                For Each _Attached In .AttachmentList
                                    If (Not String.IsNullOrEmpty(_Attached)) Then
                                        _MailMessage.Attachments.Add(New System.Net.Mail.Attachment(_Attached))
                                    End If
                                Next
                            End If

                            Dim _smtp As New System.Net.Mail.SmtpClient()
                            _smtp.Host = .SmtpServer

                            ' The port rule is the same as in the other senders: with SSL on, port
                            ' 465 is not applied.
                            If (.EnableSSL) Then
                                If (.SmtpPort <> 465) Then
                                    _smtp.Port = .SmtpPort
                                End If
                            Else
                                _smtp.Port = .SmtpPort
                            End If

                            _smtp.EnableSsl = .EnableSSL

                            ' IsValidForSend does not require SmtpPassword. When the password is
                            ' empty, the login alone is ignored and the client connects without
                            ' credentials.
                            If (Not String.IsNullOrEmpty(.SmtpLogin) AndAlso Not String.IsNullOrEmpty(.SmtpPassword)) Then
                                Dim _smtpCredentials As New System.Net.NetworkCredential(.SmtpLogin, .SmtpPassword)
                                _smtp.Credentials = _smtpCredentials
                            End If

                            _smtp.Send(_MailMessage)
                            _MailMessage.Attachments.Dispose()
                        End Using
                    Next

                End With
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return nOK
    End Function

    ''' <summary>
    ''' Sends through the Outlook application on this machine using Office interop, so Outlook must
    ''' be installed and the message leaves from its profile; no SMTP server or credentials are
    ''' used. The body is always set as HTML.
    ''' </summary>
    Public Shared Function SendEmailByOutlook(ByVal sSubject As String, ByVal sBody As String, ByVal sTo As List(Of String), ByVal sCC As List(Of String), ByVal AttachFileList As List(Of String)) As Integer
        Dim nOK As Integer
        Try
            Dim oApp As New Microsoft.Office.Interop.Outlook.Application
            Dim oMsg As Microsoft.Office.Interop.Outlook._MailItem = oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
            oMsg.Subject = sSubject
            oMsg.HTMLBody = sBody
            If (sTo IsNot Nothing AndAlso sTo.Count > 0) Then
                For Each sTemp In sTo
                    If IsNothing(oMsg.To) Then
                        oMsg.To = sTemp
                    Else
                        oMsg.To = String.Format("{0};{1}", oMsg.To, sTemp)
                    End If
                Next
            End If
            If (sCC IsNot Nothing AndAlso sCC.Count > 0) Then
                For Each sTemp In sCC
                    If IsNothing(oMsg.CC) Then
                        oMsg.CC = sTemp
                    Else
                        oMsg.CC = String.Format("{0};{1}", oMsg.CC, sTemp)
                    End If
                Next
            End If


            If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                For Each _fileTemp In AttachFileList

                    ' Non-empty paths go to Outlook without an existence check.
                    If (_fileTemp IsNot Nothing AndAlso _fileTemp <> "") Then
                        ' Specify the source of the attachment (the full path of the file on your local disk)
                        Dim sSource As String = _fileTemp
                        ' Specify the name of the attachment as it will appear in the email
                        Dim sAttach As String = Path.GetFileNameWithoutExtension(_fileTemp)
                        ' Now attach to the message
                        If (_fileTemp <> "") Then
                            ' The body length is passed as the Position argument of
                            ' Attachments.Add, and the file name without extension as the display
                            ' name; the Type argument is left out with Missing.Value.
                            Dim nLen As Integer = Int(sBody.Length)
                            Dim oAttachs As Microsoft.Office.Interop.Outlook.Attachments = oMsg.Attachments
                            Dim oAttach As Microsoft.Office.Interop.Outlook.Attachment = oAttachs.Add(sSource, Missing.Value, nLen, sAttach)
                        End If

                    End If

                Next
            End If

            oMsg.Send()
        Catch ex As Exception
            ' Only the message text is kept: the caller receives a plain Exception without the
            ' original exception type or an inner exception.
            Throw New Exception(ex.Message)
        End Try

        Return nOK
    End Function
    'send grid
    Public Shared Function SendEmailBySendGrid(ByVal SmtpServer As String, ByVal SmtpPort As Integer, ByVal SmtpLogin As String, ByVal SmtpPass As String, ByVal sSubject As String, ByVal sBody As String, ByVal sFrom As String, ByVal sFromName As String, ByVal sTo As List(Of String), ByVal sCC As List(Of String), ByVal AttachFileList As List(Of String))
        ' Builds a CLS_EmailSenderInfo from the arguments and sends it through the instance
        ' SendEmailMessage, with HTML and SSL always on. CC addresses are merged into the same
        ' receiver list, so each gets its own copy addressed to it in To rather than appearing as
        ' CC.
        Try
            ' An instance is needed because SendEmailMessage(CLS_EmailSenderInfo) and
            ' IsValidForSend are instance members.
            Dim _Email As New CLS_Email
            Dim _EmailSenderInfo As New CLS_EmailSenderInfo
            With _EmailSenderInfo
                .SmtpServer = SmtpServer
                .SmtpPort = SmtpPort
                .SmtpLogin = SmtpLogin
                .SmtpPassword = SmtpPass
                .Sender = sFrom.Trim
                .Subject = sSubject
                .UseHtml = True
                ' The body gets one newline here and another in SendEmailMessage, so the sent body
                ' ends with two line breaks.
                .Body = sBody.Trim & vbNewLine
                .DisplayName = sFromName.Trim
                .EnableSSL = True

                Dim _Attached As New Specialized.StringCollection
                If (AttachFileList IsNot Nothing AndAlso AttachFileList.Count > 0) Then
                    For Each _fileTemp In AttachFileList
                        If (_fileTemp IsNot Nothing AndAlso _fileTemp <> "") Then
                            _Attached.Add(_fileTemp)
                        End If
                    Next
                End If
                .AttachmentList = _Attached

                Dim _ToList As New Specialized.StringCollection
                ' sTo must not be Nothing, while a Nothing sCC is replaced by an empty list.
                ' Entries are trimmed but not validated, so a malformed address fails only when
                ' MailAddress parses it at send time.
                For Each sTemp In sTo
                    _ToList.Add(sTemp.Trim)
                Next
                For Each sTemp In If(sCC, New List(Of String))
                    _ToList.Add(sTemp.Trim)
                Next
                .ReceiverList = _ToList


            End With
            _Email.SendEmailMessage(_EmailSenderInfo)


        Catch ex As Exception
            ' As in SendEmailByOutlook, only the message text survives the rethrow.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure throws with its own message, so the
    ''' function never returns False. For example, a configuration with a server, port 587, no login
    ''' and no receivers reports the missing login. Password, subject and body are not checked.
    ''' </summary>
    Public Function IsValidForSend(ByVal EmailConfiguration As CLS_EmailSenderInfo) As Boolean
        If (EmailConfiguration Is Nothing) Then
            Throw New Exception("No especificó la configuración de correo electrónico deseada.")
        End If
        With EmailConfiguration
            If (String.IsNullOrEmpty(.SmtpServer)) Then
                Throw New Exception("No especificó el nombre o ip del servidor smpt.")
            ElseIf (.SmtpPort <= 0) Then
                Throw New Exception("No especificó el puerto que utilizará para conectarse con el servidor smtp.")
            ElseIf (String.IsNullOrEmpty(.SmtpLogin)) Then
                Throw New Exception("No ha especificado el usuario con el cual se conectará al servidor smtp.")
            ElseIf (.ReceiverList Is Nothing OrElse .ReceiverList.Count <= 0) Then
                Throw New Exception("No ha especificado la lista de destinatarios del correo electrónico.")
            ElseIf (String.IsNullOrEmpty(.Sender)) Then
                Throw New Exception("No especificó la cuenta de donde se enviará el correo electrónico, es decir el emisor del correo.")
            End If

        End With

        Return True
    End Function

    ''' <summary>
    ''' Checks syntax only. The text may hold several addresses separated by semicolons; each is
    ''' trimmed and matched, and one failing piece makes the whole result False. Empty pieces are
    ''' skipped, so "" and ";" both return True.
    ''' </summary>
    Public Shared Function IsValidEmailAddress(ByVal EmailAddress As String) As Boolean
        Dim patternIsValidEmail As String = "^[a-zA-Z0-9_][\w\.-]*[a-zA-Z0-9_]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        ''to add support for multiple accounts
        Dim matchIsValidEmail As Match
        Try
            ' A Nothing argument throws NullReferenceException at Split, which the Catch writes to
            ' the console and throws again.
            Dim arrEmailAddress As String() = EmailAddress.Split(";")
            If (arrEmailAddress IsNot Nothing AndAlso arrEmailAddress.Length > 0) Then
                For Each _EmailAddress In arrEmailAddress
                    If (Not String.IsNullOrEmpty(_EmailAddress) AndAlso Not String.IsNullOrEmpty(_EmailAddress.Trim)) Then
                        matchIsValidEmail = System.Text.RegularExpressions.Regex.Match(_EmailAddress.Trim, patternIsValidEmail)
                        If Not matchIsValidEmail.Success Then
                            Return False
                        End If
                    End If

                Next
            End If

            Return True
        Catch ex As Exception
            Console.WriteLine("Email.IsValidEmailAddress: " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a mailto: URI and passes it to Funciones.OpenFileOrLink. A missing mailto: prefix is
    ''' added, compared case-insensitively on the first seven characters. Subject and body are then
    ''' appended as query parameters exactly as given, with no encoding.
    ''' </summary>
    Public Shared Function PerformMailTo(ByVal EmailAddress As String, Optional ByVal Subject As String = "", Optional ByVal Body As String = "") As Boolean
        Try
            Dim bResult As Boolean = True

            Dim strMailTo As String = EmailAddress
            If (LCase(Left(strMailTo, 7)) <> "mailto:") Then
                strMailTo = String.Format("mailto:{0}", strMailTo)
            End If
            If (Subject <> "") Then
                strMailTo = strMailTo & "?subject=" & Subject
            End If

            If (Body <> "") Then
                strMailTo = strMailTo & IIf(Subject = "", "?", "&")
                strMailTo = String.Format("{0}body={1}", strMailTo, Body)
            End If

            Funciones.OpenFileOrLink(strMailTo)

            ' bResult starts True and never changes, so a normal return is True and any failure
            ' arrives as an exception.
            Return bResult
        Catch ex As Exception
            Dim strError As String = String.Format("CLS_Email.PerformMailTo: {0}", ex.Message)
            Console.WriteLine(strError)
            ' The error text is prefixed with the method name, written to the console, and thrown
            ' as a new plain Exception.
            Throw New Exception(strError)
        End Try
    End Function
End Class
End Namespace
