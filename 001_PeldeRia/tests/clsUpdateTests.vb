Imports System.IO

''' <summary>
''' The update check, run against a version file that each test writes and names through the
''' application setting VersionFile.
''' </summary>
Public Class clsUpdateTests

    ''' <summary>
    ''' Writes Content to a new temp file and points the shared VersionFile setting at it as a file
    ''' URI, so the next CheckUpdate reads it; the path is returned so a test can rewrite the file.
    ''' </summary>
    Private Shared Function UseVersionFile(ByVal Content As String) As String
        Dim sPath As String = Path.GetTempFileName()
        File.WriteAllText(sPath, Content)
        Global.PeldeRia.My.MySettings.Default("VersionFile") = New Uri(sPath).AbsoluteUri
        Return sPath
    End Function

    <Fact>
    Public Sub NewerVersionIsComparedAsNumbers()
        ' Only the QuaraTix line should count, and 1.10.0 beats 1.9.0 only when each part is
        ' compared as a number, since as text "1.10" sorts before "1.9".
        UseVersionFile("Other 3.0.0" & vbLf & "QuaraTix 1.10.0" & vbLf)
        Assert.Equal("1.10.0", clsUpdate.CheckUpdate("QuaraTix", "1.9.0"))
    End Sub

    <Fact>
    Public Sub VersionFileIsReleasedAfterCheck()
        Dim sPath As String = UseVersionFile("QuaraTix 1.10.0")
        Assert.Equal("1.10.0", clsUpdate.CheckUpdate("QuaraTix", "1.9.0"))
        ' This rewrite, and the changed result after it, show that the first check left the file
        ' free and that each call reads the file again.
        File.WriteAllText(sPath, "QuaraTix 1.11.0")
        Assert.Equal("1.11.0", clsUpdate.CheckUpdate("QuaraTix", "1.9.0"))
    End Sub

    ''' <summary>
    ''' The cases are an equal version, a newer current version, no line for the product, and a
    ''' product line with two spaces before its version; each must give an empty string.
    ''' </summary>
    <Theory>
    <InlineData("QuaraTix 1.10.0", "1.10.0")>
    <InlineData("QuaraTix 1.10.0", "1.10.1")>
    <InlineData("Other 2.0.0", "1.0.0")>
    <InlineData("QuaraTix  2.0.0" & vbLf & "Other 2.0.0", "1.0.0")>
    Public Sub NoNewerVersionGivesEmpty(ByVal Content As String, ByVal CurrentVersion As String)
        UseVersionFile(Content)
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("QuaraTix", CurrentVersion))
    End Sub

    <Fact>
    Public Sub UnreachableVersionFileGivesEmptyWithoutErrorBox()
        ' The folder is not created, so the file URI cannot be read and the check must still
        ' return an empty string.
        Global.PeldeRia.My.MySettings.Default("VersionFile") = New Uri(Path.Combine(Path.GetTempPath(), "PeldeRiaMissing", "Versions.txt")).AbsoluteUri
        Assert.Equal(String.Empty, clsUpdate.CheckUpdate("QuaraTix", "1.0.0"))
    End Sub

    <Fact>
    Public Sub AssemblyGivesNameAndThreeVersionParts()
        Dim assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("QuaraTix, Version=1.9.0.4"), Reflection.Emit.AssemblyBuilderAccess.Run)
        UseVersionFile("QuaraTix 1.10.0")
        Assert.Equal("1.10.0", clsUpdate.CheckUpdate(assembly))
    End Sub

End Class
