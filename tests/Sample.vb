<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The sample patch and game folder that stubs/sample.py makes, and the stand-ins' runs.
''' </summary>
Module Sample
    Public ReadOnly BuildDir As String = Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Public ReadOnly StubsDir As String = Path.GetFullPath(Path.Combine(BuildDir, "../../../../stubs"))

    Public Sub Run(ByVal script As String, ByVal args As String)
        Using p = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(StubsDir, script) & """ " & args) With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>Waits until done answers True, or timeout milliseconds have passed.</summary>
    Public Sub WaitUntil(ByVal done As Func(Of Boolean), ByVal timeout As Integer)
        Dim waited = 0
        Do Until done() OrElse waited > timeout
            Threading.Thread.Sleep(100)
            waited += 100
        Loop
    End Sub

    ''' <summary>A new folder holding the sample's parts/ and game/.</summary>
    Public Function MakeSample() As String
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Run("sample.py", """" & dir & """")
        Return dir
    End Function
End Module
