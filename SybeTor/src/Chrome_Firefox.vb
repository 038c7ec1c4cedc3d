' Shows a small prompt with two browser download pages. On load, its text box is filled from a
' resource string. Clicking either picture opens one page and closes the form. Hovering a picture
' shows a hand cursor until the mouse leaves it.
Namespace SybeTor
Public Class Chrome_Firefox

    Private Sub Chrome_Firefox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        RichTextBox1.Text = My.Resources.DownloadBrowser
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Process.Start("https://www.google.com/intl/en/chrome/browser/")
        ' Closing right after the launch makes the form a one-shot prompt. ProxyConnection shows
        ' it when neither browser's registry key yields a launch command.
        Me.Close()

    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        Process.Start("http://www.mozilla.org/en-US/firefox/new/")
        Me.Close()
    End Sub

    Private Sub PictureBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseHover
        Cursor = Cursors.Hand

    End Sub

    Private Sub PictureBox2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseHover
        Cursor = Cursors.Hand

    End Sub

    Private Sub PictureBox2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.MouseLeave
        Cursor = Cursors.Default
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        Cursor = Cursors.Default

    End Sub
End Class
End Namespace
