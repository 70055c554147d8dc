Imports System.Net
Imports System.Windows.Forms

''' <summary>
''' The dialog the updater's "Proxy Settings" label opens. OK sets the proxy every later download of this run goes
''' through (WebRequest.DefaultWebProxy, which WebFileDownloader uses), with the user name and password when one is
''' given, else the user's own credentials; an empty address goes back to the system's proxy. Cancel changes nothing.
''' </summary>
Public Class ProxySettings
    Inherits Form
    Public ReadOnly AddressTextBox As New TextBox With {.Width = 280}
    Public ReadOnly UserTextBox As New TextBox With {.Width = 280}
    Public ReadOnly PasswordTextBox As New TextBox With {.Width = 280, .UseSystemPasswordChar = True}
    Public ReadOnly OKButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "Proxy Settings"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        AutoSize = True : AutoSizeMode = AutoSizeMode.GrowAndShrink
        Dim CancelButtonControl As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim Layout As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True, .Padding = New Padding(8)}
        Layout.Controls.AddRange(New Control() {New Label With {.Text = "Proxy address (e.g. http://proxy:8080), empty for the system's:", .AutoSize = True}, AddressTextBox,
                                 New Label With {.Text = "User name (empty for your Windows login):", .AutoSize = True}, UserTextBox,
                                 New Label With {.Text = "Password:", .AutoSize = True}, PasswordTextBox, OKButton, CancelButtonControl})
        Controls.Add(Layout)
        AcceptButton = OKButton
        CancelButton = CancelButtonControl
        Dim Current As WebProxy = TryCast(WebRequest.DefaultWebProxy, WebProxy)
        If Current IsNot Nothing AndAlso Current.Address IsNot Nothing Then AddressTextBox.Text = Current.Address.ToString()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        If DialogResult <> DialogResult.OK Then Exit Sub
        If AddressTextBox.Text.Trim() = "" Then
            WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy()
        Else
            Dim Proxy As New WebProxy(AddressTextBox.Text.Trim(), True)
            Proxy.Credentials = If(UserTextBox.Text = "", CredentialCache.DefaultCredentials, New NetworkCredential(UserTextBox.Text, PasswordTextBox.Text))
            WebRequest.DefaultWebProxy = Proxy
        End If
    End Sub
End Class
