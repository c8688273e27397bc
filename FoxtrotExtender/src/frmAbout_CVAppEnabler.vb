Public Class frmAbout_CVAppEnabler


    ' ***********************************************************************
    ' * Function: frmAbout_Load
    ' * Description: Set form properties for display
    ' *
    ' * Parameters: None
    ' * Returns: None
    ' *
    ' ***********************************************************************
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during setup is swallowed, so the labels not yet reached keep their
        ' designer values and the form still shows.
        Try
            Me.AcceptButton = Me.btnOK
            ' Enter and Escape both press OK, so either key closes the dialog through btnOk_Click.
            Me.CancelButton = Me.btnOK

            ' ---------------------------------------------------
            ' Set the properties of the various controls
            ' ---------------------------------------------------
            With lblURL
                .ActiveLinkColor = Color.White
                .VisitedLinkColor = Color.White
                .LinkColor = Color.White
                .Text = "www.brinovo.com"
                ' Centers the label in the client area: a 400-wide client and 120-wide label give
                ' Left = 140.
                .Left = (Me.ClientSize.Width - .Width) / 2
            End With
            With lblAlvitroCopyright
                .ForeColor = Color.White
                ' The end year is read from the clock at load time.
                .Text = "Copyright © 1994-" & Now.Year & " Alvitro, Inc."
            End With
            With lblValreLixCopyright
                .ForeColor = Color.White
                .Text = "Copyright © 1995-" & Now.Year & " Cytemex UK Ltd"
            End With
            With lblNotice
                .ForeColor = Color.White
                .Text = "All rights reserved. This program is protected by U.S. and International copyright laws. " &
                        "Unauthorized reproduction or distribution of this program or any portion of it may result in severe civil and criminal penalties, " &
                        "and will be prosecuted to the fullest extent of the law."
            End With

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lnkAlviTro_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblURL.LinkClicked
        ' The same address text is set in the label's Text, so the two strings must be changed
        ' together.
        Process.Start("www.brinovo.com")
    End Sub
End Class
