Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

''' <summary>
''' Writes text tags into images and strips metadata from them. Each routine builds its result in
''' the system temp folder under a name starting with ~PropertiesInfo, then copies it over the
''' original and deletes it, so two calls on files of the same extension at once would share one
''' temp path.
''' </summary>
Module Module2

    ' 写入图片信息的方法
    Public Sub WritePropertiesInfo(imagePath As String, pDictionary As Dictionary(Of Integer, String))

        ' Stays False in this method, so the copy back over the original below always runs.
        Dim isWriteOnImage = False


        ' Checked before any temp work, so a missing file fails early with an ArgumentException.
        If Not File.Exists(imagePath) Then Throw New ArgumentException("文件不存在")

        Dim tempDir As String = Path.GetTempPath()
        Dim fileType = Path.GetExtension(imagePath)
        ' The image is saved to this separate path because Image.FromFile keeps the source file
        ' locked until the image is disposed.
        Dim tempfile = "~PropertiesInfo" + fileType
        Dim tempImagePath As String = Path.Combine(tempDir, tempfile)

        ' 删除已有缓存（避免文件名冲突）
        If File.Exists(tempImagePath) Then File.Delete(tempImagePath)

        ' 加载图片并遍历所有EXIF属性
        Using img As Image = Image.FromFile(imagePath)


            ' 创建新的 PropertyItem
            ' 注意：直接创建 PropertyItem 实例通常不是标准用法。通常是通过 img.GetPropertyItem 获取。
            ' 实际上，保存元数据通常是通过 SetPropertyItem。

            Dim newProperty As PropertyItem

            ' 先获取任意一个已有的属性项作为模板（如果存在）
            If img.PropertyIdList.Length > 0 Then

                ' PropertyItem has no public constructor, so an existing item serves as a
                ' template; the same object is reused for every key, with Id, Type, Len and Value
                ' all set before each SetPropertyItem call.
                newProperty = img.GetPropertyItem(img.PropertyIdList(0))

            Else
                ' 如果没有任何属性，新建一个空的属性项作为模板


                Try
                    ' Images with no properties get an instance through the non-public constructor
                    ' via reflection; a failure here is reported as InvalidOperationException.
                    newProperty = CType(Activator.CreateInstance(GetType(PropertyItem), True), PropertyItem)
                Catch ex As Exception
                    Throw New InvalidOperationException("无法创建PropertyItem模板")
                End Try

            End If


            ' Each key is a tag ID and each value the text to store; SetPropertyItem replaces a
            ' tag the image already has.
            For Each pid In pDictionary.Keys

                Dim value = pDictionary(pid)

                ' --- 修改属性ID和值 ---
                newProperty.Id = pid

                Dim valueBytes As Byte()
                ' 40092 and 40094 (0x9C9C, 0x9C9E) are stored as type 1 UTF-16LE with a NUL
                ' terminator, which Module1 reads back with ParseUnicodeString. Example: Hi
                ' becomes 48 00 69 00 00 00, so Len is 6.
                If pid = 40092 OrElse pid = 40094 Then

                    ' 转换为Unicode字节数组并添加null终止符
                    newProperty.Type = 1
                    valueBytes = Encoding.Unicode.GetBytes(value + vbNullChar)
                    newProperty.Len = valueBytes.Length
                Else
                    ' Every other ID is stored as type 2 UTF-8 plus a NUL, e.g. ab becomes 61 62
                    ' 00 with Len 3; non-ASCII characters take several bytes, so Len counts bytes,
                    ' not characters.
                    newProperty.Type = 2
                    valueBytes = Encoding.UTF8.GetBytes(value + vbNullChar)
                    newProperty.Len = valueBytes.Length
                End If

                ' --- 设置新的值 ---
                ' 值必须以字节数组形式提供
                newProperty.Value = valueBytes
                ' --- 应用修改 ---

                img.SetPropertyItem(newProperty)

            Next

            ' Saved once after all items are set; Image.Save without a format uses the image's own
            ' format when an encoder for it exists, otherwise PNG.
            img.Save(tempImagePath)


        End Using

        ' 覆盖原文件
        If Not isWriteOnImage Then File.Copy(tempImagePath, imagePath, True)
        File.Delete(tempImagePath)

    End Sub


    ''' <summary>
    ''' Returns False for the listed structural tags (width, height, bits per sample, compression,
    ''' photometric interpretation, strip offsets, orientation, samples per pixel, rows per strip,
    ''' strip byte counts) and True for any other ID; 271 gives True, 273 gives False.
    ''' </summary>
    Private Function IsPropertyRemovable(propertyId As Integer) As Boolean
        ' 排除图像结构和压缩相关的必需属性

        Dim excludeProperties() As Integer = {256, 257, 258, 259, 262, 273, 274, 277, 278, 279}

        ' 只有当属性不在排除列表中时，才返回 True
        Return Not (excludeProperties.Contains(propertyId))

    End Function


    '---小尺寸文件可以采用
    '除了图像结构和压缩相关的必需属性：
    'NewSubfileType (0xFE)
    'SubfileType (0xFF)
    'ImageWidth (0x100)
    'ImageHeight (0x101)
    'BitsPerSample (0x102)
    'Compression (0x103)
    'PhotometricInterpretation (0x106)
    'StripOffsets (0x111)
    'Orientation (0x112)
    'SamplesPerPixel (0x115)
    'RowsPerStrip (0x116)
    'StripByteCounts (0x117)
    'XResolution (0x11A)
    'YResolution (0x11B)
    'PlanarConfiguration (0x11C)
    'ResolutionUnit (0x128)
    'ColorMap (0x140), ExtraSamples (0x152)等所有可写入的元数据。
    '---

    Public Sub RemoveSmallFileAllWritableProperties(ByVal filePath As String)

        ' Removes metadata by redrawing the pixels into a fresh Bitmap, which starts with no
        ' property items, and saving it with the encoder of the source's format. The whole image
        ' is decoded into memory, which is why RemoveAllWritableProperties sends only smaller
        ' files here.
        Dim tempDir As String = Path.GetTempPath()
        Dim fileType = Path.GetExtension(filePath)
        Dim tempfile = "~PropertiesInfo" + fileType
        Dim tempImagePath As String = Path.Combine(tempDir, tempfile)


        Using img As Image = Image.FromFile(filePath)
            ' 2. 创建一个新的 Bitmap 对象，尺寸与原图相同，但不包含任何元数据
            Using newImg As New Bitmap(img.Width, img.Height)
                ' 使用 Graphics 对象将原图内容绘制到新图中
                Using g As Graphics = Graphics.FromImage(newImg)
                    ' Drawing into an explicit rectangle of the source's pixel size fills the
                    ' target exactly; drawing at a point alone would scale by the two images'
                    ' resolutions.
                    g.DrawImage(img, New Rectangle(0, 0, newImg.Width, newImg.Height))
                End Using

                ' 3. 设置编码器参数
                Dim encoderParams As New EncoderParameters(1)
                encoderParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.SaveFlag, CLng(EncoderValue.MultiFrame))

                ' 4. 获取原图格式的编码器
                Dim codecInfo As ImageCodecInfo = GetEncoder(img.RawFormat)

                ' 5. 保存新图像，自动丢弃所有元数据
                newImg.Save(tempImagePath, codecInfo, encoderParams)
            End Using
        End Using

        ' 覆盖原文件
        File.Copy(tempImagePath, filePath, True)
        File.Delete(tempImagePath)


    End Sub
    '---大尺寸超过20M的
    Public Sub RemoveAllWritableProperties(ByVal filePath As String)

        Dim fi As FileInfo = New FileInfo(filePath)


        ' Files over 20 MiB (20,971,520 bytes) are rewritten byte-wise without a full decode,
        ' chosen by header signature; GIF and Unknown at that size fall through unchanged. Smaller
        ' files always take the redraw path, whatever their format.
        If fi.Length > 20 * 1024 * 1024 Then
            ' 先获取图片的真实格式
            Dim realFormat As String = GetRealImageType(filePath)
            If realFormat.Equals("JPEG") Then
                RemoveJPGWritableProperties(filePath)
            ElseIf realFormat.Equals("PNG") Then

                RemovePngProperties(filePath)

            ElseIf realFormat.Equals("TIFF") Then

                RemoveTiffProperties(filePath)

            End If
        Else
            RemoveSmallFileAllWritableProperties(filePath)
        End If

    End Sub

    ''' <summary>
    ''' Looks up the decoder, not the encoder, registered for a format's GUID and returns Nothing
    ''' when none matches.
    ''' </summary>
    Private Function MyGetEncoder(format As ImageFormat) As ImageCodecInfo

        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageDecoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next codec
        Return Nothing

    End Function
    ''----大尺寸>20M 
    Public Sub RemoveJPGWritableProperties(ByVal filePath As String)

        ' Copies a JPEG marker by marker into the temp file, dropping APP1–APP15 (0xE1–0xEF) and
        ' COM segments and keeping all else, APP0 included, byte for byte.
        Dim tempDir As String = Path.GetTempPath()
        Dim fileType = Path.GetExtension(filePath).ToLower()
        Dim tempfile = "~PropertiesInfo" + fileType

        Dim rImagePath = filePath
        Dim wImagePath = Path.Combine(tempDir, tempfile)
        ' 读取文件流（逐字节处理）
        Using reader As New FileStream(rImagePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using writer As New FileStream(wImagePath, FileMode.Create, FileAccess.Write, FileShare.None)
                ' 循环处理每个JPEG段
                While reader.Position < reader.Length
                    Dim currentByte As Integer = reader.ReadByte()
                    If currentByte = -1 Then Exit While ' 读取到文件末尾

                    ' 处理标记字节 (0xFF)

                    If currentByte = &HFF Then

                        ' The byte after 0xFF picks the path: SOI (216), EOI (217) and restart
                        ' markers (208–215) carry no length and are copied directly; SOS (218)
                        ' starts scan copying; any other marker has a 2-byte big-endian length.
                        Dim nextByte As Integer = reader.ReadByte()
                        If nextByte = -1 Then Exit While
                        ' 检查段类型
                        If nextByte = 216 OrElse nextByte = 217 OrElse (nextByte >= 208 AndAlso nextByte <= 215) Then

                            ' SOI(0xD8), EOI(0xD9), 和重启标记(0xD0-0xD7)直接写入

                            writer.WriteByte(255)
                            writer.WriteByte(nextByte)

                            ' 如果遇到EOI，停止处理
                            If nextByte = 217 Then
                                ' Anything after EOI is not copied, so bytes past the image end
                                ' are dropped.
                                Exit While
                            End If

                        ElseIf nextByte = 218 Then

                            writer.WriteByte(255)
                            writer.WriteByte(nextByte)
                            '0xSCAN(0xDA)
                            '处理SOS段 - 需要逐字节处理直到下一个标记
                            Dim sosLenHigh As Integer = reader.ReadByte() ' 0xDA后的第一个字节
                            Dim sosLenLow As Integer = reader.ReadByte() ' 0xDA后的第二个字节
                            If sosLenHigh = -1 Then Exit While
                            If sosLenLow = -1 Then Exit While
                            ' The SOS length counts its own two bytes, so sosLength − 2 header
                            ' bytes follow; an array with upper bound sosLength − 3 holds exactly
                            ' that many, e.g. 12 gives 10 bytes.
                            Dim sosLength As Integer = (sosLenHigh << 8) Or sosLenLow
                            writer.WriteByte(sosLenHigh) ' 写入长度高字节
                            writer.WriteByte(sosLenLow) ' 写入长度低字节
                            Dim sosSegment(sosLength - 3) As Byte '长度需要减去前面已经读取的字节
                            reader.Read(sosSegment, 0, sosSegment.Length)
                            writer.Write(sosSegment, 0, sosSegment.Length)


                            ' 处理扫描数据 - 逐字节写入直到文件结束或EOI
                            Dim prevByte As Byte = 0
                            ' Scan data is copied byte by byte; prevByte records a preceding 0xFF
                            ' so FF 00 stuffing and restart markers keep the loop going and FF D9
                            ' ends the whole copy. Any other marker seen here is copied too and
                            ' the loop stays in scan mode, so later segments are written without
                            ' filtering.
                            Do
                                Dim scannedByte As Integer = reader.ReadByte()
                                If scannedByte = -1 Then Exit While

                                If prevByte = 255 Then
                                    If scannedByte = 0 Then
                                        ' 转义的FF 00，写入00
                                        writer.WriteByte(CType(scannedByte, Byte))
                                        prevByte = 0
                                    ElseIf scannedByte = 217 Then
                                        ' EOI标记，写入并退出
                                        writer.WriteByte(CType(scannedByte, Byte))
                                        Exit While
                                    ElseIf scannedByte >= 208 AndAlso scannedByte <= 215 Then
                                        ' 重启标记，写入并继续
                                        writer.WriteByte(CType(scannedByte, Byte))
                                        prevByte = 0
                                    Else
                                        ' 其他标记，写入并继续
                                        writer.WriteByte(CType(scannedByte, Byte))
                                        ' Keeping the byte means a run of FF fill bytes leaves
                                        ' prevByte at 0xFF, so the byte after the run is still
                                        ' checked as a marker.
                                        prevByte = scannedByte
                                    End If
                                Else
                                    ' 普通数据字节，直接写入
                                    writer.WriteByte(CType(scannedByte, Byte))
                                    prevByte = CType(scannedByte, Byte)
                                End If
                            Loop

                        Else

                            '   ----- 1. 获取段长度 -----
                            ' 读取段长度 (2字节，大端序)
                            Dim lenByte1 As Integer = reader.ReadByte()
                            Dim lenByte2 As Integer = reader.ReadByte()
                            If lenByte1 = -1 Then Exit While
                            If lenByte2 = -1 Then Exit While
                            ' Big-endian length that includes its own two bytes: 00 10 gives 16,
                            ' so 14 data bytes follow.
                            Dim segmentLength As Integer = (lenByte1 << 8) Or lenByte2
                            ' 段长度包含自身2字节，所以实际数据长度要减2
                            Dim dataLength As Integer = segmentLength - 2

                            ' ----- 2. 读取段数据 -----
                            ' 读取段的数据部分，用于后续判断
                            Dim segmentData(dataLength - 1) As Byte
                            ' The data is read before the marker decides its fate, so a dropped
                            ' segment is still consumed and the reader lands on the next marker.
                            reader.Read(segmentData, 0, dataLength)

                            ' ----- 3. 判断是否为可写入属性段 (APP) 并决定处理方式 -----

                            Select Case nextByte
                                Case 225 To 239
                                    ' APP1-APP15段（含EXIF、XMP等元数据），跳过不写入

                                Case 254
                                    ' COM（注释）段 (0xFFFE)，跳过不写入

                                Case Else
                                    ' 其他所有段（DQT, DHT, DRI, SOF0等），都是编码必需的，必须原样保留
                                    writer.WriteByte(255) ' Write 0xFF 
                                    writer.WriteByte(nextByte) ' Write the marker
                                    writer.WriteByte(lenByte1) ' Write the 2-byte length field exactly as it was
                                    writer.WriteByte(lenByte2) ' that was read.
                                    writer.Write(segmentData, 0, dataLength) ' Write the segment data
                            End Select

                        End If
                    Else
                        ' 非标记字节直接写入
                        writer.WriteByte(CType(currentByte, Byte))
                    End If
                End While
            End Using ' writer 会在此处被自动关闭并同步到磁盘
        End Using ' reader 会在此处被自动关闭

        ' The temp file replaces the original only after both streams are closed by their Using
        ' blocks.
        File.Copy(wImagePath, filePath, True)

        File.Delete(wImagePath)

    End Sub


    ' 辅助方法：获取图像编码器
    Private Function GetEncoder(format As ImageFormat) As ImageCodecInfo

        ' Finds the built-in encoder whose FormatID matches the format's GUID; Nothing when none
        ' matches.
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()

        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next

        Return Nothing
    End Function

    ' 保存PNG元数据到文件
    Public Sub RemovePngProperties(filePath As String)

        ' PNG is an 8-byte signature, copied unchecked, followed by chunks of a 4-byte big-endian
        ' length, a 4-byte type, the data and a 4-byte CRC. Kept chunks are copied whole, so their
        ' CRC stays valid; tEXt, zTXt, iTXt, tIME, eXIf and any unlisted type are skipped by Seek
        ' without reading.
        Dim writePath = Path.Combine(Path.GetTempPath, "~PropertiesInfo.png")
        Dim readPath = filePath

        ' 定义需要保留的块类型（关键图像数据块，以及影响图像显示的颜色、背景、尺寸等块）
        ' 其他所有辅助信息块 (如 tIME, tEXt, zTXt, iTXt) 都将被删除
        Dim keptChunks As HashSet(Of String) = New Generic.HashSet(Of String) From {
            "IHDR", "PLTE", "IDAT", "IEND", "tRNS",
            "cHRM", "gAMA", "iCCP", "sBIT", "sRGB",
            "bKGD", "hIST", "pHYs", "sPLT"
        }

        Using readerStream As FileStream = New FileStream(readPath, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using writerStream As New FileStream(writePath, FileMode.Create, FileAccess.Write, FileShare.None)

                ' 1. 复制PNG文件头 (8字节)，这是标识PNG格式的签名，绝对不能丢失
                Dim signature(7) As Byte
                readerStream.Read(signature, 0, 8)
                writerStream.Write(signature, 0, 8)

                ' 2. 逐块读取和过滤
                While readerStream.Position < readerStream.Length
                    ' 读取块长度 (4字节)
                    Dim chunkLengthBytes(3) As Byte
                    Dim bytesRead = readerStream.Read(chunkLengthBytes, 0, 4)
                    If bytesRead < 4 Then Exit While ' 文件末尾不足4字节

                    ' Length excludes type and CRC: 00 00 00 0D gives 13, the IHDR size.
                    Dim chunkLength = (CInt(chunkLengthBytes(0)) << 24) Or
                                  (CInt(chunkLengthBytes(1)) << 16) Or
                                  (CInt(chunkLengthBytes(2)) << 8) Or
                                  CInt(chunkLengthBytes(3))

                    ' 读取块类型 (4字节)
                    Dim chunkTypeBytes(3) As Byte
                    readerStream.Read(chunkTypeBytes, 0, 4)
                    Dim chunkType = System.Text.Encoding.ASCII.GetString(chunkTypeBytes)

                    ' 判断是否保留该块：只保留列表中的块，其他块全部删除
                    If keptChunks.Contains(chunkType) Then
                        ' 保留此块：写入 长度、类型 字段
                        writerStream.Write(chunkLengthBytes, 0, 4)
                        writerStream.Write(chunkTypeBytes, 0, 4)

                        ' 保留此块：复制 数据 字段 + 4字节CRC校验码
                        Dim remaining = chunkLength + 4 ' 数据长度 + CRC长度
                        ' The buffer is capped at 81,920 bytes and sized down for small chunks:
                        ' IHDR's 13 + 4 gives a 17-byte buffer.
                        Dim copyBuffer(Math.Min(remaining, 81920) - 1) As Byte
                        While remaining > 0
                            Dim toRead As Integer = Math.Min(remaining, copyBuffer.Length)
                            Dim actuallyRead As Integer = readerStream.Read(copyBuffer, 0, toRead)
                            writerStream.Write(copyBuffer, 0, actuallyRead)
                            remaining -= actuallyRead
                        End While
                    Else
                        ' 删除此块：跳过 数据 字段 + 4字节CRC校验码
                        readerStream.Seek(chunkLength + 4, SeekOrigin.Current)
                        ' 注意：不读取、不写入任何内容

                    End If


                End While
            End Using
        End Using

        ' 覆盖原文件
        File.Copy(writePath, filePath, True)

        File.Delete(writePath)

    End Sub


    ''  图片真实格式识别
    Public Function GetRealImageType(filePath As String) As String
        ' 定义图片格式的魔数数组
        Dim formatDictionary As New Dictionary(Of String, String())
        ' Signatures are kept as hyphenated hex, the form BitConverter.ToString produces; hyphens
        ' are stripped from both sides before the prefix test.
        formatDictionary.Add("PNG", {"89-50-4E-47-0D-0A-1A-0A"})
        formatDictionary.Add("JPEG", {"FF-D8"})
        formatDictionary.Add("GIF", {"47-49-46-38-39-61", "47-49-46-38-37-61"})
        formatDictionary.Add("TIFF", {"49-49-2A-00", "4D-4D-00-2A"})

        ' 读取文件头部的前几个字节
        Using fs As New FileStream(filePath, FileMode.Open)
            ' A shorter file leaves the rest of the buffer at zero. Example: FF D8 FF E0 … becomes
            ' FFD8FFE0…, which starts with FFD8 and returns JPEG.
            Dim headBuffer(7) As Byte
            fs.Read(headBuffer, 0, headBuffer.Length)

            Dim fileHead As String = BitConverter.ToString(headBuffer)

            ' 检查文件头部是否与图片格式的魔数匹配
            For Each formatEntry As KeyValuePair(Of String, String()) In formatDictionary
                Dim formatName As String = formatEntry.Key
                Dim formatSignatures As String() = formatEntry.Value

                ' No two formats here share a first byte, so the dictionary's order does not
                ' change the answer; the returned names are the strings
                ' RemoveAllWritableProperties compares.
                If formatSignatures.Any(Function(sig) fileHead.Replace("-", "").StartsWith(sig.Replace("-", ""))) Then
                    Return formatName
                End If
            Next
        End Using

        ' 如果未匹配到已知的图片格式，返回未知类型
        Return "Unknown"
    End Function


    'TIFF 格式基础知识
    'TIFF 文件以 8 字节的文件头开始，其中包含：
    'Byte Order (2 bytes): II (0x4949) 表示小端序，MM (0x4D4D) 表示大端序
    'Magic Number (2 bytes): 42 (0x002A)
    'First IFD Offset (4 bytes): 指向第一个图像文件目录(IFD)的偏移量
    'IFD 结构:
    'Entry Count (2 bytes): 条目数量
    'Entries (12 bytes each): 每个条目包含标签ID、类型、数量和值/偏移
    'Next IFD Offset (4 bytes): 指向下一个IFD的偏移量，0表示这是最后一个IFD
    'Sub-IFDs: 包含额外的元数据，通常用于EXIF、GPS等信息
    'Value Offsets: 用于存储超过4字节的值的实际位置
    '-----
    ' 删除Tiff的属性信息

    Public Sub RemoveTiffProperties(filePath As String)

        '注意：剥离整个 EXIF IFD 会移除相机型号、拍摄设置等所有信息，但可能会在不同阅读器中改变图像的显示效果（如方向、色彩配置文件）。
        '1. 创建临时文件
        Dim writePath = Path.Combine(Path.GetTempPath, "~PropertiesInfo.tiff")
        ' 2. 将原文件复制到临时文件（因为需要完全修改）
        File.Copy(filePath, writePath, True)

        ' 4. 以读写模式打开临时文件
        Using tiffStream As New FileStream(writePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None, 1024 * 1024)

            ' --- 读取TIFF头部 ---
            ' 读取字节顺序
            Dim byteOrderMark As Integer = tiffStream.ReadByte() << 8 Or tiffStream.ReadByte()

            ' The file is edited as a copy in place: entries are overwritten at their own
            ' positions and data is zeroed or blanked, so no bytes move and every offset stays
            ' valid. II and MM read the same in either byte order, so the mark matches before the
            ' order is known.
            Select Case byteOrderMark
                Case &H4949, &H4D4D ' "II" 小端序, "MM" 大端序
                    Dim isLittleEndian As Boolean = (byteOrderMark = &H4949)

                    ' 验证魔数
                    Dim magicNumber As UInt32 = ReadUShort(tiffStream, isLittleEndian)
                    If magicNumber <> 42 Then
                        ' A wrong magic number returns before the copy-back, leaving the original
                        ' untouched; the Case Else below does the same.
                        Return
                    End If

                    ' 获取首个IFD的偏移量
                    Dim firstIfdOffset As UInt32 = ReadUInt32(tiffStream, isLittleEndian)

                    ' 5. 遍历所有IFD
                    Dim currentIfdOffset = firstIfdOffset
                    ' The visited set stops a cycle in the next-IFD chain, and an offset at or
                    ' past the end ends the walk. Every IFD in this chain, thumbnail IFD included,
                    ' gets the selective rule; only sub-IFDs reached through EXIF and GPS pointers
                    ' are cleared completely.
                    Dim visitedIfdOffsets As New HashSet(Of UInt32)
                    While currentIfdOffset <> 0 AndAlso currentIfdOffset < tiffStream.Length AndAlso visitedIfdOffsets.Add(currentIfdOffset)
                        ' 处理当前IFD：这会移除标签并返回下一个IFD的偏移量
                        currentIfdOffset = ProcessIfd(tiffStream, currentIfdOffset, isLittleEndian, True)
                    End While
                Case Else
                    ' 不是有效的TIFF格式，不做处理
                    Return
            End Select

        End Using

        ' 覆盖原文件
        File.Copy(writePath, filePath, True)
        File.Delete(writePath)

    End Sub


    ''' <summary>
    ''' 处理单个IFD：移除敏感标签，并返回下一个IFD的偏移量。
    ''' </summary>
    Private Function ProcessIfd(destStream As Stream, ifdOffset As UInt32, isLittleEndian As Boolean, isMainIfd As Boolean) As UInt32
        ' Reads a 2-byte entry count, then 12-byte entries (tag, type, count, value or offset),
        ' then the 4-byte next-IFD offset, which it returns. Removed entries are rewritten in
        ' place as tag 0xFFFF with zero type, count and value, so the count and layout stay the
        ' same.
        destStream.Position = ifdOffset

        ' 读取当前IFD的条目数
        Dim entryCount As UInt32 = ReadUShort(destStream, isLittleEndian)

        ' 遍历 IFD 中的每个条目
        For i As Integer = 0 To CInt(entryCount - 1)

            ' Saved so the entry can be rewritten and the next one found after wipes and recursion
            ' have moved the stream.
            Dim entryPosition = destStream.Position ' 记录当前条目起始位置

            ' 读取条目结构
            Dim tag As UInt32 = ReadUShort(destStream, isLittleEndian)      ' 标签ID
            Dim tagType As UInt32 = ReadUShort(destStream, isLittleEndian)  ' 数据类型
            Dim count As UInt32 = ReadUInt32(destStream, isLittleEndian)    ' 数据数量
            Dim valueOffset As UInt32 = ReadUInt32(destStream, isLittleEndian) ' 值或偏移量

            ' ---- 判断是否要删除的标签 ----
            Dim shouldRemove As Boolean = False


            If isMainIfd Then
                ' 在 IFD0 中，策略是删除“敏感”标签以及所有私有标签（标签ID >= 0x8000）
                shouldRemove = (tag = &H8769 OrElse       ' ExifIFD
                        tag = &H8825 OrElse       ' GPSIFD
                        tag = 700 OrElse       ' XMP
                        tag = 33723 OrElse       ' IPTC
                        tag = &H9286 OrElse       ' UserComment (用户备注) - 最可能隐私
                        tag = 50706 OrElse       ' DNGVersion
                        tag = 33432 OrElse       ' Copyright (版权) - 隐私
                        tag = 315 OrElse       ' Artist (艺术家) - 隐私
                        tag = 270 OrElse        ' ImageDescription (图像描述)
                        tag = 271 OrElse        ' Make (制造商) - 可选
                        tag >= &H8000)           ' 删除任何自定义私有标签（可能包含敏感信息）

            Else
                ' 在 IFD1, ExifIFD, GPSIFD 中，我们删除所有标签。
                shouldRemove = True

            End If


            If shouldRemove Then

                ' 计算数据大小（字节）
                Dim byteCount As UInt32 = GetTagByteCount(tagType, count)
                ' 计算数据真实位置
                Dim dataOffset As UInt32 = If(byteCount > 4, valueOffset, CUInt(entryPosition + 8))

                ' 清理外部数据（如有）
                If tag = 33723 AndAlso byteCount > 0 AndAlso dataOffset > 0 Then WipeIPTCData(destStream, dataOffset, byteCount)   ' 清理 IPTC 数据
                ' For inline IPTC or XMP values dataOffset points into the entry, which is cleared
                ' below anyway.
                If tag = 700 AndAlso byteCount > 0 AndAlso dataOffset > 0 Then WipeXMPData(destStream, dataOffset, byteCount)   ' 清理 XMP 数据


                ' 清零其他存放在条目之外的值（如较长的作者、描述、版权文字）
                If tag <> 33723 AndAlso tag <> 700 AndAlso byteCount > 4 AndAlso dataOffset < destStream.Length Then
                    ' Clipped at the end of the file. A single LONG pointer is 4 bytes and inline,
                    ' so an EXIF or GPS sub-IFD is not zeroed here and is still intact for the
                    ' recursion below.
                    destStream.Position = dataOffset
                    Dim zeros(CInt(Math.Min(byteCount, destStream.Length - dataOffset)) - 1) As Byte
                    destStream.Write(zeros, 0, zeros.Length)
                End If

                ' 对于ExifIFD, GPSIFD，递归处理
                If isMainIfd AndAlso (tag = &H8769 OrElse tag = &H8825) Then     ' ExifIFD(34665),GPSIFD(34853)
                    ' 处理ExifIFD/GPSIFD
                    If valueOffset <> 0 AndAlso valueOffset < destStream.Length Then
                        ' With isMainIfd False every entry of the sub-IFD is cleared; the returned
                        ' next offset is ignored, so only that one sub-IFD is visited.
                        ProcessIfd(destStream, valueOffset, isLittleEndian, False)

                    End If

                End If

                ' 将标签ID改为无效值（65535）
                destStream.Position = entryPosition
                ' Position is reset first because wipes and recursion moved the stream; 0xFFFF is
                ' written as FF FF in either byte order.
                WriteUShort(destStream, isLittleEndian, &HFFFF)

                ' 清零计数、类型、值/偏移
                WriteUShort(destStream, isLittleEndian, 0) ' Clear DataType
                WriteUInt32(destStream, isLittleEndian, 0) ' Clear Count
                WriteUInt32(destStream, isLittleEndian, 0) ' Clear ValueOffset
            End If

            ' 移动到下一条目
            destStream.Position = entryPosition + 12

        Next

        ' 读取并返回下一个IFD的偏移量
        Dim nextIfdOffset As UInt32 = ReadUInt32(destStream, isLittleEndian)
        ' The value comes from the field right after the last entry; 0 there ends the caller's
        ' loop.
        Return nextIfdOffset

    End Function

    ' --- 辅助函数 ---

    Private Function GetTagByteCount(tagType As UInt32, tagCountVal As UInt32) As UInt32

        ' Types outside these cases, such as 6, 8, 11 and 12, keep the default of 1 byte per
        ' component. Example: type 5 with count 3 gives 24 bytes.
        Dim bytesPerComponent As UInt32 = 1

        Select Case tagType
            Case 1, 2, 7 ' BYTE, ASCII, UNDEFINED
                bytesPerComponent = 1
            Case 3 ' SHORT
                bytesPerComponent = 2
            Case 4, 9 ' LONG, SLONG
                bytesPerComponent = 4
            Case 5, 10 ' RATIONAL, SRATIONAL
                bytesPerComponent = 8
        End Select
        Return tagCountVal * bytesPerComponent

    End Function

    ''' <summary>
    ''' 将IPTC数据块中所有数据元素的内容清零。
    ''' </summary>
    Private Sub WipeIPTCData(destStream As Stream, dataOffset As UInt32, dataLength As UInt32)

        ' Walks IIM records: 0x1C, record number, dataset number, a 2-byte big-endian length, then
        ' the data, which is zeroed while markers and lengths stay. The walk stops at the first
        ' byte that is not 0x1C or at the block end. Example: 1C 02 78 00 05 plus 5 bytes zeroes
        ' those 5.
        destStream.Position = dataOffset
        Dim blockEnd As Long = Math.Min(CLng(dataOffset) + CLng(dataLength), destStream.Length)

        ' 简单遍历IPTC数据块，查找并清除明文
        While destStream.Position < blockEnd
            ' 找到IPTC数据元素的开始（0x1C是标识符）
            Dim markerByte As Integer = destStream.ReadByte()
            If markerByte <> 28 Then Exit While
            destStream.ReadByte() ' Record Number
            destStream.ReadByte() ' DataSet Number
            Dim dataLen As Integer = CInt(ReadUShort(destStream, False)) ' IPTC长度
            ' With the high bit of the length set, the next 4 bytes are read as the big-endian
            ' data length.
            If (dataLen And &H8000) <> 0 Then ' 处理大数据项
                dataLen = CInt(ReadUInt32(destStream, False))
            End If
            ' 将数据内容覆盖为零
            Dim currentPos As Long = destStream.Position
            ' Clipped to the block end; Write advances the position past the wiped bytes onto the
            ' next record.
            Dim bytesToWipe As Integer = Math.Min(dataLen, CInt(blockEnd - currentPos))
            If bytesToWipe > 0 Then
                Dim wipeData As Byte() = New Byte(bytesToWipe - 1) {}
                destStream.Write(wipeData, 0, bytesToWipe)
            End If

        End While


    End Sub


    ''' <summary>
    ''' Overwrites XMP with spaces (0x20) rather than zeros, clipped to the bytes left in the file
    ''' and to Integer.MaxValue; an offset past the end does nothing. Example: dataLength 100 with
    ''' 60 bytes left writes 60 spaces.
    ''' </summary>
    Private Sub WipeXMPData(destStream As Stream, dataOffset As UInt32, dataLength As UInt32)
        If dataOffset >= destStream.Length Then Return
        destStream.Position = dataOffset
        Dim available As Long = destStream.Length - CLng(dataOffset)
        Dim bytesToWipe As Integer = CInt(Math.Min(Math.Min(CLng(dataLength), available), CLng(Integer.MaxValue)))
        ' 创建空格缓冲区
        Dim spaceBuf = New Byte(bytesToWipe - 1) {}
        For i As Integer = 0 To bytesToWipe - 1
            spaceBuf(i) = &H20 ' 空格字符
        Next

        destStream.Write(spaceBuf, 0, bytesToWipe)
    End Sub


    ''' <summary>
    ''' Returns the 16-bit value widened to UInt32. Example: II bytes 2A 00 and MM bytes 00 2A both
    ''' give 42.
    ''' </summary>
    Private Function ReadUShort(ioStream As Stream, isLittleEndian As Boolean) As UInt32
        Dim byte1 As Int32 = ioStream.ReadByte()
        Dim byte2 As Int32 = ioStream.ReadByte()
        If isLittleEndian Then
            Return CType(byte2 << 8 Or byte1, UInt32)
        Else
            Return CType(byte1 << 8 Or byte2, UInt32)
        End If
    End Function

    ''' <summary>
    ''' Example: little-endian 08 00 00 00 and big-endian 00 00 00 08 both give 8.
    ''' </summary>
    Private Function ReadUInt32(ioStream As Stream, isLittleEndian As Boolean) As UInt32
        Dim byte1 As Integer = ioStream.ReadByte()
        Dim byte2 As Integer = ioStream.ReadByte()
        Dim byte3 As Integer = ioStream.ReadByte()
        Dim byte4 As Integer = ioStream.ReadByte()
        If isLittleEndian Then
            Return CType((byte4 << 24) Or (byte3 << 16) Or (byte2 << 8) Or byte1, UInt32)
        Else
            Return CType((byte1 << 24) Or (byte2 << 16) Or (byte3 << 8) Or byte4, UInt32)
        End If
    End Function

    ''' <summary>
    ''' Mirror of ReadUShort: writes the low 16 bits in the file's byte order, so reading back gives
    ''' the same value.
    ''' </summary>
    Private Sub WriteUShort(ioStream As Stream, isLittleEndian As Boolean, value As UInt32)
        If isLittleEndian Then
            ioStream.WriteByte(CType(value And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 8 And &HFF, Byte))
        Else
            ioStream.WriteByte(CType(value >> 8 And &HFF, Byte))
            ioStream.WriteByte(CType(value And &HFF, Byte))
        End If
    End Sub

    ''' <summary>
    ''' Mirror of ReadUInt32; writing 0 through it clears a count or offset field in either byte
    ''' order.
    ''' </summary>
    Private Sub WriteUInt32(ioStream As Stream, isLittleEndian As Boolean, value As UInt32)
        If isLittleEndian Then
            ioStream.WriteByte(CType(value And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 8 And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 16 And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 24 And &HFF, Byte))
        Else
            ioStream.WriteByte(CType(value >> 24 And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 16 And &HFF, Byte))
            ioStream.WriteByte(CType(value >> 8 And &HFF, Byte))
            ioStream.WriteByte(CType(value And &HFF, Byte))
        End If
    End Sub

End Module
