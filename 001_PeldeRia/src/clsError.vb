' Shows an exception's full text in a message box titled ProductName.
Imports System.Windows

Public Class clsError

    Friend Shared Property ProductName As String

    Public Shared Sub ShowError(ByVal ex As System.Exception)
        MessageBox.Show(ex.ToString, ProductName)
    End Sub

End Class
