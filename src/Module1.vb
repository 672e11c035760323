Imports System.Drawing.Imaging
Imports System.Text

Module Module1


    ''' <summary>
    ''' Opens the image, walks its PropertyItems and prints one name/ID/value line for each, after
    ''' the two debug lines ParsePropertyValue prints. Any exception, such as a missing or
    ''' unreadable file, is caught and printed, so callers never see it. The Using block disposes
    ''' the image, which releases the lock Image.FromFile holds on the file.
    ''' </summary>
    Public Sub ExtractAllProperties(imagePath As String)
        Try
            ' 打开图片
            Using img As Image = Image.FromFile(imagePath)
                Console.WriteLine("=== 图片属性列表 ===")

                ' 遍历所有属性
                For Each prop In img.PropertyItems
                    Dim value As String = ParsePropertyValue(prop)
                    Dim name As String = GetPropertyName(prop.Id)

                    ' 打印属性信息
                    Console.WriteLine($"{name} (ID: 0x{prop.Id:X4}): {value}")
                Next
            End Using
        Catch ex As Exception
            Console.WriteLine($"错误: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' The table is rebuilt on every call and matched by ID alone, so a GPS tag such as latitude
    ''' (2) gets the same name whichever directory it came from. IDs 40092 and 40094 are the ones
    ''' Module2 writes as Unicode text.
    ''' </summary>
    Private Function GetPropertyName(id As Integer) As String
        Dim propNames As New Dictionary(Of Integer, String) From {
            {&H100, "图像宽度"},           ' 256
            {&H101, "图像高度"},           ' 257
            {&H102, "位深度"},             ' 258
            {&H10E, "图像描述"},            ' 270
            {&H10F, "设备制造商"},           ' 271
            {&H110, "设备型号"},            ' 272
            {&H112, "方向"},               ' 274
            {&H11A, "X分辨率"},             ' 282
            {&H11B, "Y分辨率"},             ' 283
            {&H128, "分辨率单位"},          ' 296.
            {&H131, "软件信息"},            ' 305.
            {&H132, "修改时间"},            ' 306.
            {&H13B, "作者（艺术家）"},       ' 315
            {&H13E, "白点"},              ' 318
            {&H213, "YCbCr定位"},         ' 531.
            {&H8298, "版权信息"},          ' 33432.
            {&H8769, "EXIF偏移量"},        ' 34665
            {&H8825, "GPS信息偏移量"},      ' 34853
             {&H9000, "EXIF版本"},
             {&H9003, "原始时间"},          ' 36867.
     {&H9004, "数字化时间"},        ' 36868
        {&H9201, "快门速度"},         ' 37377.
    {&H9202, "光圈值"},           ' 37378.
    {&H9203, "亮度值"},           ' 37379.
    {&H9204, "曝光补偿"},         ' 37380.
    {&H9205, "最大光圈"},         ' 37381.
    {&H9206, "拍摄距离"},         ' 37382.
    {&H9207, "测光模式"},         ' 37383.
    {&H9208, "光源"},             ' 37384.
    {&H9209, "闪光灯"},           ' 37385.
    {&H920A, "焦距"},             ' 37386.
    {&H9290, "用户注释"},         ' 37520
    {&H9291, "子秒时间"},         ' 37521
    {&H9292, "子秒原始时间"},     ' 37522
    {&HA000, "FlashPix版本"},
    {&HA001, "色彩空间"},         ' 40961.
        {&HA002, "像素X尺寸"},        ' 40962.
        {&HA003, "像素Y尺寸"},        ' 40963.
    {&H2, "GPS纬度"},              ' 2
    {&H4, "GPS经度"},              ' 4
    {&H6, "GPS高度"},              ' 6
    {&H9C9C, "备注"},
    {&H9286, "BZ"},
    {&H9C9E, "标记"}
        }
        ' IDs missing from the table are shown as four-digit hex, e.g. 41728 gives 未知属性(0xA300).
        If Not propNames.ContainsKey(id) Then Return "未知属性(0x" & id.ToString("X4") & ")"
        Return propNames(id)
    End Function

    ' 解析属性值
    Private Function ParsePropertyValue(prop As System.Drawing.Imaging.PropertyItem) As String
        ' Debug output printed before the value line, with type and ID in decimal: an ASCII tag
        ' 271 prints 2x271, then 2 on the next line.
        Console.WriteLine(prop.Type.ToString + "x" + prop.Id.ToString)

        Try
            Console.WriteLine(prop.Type.ToString)
            ' Type codes follow the TIFF field types. Type 1 (BYTE) is read as UTF-16LE text,
            ' which is how Module2 stores tags 40092 and 40094; types 6, 8, 11 and 12 fall through
            ' to the unknown-format text.
            Select Case prop.Type
                ' IFD Entry Type (2 bytes) 1-12
                Case 1

                    Return ParseUnicodeString(prop.Value)

                Case 2
                    ' ASCII values are decoded as UTF-8 so the UTF-8 text Module2 writes reads
                    ' back intact; trailing NUL terminators are trimmed.
                    Return Encoding.UTF8.GetString(prop.Value).TrimEnd(Chr(0))

                Case 3 ' Short (SHORT): 2 bytes
                    'Long(LONG): 4 bytes.
                    'SLong (SLONG): 4 bytes. This kind of value is stored in two's complement representation.
                    'Rational(RATIONAL): 8 bytes. Form of numerator (4 bytes) + denominator (4 bytes).
                    'SRational (SRATIONAL): 8 bytes. Form of numerator (4 bytes) + denominator (4 bytes). This kind of value is stored in two's complement representation.

                    Return ParseShortArray(prop.Value)

                Case 4
                    Return ParseLongArray(prop.Value)


                Case 5
                    Return ParseRationalArray(prop.Value)

                Case 7
                    Return BitConverter.ToString(prop.Value)

                Case 9 'Only for Exif of general image file format (DCF)."
                    Return ParseSLongArray(prop.Value)

                Case 10 'Only for Exif of general image file format (DCF)."
                    ' Integer division drops any trailing partial block: 20 bytes give two signed
                    ' rationals, from offsets 0 and 8, joined by spaces.
                    Return String.Join(" ", Enumerable.Range(0, prop.Value.Length \ 8).Select(Function(k) ParseSRational(prop.Value, k * 8)))

                Case Else
                    Return "未知格式"
            End Select
        Catch ex As Exception
            ' Any parse failure becomes a fixed text, so the caller's loop goes on with the next
            ' property.
            Return "解析失败"
        End Try
    End Function

    ' GPS坐标解析
    Public Function ParseGPSCoordinate(data As Byte()) As String
        ' Expects three unsigned rationals of 8 bytes each (degrees, minutes, seconds), read in
        ' the machine's byte order; a zero denominator yields 0 instead of throwing. Example:
        ' 31/1, 30/1, 1500/100 give 31°30'15''.
        If data.Length < 24 Then Return "数据不完整"

        Try
            Dim degree As Double = If(BitConverter.ToUInt32(data, 4) = 0, 0.0, BitConverter.ToUInt32(data, 0) / BitConverter.ToUInt32(data, 4))
            Dim minute As Double = If(BitConverter.ToUInt32(data, 12) = 0, 0.0, BitConverter.ToUInt32(data, 8) / BitConverter.ToUInt32(data, 12))
            Dim second As Double = If(BitConverter.ToUInt32(data, 20) = 0, 0.0, BitConverter.ToUInt32(data, 16) / BitConverter.ToUInt32(data, 20))

            Return degree.ToString & "°" & minute & "'" & second & "''"
        Catch
            Return "坐标解析错误"
        End Try
    End Function

    Public Function ParseRationalArray(ByVal data As Byte()) As String


        ' 每个Rational是8字节（4字节numerator + 4字节denominator）
        Dim result As New StringBuilder()

        ' Steps through 8-byte blocks and skips a block with fewer than 8 bytes left, so 20 bytes
        ' give two values and empty input gives an empty string; Trim removes the last separator.
        For i As Integer = 0 To data.Length - 1 Step 8
            ' 确保有足够的数据
            If i + 7 < data.Length Then
                ' 读取numerator (4字节)
                Dim numerator As UInt32 = BitConverter.ToUInt32(data, i)
                ' 读取denominator (4字节)
                Dim denominator As UInt32 = BitConverter.ToUInt32(data, i + 4)
                ' The / operator on two UInt32 values yields a Double, so 72/1 gives 72 and 1/3
                ' keeps its fraction; CStr formats with the current culture.
                result.Append(CStr(If(denominator = 0, 0.0, numerator / denominator)) + " ")


            End If
        Next

        Return result.ToString.Trim
    End Function

    ''' <summary>
    ''' startIndex must leave 8 bytes, otherwise BitConverter throws and ParsePropertyValue reports
    ''' the failure. Signed parts keep their sign: -1/3 gives about -0.333.
    ''' </summary>
    Public Function ParseSRational(ByVal data As Byte(), ByVal startIndex As Integer) As Double
        ' 每个SRational是8字节（4字节numerator + 4字节denominator）


        ' 读取numerator (4字节, signed)
        Dim numerator As Int32 = BitConverter.ToInt32(data, startIndex)
        ' 读取denominator (4字节, signed)
        Dim denominator As Int32 = BitConverter.ToInt32(data, startIndex + 4)
        ' 避免除零
        Return If(denominator = 0, 0.0, numerator / denominator)
    End Function


    Public Function ParseShortArray(ByVal data As Byte()) As String


        ' 每个Short是2字节

        Dim result As New StringBuilder()

        ' An odd trailing byte is ignored: 5 bytes give two unsigned 16-bit values, from offsets 0
        ' and 2.
        For i As Integer = 0 To data.Length - 1 Step 2
            ' 确保有足够的数据
            If i + 1 < data.Length Then
                ' 读取值 (2字节)
                Dim value As UInt16 = BitConverter.ToUInt16(data, i)

                result.Append(value.ToString + " ")


            End If
        Next

        Return result.ToString.Trim
    End Function

    Public Function ParseLongArray(ByVal data As Byte()) As String


        ' 每个Long是4字节

        Dim result As New StringBuilder()

        ' Only whole 4-byte groups are read, in the machine's byte order; 10 bytes give values
        ' from offsets 0 and 4.
        For i As Integer = 0 To data.Length - 1 Step 4
            ' 确保有足够的数据
            If i + 3 < data.Length Then
                ' 读取值 (4字节)
                Dim value As UInt32 = BitConverter.ToUInt32(data, i)

                result.Append(value.ToString + " ")


            End If
        Next

        Return result.ToString.Trim
    End Function

    Public Function ParseSLongArray(ByVal data As Byte()) As String


        ' 每个SLong是4字节

        Dim result As New StringBuilder()

        ' Same walk as ParseLongArray but signed, so bytes FF FF FF FF give -1 rather than
        ' 4294967295.
        For i As Integer = 0 To data.Length - 1 Step 4
            ' 确保有足够的数据
            If i + 3 < data.Length Then
                ' 读取值 (4字节, signed)
                Dim value As Int32 = BitConverter.ToInt32(data, i)

                result.Append(value.ToString + " ")


            End If
        Next

        Return result.ToString.Trim
    End Function


    ''' <summary>
    ''' Fewer than 2 bytes give an empty string, an odd length is shown as hex, and one trailing 00
    ''' 00 is dropped. Example: the bytes Module2 writes for A, 41 00 00 00, decode to A.
    ''' </summary>
    Public Function ParseUnicodeString(data As Byte()) As String
        ' 空值检查
        If data Is Nothing OrElse data.Length < 2 Then Return ""

        ' 按Unicode字符串（UTF-16LE）解析，字节长度必须是偶数
        If data.Length Mod 2 <> 0 Then


            Return BitConverter.ToString(data)

        End If

        ' 去掉结尾的00 00终止符
        If data(data.Length - 1) = 0 AndAlso data(data.Length - 2) = 0 Then Return Encoding.Unicode.GetString(data, 0, data.Length - 2)

        Return Encoding.Unicode.GetString(data)

    End Function


End Module
