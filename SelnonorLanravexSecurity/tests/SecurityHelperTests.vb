Imports Selnonor.Lanravex.Security

Public Class SecurityHelperTests

    <Fact>
    Public Sub EncodedPasswordDecodesBack()
        Dim encoded As String = SecurityHelper.funEncode("Sifre123")
        Assert.NotEqual("Sifre123", encoded)
        Assert.Equal("Sifre123", SecurityHelper.funDecode(encoded))
        ' A string that funEncode did not produce is expected to decode to an empty string, not to
        ' throw.
        Assert.Equal("", SecurityHelper.funDecode("okunamaz"))
    End Sub

    <Fact>
    Public Sub HashTwiceWithOneKeyGivesTheTextBack()
        Dim hashed As String = SecurityHelper.funHash("anahtar", "gizli metin")
        Assert.NotEqual("gizli metin", hashed)
        ' Running funHash again with the same key must return the original text, so for a fixed
        ' key the call undoes itself.
        Assert.Equal("gizli metin", SecurityHelper.funHash("anahtar", hashed))
    End Sub

    <Fact>
    Public Sub AssemblyDirectoryIsTheProgramFolderWithoutSeparator()
        ' The expected folder comes from the test assembly's own location, and GetDirectoryName
        ' leaves no trailing separator, which matches the trimmed AssemblyDirectory.
        Dim folder As String = IO.Path.GetDirectoryName(New Uri(GetType(SecurityHelperTests).Assembly.CodeBase).LocalPath)
        Assert.Equal(folder, SharedFunctions.AssemblyDirectory)
    End Sub
End Class
