''' <summary>
''' Unpacks patch parts stored inside its own executable into a temporary folder at the drive root,
''' then writes them into a data archive in a folder the user picks. Load reads a 56-byte trailer of
''' seven offset and length pairs from the end of the executable. It extracts parts 0 to 2 always
''' and parts 3 to 6 only when their length isn't zero, then reads the about text and four entry
''' numbers from part 1 as an INI file. Button1 depends on that state: sys_path, tag_n and which of
''' 3.bin to 6.bin exist decide which archive entries are replaced.
''' </summary>
Public Class Form1
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mid$ takes the path's last character, so a "\" is added only when missing: "C:\Tools"
        ' becomes "C:\Tools\" while a root such as "C:\" is kept as it is.
        If Mid$(Application.StartupPath, Len(Application.StartupPath), 1) = "\" Then
            app_path = Application.StartupPath
        Else
            app_path = Application.StartupPath & "\"
        End If
        me_path = Application.ExecutablePath
        ' These are the first three characters of the system folder, the drive root such as "C:\".
        ' Mono on Unix has no system folder and gives "": the root "/" stands in there.
        sys_path = Mid(System.Environment.GetFolderPath(Environment.SpecialFolder.System), 1, 3)
        If sys_path = "" Then sys_path = "/"
        ' Dir returns "" when the folder is absent, and only then is it created; every extracted
        ' part is written under this folder.
        If Dir(sys_path & "Angel_tem", FileAttribute.Directory) <> "" Then
        Else
            MkDir(sys_path & "Angel_tem")
        End If
        ' Each array has seven elements, 0 to 6, holding one offset and one length per embedded
        ' part.
        Dim part_offset(6), part_len(6) As Long
        ' The trailer lines below read hex_j from its end as this read leaves it, so they must run
        ' before any other read replaces hex_j.
        readfile.File_read2(0, me_path)
            ' Each value is four bytes taken backward from the end, last byte first, each as two
            ' hex digits: a file ending in bytes 0x10, 0x00, 0x00, 0x00 gives "00000010". Part 0's
            ' offset is thus in the last four bytes and part 6's length in bytes 53 to 56 from the
            ' end.
            part_offset(0) = NOC(Hex(hex_j(UBound(hex_j))).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 1)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 2)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 3)).PadLeft(2, "0"))
            part_len(0) = NOC(Hex(hex_j(UBound(hex_j) - 4)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 5)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 6)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 7)).PadLeft(2, "0"))
            part_offset(1) = NOC(Hex(hex_j(UBound(hex_j) - 8)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 9)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 10)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 11)).PadLeft(2, "0"))
            part_len(1) = NOC(Hex(hex_j(UBound(hex_j) - 12)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 13)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 14)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 15)).PadLeft(2, "0"))
            part_offset(2) = NOC(Hex(hex_j(UBound(hex_j) - 16)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 17)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 18)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 19)).PadLeft(2, "0"))
            part_len(2) = NOC(Hex(hex_j(UBound(hex_j) - 20)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 21)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 22)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 23)).PadLeft(2, "0"))
            part_offset(3) = NOC(Hex(hex_j(UBound(hex_j) - 24)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 25)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 26)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 27)).PadLeft(2, "0"))
            part_len(3) = NOC(Hex(hex_j(UBound(hex_j) - 28)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 29)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 30)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 31)).PadLeft(2, "0"))
            part_offset(4) = NOC(Hex(hex_j(UBound(hex_j) - 32)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 33)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 34)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 35)).PadLeft(2, "0"))
            part_len(4) = NOC(Hex(hex_j(UBound(hex_j) - 36)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 37)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 38)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 39)).PadLeft(2, "0"))
            part_offset(5) = NOC(Hex(hex_j(UBound(hex_j) - 40)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 41)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 42)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 43)).PadLeft(2, "0"))
            part_len(5) = NOC(Hex(hex_j(UBound(hex_j) - 44)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 45)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 46)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 47)).PadLeft(2, "0"))
            part_offset(6) = NOC(Hex(hex_j(UBound(hex_j) - 48)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 49)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 50)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 51)).PadLeft(2, "0"))
            part_len(6) = NOC(Hex(hex_j(UBound(hex_j) - 52)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 53)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 54)).PadLeft(2, "0") & Hex(hex_j(UBound(hex_j) - 55)).PadLeft(2, "0"))
            ' Each part is read into hex_j and copied to hex_xie before File_Write2 stores it
            ' under its number; parts 0 to 2 are extracted on every start.
            File_read(part_offset(0), part_len(0), me_path)
            hex_xie = hex_j
            File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "0.bin")
            File_read(part_offset(1), part_len(1), me_path)
            hex_xie = hex_j
            File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "1.bin")
            File_read(part_offset(2), part_len(2), me_path)
            hex_xie = hex_j
            File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "2.bin")
            ' Left-over 3.bin to 6.bin from an earlier run are removed first, because Button1
            ' decides which entries to patch only by whether these files exist.
            If IO.File.Exists(sys_path & "Angel_tem\" & "3.bin") = False Then
            Else
                IO.File.Delete(sys_path & "Angel_tem\" & "3.bin")
            End If
            If IO.File.Exists(sys_path & "Angel_tem\" & "4.bin") = False Then
            Else
                IO.File.Delete(sys_path & "Angel_tem\" & "4.bin")
            End If
            If IO.File.Exists(sys_path & "Angel_tem\" & "5.bin") = False Then
            Else
                IO.File.Delete(sys_path & "Angel_tem\" & "5.bin")
            End If
            If IO.File.Exists(sys_path & "Angel_tem\" & "6.bin") = False Then
            Else
                IO.File.Delete(sys_path & "Angel_tem\" & "6.bin")
            End If
            ' A zero length marks a part this executable does not carry, so no file is made and
            ' its install step is skipped.
            If part_len(3) <> 0 Then
                File_read(part_offset(3), part_len(3), me_path)
                hex_xie = hex_j
                File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "3.bin")
            End If
            If part_len(4) <> 0 Then
                File_read(part_offset(4), part_len(4), me_path)
                hex_xie = hex_j
                File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "4.bin")
            End If
            If part_len(5) <> 0 Then
                File_read(part_offset(5), part_len(5), me_path)
                hex_xie = hex_j
                File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "5.bin")
            End If
            If part_len(6) <> 0 Then
                File_read(part_offset(6), part_len(6), me_path)
                hex_xie = hex_j
                File_Write2(0, UBound(hex_j), sys_path & "Angel_tem\" & "6.bin")
            End If
        ' The stream is left open, so 2.bin stays locked while the picture is shown.
        PictureBox1.Image = Image.FromStream(IO.File.OpenRead(sys_path & "Angel_tem\" & "2.bin"))
        Dim buf As String
        Dim C As Integer
        ' The buffer holds 100 characters and the value ends at the first null character, so an
        ' absent key with the "" default gives C = 1 and an empty string.
        buf = New String(" ", 100)
        GetPrivateProfileString("Shin Sangokumusou 5", "about", "", buf, 100, (sys_path & "Angel_tem\" & "1.bin"))
        C = InStr(buf, Chr(0))
        ' The about text can hold "[crlf]" markers, each shown as a line break.
        Label2.Text = Replace(Trim(Mid$(buf, 1, C - 1)), "[crlf]", vbCrLf)
        GetPrivateProfileString("Shin Sangokumusou 5", "act1", "", buf, 100, (sys_path & "Angel_tem\" & "1.bin"))
        C = InStr(buf, Chr(0))
        ' Val gives 0 for text that doesn't start with a number; tag_n(0) and tag_n(1) pick the
        ' entries 4.bin and 3.bin replace, tag_n(2) and tag_n(3) those 6.bin and 5.bin overwrite.
        tag_n(0) = Val(Trim(Mid$(buf, 1, C - 1)))
        GetPrivateProfileString("Shin Sangokumusou 5", "act2", "", buf, 100, (sys_path & "Angel_tem\" & "1.bin"))
        C = InStr(buf, Chr(0))
        tag_n(1) = Val(Trim(Mid$(buf, 1, C - 1)))
        GetPrivateProfileString("Shin Sangokumusou 5", "pic1", "", buf, 100, (sys_path & "Angel_tem\" & "1.bin"))
        C = InStr(buf, Chr(0))
        tag_n(2) = Val(Trim(Mid$(buf, 1, C - 1)))
        GetPrivateProfileString("Shin Sangokumusou 5", "pic2", "", buf, 100, (sys_path & "Angel_tem\" & "1.bin"))
        C = InStr(buf, Chr(0))
        tag_n(3) = Val(Trim(Mid$(buf, 1, C - 1)))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A failing step stops the install and its error is shown instead of the completion message.
        On Error GoTo failed
        ' Cancelling the dialog skips the whole install and shows no message.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim path As String
            Dim tlen_, toff_, next_off As Long
            path = FolderBrowserDialog1.SelectedPath
            ' The archive under the name that every step below uses, as file systems that tell
            ' case apart need.
            If IO.File.Exists(path & "\" & "LINKDATA.BIN") = False Then
                MsgBox("没有检测到游戏，您选择的游戏文件夹可能有误。")
                Exit Sub
            End If
            ' Below, pic_tag serves as the entries' start offsets in the archive, so entry i's old
            ' space is pic_tag(i + 1) - pic_tag(i).
            file_info(path & "\" & "LINKDATA.IDX")
            If IO.File.Exists(sys_path & "Angel_tem\" & "4.bin") = False Then
            Else
                toff_ = pic_tag(tag_n(0))
                next_off = pic_tag(tag_n(0) + 1)
                tlen_ = My.Computer.FileSystem.GetFileInfo(sys_path & "Angel_tem\" & "4.bin").Length
                Dim old_len As Long
                ' This is the old entry size, taken from the distance to the next entry's start.
                ' The new part takes whole 2048-byte blocks too: if the entry spans 2048 to 6144
                ' (4096 bytes) and the new part is 5000 bytes, data from 6144 on is moved by +2048.
                old_len = (pic_tag(tag_n(0) + 1) - pic_tag(tag_n(0)))
                ' The data from the next entry on is shifted first, so the new part can then be
                ' written at the entry's unchanged start; a smaller part gives a negative shift,
                ' e.g. 1000 bytes into a 4096-byte entry is 2048 - 4096 = -2048.
                bytes_move(path & "\" & "LINKDATA.BIN", next_off, ((tlen_ + 2047) \ 2048) * 2048 - old_len)
                File_read2(0, sys_path & "Angel_tem\" & "4.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(toff_, tlen_, path & "\" & "LINKDATA.BIN")

                ' Each index record is 12 bytes, so entry 5's record is bytes 60 to 71; only that
                ' record is copied from the same place in 0.bin into the archive's index.
                File_read(tag_n(0) * 12, 12, sys_path & "Angel_tem\" & "0.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(tag_n(0) * 12, 12, path & "\" & "LINKDATA.IDX")
                ' The entry's new size shifts every later entry: read the offsets again.
                file_info(path & "\" & "LINKDATA.IDX")
            End If
            ' This step works like the one for 4.bin, on entry tag_n(1), and relies on the offsets
            ' re-read after that step.
            If IO.File.Exists(sys_path & "Angel_tem\" & "3.bin") = False Then
            Else
                toff_ = pic_tag(tag_n(1))
                next_off = pic_tag(tag_n(1) + 1)
                tlen_ = My.Computer.FileSystem.GetFileInfo(sys_path & "Angel_tem\" & "3.bin").Length
                Dim old_len As Long
                old_len = (pic_tag(tag_n(1) + 1) - pic_tag(tag_n(1)))
                bytes_move(path & "\" & "LINKDATA.BIN", next_off, ((tlen_ + 2047) \ 2048) * 2048 - old_len)
                File_read2(0, sys_path & "Angel_tem\" & "3.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(toff_, tlen_, path & "\" & "LINKDATA.BIN")

                File_read(tag_n(1) * 12, 12, sys_path & "Angel_tem\" & "0.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(tag_n(1) * 12, 12, path & "\" & "LINKDATA.IDX")
                file_info(path & "\" & "LINKDATA.IDX")
            End If
            ' Nothing is moved and no index record is written here, so 6.bin is laid over the
            ' start of entry tag_n(2) and every later entry keeps its offset.
            If IO.File.Exists(sys_path & "Angel_tem\" & "6.bin") = False Then
            Else
                toff_ = pic_tag(tag_n(2))
                tlen_ = My.Computer.FileSystem.GetFileInfo(sys_path & "Angel_tem\" & "6.bin").Length
                File_read2(0, sys_path & "Angel_tem\" & "6.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(toff_, tlen_, path & "\" & "LINKDATA.BIN")
            End If
            ' 5.bin is written in place the same way at the start of entry tag_n(3).
            If IO.File.Exists(sys_path & "Angel_tem\" & "5.bin") = False Then
            Else
                toff_ = pic_tag(tag_n(3))
                tlen_ = My.Computer.FileSystem.GetFileInfo(sys_path & "Angel_tem\" & "5.bin").Length
                File_read2(0, sys_path & "Angel_tem\" & "5.bin")
                readfile.hex_xie = readfile.hex_j
                File_Write(toff_, tlen_, path & "\" & "LINKDATA.BIN")
            End If
            MsgBox("补丁安装完成！", MsgBoxStyle.Information)

        End If
        ' Leaves before the handler, so the error text is shown only after a failing step.
        Exit Sub
failed:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' On Unix the link is handed to xdg-open; elsewhere Process.Start gets the address itself
        ' and the shell opens it with the default handler.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", "http://3dmgame.chnren.com/")
        Else
            System.Diagnostics.Process.Start("http://3dmgame.chnren.com/")
        End If
    End Sub
End Class
