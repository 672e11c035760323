Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Text

''' <summary>One test for each job the program offers, through its own forms and modules.</summary>
Public Class JobTests
    ''' <summary>
    ''' Message box text the program shows when an unactivated list meets its limit of two files;
    ''' the tests below show when it appears for picked files and for folder files.
    ''' </summary>
    Friend Const Limit = "未激活版本每次只能处理不超过2个文件！"

    ''' <summary>A 4x3 TIFF written by System.Drawing.</summary>
    Private Shared Function NewTiff(folder As String) As String
        ' The file name is fixed, so a second call on the same folder overwrites the first file;
        ' the blank bitmap is enough to give the program a real TIFF signature to work on.
        Dim file = Path.Combine(folder, "photo.tif")
        Using bitmap As New Bitmap(4, 3)
            bitmap.Save(file, ImageFormat.Tiff)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Starts the program the way its entry point does, through My.Application.Run, which blocks
    ''' this thread until the main form closes; the settings file is deleted first so the title and
    ''' fields start from defaults.
    ''' </summary>
    <Fact>
    Sub Start_OpensTheActivationDialogThenTheTitledMainForm()
        Dialogs.Run(Sub()
                        File.Delete(Dialogs.SettingsPath)
                        Using d As New Dialogs()
                            Dim title As String = Nothing
                            ' Application.Run owns the message loop, so this timer, ticking inside
                            ' it, is the only way to read and close the main form; it waits until
                            ' the activation dialog has been logged and is no longer visible, so
                            ' closing the main form cannot cut that dialog short.
                            Dim closer As New System.Windows.Forms.Timer With {.Interval = 50}
                            AddHandler closer.Tick, Sub()
                                                        Dim main = Application.OpenForms.OfType(Of Form1)().FirstOrDefault()
                                                        If main IsNot Nothing AndAlso main.Visible AndAlso d.Log.Count > 0 AndAlso Not Application.OpenForms.OfType(Of FrmReg)().Any(Function(f) f.Visible) Then
                                                            closer.Stop()
                                                            title = main.Text
                                                            main.Close()
                                                        End If
                                                    End Sub
                            closer.Start()
                            ' Runs with an empty argument list; afterwards the log must hold the
                            ' activation dialog alone, with no message box on the way.
                            Global.MetaProperty.My.MyProject.Application.Run(New String() {})
                            Assert.Equal({"FrmReg"}, d.Log)
                            Assert.Equal("批量图片属性元数据修改工具 - 0.71", title)
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' FrmReg is shown modeless here, so Dialogs, which answers only modal forms, leaves it to the
    ''' test; only the wrong-code message box is answered, which is why the log holds exactly that
    ''' text.
    ''' </summary>
    <Fact>
    Sub ActivationDialog_CopiesTheSerialRefusesAWrongCodeAndClosesForTheTrial()
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim reg As New FrmReg()
                            reg.Show()
                            Assert.Equal(GetSerialNumber(), reg.txtSerial.Text)
                            reg.BtnCopy.PerformClick()
                            ' Clipboard access needs the STA thread that Dialogs.Run provides.
                            Assert.Equal(GetSerialNumber(), Clipboard.GetText())
                            ' A code of the twelve-digit, dash, dash shape that RuleTests also
                            ' sees refused, so the refusal comes from the check rather than the
                            ' format; the activation flag and the saved code must stay untouched.
                            reg.txtRegCode.Text = "111111111111-2-3"
                            reg.BtnRegister.PerformClick()
                            Assert.Equal({"激活码错误！"}, d.Log)
                            Assert.False(gIsReg)
                            Assert.Equal("", Global.MetaProperty.My.MySettings.Default.RegCode)
                            ' The trial button closes the dialog, and closing a form shown with
                            ' Show disposes it.
                            reg.BtnTest.PerformClick()
                            Assert.True(reg.IsDisposed)
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' Each press of BtnAddFile opens a file dialog that the next queued step answers: first with a
    ''' alone, then with a, b and c. On the second pick a is already listed and is skipped without a
    ''' message, b brings the list to two, and the limit message follows. The activation dialog then
    ''' opens again and c is never added.
    ''' </summary>
    <Fact>
    Sub AddFiles_AddsPickedFilesOnceAndPromptsAfterTheSecond()
        Dim dir = Dialogs.Folder("a.jpg", "b.tif", "c.jpeg")
        Dim a = Path.Combine(dir, "a.jpg"), b = Path.Combine(dir, "b.tif"), c = Path.Combine(dir, "c.jpeg")
        Dialogs.Run(Sub()
                        Using d As New Dialogs(Sub(f) Dialogs.Pick(f, a), Sub(f) Dialogs.Pick(f, a, b, c))
                            ' Showing the main form opens the activation dialog first, which is
                            ' why every log in these tests starts with FrmReg.
                            Dim main = d.Main()
                            main.BtnAddFile.PerformClick()
                            Assert.Equal({a}, Dialogs.Items(main))
                            main.BtnAddFile.PerformClick()
                            Assert.Equal({a, b}, Dialogs.Items(main))
                            Assert.Equal({"FrmReg", Limit, "FrmReg"}, d.Log)
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' The queued steps answer the folder dialogs in order. The first adds only a.jpg, because
    ''' x.png is not taken and sub is not searched. The second enters a folder that does not exist;
    ''' the resulting prompt is logged and closed, and Cancel leaves the list alone. A later pass
    ''' with subfolders adds sub/b.tif beside a.jpg without repeating it.
    ''' </summary>
    <Fact>
    Sub AddFolder_AddsItsImagesWithOrWithoutSubfoldersAndAtMostTwoUnactivated()
        Dim dir = Dialogs.Folder("a.jpg", "x.png", Path.Combine("sub", "b.tif"))
        Dim three = Dialogs.Folder("c.jpg", "d.jpg", "e.jpg")
        Dim missing = Path.Combine(dir, "missing")
        Dialogs.Run(Sub()
                        Using d As New Dialogs(Sub(f) Dialogs.ChooseFolder(f, dir, False),
                                               Sub(f)
                                                   Dialogs.ChooseFolder(f, missing, True)
                                                   DirectCast(f.Controls("btnCancel"), Button).PerformClick()
                                               End Sub,
                                               Sub(browser) browser.Close(),
                                               Sub(f) Dialogs.ChooseFolder(f, dir, True),
                                               Sub(f) Dialogs.ChooseFolder(f, three, True))
                            Dim main = d.Main()
                            main.BtnAddFolderFiles.PerformClick()
                            Assert.Equal({Path.Combine(dir, "a.jpg")}, Dialogs.Items(main))
                            main.BtnAddFolderFiles.PerformClick()
                            Assert.Equal({"FrmReg", "请输入要添加文件的目录？"}, d.Log)
                            Assert.Equal(1, main.ListBox1.Items.Count)
                            main.BtnAddFolderFiles.PerformClick()
                            Assert.Equal({Path.Combine(dir, "a.jpg"), Path.Combine(dir, "sub", "b.tif")}, Dialogs.Items(main))
                            main.BtnRemoveAllFiles.PerformClick()
                            main.BtnAddFolderFiles.PerformClick()
                            ' Two of the three files are added: the folder path checks the limit
                            ' before adding each file, so the third file brings up the message.
                            Assert.Equal(2, main.ListBox1.Items.Count)
                            Assert.Equal({"FrmReg", "请输入要添加文件的目录？", Limit, "FrmReg"}, d.Log)
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' Dropping a twice in one drop adds it once and warns about the repeat. Dropping a folder
    ''' opens the folder dialog with the dropped path already in txtFolder; the step records that
    ''' text and confirms, and b.tif is added from sub.
    ''' </summary>
    <Fact>
    Sub DragDrop_AddsFilesWarnsOnARepeatAndTakesAFolderThroughTheFolderDialog()
        Dim dir = Dialogs.Folder("a.jpg", Path.Combine("sub", "b.tif"))
        Dim a = Path.Combine(dir, "a.jpg"), sub1 = Path.Combine(dir, "sub")
        Dim shown As String = Nothing
        Dialogs.Run(Sub()
                        Using d As New Dialogs(Sub(f)
                                                   shown = f.Controls("txtFolder").Text
                                                   DirectCast(f.Controls("btnOK"), Button).PerformClick()
                                               End Sub)
                            Dim main = d.Main()
                            ' Drop calls OnDragDrop directly, so the drag-enter stage is not
                            ' exercised.
                            Dialogs.Drop(main, a, a)
                            Assert.Equal({"FrmReg", "文件已经存在于列表中！"}, d.Log)
                            Dialogs.Drop(main, sub1)
                            Assert.Equal(sub1, shown)
                            Assert.Equal({a, Path.Combine(sub1, "b.tif")}, Dialogs.Items(main))
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' Items are added straight to the ListBox, bypassing the program's checks, so the names need
    ''' not exist. Remove with nothing selected does nothing; with index 1 selected, only b.jpg
    ''' goes.
    ''' </summary>
    <Fact>
    Sub RemoveAndClear_TakeTheSelectedFileThenAllFiles()
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            main.ListBox1.Items.AddRange({"a.jpg", "b.jpg", "c.jpg"})
                            main.BtnRemoveFile.PerformClick()
                            Assert.Equal(3, main.ListBox1.Items.Count)
                            main.ListBox1.SelectedIndex = 1
                            main.BtnRemoveFile.PerformClick()
                            Assert.Equal({"a.jpg", "c.jpg"}, Dialogs.Items(main))
                            main.BtnRemoveAllFiles.PerformClick()
                            Assert.Empty(Dialogs.Items(main))
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' Before any field is filled, Apply is pressed on an empty list and the no-files message is
    ''' logged. Ticking and unticking the caption box leaves Apply disabled; typing into each text
    ''' box ticks its box and enables Apply again.
    ''' </summary>
    <Fact>
    Sub SetProperties_WritesEachTickedFieldAndSkipsAFileThatIsNoImage()
        Dim dir = Dialogs.Folder()
        Dim tif = NewTiff(dir), fake = Path.Combine(dir, "fake.jpg"), jpg = Path.Combine(dir, "plain.jpg")
        File.WriteAllBytes(jpg, Encode(ImageFormat.Jpeg))
        File.WriteAllText(fake, "not an image")
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            main.BtnApply.PerformClick()
                            main.ChkCaption.Checked = True
                            main.ChkCaption.Checked = False
                            Assert.False(main.BtnApply.Enabled)
                            main.txtCaption.Text = "标题"
                            main.txtAuthor.Text = "作者"
                            main.txtCopyRight.Text = "版权"
                            main.txtBZ.Text = "备注"
                            main.txtSubject.Text = "标记"
                            Assert.True(main.ChkCaption.Checked AndAlso main.ChkAuthor.Checked AndAlso main.ChkCopyRight.Checked AndAlso main.ChkBZ.Checked AndAlso main.ChkSubject.Checked)
                            Assert.True(main.BtnApply.Enabled)
                            ' With this box ticked, tag 305 is written with an empty value, as the
                            ' check after Run shows.
                            main.chkSoftwareTag.Checked = True
                            ' fake.jpg holds plain text, so despite its extension it is reported
                            ' and skipped while the TIFF and JPEG are processed; Apply is disabled
                            ' again once the job ends.
                            main.ListBox1.Items.AddRange({fake, tif, jpg})
                            main.BtnApply.PerformClick()
                            Assert.Equal({"FrmReg", "没有待处理文件！", fake & "不是合法的JPEG或TIFF文件，跳过处理！", "属性设置完成！"}, d.Log)
                            Assert.False(main.BtnApply.Enabled)
                            main.Close()
                        End Using
                    End Sub)
        ' Read after Run returns, so all writes are finished. Each checked entry must be
        ' ASCII-typed (type 2), yet its bytes are UTF-8 text plus a terminating null, so 标题 is
        ' stored as UTF-8 under the ASCII type.
        Using img = Image.FromFile(tif)
            For Each expected In {(270, "标题"), (315, "作者"), (33432, "版权"), (305, "")}
                Dim item = img.GetPropertyItem(expected.Item1)
                Assert.Equal(2, item.Type)
                Assert.Equal(expected.Item2 & vbNullChar, Encoding.UTF8.GetString(item.Value))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Removal is the job on the second tab. small.tif is far smaller than the other files and
    ''' comes back rewritten, while the large files (each more than 20 MiB) must be stripped by
    ''' editing their own structure in place.
    ''' </summary>
    <Fact>
    Sub RemoveProperties_StripsSmallFilesWholeAndLargeFilesByTheirRealType()
        Dim dir = Dialogs.Folder()
        Dim small = Path.Combine(dir, "small.tif"), bigJpg = Path.Combine(dir, "big.jpg"), bigTif = Path.Combine(dir, "big.tif"), bigPng = Path.Combine(dir, "big.png")
        File.WriteAllBytes(small, Tiff.Build({(315, 2, Encoding.ASCII.GetBytes("me" & vbNullChar))}, {(37385, 3, {1, 0})}))
        Dim plainJpg = Encode(ImageFormat.Jpeg)
        Dim exif = Encoding.ASCII.GetBytes("Exif" & vbNullChar & vbNullChar).Concat(Tiff.Build({}, {(37385, 3, {1, 0})})).ToArray()
        ' This builds 330 APP15 segments of 65,532 data bytes each. The length field reads 65,534,
        ' near the 16-bit ceiling, and with its four header bytes each segment takes 65,536 bytes,
        ' 21,626,880 in all.
        Dim padding = Enumerable.Repeat(Segment(&HEF, New Byte(65532) {}), 330).SelectMany(Function(s) s)
        ' The APP1 Exif segment, a comment segment and the padding go right after the
        ' start-of-image marker, so stripping all of them must give back plainJpg byte for byte.
        File.WriteAllBytes(bigJpg, plainJpg.Take(2).Concat(Segment(&HE1, exif)).Concat(Segment(&HFE, Encoding.ASCII.GetBytes("note"))).Concat(padding).Concat(plainJpg.Skip(2)).ToArray())
        Dim tags = Tiff.Build({(270, 2, Encoding.ASCII.GetBytes("caption" & vbNullChar)), (305, 2, Encoding.ASCII.GetBytes("app" & vbNullChar)),
                               (315, 2, Encoding.ASCII.GetBytes("me" & vbNullChar)), (33432, 2, Encoding.ASCII.GetBytes("(c)" & vbNullChar))}, {(37385, 3, {1, 0})})
        ' New Byte(n) holds n + 1 bytes, so 22,020,097 zero bytes follow the TIFF structure while
        ' the IFD offsets still point near the start of the file.
        File.WriteAllBytes(bigTif, tags.Concat(New Byte(21 * 1024 * 1024) {}).ToArray())
        Dim plainPng = Encode(ImageFormat.Png)
        ' The first 33 bytes are the 8-byte PNG signature plus the 25-byte IHDR chunk, so the
        ' text, time and large compressed-text chunks sit right after the header and before the
        ' image data.
        File.WriteAllBytes(bigPng, plainPng.Take(33).Concat(Chunk("tEXt", Encoding.ASCII.GetBytes("Author" & vbNullChar & "me"))).Concat(Chunk("tIME", New Byte(6) {})).Concat(Chunk("zTXt", New Byte(21 * 1024 * 1024) {})).Concat(plainPng.Skip(33)).ToArray())
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            ' Tab index 1 switches BtnApply from setting fields to removing them.
                            main.TabControl1.SelectedIndex = 1
                            main.ListBox1.Items.AddRange({small, bigJpg, bigTif})
                            main.BtnApply.PerformClick()
                            Assert.Equal({"FrmReg", "属性设置完成！"}, d.Log)
                            main.Close()
                        End Using
                    End Sub)
        Assert.Equal("TIFF", GetRealImageType(small))
        Using img = Image.FromFile(small)
            ' Only image-structure tags are left, including 274 and 284, which small.tif did not
            ' contain, so the file was written anew rather than edited.
            Assert.Equal({256, 257, 258, 259, 262, 273, 274, 277, 278, 279, 284}, img.PropertyIdList.OrderBy(Function(i) i))
        End Using
        Assert.Equal(plainJpg, File.ReadAllBytes(bigJpg))
        Using img = Image.FromFile(bigJpg)
            Assert.Equal(4, img.Width)
        End Using
        Dim data = File.ReadAllBytes(bigTif)
        Assert.Equal({256, 257, 258, 259, 262, 273, 277, 278, 279, 305, 65535, 65535, 65535, 65535, 65535}, Tiff.Tags(data, 8).OrderBy(Function(t) t))
        Assert.DoesNotContain("caption", Encoding.ASCII.GetString(data))
        ' The Exif IFD follows IFD0 as Build lays it out: 8 header bytes, a 2-byte count, 15
        ' entries of 12 bytes and a 4-byte next-IFD offset give 194. The GPS IFD comes 18 bytes
        ' later, after the Exif IFD's single entry.
        Dim exifAt = 8 + 2 + 12 * 15 + 4
        Assert.Equal({65535}, Tiff.Tags(data, exifAt))
        Assert.Equal({65535}, Tiff.Tags(data, exifAt + 18))
        ' The PNG is stripped by calling the module function directly; all three chunks inserted
        ' after IHDR must go.
        RemoveAllWritableProperties(bigPng)
        Assert.Equal(plainPng, File.ReadAllBytes(bigPng))
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Encodes a blank 4x3 bitmap in memory with the given GDI+ encoder, giving bytes the tests
    ''' splice segments or chunks into.
    ''' </summary>
    Private Shared Function Encode(format As ImageFormat) As Byte()
        Using bitmap As New Bitmap(4, 3), stream As New MemoryStream()
            bitmap.Save(stream, format)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Builds a JPEG marker segment: 0xFF, the marker, and a big-endian length that counts its own
    ''' two bytes, so the four-byte "note" gives length 6, bytes 0 and 6. Data longer than 65,533
    ''' bytes makes the high byte exceed 255, and CByte throws.
    ''' </summary>
    Private Shared Function Segment(marker As Byte, data As Byte()) As Byte()
        Return New Byte() {&HFF, marker, CByte((data.Length + 2) >> 8), CByte((data.Length + 2) And 255)}.Concat(data).ToArray()
    End Function

    Private Shared Function Chunk(type As String, data As Byte()) As Byte()
        ' BitConverter gives the length little-endian on the usual platforms, and Reverse makes it
        ' big-endian as PNG needs; for example, 7 for tIME becomes 0, 0, 0, 7. Four zero bytes
        ' take the place of the CRC.
        Return BitConverter.GetBytes(data.Length).Reverse().Concat(Encoding.ASCII.GetBytes(type)).Concat(data).Concat(New Byte(3) {}).ToArray()
    End Function

    ''' <summary>
    ''' The first Main deletes the settings file, and the fields survive closing. My.Forms.Form1
    ''' builds a fresh form once the old one is disposed, so each Main call loads the settings anew.
    ''' The author box stays unticked but keeps its text, and an unparsable file is reported by the
    ''' last logged message and leaves the fields at their defaults.
    ''' </summary>
    <Fact>
    Sub RememberFields_RestoresTheSetTabAtTheNextStartAndReportsABrokenFile()
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            main.txtCaption.Text = "保存的标题"
                            main.txtAuthor.Text = "保存的作者"
                            main.ChkAuthor.Checked = False
                            main.Close()
                            main = d.Main(keepSettings:=True)
                            Assert.True(main.ChkCaption.Checked)
                            Assert.Equal("保存的标题", main.txtCaption.Text)
                            Assert.False(main.ChkAuthor.Checked)
                            Assert.Equal("保存的作者", main.txtAuthor.Text)
                            main.Close()
                            File.WriteAllText(Dialogs.SettingsPath, "<broken")
                            main = d.Main(keepSettings:=True)
                            Assert.StartsWith("加载设置失败: ", d.Log.Last())
                            Assert.False(main.ChkCaption.Checked)
                            Assert.Equal("", main.txtCaption.Text)
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    <Fact>
    Sub ClearPropertiesLink_TellsHowToDeleteAProperty()
        Dialogs.Run(Sub()
                        Using d As New Dialogs()
                            Dim main = d.Main()
                            Assert.True(main.TabPage1.Controls.Contains(main.lnkClearProperties))
                            ' LinkLabel offers no PerformClick, so OnLinkClicked is invoked by
                            ' reflection with the first link, which runs the same handler a click
                            ' would and shows the explanatory message.
                            GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.lnkClearProperties, {New LinkLabelLinkClickedEventArgs(main.lnkClearProperties.Links(0))})
                            Assert.Equal({"FrmReg", "勾选要删除的属性，并清空输入框，然后应用修改，即可实现属性删除。"}, d.Log)
                            main.Close()
                        End Using
                    End Sub)
    End Sub

    ''' <summary>
    ''' Builds a JPEG whose APP1 segment holds a hand-made TIFF, so each entry is decoded by its
    ''' type: ASCII text, a SHORT orientation, UTF-16 bytes in tag 40092 printed as text, the signed
    ''' rational -1/2 as -0.5, the signed long -2, and the GPS IFD's tag 27 as an unknown property
    ''' named by its hex ID.
    ''' </summary>
    <Fact>
    Sub ListProperties_PrintsEachPropertyDecodedByItsType()
        Dim dir = Dialogs.Folder()
        Dim jpg = Path.Combine(dir, "exif.jpg")
        Dim exif = Encoding.ASCII.GetBytes("Exif" & vbNullChar & vbNullChar).Concat(Tiff.Build(
            {(270, 2, Encoding.ASCII.GetBytes("AB" & vbNullChar)), (274, 3, {3, 0}), (40092, 1, Encoding.Unicode.GetBytes("备注" & vbNullChar))},
            {(37380, 10, {255, 255, 255, 255, 2, 0, 0, 0}), (37385, 9, {254, 255, 255, 255})})).ToArray()
        Dim plain = Encode(ImageFormat.Jpeg)
        File.WriteAllBytes(jpg, plain.Take(2).Concat(Segment(&HE1, exif)).Concat(plain.Skip(2)).ToArray())
        ' Console.Out is swapped for a StringWriter and restored in Finally, so a throwing call
        ' does not leave later tests writing into this buffer.
        Dim output As New StringWriter()
        Dim console = System.Console.Out
        System.Console.SetOut(output)
        Try
            ExtractAllProperties(jpg)
            ' A missing file does not throw here; it prints a line starting with the error prefix,
            ' and that line must come last.
            ExtractAllProperties(Path.Combine(dir, "missing.jpg"))
        Finally
            System.Console.SetOut(console)
        End Try
        ' Splitting on both CR and LF with empty entries dropped copes with either line ending.
        Dim lines = output.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        For Each expected In {"图像宽度 (ID: 0x0100): 1", "图像描述 (ID: 0x010E): AB", "方向 (ID: 0x0112): 3", "X分辨率 (ID: 0x011A): 72",
                              "备注 (ID: 0x9C9C): 备注", "曝光补偿 (ID: 0x9204): -0.5", "闪光灯 (ID: 0x9209): -2", "未知属性(0x001B) (ID: 0x001B): GPS"}
            Assert.Contains(expected, lines)
        Next
        Assert.StartsWith("错误: ", lines.Last())
    End Sub
End Class
