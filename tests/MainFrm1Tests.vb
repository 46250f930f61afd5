Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.WindowsMobile.PocketOutlook
Imports SendContact
Imports Xunit

''' <summary>Drives the real MainFrm1 and its stand-in contact dialog, answering each modal form
''' (the contact dialog or a MsgBox) from a timer as a user would.</summary>
Public Class MainFrm1Tests
    Implements IDisposable

    ''' <summary>
    ''' These tests drive the SendContact main form end to end: each test gets a fresh temporary
    ''' folder holding a Contacts.txt, clicks the form's buttons, and answers every modal window
    ''' from a timer. Results are read back from the form's text boxes, from Outbox.txt, and from
    ''' the shown list. The constructor must run before any click, and Dispose removes the folder.
    ''' Jan fills all seven tab-separated fields, so every box of the form can be checked.
    ''' </summary>
    Private Const Jan As String = "Novak, Jan" & vbTab & "+420601234567" & vbTab & "jan@example.com" & vbTab &
        "jan.novak@example.org" & vbTab & "+420222333444" & vbTab & "http://example.com/jan" & vbTab & "+420777888999"
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New MainFrm1()
    ''' <summary>Each modal form answered: a MsgBox's message, or the contact dialog's caption.</summary>
    Private ReadOnly shown As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' ContactStore and Outbox use the bare names Contacts.txt and Outbox.txt, so they resolve
        ' against this folder only because it becomes the current directory.
        Directory.SetCurrentDirectory(folder)
        ' "Short" has an eight-character mobile and the address "a@b" for the rejection tests. "No
        ' Web" stops after e-mail 2, so padding in ContactStore.Load leaves its business phone and
        ' home phone empty and its WebPage Nothing.
        File.WriteAllLines("Contacts.txt", {Jan, "Short" & vbTab & "12345678" & vbTab & "a@b",
            "No Web" & vbTab & "+420111222333" & vbTab & "web@none.cz" & vbTab & "e2@none.cz"})
        ' The form is shown so it appears in Application.OpenForms, where the tick handler
        ' recognises it by reference and skips it.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' The current directory moves out of the folder before the recursive delete removes it,
        ' together with any Outbox.txt.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>Clicks the button and answers the modal forms that open, in order: a contact's name
    ''' picks it in the contact dialog, Nothing closes that dialog without a choice, and "Yes", "No"
    ''' or "OK" answers a MsgBox. A form beyond the answers is closed.</summary>
    Private Sub ClickAnswering(button As Button, ParamArray answers As String())
        ' Answers are consumed strictly in order, one per modal form.
        Dim pending As New Queue(Of String)(answers)
        ' A form can stay visible over several ticks, and this set stops it from being answered
        ' twice.
        Dim answered As New HashSet(Of Form)
        ' A Windows Forms timer ticks on the UI thread, so its ticks still run inside the modal
        ' loop while PerformClick waits on a dialog or MsgBox.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each modal As Form In Application.OpenForms
                    If modal Is form OrElse Not modal.Visible OrElse answered.Contains(modal) Then Continue For
                    answered.Add(modal)
                    ' Mono's MsgBox form keeps its message in msgbox_text; the contact dialog has none.
                    Dim message As FieldInfo = modal.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                    ' A form without the msgbox_text field is recorded by its caption, such as
                    ' "Choose Contact".
                    shown.Add(If(message Is Nothing, modal.Text, CStr(message.GetValue(modal))))
                    ' When the answers run out, the answer is Nothing, which closes the form.
                    Dim answer As String = If(pending.Count > 0, pending.Dequeue(), Nothing)
                    Dim list As ListBox = modal.Controls.OfType(Of ListBox)().FirstOrDefault()
                    If list IsNot Nothing AndAlso answer IsNot Nothing Then
                        list.SelectedItem = answer
                        ' The dialog's only button is OK, so clicking the first button stores the
                        ' contact at the selected index.
                        modal.Controls.OfType(Of Button)().First().PerformClick()
                    ElseIf answer Is Nothing Then
                        ' Closing without OK leaves SelectedContact Nothing and the DialogResult
                        ' not OK.
                        modal.Close()
                    Else
                        ' For example, "Yes" parses to DialogResult.Yes, and setting it ends the
                        ' modal loop with that result.
                        modal.DialogResult = DirectCast([Enum].Parse(GetType(DialogResult), answer), DialogResult)
                    End If
                    ' Only one form is answered per tick, so a form opened by this answer waits
                    ' for a later tick.
                    Return
                Next
            End Sub
        timer.Start()
        Try
            button.PerformClick()
        Finally
            ' This runs only after the click and every modal it opened have returned.
            timer.Dispose()
        End Try
    End Sub

    Private Function Outbox() As String
        Return If(File.Exists("Outbox.txt"), File.ReadAllText("Outbox.txt"), "")
    End Function

    Private Function BoxesJoined() As String
        Return String.Join(vbNewLine, {form.NameT.Text, form.MobileT.Text, form.EmailT.Text, form.Email2.Text,
                                       form.Phone1.Text, form.wwwT.Text, form.Mobile2.Text}) & vbNewLine
    End Function

    <Fact>
    Public Sub BrowseFillsEveryBoxAndTheMessageFromTheChosenContact()
        ClickAnswering(form.BrowseContactBtn, "Novak, Jan")

        Assert.Equal({"Novak, Jan", "+420601234567", "jan@example.com", "jan.novak@example.org", "+420222333444",
                      "http://example.com/jan", "+420777888999"},
                     {form.NameT.Text, form.MobileT.Text, form.EmailT.Text, form.Email2.Text, form.Phone1.Text,
                      form.wwwT.Text, form.Mobile2.Text})
        Assert.Equal(BoxesJoined(), form.MessageT.Text)
    End Sub

    <Fact>
    Public Sub BrowseContactWithoutWebPageEmptiesTheBoxesOfItsMissingFields()
        form.Phone1.Text = "old phone"
        form.wwwT.Text = "old web"
        form.Mobile2.Text = "old mobile"

        ClickAnswering(form.BrowseContactBtn, "No Web")

        Assert.Equal("No Web", form.NameT.Text)
        Assert.Equal("e2@none.cz", form.Email2.Text)
        Assert.Equal({"", "", ""}, {form.Phone1.Text, form.wwwT.Text, form.Mobile2.Text})
        Assert.Equal(BoxesJoined(), form.MessageT.Text)
    End Sub

    <Fact>
    Public Sub SmsAnsweredYesSendsTheMessageBoxTextToTheMobile()
        form.MessageT.Text = "edited by hand"

        ClickAnswering(form.SMSBtn, "Novak, Jan", "Yes", "OK")

        ' Outbox.Append writes the kind, one "To:" line, empty headers for SMS, then the body with
        ' a newline, hence the trailing empty element.
        Assert.Equal(String.Join(Environment.NewLine, {"SMS", "To: +420601234567", "edited by hand", ""}), Outbox())
        Assert.Equal({"Choose Contact", "Do you want to send the contact information to this number?" & vbNewLine &
                      "+420601234567", "SMS has been sent."}, shown)
    End Sub

    <Fact>
    Public Sub SmsSendsNothingWhenDeclinedOrTheNumberHasEightCharactersOrFewer()
        form.MessageT.Text = "text"
        ClickAnswering(form.SMSBtn, "Novak, Jan", "No")
        ' Since 12345678 has eight characters, the expected shown list has no confirmation for
        ' this contact.
        ClickAnswering(form.SMSBtn, "Short")

        Assert.Equal({"Choose Contact", "Do you want to send the contact information to this number?" & vbNewLine &
                      "+420601234567", "Choose Contact"}, shown)
        Assert.Equal("", Outbox())
    End Sub

    <Fact>
    Public Sub EmailAnsweredYesPutsTheMessageIntoTheOutboxOfTheFirstAccount()
        form.MessageT.Text = "the contact"

        ClickAnswering(form.EmailBtn, "Novak, Jan", "Yes", "OK")

        Assert.Equal(String.Join(Environment.NewLine, {"E-mail", "To: jan@example.com", "Account: Device",
                                                       "Subject: Contact Information", "the contact", ""}), Outbox())
    End Sub

    <Fact>
    Public Sub EmailWithNoAccountOnTheDeviceSaysSoAndSendsNothing()
        ' DeviceAccounts is the shared list every session exposes as EmailAccounts. The Finally
        ' block restores the single "Device" account for the tests that follow.
        OutlookSession.DeviceAccounts.Clear()
        Try
            ClickAnswering(form.EmailBtn, "Novak, Jan", "Yes", "OK")
        Finally
            OutlookSession.DeviceAccounts.Add(New EmailAccount("Device"))
        End Try

        Assert.Equal("No e-mail account is set up.", shown.Last())
        Assert.Equal("", Outbox())
    End Sub

    <Fact>
    Public Sub EmailRejectsAShortAddressAndADialogClosedWithoutAChoice()
        ClickAnswering(form.EmailBtn, "Short", "OK")
        ' A Nothing answer closes the contact dialog without a choice.
        ClickAnswering(form.EmailBtn, Nothing, "OK")

        Assert.Equal({"Choose Contact", "Incorrect e-mail format", "Choose Contact", "Incorrect e-mail format"}, shown)
        Assert.Equal("", Outbox())
    End Sub

    <Fact>
    Public Sub AClickOnTheFormRebuildsTheMessageFromEditedBoxes()
        form.NameT.Text = "Edited Name"
        form.wwwT.Text = "http://edited"

        ' OnClick is protected, so reflection raises the form's own Click as if its surface were
        ' clicked.
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {EventArgs.Empty})

        Assert.Equal(BoxesJoined(), form.MessageT.Text)
        Assert.StartsWith("Edited Name" & vbNewLine, form.MessageT.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesTheForm()
        form.KonecBtn.PerformClick()

        Assert.True(form.IsDisposed)
    End Sub
End Class
