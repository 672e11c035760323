''' <summary>
''' Writes a small little-endian TIFF by hand: a 1x1 grey image whose IFD0 holds the image tags, the
''' given entries and pointers to an Exif IFD holding the given Exif entries and a GPS IFD of one
''' ASCII entry.
''' </summary>
Friend Module Tiff
    Function Build(entries() As (Tag As Integer, Type As Integer, Value As Byte()), exif() As (Tag As Integer, Type As Integer, Value As Byte())) As Byte()
        Dim ifd0 = entries.ToList()
        Dim short1 = BitConverter.GetBytes(1US)
        Dim long1 = BitConverter.GetBytes(1)
        For Each e In {(256, 4, long1), (257, 4, long1), (258, 3, BitConverter.GetBytes(8US)), (259, 3, short1), (262, 3, short1),
                       (277, 3, short1), (278, 4, long1), (279, 4, long1)}
            ifd0.Add(e)
        Next
        Dim size0 = 2 + 12 * (ifd0.Count + 3) + 4
        Dim exifAt = 8 + size0, gpsAt = exifAt + 6 + 12 * exif.Length, heapAt = gpsAt + 18
        ifd0.Add((273, 4, BitConverter.GetBytes(heapAt)))
        ifd0.Add((34665, 4, BitConverter.GetBytes(exifAt)))
        ifd0.Add((34853, 4, BitConverter.GetBytes(gpsAt)))
        Dim heap As New MemoryStream()
        heap.WriteByte(128)
        Dim out As New MemoryStream()
        Dim w As New BinaryWriter(out)
        w.Write({&H49, &H49, 42, 0, 8, 0, 0, 0}.Select(Function(b) CByte(b)).ToArray())
        WriteIfd(w, ifd0.OrderBy(Function(e) e.Tag), heap, heapAt)
        WriteIfd(w, exif, heap, heapAt)
        WriteIfd(w, {(27, 2, Text.Encoding.ASCII.GetBytes("GPS" & vbNullChar))}, heap, heapAt)
        w.Write(heap.ToArray())
        Return out.ToArray()
    End Function

    Private Sub WriteIfd(w As BinaryWriter, entries As IEnumerable(Of (Tag As Integer, Type As Integer, Value As Byte())), heap As MemoryStream, heapAt As Integer)
        w.Write(CUShort(entries.Count()))
        For Each e In entries
            Dim unit = If(e.Type = 3, 2, If(e.Type = 4 OrElse e.Type = 9, 4, If(e.Type = 5 OrElse e.Type = 10, 8, 1)))
            w.Write(CUShort(e.Tag))
            w.Write(CUShort(e.Type))
            w.Write(e.Value.Length \ unit)
            If e.Value.Length > 4 Then
                w.Write(heapAt + CInt(heap.Length))
                heap.Write(e.Value, 0, e.Value.Length)
            Else
                w.Write(e.Value.Concat(New Byte(3 - e.Value.Length) {}).ToArray())
            End If
        Next
        w.Write(0)
    End Sub

    ''' <summary>The tags of the IFD at the given offset, in file order.</summary>
    Function Tags(data As Byte(), offset As Integer) As Integer()
        Return Enumerable.Range(0, BitConverter.ToUInt16(data, offset)).Select(Function(i) CInt(BitConverter.ToUInt16(data, offset + 2 + 12 * i))).ToArray()
    End Function
End Module
