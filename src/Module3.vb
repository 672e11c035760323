' Builds a 12-character machine code from the first processor's ProcessorId and checks
' dash-separated registration codes against it in three independent ways. GetCpuID reads the ID
' through WMI, and GetSerialNumber pads it with a fixed suffix, strips leading zeros, maps hex
' letters A–F to digits, removes "000" runs and truncates. VerifyReg1 and VerifyReg2 compare
' against a serial passed in by the caller, while VerifyReg3 calls GetSerialNumber itself. Each
' test reads a different segment: VerifyReg2 reads segment 0, VerifyReg3 reads segment 1, and
' VerifyReg1 reads segments 2 onward rejoined.
Imports System.Management
Module Module3
    '应用名称
    Public Const AppName As String = "批量图片属性元数据修改工具"
    '应用版本
    Public Const AppVersion As String = "0.71"
    '注册用户
    Public strRegCode As String
    '是否已经注册过
    Public gIsReg As Boolean = False
    '独特的算法产生注册码4,3,5,7,2,9 
#Region "机器码"
    ''' <summary>
    ''' 获取计算机CPUID号
    ''' </summary>
    Public Function GetCpuID() As String
        Dim osearcher As ManagementClass
        Dim ocollection As ManagementObjectCollection
        Dim ienumerator As ManagementObjectCollection.ManagementObjectEnumerator = Nothing
        Dim result As String
        Try
            ' Queries the Win32_Processor WMI class, so the result depends on the Windows
            ' management service being available.
            osearcher = New ManagementClass("Win32_Processor")
            ocollection = osearcher.GetInstances()
            result = Nothing
            Try
                ienumerator = ocollection.GetEnumerator()
                ' Only the first processor instance is read, so multi-socket machines still yield
                ' a single ID.
                While ienumerator.MoveNext()
                    Dim omanagementobject As ManagementObject
                    omanagementobject = CType(ienumerator.Current, ManagementObject)
                    result = omanagementobject.Properties("ProcessorId").Value.ToString()
                    Exit While
                End While
            Finally
                ' The enumerator is disposed even when reading the property throws, and the outer
                ' Catch then turns any failure into an empty string.
                If ienumerator IsNot Nothing Then
                    ienumerator.Dispose()
                End If
            End Try
            Return result
        Catch generatedExceptionName As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 获得软件序列号,用于产生软件
    ''' </summary>
    Public Function GetSerialNumber() As String
        Dim strSer As String
        ' The suffix is all digits, so the letter replacements below only affect the CPU part,
        ' though "000" removal can span the join.
        strSer = GetCpuID() & "202605211405"

        '去掉序列号开头的0
        While strSer.Substring(0, 1).Equals("0")
            strSer = strSer.Substring(1)
        End While
        '替换所有的字母为数字藉以缩短长度
        '替换时应保存映射表，便于进行反映射。
        strSer = strSer.Replace("A"c, "4"c)
        strSer = strSer.Replace("B"c, "3"c)
        strSer = strSer.Replace("C"c, "5"c)
        strSer = strSer.Replace("D"c, "7"c)
        strSer = strSer.Replace("E"c, "2"c)
        strSer = strSer.Replace("F"c, "9"c)

        '去掉多余的3位0
        strSer = strSer.Replace("000", "")
        '只取前12位
        Return strSer.Substring(0, 12)

    End Function
#End Region

#Region "注册码验证"
    ''' <summary>
    ''' 算法1：以固定字符为密钥，与注册码第三段起的第0、2、4位异或，须等于机器码对应位
    ''' </summary>
    Public Function VerifyReg1(ByVal strRegCode As String, ByVal strSerial As String) As Boolean
        Dim str As String = ""
        Dim key() As Char = {"y"c, "d"c, "a"c}
        Dim i, j As Integer
        If Len(strRegCode) < 5 Or Len(strSerial) < 5 Then
            Return False
        End If
        Dim splitString() As String = Split(strRegCode, "-")
        If UBound(splitString) >= 2 Then
            ' Segments from index 2 are rejoined with "-", so "P-Q-RS-TU" gives "RS-TU".
            For i = 2 To UBound(splitString)
                str = str & splitString(i) & "-"
            Next i
            str = Left(str, Len(str) - 1)
            '去掉@
            If Len(str) > 12 Then str = Replace(str, "@" & "\", "\")
            If Len(str) > 12 Then str = Replace(str, "@" & "'", "'")
            If Len(str) > 12 Then str = Replace(str, "@" & "^", "^")
            If Len(str) < 5 Then Return False
            Dim chars1() As Char = str.ToCharArray
            Dim chars2() As Char = strSerial.ToCharArray
            i = 0
            j = 0
            ' Checks positions 0, 2 and 4 against key characters 0, 1 and 2. Example: a serial
            ' char '4' (52) XOR 'y' (121) is 77, so the code needs 'M' there.
            For i = 0 To 4 Step 2
                If (Asc(chars1(i)) Xor Asc(key(j))) <> Asc(chars2(i)) Then
                    Return False
                End If
                j += 1
            Next i
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 算法2：strRegCode第一段按固定映射表逐位对应strSerial
    ''' </summary>
    Public Function VerifyReg2(ByVal strRegCode As String, ByVal strSerial As String) As Boolean
        ' The whole code must be longer than the serial, since it holds at least three segments.
        If Len(strRegCode) <= Len(strSerial) Then Return False
        Dim splitString() As String = Split(strRegCode, "-")
        If UBound(splitString) >= 2 Then
            If Len(splitString(0)) <> Len(strSerial) Then Return False
            Dim chars1() As Char = splitString(0).ToCharArray
            Dim chars2() As Char = strSerial.ToCharArray
            Dim blnOK As Boolean
            For i As Integer = 0 To chars2.Length - 1
                ' Each serial digit has exactly one accepted code digit, so a serial starting "30"
                ' requires segment 0 to start "08".
                Select Case chars2(i)
                    Case "0"c
                        blnOK = chars1(i) = "8"c
                    Case "1"c
                        blnOK = chars1(i) = "6"c
                    Case "2"c
                        blnOK = chars1(i) = "4"c
                    Case "3"c
                        blnOK = chars1(i) = "0"c
                    Case "4"c
                        blnOK = chars1(i) = "5"c
                    Case "5"c
                        blnOK = chars1(i) = "2"c
                    Case "6"c
                        blnOK = chars1(i) = "9"c
                    Case "7"c
                        blnOK = chars1(i) = "1"c
                    Case "8"c
                        blnOK = chars1(i) = "3"c
                    Case "9"c
                        blnOK = chars1(i) = "7"c
                End Select
                If Not blnOK Then Return False
            Next
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 算法3：strRegCode明码
    ''' </summary>
    Public Function VerifyReg3(ByVal strRegCode As String) As Boolean
        ' The parameter shadows the module-level strRegCode.
        Dim splitString() As String = Split(strRegCode, "-")
        If splitString.Length >= 2 Then
            If Len(splitString(1)) > 3 Then
                Dim chars1() As Char = GetSerialNumber().ToCharArray
                '2,4,6特殊位相加必须等于注册码第二段除去最后三位数
                Return CLng(Val(chars1(2)) + Val(chars1(4)) + Val(chars1(6))) = CLng(Left(splitString(1), Len(splitString(1)) - 3))
            Else
                Return False
            End If
        End If
        Return False
    End Function
#End Region

End Module
