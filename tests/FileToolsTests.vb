Public Class FileToolsTests

    <Fact>
    Public Sub CombinePathsJoinsWithOneBackslash()
        Assert.Equal("b", FileTools.CombinePaths("", "b"))
        Assert.Equal("a", FileTools.CombinePaths("a", ""))
        Assert.Equal("a\b", FileTools.CombinePaths("a\", "\b"))
        Assert.Equal("a\b", FileTools.CombinePaths("a", "b"))
        Assert.Equal("a\b", FileTools.CombinePaths("a\", "b"))
        Assert.Equal("", FileTools.CombinePaths(Nothing, "b"))
    End Sub

    <Fact>
    Public Sub GetFileVersionThrowsOnAFileWithNoVersion()
        Dim file As String = Path.GetTempFileName()
        Try
            Assert.ThrowsAny(Of Exception)(Function() FileTools.GetFileVersion(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub CopyFromZipReturnsFalseAndSaysWhyOnAFileThatIsNoZip()
        Dim file As String = Path.GetTempFileName()
        Dim copied As Boolean = True
        Try
            IO.File.WriteAllText(file, "no zip")
            Dim messages As List(Of String) = Answering(Sub() copied = FileTools.mmCopyZipCompressedFileFromFromZipToDirectory(file, file & ".copy"))
            Assert.False(copied)
            Assert.Single(messages)
            Assert.False(IO.File.Exists(file & ".copy"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
