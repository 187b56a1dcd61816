' The licence dialog that MyPlugin fills and shows when it vetoes a command.
Public Class Form1
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Mono's shell cannot open an address, so on Linux the desktop's opener is asked.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", WebDestinationLabel.Text)
        Else
            Process.Start(WebDestinationLabel.Text)
        End If
    End Sub
End Class
