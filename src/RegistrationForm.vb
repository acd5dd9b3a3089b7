''' <summary>
''' Cancel clears the typed serial and hides the form; clicking the link marks it visited and opens
''' its web page.
''' </summary>
Public Class RegistrationForm
    Friend _scaleFactor As Single

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Hiding keeps the form alive, so clearing first makes a reopened dialog show an empty
        ' serial box.
        TextBoxSerial.Text = ""
        Visible = False
    End Sub

    Private Sub LinkLabelRegistURL_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelRegistURL.LinkClicked
        LinkLabelRegistURL.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.vector.co.jp/soft/winnt/util/se487399.html")
    End Sub
End Class
