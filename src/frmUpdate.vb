''' <summary>
''' Opened by the Check For Update link on Form1. Reads the latest version number, one line, from
''' the address in the UpdateUrl setting of App.config and compares it with the running version.
''' </summary>
Public Class frmUpdate
    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays Nothing when the address can't be read or holds no version number.
        Dim latest As Version = Nothing
        Try
            Using client As New System.Net.WebClient()
                Version.TryParse(client.DownloadString(System.Configuration.ConfigurationManager.AppSettings("UpdateUrl")).Trim(), latest)
            End Using
        Catch eX As Exception
        End Try

        If latest Is Nothing Then
            lblStatus.Text = "The update check failed, please try again later"
        ElseIf latest > My.Application.Info.Version Then
            lblStatus.Text = "Version " & latest.ToString() & " is available, get it from the support forum (Help > Support Forum)"
        Else
            lblStatus.Text = "You are running the latest version (" & My.Application.Info.Version.ToString() & ")"
        End If
    End Sub
End Class
