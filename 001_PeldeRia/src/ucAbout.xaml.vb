Imports System.Windows
Imports System.Windows.Controls
Imports System.IO
Imports System.Reflection

Public Class ucAbout

    Public Sub Show(ByVal assembly As Assembly)
        Try
            Dim sName As String = assembly.FullName
            Dim segs As String() = sName.Split(",")
            Dim ProgName As String = segs(0)
            clsError.ProductName = ProgName
            Dim fullVersion As String = segs(1).Split("=")(1)
            Dim versparts As String() = fullVersion.Split(".")


            ' The assembly file's last write time is shown as the compile time.
            Dim fi As New FileInfo(assembly.Location)
            Dim dtCompiled As DateTime = fi.LastWriteTime

            Dim objAttributes As Object() = assembly.GetCustomAttributes(True)
            Dim copyright As AssemblyCopyrightAttribute = Nothing

            For Each obj As Object In objAttributes

                If TypeOf obj Is System.Reflection.AssemblyCopyrightAttribute Then
                    copyright = DirectCast(obj, System.Reflection.AssemblyCopyrightAttribute)
                End If
            Next

            Dim win As New winAbout With _
                {.Program = ProgName,
                 .Version = versparts,
                 .Compiled = dtCompiled,
                 .URL = "http://updates.example/MySoftware.html"}

            If copyright IsNot Nothing Then
                win.Copyright = copyright.Copyright
            End If

            win.ShowDialog()
        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

    End Sub

End Class
