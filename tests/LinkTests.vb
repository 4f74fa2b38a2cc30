''' <summary>
''' Checks that clicking the form's link label opens the site through xdg-open. A recording shell
''' script is put ahead of the real one on PATH, and the private click handler is invoked by
''' reflection. The test then waits for the file the script writes, and PATH is restored in Finally.
''' </summary>
Public Class LinkTests
    <Fact>
    Public Sub LinkHandsTheSitesAddressToXdgOpen()
        ' An xdg-open of the test's own, first on PATH, writes down what it is handed.
        Dim bin = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim handed = Path.Combine(bin, "handed")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & handed & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        ' Putting the temporary folder first makes the lookup find the recording script before any
        ' system xdg-open.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Using form As New Form1
                GetType(Form1).GetMethod("LinkLabel1_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {form.LinkLabel1, New LinkLabelLinkClickedEventArgs(form.LinkLabel1.Links(0))})
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        ' The launch runs apart from the handler, so the test polls for a non-empty file for up to
        ' ten seconds.
        WaitUntil(Function() File.Exists(handed) AndAlso New FileInfo(handed).Length > 0, 10000)
        ' Trim drops the newline that echo appends.
        Assert.Equal("http://3dmgame.chnren.com/", File.ReadAllText(handed).Trim())
    End Sub
End Class
