' Modal about dialog: the caller sets its properties before ShowDialog, and they are copied into
' the controls when it loads. On load it also asks clsUpdate about a newer version using the first
' three version parts, and when one comes back it reveals a panel naming it. The link opens its
' address through the shell, and OK closes the dialog with a true result.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class winAbout

    Friend Property Program As String
    Friend Property Version As String()
    Friend Property Compiled As DateTime
    Friend Property Copyright As String
    Friend Property URL As String

    Private Sub winAbout_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            txtProgram.Text = Program

            If Version(3) = "0" Then
                txtVersion.Text = String.Format("Version {0}.{1}.{2}  -  {3} {4}", Version(0), Version(1), Version(2), Compiled.ToShortDateString, Compiled.ToShortTimeString)
            Else
                txtVersion.Text = String.Format("Version {0}.{1}.{2} Build {3}  -  {4} {5}", Version(0), Version(1), Version(2), Version(3), Compiled.ToShortDateString, Compiled.ToShortTimeString)
            End If

            txtCopyright.Text = Copyright

            hlnkUpdate.NavigateUri = New Uri(URL)

            Dim newVers As String = IsNewVersionAvailable()
            If newVers <> String.Empty Then
                spVersion.Visibility = Visibility.Visible
                txtNewVersion.Text = String.Format("Version {0} is available", newVers)
            End If

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub hlnkUpdate_Click(sender As Object, e As RoutedEventArgs) Handles hlnkUpdate.Click
        Try
            Dim hlnk As Hyperlink = DirectCast(sender, Hyperlink)
            System.Diagnostics.Process.Start(hlnk.NavigateUri.ToString)
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        Me.DialogResult = True
    End Sub

    ''' <summary>
    ''' Gives String.Empty when no newer version is reported or an error occurs.
    ''' </summary>
    Private Function IsNewVersionAvailable() As String
        Dim newVers As String = String.Empty

        Try
            Dim SimpleVersion As String = String.Format("{0}.{1}.{2}", Version(0), Version(1), Version(2))
            newVers = clsUpdate.CheckUpdate(Program, SimpleVersion)

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

        Return newVers
    End Function

End Class
