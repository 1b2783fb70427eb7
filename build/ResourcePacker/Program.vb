''' <summary>
''' Packs the page markup chunks (src/markup/PageName.OFFSET.html) into one Win32 resource file
''' holding resource 101, which the pages read with ReadStringResource and write with
''' WriteUTF8ResourceString(w, OFFSET, SIZE, True). Every call must have a chunk of exactly SIZE
''' bytes and every chunk a call; bytes outside the chunks are blanks.
''' Usage: ResourcePacker MARKUP_DIR PAGE_SOURCE_DIR OUTPUT.res [MINIMUM_SIZE]
''' </summary>
Module Program
    Private errors As Integer

    Private Sub Fail(message As String)
        ' MSBuild shows lines in this form as build errors.
        Console.Error.WriteLine("ResourcePacker : error SR0001: " & message)
        errors += 1
    End Sub

    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: ResourcePacker MARKUP_DIR PAGE_SOURCE_DIR OUTPUT.res [MINIMUM_SIZE]")
            Return 2
        End If
        Dim markupDir As String = args(0), sourceDir As String = args(1), outputFile As String = args(2)
        Dim minimumSize As Integer = If(args.Length > 3, Integer.Parse(args(3)), 28873)

        ' Sizes by offset from every WriteUTF8ResourceString(__w, OFFSET, SIZE, True) call.
        Dim callPattern As New Regex("WriteUTF8ResourceString\(\s*\w+\s*,\s*(\d+)\s*,\s*(\d+)\s*,\s*True\s*\)", RegexOptions.IgnoreCase)
        Dim sizes As New SortedDictionary(Of Integer, Integer)
        Dim callers As New Dictionary(Of Integer, String)
        For Each path As String In Directory.GetFiles(sourceDir, "*.vb")
            For Each m As Match In callPattern.Matches(File.ReadAllText(path))
                Dim offset As Integer = Integer.Parse(m.Groups(1).Value)
                Dim size As Integer = Integer.Parse(m.Groups(2).Value)
                If sizes.ContainsKey(offset) AndAlso sizes(offset) <> size Then
                    Fail(String.Format("offset {0} is written with two sizes ({1} and {2}) in {3}", offset, sizes(offset), size, path))
                End If
                sizes(offset) = size
                callers(offset) = System.IO.Path.GetFileName(path)
            Next
        Next

        ' Chunk files by offset.
        Dim chunks As New SortedDictionary(Of Integer, String)
        Dim total As Integer = minimumSize
        Dim files As String() = If(Directory.Exists(markupDir), Directory.GetFiles(markupDir), New String() {})
        Array.Sort(files, StringComparer.Ordinal)
        For Each path As String In files
            Dim name As String = System.IO.Path.GetFileName(path)
            Dim m As Match = Regex.Match(name, "^[^.]+\.(\d+)\.html$", RegexOptions.IgnoreCase)
            If Not m.Success Then
                Fail(String.Format("{0}: a markup chunk must be named PageName.OFFSET.html", path))
                Continue For
            End If
            Dim offset As Integer = Integer.Parse(m.Groups(1).Value)
            Dim length As Long = New FileInfo(path).Length
            If Not sizes.ContainsKey(offset) Then
                Fail(String.Format("{0}: no WriteUTF8ResourceString call writes offset {1}", path, offset))
            ElseIf length <> sizes(offset) Then
                Fail(String.Format("{0}: the file has {1} bytes but WriteUTF8ResourceString(__w, {2}, {3}, True) in {4} writes {3}", path, length, offset, sizes(offset), callers(offset)))
            End If
            If chunks.ContainsKey(offset) Then
                Fail(String.Format("{0} and {1} have the same offset {2}", chunks(offset), path, offset))
            End If
            chunks(offset) = path
            total = Math.Max(total, offset + CInt(length))
        Next
        For Each offset As Integer In sizes.Keys
            If Not chunks.ContainsKey(offset) Then
                Fail(String.Format("{0}: missing markup chunk for WriteUTF8ResourceString(__w, {1}, {2}, True) in {3}", System.IO.Path.Combine(markupDir, "<PageName>." & offset & ".html"), offset, sizes(offset), callers(offset)))
            End If
        Next
        If errors > 0 Then Return 1

        ' Blanks everywhere, then each chunk at its offset.
        Dim data(total - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = 32
        Next
        Dim lastEnd As Integer = 0, lastPath As String = ""
        For Each pair As KeyValuePair(Of Integer, String) In chunks
            If pair.Key < lastEnd Then
                Fail(String.Format("{0} overlaps {1}", pair.Value, lastPath))
                Return 1
            End If
            Dim bytes As Byte() = File.ReadAllBytes(pair.Value)
            Array.Copy(bytes, 0, data, pair.Key, bytes.Length)
            lastEnd = pair.Key + bytes.Length
            lastPath = pair.Value
        Next

        Dim res As New MemoryStream()
        Dim w As New BinaryWriter(res)
        WriteEntry(w, 0, 0, New Byte() {}, 0)   ' the empty entry every .res file starts with
        WriteEntry(w, 10, 101, data, &H409)      ' RT_RCDATA, ID 101, English (US)
        w.Flush()
        ' An unchanged file keeps its time stamp, so the compiler is not run again for nothing.
        Dim bytesOut As Byte() = res.ToArray()
        If Not File.Exists(outputFile) OrElse Not CType(File.ReadAllBytes(outputFile), IStructuralEquatable).Equals(bytesOut, StructuralComparisons.StructuralEqualityComparer) Then
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(outputFile)))
            File.WriteAllBytes(outputFile, bytesOut)
        End If
        Console.WriteLine("ResourcePacker: {0} chunks, {1} bytes -> {2}", chunks.Count, data.Length, outputFile)
        Return 0
    End Function

    ''' <summary>One RESOURCEHEADER with ordinal type and name, then the data padded to a DWORD.</summary>
    Private Sub WriteEntry(w As BinaryWriter, type As Integer, name As Integer, data As Byte(), language As Integer)
        w.Write(CUInt(data.Length))  ' DataSize
        w.Write(CUInt(32))           ' HeaderSize
        w.Write(CUShort(&HFFFF)) : w.Write(CUShort(type))
        w.Write(CUShort(&HFFFF)) : w.Write(CUShort(name))
        w.Write(CUInt(0))            ' DataVersion
        w.Write(CUShort(If(data.Length = 0, 0, &H1030)))  ' MemoryFlags: MOVEABLE, PURE, DISCARDABLE
        w.Write(CUShort(language))   ' LanguageId
        w.Write(CUInt(0))            ' Version
        w.Write(CUInt(0))            ' Characteristics
        w.Write(data)
        For i As Integer = 1 To (4 - (data.Length Mod 4)) Mod 4
            w.Write(CByte(0))
        Next
    End Sub
End Module
