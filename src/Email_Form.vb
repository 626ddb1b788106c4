Imports System.IO
Imports System.Web.Mail

''' <summary>
''' Mails the catalog listing that MenuItem15 has just written to c:\MP3 Catalogs\mp3list.txt,
''' through Emailer. EmailCust closes this form and shows its own messages.
''' </summary>
Public Class Email_Form
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextTo As System.Windows.Forms.TextBox
    Friend WithEvents TextFrom As System.Windows.Forms.TextBox
    Friend WithEvents TextSubject As System.Windows.Forms.TextBox
    Friend WithEvents TextServer As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSend As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextTo = New System.Windows.Forms.TextBox
        Me.TextFrom = New System.Windows.Forms.TextBox
        Me.TextSubject = New System.Windows.Forms.TextBox
        Me.TextServer = New System.Windows.Forms.TextBox
        Me.ButtonSend = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.Text = "To:"
        Me.TextTo.Location = New System.Drawing.Point(96, 12)
        Me.TextTo.Size = New System.Drawing.Size(236, 20)
        Me.TextTo.TabIndex = 0
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.Text = "From:"
        Me.TextFrom.Location = New System.Drawing.Point(96, 38)
        Me.TextFrom.Size = New System.Drawing.Size(236, 20)
        Me.TextFrom.TabIndex = 1
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.Text = "Subject:"
        Me.TextSubject.Location = New System.Drawing.Point(96, 64)
        Me.TextSubject.Size = New System.Drawing.Size(236, 20)
        Me.TextSubject.TabIndex = 2
        Me.TextSubject.Text = "MP3 catalog listing"
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.Text = "SMTP server:"
        Me.TextServer.Location = New System.Drawing.Point(96, 90)
        Me.TextServer.Size = New System.Drawing.Size(236, 20)
        Me.TextServer.TabIndex = 3
        Me.ButtonSend.Location = New System.Drawing.Point(176, 124)
        Me.ButtonSend.Size = New System.Drawing.Size(75, 24)
        Me.ButtonSend.TabIndex = 4
        Me.ButtonSend.Text = "Send"
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(257, 124)
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 24)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Cancel"
        Me.AcceptButton = Me.ButtonSend
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 160)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.TextTo, Me.Label2, Me.TextFrom, Me.Label3, Me.TextSubject, Me.Label4, Me.TextServer, Me.ButtonSend, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Email_Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-mail Catalog Listing"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Builds an Emailer from the four text boxes, reads the whole listing file into the body and
    ''' sends it. A missing listing file makes the StreamReader throw before any mail is attempted.
    ''' EmailCust addresses the mail from MailTo, so the first argument only repeats it.
    ''' </summary>
    Private Sub ButtonSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSend.Click
        Dim mailer As New Emailer
        mailer.MailTo = TextTo.Text
        mailer.From = TextFrom.Text
        mailer.Subject = TextSubject.Text
        mailer.SmtpServer = TextServer.Text
        ' Plain text suits the listing, which is lines of file names with tab-separated bitrates.
        mailer.BodyFormat = MailFormat.Text
        Dim sr As New StreamReader("c:\MP3 Catalogs\mp3list.txt")
        Dim body As String = sr.ReadToEnd
        ' The reader is closed before sending, so the listing file is not held open during the
        ' SMTP call.
        sr.Close()
        mailer.EmailCust(TextTo.Text, body)
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
End Class
