' Stand-in for the Windows Mobile device assembly Microsoft.WindowsMobile.Forms: a small dialog that
' lists the contact store (Contacts.txt) by FileAs, with OK.
Imports System.Windows.Forms
Imports Microsoft.WindowsMobile.PocketOutlook

Namespace Microsoft.WindowsMobile.Forms

    Public Class ChooseContactDialog
        Inherits Form

        Private ReadOnly contacts As List(Of Contact) = ContactStore.Load()
        Private ReadOnly list As New ListBox With {.Dock = DockStyle.Fill}

        ''' <summary>Kept for the caller; the stand-in offers no New contact.</summary>
        Public Property HideNew As Boolean
        ''' <summary>The chosen contact after OK; Nothing when the dialog is closed without a choice.</summary>
        Public Property SelectedContact As Contact

        Public Sub New()
            Text = "Choose Contact"
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}
            For Each c As Contact In contacts
                list.Items.Add(c.FileAs)
            Next
            AddHandler ok.Click, AddressOf OkClick
            Controls.Add(list)
            Controls.Add(ok)
        End Sub

        Private Sub OkClick(sender As Object, e As EventArgs)
            If list.SelectedIndex >= 0 Then SelectedContact = contacts(list.SelectedIndex)
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
