' Lets the user pick a Pocket Outlook contact, show its name, phone numbers, e-mail addresses and
' web page in text boxes, and build them into a multi-line message in MessageT. The SMS and e-mail
' buttons open the picker again to choose a recipient, then send whatever MessageT holds at that
' moment. The shared flag forSend_flg decides which of the two roles SelectContact plays, so each
' handler sets it just before calling SelectContact and reads the recipient fields right after.
Imports Microsoft.WindowsMobile.PocketOutlook
Imports Microsoft.WindowsMobile.Forms

Namespace SendContact
Public Class MainFrm1

    Public appContact As Contact
    ''' <summary>
    ''' When True, SelectContact stores the picked contact's first e-mail and mobile number in
    ''' forSend_email and forSend_Mobile instead of filling the display boxes.
    ''' </summary>
    Public forSend_flg As Boolean
    Public forSend_email As String
    Public forSend_Mobile As String
    Private Sub SelectContact()
        Dim cd As ChooseContactDialog
        cd = New ChooseContactDialog()
        cd.HideNew = True
        cd.ShowDialog()
        Try
            appContact = cd.SelectedContact
            ' A dialog closed without a choice leaves every box as it was.
            If forSend_flg = False Then
                NameT.Text = appContact.FileAs
                MobileT.Text = appContact.MobileTelephoneNumber.ToString
                EmailT.Text = appContact.Email1Address
                Email2.Text = appContact.Email2Address
                Phone1.Text = appContact.BusinessTelephoneNumber.ToString
                ' WebPage can be Nothing, so an empty string stands in for AbsoluteUri in that
                ' case.
                wwwT.Text = If(appContact.WebPage Is Nothing, "", appContact.WebPage.AbsoluteUri)
                Mobile2.Text = appContact.HomeTelephoneNumber.ToString

                ' Each of the seven fields is followed by a line break, so the message ends with a
                ' trailing newline.
                MessageT.Text = NameT.Text & vbNewLine & MobileT.Text & vbNewLine & EmailT.Text & vbNewLine & _
                                Email2.Text & vbNewLine & Phone1.Text & vbNewLine & wwwT.Text & vbNewLine & Mobile2.Text & vbNewLine
            Else
                forSend_email = appContact.Email1Address
                forSend_Mobile = appContact.MobileTelephoneNumber.ToString
            End If
        Catch ex As Exception
            If forSend_flg = True Then
                forSend_email = ""
                forSend_Mobile = ""
            End If
        End Try
        cd.Dispose()
    End Sub

    Private Sub BrowseContactBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseContactBtn.Click
        forSend_flg = False
        SelectContact()
        MessageT.Text = NameT.Text & vbNewLine & MobileT.Text _
        & vbNewLine & EmailT.Text & vbNewLine _
        & Email2.Text & vbNewLine & Phone1.Text & vbNewLine _
        & wwwT.Text & vbNewLine & Mobile2.Text & vbNewLine

    End Sub


    Private Sub KonecBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KonecBtn.Click
        Me.Close()
    End Sub

    Private Sub SMSBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMSBtn.Click
        Dim MsgText As String
        forSend_flg = True
        SelectContact()
        Dim sms As New SmsMessage()

        ' The body is taken from the text box as it stands, so edits the user made to MessageT are
        ' sent.
        MsgText = MessageT.Text

        Try
            ' Numbers of eight characters or fewer count as missing; after a failed pick the field
            ' is empty, Len gives 0, and nothing is sent or shown.
            If Len(forSend_Mobile) > 8 Then
                Dim antwort As Integer
                antwort = MsgBox("Do you want to send the contact information to this number?" & vbNewLine & forSend_Mobile, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Send SMS")
                If antwort = MsgBoxResult.Yes Then
                    sms.Body = MsgText
                    sms.To.Add(New Recipient(forSend_Mobile))
                    sms.Send()
                    MsgBox("SMS has been sent.")
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)

        Finally
            ' Sounds whether the SMS was sent, declined, skipped or failed.
            Beep()
        End Try

    End Sub

    Private Sub EmailBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailBtn.Click

        Dim antwort As Integer
        forSend_flg = True
        SelectContact()
        ' Fewer than five characters counts as no usable address, including the empty string left
        ' by a failed pick.
        If Len(forSend_email) < 5 Then
            MsgBox("Incorrect e-mail format")
        Else
            antwort = MsgBox("Do you want to send the contact information to this email?" & vbNewLine & forSend_email, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Send e-mail")
            If antwort = MsgBoxResult.Yes Then
                Using ol As New OutlookSession()
                    Dim emailMessage As New EmailMessage()
                    'Add recipients here
                    emailMessage.To.Add(New Recipient(forSend_email))
                    emailMessage.Subject = "Contact Information"
                    emailMessage.BodyText = MessageT.Text
                    ' Exit Sub here is inside the Using block, so the session is still disposed.
                    If ol.EmailAccounts.Count = 0 Then
                        MsgBox("No e-mail account is set up.")
                        Exit Sub
                    End If
                    ' The first configured account is always the sender.
                    Dim myemail As EmailAccount = ol.EmailAccounts(0)
                    'Add the below line to CREATE the email and leave it in your Outbox
                    emailMessage.Send(myemail)
                End Using
                MsgBox("Message has been saved in your Deafult Outlook Outbox folder")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking the form background rebuilds MessageT from the boxes, discarding manual edits to
    ''' it.
    ''' </summary>
    Private Sub MainFrm1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        On Error Resume Next
        MessageT.Text = NameT.Text & vbNewLine & MobileT.Text _
        & vbNewLine & EmailT.Text & vbNewLine _
        & Email2.Text & vbNewLine & Phone1.Text & vbNewLine _
        & wwwT.Text & vbNewLine & Mobile2.Text & vbNewLine
    End Sub

    Private Sub MainFrm1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
