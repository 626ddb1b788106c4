Imports System.Web.Mail

''' <summary>
''' EmailCust copies these five settings into a MailMessage, so every property must be set before it
''' is called.
''' </summary>
Public Class Emailer
    Private mTo As String
    Private mFrom As String
    Private mSubject As String
    Private mBodyFormat As System.Web.Mail.MailFormat
    Private mSmtpServer As String

    Public Property MailTo() As String
        Get
            Return Me.mTo
        End Get
        Set(ByVal Value As String)
            Me.mTo = Value
        End Set
    End Property
    Public Property From() As String
        Get
            Return Me.mFrom
        End Get
        Set(ByVal Value As String)
            Me.mFrom = Value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return Me.mSubject
        End Get
        Set(ByVal Value As String)
            Me.mSubject = Value
        End Set
    End Property

    Public Property BodyFormat() As System.Web.Mail.MailFormat
        Get
            Return Me.mBodyFormat
        End Get
        Set(ByVal Value As System.Web.Mail.MailFormat)
            Me.mBodyFormat = Value
        End Set
    End Property

    Public Property SmtpServer() As String
        Get
            Return Me.mSmtpServer
        End Get
        Set(ByVal Value As String)
            Me.mSmtpServer = Value
        End Set
    End Property

    ''' <summary>
    ''' Sends one message built from the properties plus msgBody; the Email argument is never read.
    ''' It returns True only when SmtpMail.Send raised nothing. On both paths the open form named
    ''' Email_Form is closed, but only after the user dismisses the message box.
    ''' </summary>
    Public Function EmailCust(ByVal Email As String, ByVal msgBody As String) As Boolean
        Dim myMail As New MailMessage
        ' True here means the mail was sent; the function returns it unchanged.
        Dim sent As Boolean = True
        Dim strerror As String

        myMail.To = MailTo
        myMail.From = From
        myMail.Subject = Subject
        myMail.BodyFormat = BodyFormat
        myMail.Body = msgBody

        ' SmtpMail.SmtpServer is shared, so this setting applies to every later send in the
        ' process.
        SmtpMail.SmtpServer = SmtpServer
        Try
            SmtpMail.Send(myMail)
        Catch ex As Exception
            sent = False
            ' GetBaseException walks to the innermost exception, so the message box shows the root
            ' cause instead of the outer wrapper's text.
            strerror = ex.GetBaseException().Message
            MsgBox(strerror)
            ' Application.OpenForms finds the form by its Name, which Email_Form's
            ' InitializeComponent sets to "Email_Form"; renaming that form breaks this lookup.
            Application.OpenForms("Email_Form").Close()
            ' Closes file number 1, the handle the listing writers print to, so a failed send
            ' leaves it released.
            FileClose(1)
        Finally
            myMail = Nothing
            ' Finally also runs after the Catch, so this flag keeps the success message from
            ' showing after an error.
            If sent = True Then
                Dim mmsgbox As MsgBoxResult
                mmsgbox = MsgBox("Email sent successfully!")
                If mmsgbox = MsgBoxResult.Ok Then
                    Application.OpenForms("Email_Form").Close()

                End If
            End If
        End Try
        Return sent
    End Function

End Class
