' Reads and writes byte ranges of files through two module buffers, parses hex strings, and
' indexes and resizes a file whose entries are aligned to 2048 bytes. file_info reads the whole
' file and decodes 1540 twelve-byte header records into lengths and cumulative offsets in
' publicc's tables. bytes_move shifts a file's tail in 1 MiB chunks to open or close space, and it
' drives Form1's progress bar while it does. Every read, including those inside these two
' routines, overwrites hex_j.
Imports System.IO, System.Math
Module readfile
    ''' <summary>
    ''' hex_j is replaced by each read, so its contents must be used before the next one; hex_xie is
    ''' what both write routines copy from.
    ''' </summary>
    Public hex_j(), hex_xie() As Byte
    Public Function Boo_FileExist(ByVal Str_File As String) As Boolean
        Boo_FileExist = System.IO.File.Exists(Str_File)
    End Function
    Public Sub File_read(ByVal hex_star As Long, ByVal hex_end As Long, ByVal filepath As String)

        Dim MyFileStream As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim MyReader As New BinaryReader(MyFileStream)
        MyReader.BaseStream.Seek(hex_star, SeekOrigin.Begin)
        ' hex_end is the last index, so hex_end+1 bytes are read: hex_star 16 and hex_end 3 give
        ' bytes 16 to 19, or fewer at end of file.
        hex_j = MyReader.ReadBytes(hex_end + 1)
        MyReader.Close()
        MyFileStream.Close()
    End Sub
    Public Sub File_read2(ByVal hex_star As Long, ByVal filepath As String)

        Dim MyFileStream As New FileStream(filepath, FileMode.Open, FileAccess.Read)
        Dim MyReader As New BinaryReader(MyFileStream)
        MyReader.BaseStream.Seek(hex_star, SeekOrigin.Begin)
        ' ReadBytes stops at end of stream, so this yields the Length minus hex_star bytes that
        ' follow the seek.
        hex_j = MyReader.ReadBytes(MyReader.BaseStream.Length)
        MyReader.Close()
        MyFileStream.Close()
    End Sub
    Public Sub File_Write(ByVal hex_star As Long, ByVal hex_end As Long, ByVal output_path As String)
        ' Open needs an existing file and keeps its length; here hex_end is a byte count, not a
        ' last index as in File_read.
        Dim MyFileStream As New FileStream(output_path, FileMode.Open)
        Dim MyWriter As New BinaryWriter(MyFileStream)
        MyWriter.BaseStream.Seek(hex_star, SeekOrigin.Begin)
        MyWriter.Write(hex_xie, 0, hex_end)
        MyWriter.Close()
        MyFileStream.Close()
    End Sub
    Public Sub File_Write2(ByVal hex_star As Long, ByVal hex_end As Long, ByVal output_path As String)
        ' Creating and closing the file first empties any existing file before the write.
        IO.File.Create(output_path).Close()
        Dim MyFileStream As New FileStream(output_path, FileMode.Open)
        Dim MyWriter As New BinaryWriter(MyFileStream)
        MyWriter.BaseStream.Seek(hex_star, SeekOrigin.Begin)
        MyWriter.Write(hex_xie, 0, hex_end)
        MyWriter.Close()
        MyFileStream.Close()
    End Sub

    Public Function NOC(ByVal number As String) As Double 'Number of Carry
        Dim number_len, powr, num As Integer
        number_len = Len(number)
        For powr = 1 To number_len
            ' Digits are taken right to left, each multiplied by 16 to the power of its place:
            ' "1A" gives 10 + 1*16 = 26; other letters count as 0, and an empty string gives 0.
            num = Val(Mid(number, number_len - powr + 1, 1))
            If Mid(number, number_len - powr + 1, 1) = "A" Then num = 10
            If Mid(number, number_len - powr + 1, 1) = "B" Then num = 11
            If Mid(number, number_len - powr + 1, 1) = "C" Then num = 12
            If Mid(number, number_len - powr + 1, 1) = "D" Then num = 13
            If Mid(number, number_len - powr + 1, 1) = "E" Then num = 14
            If Mid(number, number_len - powr + 1, 1) = "F" Then num = 15
            If Mid(number, number_len - powr + 1, 1) = "a" Then num = 10
            If Mid(number, number_len - powr + 1, 1) = "b" Then num = 11
            If Mid(number, number_len - powr + 1, 1) = "c" Then num = 12
            If Mid(number, number_len - powr + 1, 1) = "d" Then num = 13
            If Mid(number, number_len - powr + 1, 1) = "e" Then num = 14
            If Mid(number, number_len - powr + 1, 1) = "f" Then num = 15
            NOC = NOC + num * 16 ^ (powr - 1)
        Next powr
    End Function
    Public Function file_info(ByVal path As String) As Boolean
        File_read2(0, path) '读取一个文件
        Dim j, k, m As Long
        Dim tag_sum As Long
        For j = 0 To 18468 Step 12
            ' Joins bytes 7 down to 4 into a hex string, which is the little-endian 32-bit value
            ' at offset 4; if that value is zero, the value at offset 0 is used instead.
            m = NOC(Hex(hex_j(j + 7)).PadLeft(2, "0") & Hex(hex_j(j + 6)).PadLeft(2, "0") & Hex(hex_j(j + 5)).PadLeft(2, "0") & Hex(hex_j(j + 4)).PadLeft(2, "0"))
            If m = 0 Then
                k = NOC(Hex(hex_j(j + 3)).PadLeft(2, "0") & Hex(hex_j(j + 2)).PadLeft(2, "0") & Hex(hex_j(j + 1)).PadLeft(2, "0") & Hex(hex_j(j)).PadLeft(2, "0"))
                pic_truelen(j \ 12) = k
            Else
                pic_truelen(j \ 12) = m
                k = m
            End If
            ' Rounds up to a multiple of 2048: 5000 becomes 6144.
            If k Mod 2048 Then k = (k \ 2048 + 1) * 2048
            tag_sum = tag_sum + k

            ' pic_tag(i+1) sums the rounded sizes of records 0 to i, giving where record i+1
            ' starts after record 0; pic_tag(0) is left untouched.
            pic_tag(j \ 12 + 1) = tag_sum
        Next j
    End Function
    ''' <summary>
    ''' Shifts every byte from start to the end of the file by move_long; positive makes space,
    ''' negative closes it.
    ''' Closing it shortens the file by as much.
    ''' </summary>
    Public Function bytes_move(ByVal path As String, ByVal start As Long, ByVal move_long As Long) As Boolean
        If move_long = 0 Then
            Exit Function
        End If
        Dim file_long As Long = My.Computer.FileSystem.GetFileInfo(path).Length
        Dim k, tail_long, last_long As Long
        Dim fs As FileStream
        ' For start 0 in a 3,000,000-byte file, last_long is 3 chunks and tail_long is 902,848; an
        ' exact multiple of 1 MiB makes the last chunk full.
        If (file_long - start) Mod 1048576 = 0 Then
            last_long = (file_long - start) \ 1048576
            tail_long = 1048576
        Else
            last_long = (file_long - start) \ 1048576 + 1
            tail_long = (file_long - start) Mod 1048576
        End If
        fs = New FileStream(path, FileMode.Open)
        Dim MyWriter As New BinaryWriter(fs)
        ' The reader and writer both use fs and so share one position, which is why every read and
        ' write seeks first.
        Dim MyReader As New BinaryReader(fs)
        ' From the file's end there is no chunk to move, and the bar's maximum stays 0.
        Form1.ToolStripProgressBar1.Maximum = Max(last_long - 1, 0)
        For k = 0 To last_long - 1
            Form1.ToolStripProgressBar1.Value = k
            ' Growing runs from the tail chunk (k=0) back toward start, so each write covers only
            ' bytes already moved; writing past the end lengthens the file.
            If move_long > 0 Then
                If k = 0 Then
                    MyReader.BaseStream.Seek(start + 1048576 * (last_long - k - 1), SeekOrigin.Begin)
                    hex_j = MyReader.ReadBytes(tail_long)
                Else
                    MyReader.BaseStream.Seek(start + 1048576 * (last_long - k - 1), SeekOrigin.Begin)
                    hex_j = MyReader.ReadBytes(1048576)
                End If
                MyWriter.BaseStream.Seek(start + 1048576 * (last_long - k - 1) + move_long, SeekOrigin.Begin)
                MyWriter.Write(hex_j, 0, UBound(hex_j) + 1)
            Else
                ' Shrinking runs forward from start, so writes to lower offsets cover only bytes
                ' already read.
                If k = last_long - 1 Then
                    MyReader.BaseStream.Seek(start + 1048576 * k, SeekOrigin.Begin)
                    hex_j = MyReader.ReadBytes(tail_long)
                Else
                    MyReader.BaseStream.Seek(start + 1048576 * k, SeekOrigin.Begin)
                    hex_j = MyReader.ReadBytes(1048576)
                End If
                MyWriter.BaseStream.Seek(start + 1048576 * k + move_long, SeekOrigin.Begin)
                MyWriter.Write(hex_j, 0, UBound(hex_j) + 1)
            End If
            Application.DoEvents()
        Next k
        If move_long < 0 Then fs.SetLength(file_long + move_long)
        MyReader.Close()
        fs.Close()
    End Function
End Module
