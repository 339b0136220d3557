Imports System.IO
Imports System.Net         ' For WebClient
Imports System.Net.NetworkInformation   ' For NetworkInterface

Public Class clsUpdate

    Private Shared dict As Dictionary(Of String, String)

    ''' <summary>
    ''' Returns the newer server version, or String.Empty when none applies or anything fails.
    ''' </summary>
    Public Shared Function CheckUpdate(ByVal ProgName As String, ByVal CurrentVersion As String) As String
        Try
            If Not NetworkInterface.GetIsNetworkAvailable Then Return String.Empty

            ' Build Dictionary from VersionFile
            If Not BuildDictionary() Then
                Return String.Empty
            End If

            ' ProgName not in Dictionary?
            If Not dict.ContainsKey(ProgName) Then
                Return String.Empty
            End If

            ' No new version available ?
            If dict(ProgName) = CurrentVersion Then
                Return String.Empty
            End If

            ' Current version lower than server one?
            Dim NewVers As String = dict(ProgName)
            If Not NewExists(ProgName, CurrentVersion) Then
                Return String.Empty
            End If

            ' Yep! New version available
            Return NewVers

        Catch ex As Exception
            clsError.ShowError(ex)
            Return String.Empty
        End Try
    End Function

    Public Shared Function CheckUpdate(ByVal assembly As System.Reflection.Assembly)
        Dim sName As String = assembly.FullName
        Dim segs As String() = sName.Split(",")
        Dim ProgName As String = segs(0)
        Dim fullVersion As String = segs(1).Split("=")(1)
        Dim versparts As String() = fullVersion.Split(".")
        Dim Version As String = String.Join(".", versparts(0), versparts(1), versparts(2))
        Return CheckUpdate(ProgName, Version)
    End Function

    ''' <summary>
    ''' Rebuilds dict on each call; True only if some line had exactly two fields, e.g. "MyProgram
    ''' 1.2.3".
    ''' </summary>
    Private Shared Function BuildDictionary() As Boolean
        Dim _ret As Boolean = False
        Dim oClient As New WebClient
        Dim stream As Stream = Nothing

        Try
            dict = New Dictionary(Of String, String)

            Dim sr As StreamReader
            Dim parts As String()

            Try
                ' Set the User-Agent Header so Tailspin and other badly behaved providers will let you in
                oClient.Headers.Add("User-Agent: Other")
                stream = oClient.OpenRead(My.Settings.VersionFile)
            Catch ex As Exception
                ' An unreachable version file fails silently, with no message box.
                Return False
            End Try

            sr = New StreamReader(stream)

            ' Read in all lines and fill Dictionary
            While sr.Peek >= 0    ' EndOfStream returns True, when URL is not found!
                ' Split() breaks on each whitespace character, so doubled spaces add empty fields
                ' and the line is skipped.
                parts = sr.ReadLine.Split()
                If parts.Count = 2 Then
                    ' A repeated name throws; later lines are lost, yet True is kept if an earlier
                    ' line was added.
                    dict.Add(parts(0), parts(1))
                    _ret = True
                End If
            End While

        Catch ex As Exception
            clsError.ShowError(ex)
        Finally
            ' Closing the stream also releases the reader on it and the connection
            If stream IsNot Nothing Then stream.Close()
            oClient.Dispose()
        End Try

        Return _ret
    End Function

    ''' <summary>
    ''' Compares the first three parts as numbers, so 1.9.0 against 1.10.0 means newer. Missing or
    ''' non-numeric parts show an error and give False.
    ''' </summary>
    Private Shared Function NewExists(ByVal ProgName As String, ByVal CurrentVersion As String) As Boolean
        Dim vC As String()
        Dim vP As String()

        Try
            vC = CurrentVersion.Split(".")
            vP = dict(ProgName).Split(".")

            If CInt(vC(0)) > CInt(vP(0)) Then Return False
            If CInt(vC(0)) < CInt(vP(0)) Then Return True
            If CInt(vC(1)) > CInt(vP(1)) Then Return False
            If CInt(vC(1)) < CInt(vP(1)) Then Return True
            If CInt(vC(2)) > CInt(vP(2)) Then Return False
            If CInt(vC(2)) < CInt(vP(2)) Then Return True

        Catch ex As Exception
            clsError.ShowError(ex)
        End Try

        ' If we get here, the versions are identical
        Return False
    End Function

End Class
