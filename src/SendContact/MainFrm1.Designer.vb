Namespace SendContact
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainFrm1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.BrowseContactBtn = New System.Windows.Forms.Button
        Me.KonecBtn = New System.Windows.Forms.Button
        Me.EmailBtn = New System.Windows.Forms.Button
        Me.SMSBtn = New System.Windows.Forms.Button
        Me.MessageT = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.EmailT = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MobileT = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.NameT = New System.Windows.Forms.TextBox
        Me.Phone1 = New System.Windows.Forms.TextBox
        Me.wwwT = New System.Windows.Forms.TextBox
        Me.Mobile2 = New System.Windows.Forms.TextBox
        Me.Email2 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BrowseContactBtn
        '
        Me.BrowseContactBtn.Location = New System.Drawing.Point(0, 0)
        Me.BrowseContactBtn.Name = "BrowseContactBtn"
        Me.BrowseContactBtn.Size = New System.Drawing.Size(27, 18)
        Me.BrowseContactBtn.TabIndex = 24
        Me.BrowseContactBtn.Text = "..."
        '
        'KonecBtn
        '
        Me.KonecBtn.Location = New System.Drawing.Point(183, 236)
        Me.KonecBtn.Name = "KonecBtn"
        Me.KonecBtn.Size = New System.Drawing.Size(53, 32)
        Me.KonecBtn.TabIndex = 23
        Me.KonecBtn.Text = "Exit"
        '
        'EmailBtn
        '
        Me.EmailBtn.Location = New System.Drawing.Point(88, 236)
        Me.EmailBtn.Name = "EmailBtn"
        Me.EmailBtn.Size = New System.Drawing.Size(66, 32)
        Me.EmailBtn.TabIndex = 22
        Me.EmailBtn.Text = "Email"
        '
        'SMSBtn
        '
        Me.SMSBtn.Location = New System.Drawing.Point(16, 236)
        Me.SMSBtn.Name = "SMSBtn"
        Me.SMSBtn.Size = New System.Drawing.Size(66, 32)
        Me.SMSBtn.TabIndex = 21
        Me.SMSBtn.Text = "SMS"
        '
        'MessageT
        '
        Me.MessageT.Location = New System.Drawing.Point(16, 176)
        Me.MessageT.Multiline = True
        Me.MessageT.Name = "MessageT"
        Me.MessageT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.MessageT.Size = New System.Drawing.Size(220, 54)
        Me.MessageT.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(16, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 18)
        Me.Label3.Text = "Email:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'EmailT
        '
        Me.EmailT.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.EmailT.Location = New System.Drawing.Point(96, 51)
        Me.EmailT.Name = "EmailT"
        Me.EmailT.Size = New System.Drawing.Size(140, 19)
        Me.EmailT.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(16, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 18)
        Me.Label2.Text = "Mobile:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MobileT
        '
        Me.MobileT.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.MobileT.Location = New System.Drawing.Point(96, 26)
        Me.MobileT.Name = "MobileT"
        Me.MobileT.Size = New System.Drawing.Size(140, 19)
        Me.MobileT.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(16, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 18)
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NameT
        '
        Me.NameT.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.NameT.Location = New System.Drawing.Point(96, 1)
        Me.NameT.Name = "NameT"
        Me.NameT.Size = New System.Drawing.Size(140, 19)
        Me.NameT.TabIndex = 17
        '
        'Phone1
        '
        Me.Phone1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Phone1.Location = New System.Drawing.Point(96, 76)
        Me.Phone1.Name = "Phone1"
        Me.Phone1.Size = New System.Drawing.Size(140, 19)
        Me.Phone1.TabIndex = 28
        '
        'wwwT
        '
        Me.wwwT.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.wwwT.Location = New System.Drawing.Point(96, 101)
        Me.wwwT.Name = "wwwT"
        Me.wwwT.Size = New System.Drawing.Size(140, 19)
        Me.wwwT.TabIndex = 29
        '
        'Mobile2
        '
        Me.Mobile2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Mobile2.Location = New System.Drawing.Point(96, 126)
        Me.Mobile2.Name = "Mobile2"
        Me.Mobile2.Size = New System.Drawing.Size(140, 19)
        Me.Mobile2.TabIndex = 30
        '
        'Email2
        '
        Me.Email2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Email2.Location = New System.Drawing.Point(96, 151)
        Me.Email2.Name = "Email2"
        Me.Email2.Size = New System.Drawing.Size(140, 19)
        Me.Email2.TabIndex = 31
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(16, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 18)
        Me.Label4.Text = "Phone:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(16, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 18)
        Me.Label5.Text = "web:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(16, 127)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 18)
        Me.Label6.Text = "Mobile #2:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(16, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 18)
        Me.Label7.Text = "e-mail #2:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainFrm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Email2)
        Me.Controls.Add(Me.Mobile2)
        Me.Controls.Add(Me.wwwT)
        Me.Controls.Add(Me.Phone1)
        Me.Controls.Add(Me.BrowseContactBtn)
        Me.Controls.Add(Me.KonecBtn)
        Me.Controls.Add(Me.EmailBtn)
        Me.Controls.Add(Me.SMSBtn)
        Me.Controls.Add(Me.MessageT)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.EmailT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MobileT)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NameT)
        Me.Menu = Me.mainMenu1
        Me.Name = "MainFrm1"
        Me.Text = "Send Contact in Text form"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BrowseContactBtn As System.Windows.Forms.Button
    Friend WithEvents KonecBtn As System.Windows.Forms.Button
    Friend WithEvents EmailBtn As System.Windows.Forms.Button
    Friend WithEvents SMSBtn As System.Windows.Forms.Button
    Friend WithEvents MessageT As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents EmailT As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MobileT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameT As System.Windows.Forms.TextBox
    Friend WithEvents Phone1 As System.Windows.Forms.TextBox
    Friend WithEvents wwwT As System.Windows.Forms.TextBox
    Friend WithEvents Mobile2 As System.Windows.Forms.TextBox
    Friend WithEvents Email2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
End Namespace
