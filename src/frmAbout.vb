''' <summary>
''' About window that captions itself from the assembly's title, stamps the disclaimer with the
''' current year on load, and offers menu items that close it or hand off to Contact for email and
''' the support site.
''' </summary>
Public Class frmAbout

    Private Sub mnuAppFileExit_Click(sender As Object, e As EventArgs) Handles mnuAppFileExit.Click

        Me.Close()

    End Sub

    Private Sub mnuAppEmail_Click(sender As Object, e As EventArgs) Handles mnuAppEmail.Click

        ' The wait cursor covers the Contact call and is reset only after that call returns.
        Me.Cursor = Cursors.WaitCursor
        Call Contact.SendEMail()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub mnuAppOnlineSupport_Click(sender As Object, e As EventArgs) Handles mnuAppOnlineSupport.Click

        Me.Cursor = Cursors.WaitCursor
        Call Contact.GotoWeb("http://www.contososystems.example")
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim applicationTitle As String
        ' An empty Title falls back to the assembly name minus any extension, so a name such as
        ' Tool.exe gives the caption "About Tool".
        applicationTitle = If(My.Application.Info.Title <> "", My.Application.Info.Title, System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName))
        Me.Text = String.Format("About {0}", applicationTitle)

        ' Format disclaimer
        ObvotixSysInfo1.Disclaimer = "Copyright © " & Year(Now) & ", Contoso Systems, all rights reserved.  Unauthorized duplication is a violation of applicable laws."
    End Sub

End Class
