''' <summary>The rules and error paths that the jobs rest on.</summary>
Public Class RuleTests
    <Fact>
    Sub GetRealImageType_ReadsTheSignatureNotTheExtension()
        Dim dir = Dialogs.Folder()
        ' Every sample is written to the same sample.jpg holding only its signature bytes, so the
        ' answer cannot come from the extension, and the reader must cope with files as short as
        ' three bytes. The four-byte sample outside the listed signatures gives Unknown.
        For Each sample In {("PNG", "89504E470D0A1A0A"), ("JPEG", "FFD8FF"), ("GIF", "474946383961"), ("GIF", "474946383761"), ("TIFF", "49492A00"), ("TIFF", "4D4D002A"), ("Unknown", "424D0000")}
            Dim file = Path.Combine(dir, "sample.jpg")
            IO.File.WriteAllBytes(file, Enumerable.Range(0, sample.Item2.Length \ 2).Select(Function(i) Convert.ToByte(sample.Item2.Substring(i * 2, 2), 16)).ToArray())
            Assert.Equal(sample.Item1, GetRealImageType(file))
        Next
    End Sub

    <Fact>
    Sub WritePropertiesInfo_RefusesAMissingFile()
        Dim values As New Dictionary(Of Integer, String) From {{270, "x"}}
        ' A missing path is refused with an ArgumentException whose message is checked exactly.
        Assert.Equal("文件不存在", Assert.Throws(Of ArgumentException)(Sub() WritePropertiesInfo(Path.Combine(Dialogs.Folder(), "missing.jpg"), values)).Message)
    End Sub

    <Fact>
    Sub GetSerialNumber_GivesTwelveDigitsWithNoLeadingZero()
        Assert.Matches("^[1-9][0-9]{11}$", GetSerialNumber())
    End Sub

    <Fact>
    Sub VerifyReg_RefusesShortMalformedAndWrongCodes()
        Dim serial = GetSerialNumber()
        Assert.False(VerifyReg1("1234", serial))
        Assert.False(VerifyReg1("abcdefgh", serial))
        Assert.False(VerifyReg1("a-b-c", serial))
        Assert.False(VerifyReg1("a-b-zzzzzzzz", serial))
        Assert.False(VerifyReg2(serial, serial))
        Assert.False(VerifyReg2("111111111111-2", serial))
        Assert.False(VerifyReg2("1111111111-2-3", serial))
        Assert.False(VerifyReg2("111111111111-2-3", serial))
        Assert.False(VerifyReg3("12345678"))
        Assert.False(VerifyReg3("1-123"))
        Assert.False(VerifyReg3("1-99999"))
    End Sub

    <Fact>
    Sub DroppedPaths_AreKeptOnlyForJpgJpegAndTifInAnyCase()
        Dim dir = Dialogs.Folder()
        Dim names = {"A.JPG", "b.Jpeg", "c.TIF", "d.tiff", "e.png", "noext"}.Select(Function(n) Path.Combine(dir, n)).ToArray()
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            Dialogs.Drop(main, names)
                            Assert.Equal(names.Take(3), Dialogs.Items(main))
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    <Fact>
    Sub ParseGPSCoordinate_NeedsThreeRationals()
        Assert.Equal("数据不完整", ParseGPSCoordinate(New Byte(22) {}))
        Dim data = {30, 1, 15, 1, 10, 1}.SelectMany(Function(n) BitConverter.GetBytes(n)).ToArray()
        Assert.Equal("30°15'10''", ParseGPSCoordinate(data))
    End Sub

    <Fact>
    Sub UnactivatedLimit_ComesAfterEachPickedFileButBeforeEachFolderFile()
        Dim dir = Dialogs.Folder("a.jpg", "b.jpg")
        Dim a = Path.Combine(dir, "a.jpg"), b = Path.Combine(dir, "b.jpg")
        Dialogs.Run(Sub()
                        Using d As New Dialogs(Sub(f) Dialogs.ChooseFolder(f, dir, False), Sub(f) Dialogs.Pick(f, a, b))
                            Dim main = d.Main()
                            main.BtnAddFolderFiles.PerformClick()
                            Assert.Equal(2, main.ListBox1.Items.Count)
                            Assert.Equal({"FrmReg"}, d.Log)
                            main.BtnRemoveAllFiles.PerformClick()
                            main.BtnAddFile.PerformClick()
                            Assert.Equal({a, b}, Dialogs.Items(main))
                            Assert.Equal({"FrmReg", JobTests.Limit, "FrmReg"}, d.Log)
                            main.Close()
                        End Using
                    End Sub)
    End Sub
End Class
