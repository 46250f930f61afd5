' Stand-in for the Windows Mobile device assembly Microsoft.WindowsMobile.PocketOutlook.
' The contact store is read from Contacts.txt in the working folder; the device has no radio and no
' mail server here, so Send appends each message to Outbox.txt in the working folder.
Imports System.IO
Imports System.Text

Namespace Microsoft.WindowsMobile.PocketOutlook

    Public Class Contact
        Public Property FileAs As String
        Public Property MobileTelephoneNumber As String
        Public Property Email1Address As String
        Public Property Email2Address As String
        Public Property BusinessTelephoneNumber As String
        ''' <summary>Nothing where the contact has no web page.</summary>
        Public Property WebPage As Uri
        Public Property HomeTelephoneNumber As String
    End Class

    ''' <summary>The device's contact store: Contacts.txt, UTF-8, one contact a line, tab-separated:
    ''' FileAs, mobile, e-mail 1, e-mail 2, business phone, web page, home phone.</summary>
    Friend Module ContactStore
        Friend Function Load() As List(Of Contact)
            Dim contacts As New List(Of Contact)
            If Not File.Exists("Contacts.txt") Then Return contacts
            For Each line As String In File.ReadAllLines("Contacts.txt", Encoding.UTF8)
                If line.Trim() = "" Then Continue For
                Dim f As String() = (line & New String(ControlChars.Tab, 6)).Split(ControlChars.Tab)
                Dim web As Uri = Nothing
                Uri.TryCreate(f(5), UriKind.Absolute, web)
                contacts.Add(New Contact With {.FileAs = f(0), .MobileTelephoneNumber = f(1), .Email1Address = f(2),
                    .Email2Address = f(3), .BusinessTelephoneNumber = f(4), .WebPage = web, .HomeTelephoneNumber = f(6)})
            Next
            Return contacts
        End Function
    End Module

    Public Class Recipient
        Public ReadOnly Property Address As String

        Public Sub New(address As String)
            Me.Address = address
        End Sub
    End Class

    Friend Module Outbox
        ''' <summary>Appends a message to Outbox.txt: its kind, its header lines, then the body as given.</summary>
        Friend Sub Append(kind As String, recipients As List(Of Recipient), headers As String, body As String)
            Dim text As New StringBuilder()
            text.AppendLine(kind)
            For Each r As Recipient In recipients
                text.AppendLine("To: " & r.Address)
            Next
            text.Append(headers).AppendLine(body)
            File.AppendAllText("Outbox.txt", text.ToString(), New UTF8Encoding(False))
        End Sub
    End Module

    Public Class SmsMessage
        Public Property Body As String
        Public ReadOnly Property [To] As New List(Of Recipient)

        Public Sub Send()
            Outbox.Append("SMS", [To], "", Body)
        End Sub
    End Class

    Public Class EmailAccount
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class EmailMessage
        Public Property Subject As String
        Public Property BodyText As String
        Public ReadOnly Property [To] As New List(Of Recipient)

        Public Sub Send(account As EmailAccount)
            Outbox.Append("E-mail", [To], "Account: " & account.Name & Environment.NewLine &
                          "Subject: " & Subject & Environment.NewLine, BodyText)
        End Sub
    End Class

    ''' <summary>The session holds the device's e-mail accounts.</summary>
    Public Class OutlookSession
        Implements IDisposable

        ''' <summary>The device's e-mail accounts: one, named "Device".</summary>
        Friend Shared ReadOnly DeviceAccounts As New List(Of EmailAccount) From {New EmailAccount("Device")}

        Public ReadOnly Property EmailAccounts As List(Of EmailAccount) = DeviceAccounts

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
