''' <summary>
''' Bundles the sample's parts into patch.exe with pack.py and runs it under mono. It then checks
''' that startup writes each part to /Angel_tem, that a part of length 0 leaves no file behind, and
''' that the window stays open. A second test checks how NOC reads hex.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartExtractsThePayloadsParts()
        Dim parts = Path.Combine(MakeSample(), "parts")
        Dim patch = Path.Combine(BuildDir, "patch.exe")
        ' Part 3 is absent (length 0); a 3.bin from an earlier run is there.
        Run("pack.py", String.Format("""{0}"" ""{1}"" {2}/0.bin {2}/1.bin {2}/2.bin - {2}/4.bin {2}/5.bin {2}/6.bin", Path.Combine(BuildDir, "part.exe"), patch, parts))
        Directory.CreateDirectory("/Angel_tem")
        File.WriteAllText("/Angel_tem/3.bin", "left by an earlier run")
        ' Deleting 6.bin first lets the wait below see when the last part has been written.
        File.Delete("/Angel_tem/6.bin")
        Using p = Process.Start(New ProcessStartInfo("mono", """" & patch & """") With {.UseShellExecute = False})
            Try
                WaitUntil(Function() File.Exists("/Angel_tem/6.bin") AndAlso New FileInfo("/Angel_tem/6.bin").Length = 4096, 60000)
                ' The window stays open once the picture and the ini file are read.
                Assert.False(p.WaitForExit(3000), "the program ended")
            Finally
                ' Kill stops the program, which is expected to keep running, so it does not
                ' outlive the test.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        For Each part In {"0.bin", "1.bin", "2.bin", "4.bin", "5.bin", "6.bin"}
            Assert.Equal(File.ReadAllBytes(Path.Combine(parts, part)), File.ReadAllBytes("/Angel_tem/" & part))
        Next
        Assert.False(File.Exists("/Angel_tem/3.bin"))
    End Sub

    <Fact>
    Public Sub NocReadsHexRightmostDigitFirst()
        Assert.Equal(31.0, NOC("1F"))
        ' Only the fourth digit from the right is set, so the result is 1×16³ = 4096, and leading
        ' zeros add nothing.
        Assert.Equal(4096.0, NOC("00001000"))
        Assert.Equal(255.0, NOC("ff"))
        Assert.Equal(0.0, NOC(""))
    End Sub
End Class
