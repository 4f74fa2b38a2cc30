Public Class InstallTests
    ''' <summary>
    ''' Clicks 安装补丁 on Form1's default instance with the parts in sysPath's Angel_tem and the
    ''' sample ini's entry numbers, choosing folder and pressing "OK" on each dialog that opens.
    ''' </summary>
    Private Shared Sub ClickInstall(ByVal sysPath As String, ByVal folder As String)
        sys_path = sysPath & "/"
        tag_n = New Long() {5, 7, 9, 11}
        Dim form = Global.真三国无双人物补丁.My.MyProject.Forms.Form1
        form.FolderBrowserDialog1.SelectedPath = folder
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each open In Application.OpenForms.Cast(Of Form).ToArray()
                                           Dim ok = FindOK(open)
                                           If ok IsNot Nothing Then ok.PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            GetType(Form1).GetMethod("Button1_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form.Button1, EventArgs.Empty})
        End Using
    End Sub

    Private Shared Function FindOK(ByVal parent As Control) As Button
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso child.Text = "OK" Then Return child
            Dim found = FindOK(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The sample with its parts where Form1_Load leaves them.</summary>
    Private Shared Function SampleInstalled() As String
        Dim dir = MakeSample()
        Directory.Move(Path.Combine(dir, "parts"), Path.Combine(dir, "Angel_tem"))
        Return dir
    End Function

    <Fact>
    Public Sub InstallPutsEachPartAtTheOffsetOfTheNewIndex()
        Dim dir = SampleInstalled()
        Dim game = Path.Combine(dir, "game")
        ClickInstall(dir, game)

        Dim parts = Path.Combine(dir, "Angel_tem")
        Dim index = File.ReadAllBytes(Path.Combine(game, "LINKDATA.IDX"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(parts, "0.bin")), index)
        Dim archive = File.ReadAllBytes(Path.Combine(game, "LINKDATA.BIN"))
        ' Entries follow each other in index order, each from a 2048-byte block on; each holds its
        ' part, or else its number.
        Dim replaced As New Dictionary(Of Integer, String) From {{5, "4.bin"}, {7, "3.bin"}, {9, "6.bin"}, {11, "5.bin"}}
        Dim expected As New MemoryStream
        For entry = 0 To index.Length \ 12 - 1
            Dim length = BitConverter.ToInt32(index, entry * 12 + 4)
            If replaced.ContainsKey(entry) Then
                Dim data = File.ReadAllBytes(Path.Combine(parts, replaced(entry)))
                Assert.Equal(length, data.Length)
                expected.Write(data, 0, length)
            Else
                For word = 1 To length \ 4
                    expected.Write(BitConverter.GetBytes(entry), 0, 4)
                Next
            End If
            ' The rest of the entry's last block holds what the archive held there.
            expected.Write(archive, CInt(expected.Length), (2048 - length Mod 2048) Mod 2048)
        Next
        Assert.Equal(expected.ToArray(), archive.Take(CInt(expected.Length)).ToArray())
    End Sub

    <Fact>
    Public Sub FolderWithoutTheArchiveOrItsIndexIsLeftAlone()
        Dim dir = SampleInstalled()
        Dim game = Path.Combine(dir, "game")
        Dim archive = File.ReadAllBytes(Path.Combine(game, "LINKDATA.BIN"))
        File.Delete(Path.Combine(game, "LINKDATA.BIN"))
        Dim index = File.ReadAllBytes(Path.Combine(game, "LINKDATA.IDX"))
        ClickInstall(dir, game)
        Assert.Equal(index, File.ReadAllBytes(Path.Combine(game, "LINKDATA.IDX")))
        Assert.False(File.Exists(Path.Combine(game, "LINKDATA.BIN")))

        ' Without the index no part can be placed, and no step after the failed one runs.
        File.WriteAllBytes(Path.Combine(game, "LINKDATA.BIN"), archive)
        File.Delete(Path.Combine(game, "LINKDATA.IDX"))
        ClickInstall(dir, game)
        Assert.Equal(archive, File.ReadAllBytes(Path.Combine(game, "LINKDATA.BIN")))
    End Sub

    <Fact>
    Public Sub FileInfoRoundsUpToBlocksAndFallsBackToBytes0To3()
        Dim index = New Byte(1541 * 12 - 1) {}
        BitConverter.GetBytes(1).CopyTo(index, 0)
        BitConverter.GetBytes(5000).CopyTo(index, 4)
        BitConverter.GetBytes(4096).CopyTo(index, 12)
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, index)
        file_info(file)
        Assert.Equal({5000L, 4096L, 0L}, pic_truelen.Take(3))
        Assert.Equal({0L, 6144L, 10240L, 10240L}, pic_tag.Take(4))
    End Sub

    <Fact>
    Public Sub BytesMoveGrowsAndShrinksAcrossWholeChunksAndNothingAtTheEnd()
        ' 2 MiB behind start: two whole chunks, no shorter tail.
        Dim data = Enumerable.Range(0, 100 + 2 * 1048576).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, data)
        ' Growing the last entry: nothing lies behind start.
        bytes_move(file, data.Length, 3000)
        Assert.Equal(data, IO.File.ReadAllBytes(file))
        bytes_move(file, 100, 3000)
        Dim grown = IO.File.ReadAllBytes(file)
        Assert.Equal(data.Skip(100), grown.Skip(3100))
        bytes_move(file, 3100, -3000)
        Assert.Equal(data, IO.File.ReadAllBytes(file).Take(data.Length))
    End Sub
End Class
