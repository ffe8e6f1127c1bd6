Imports System.Text

Public Class RuleTests

    <Fact>
    Public Sub MessageManagerReadsTheLanguageTable()
        ' The language is shared state, so eng is set first whatever an earlier test left behind.
        MessageManager.SetLanguage("eng")
        Assert.Equal("Cancel", MessageManager.GetText("Dialog", "MenuCancel"))
        Assert.Equal("Start the update?", MessageManager.GetText("Message", "MessageVerupStart1"))
        ' An unknown key comes back as itself, and a missing language file keeps the table.
        Assert.Equal("Message/Unknown", MessageManager.GetText("Message", "Unknown"))
        MessageManager.SetLanguage("none")
        Assert.Equal("OK", MessageManager.GetText("Dialog", "MenuOK"))

        ' Level elements that follow each other with nothing between are all read.
        Dim folder = Path.Combine(CommonPath.AssemblyLocation, "lang", "packed")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "language.xml"), _
            "<libs><level area=""A/a"" text=""1""/><level area=""A/b"" text=""2""/></libs>")
        ' Finally deletes the folder and restores eng even when an assertion fails, because other
        ' tests read the same table.
        Try
            MessageManager.SetLanguage("packed")
            Assert.Equal({"1", "2"}, {MessageManager.GetText("A/a"), MessageManager.GetText("A/b")})
        Finally
            Directory.Delete(folder, True)
            MessageManager.SetLanguage("eng")
        End Try
    End Sub

    <Fact>
    Public Sub IniFileGivesDefaultsAndReadsBackWhatItWrote()
        ' A random name means the file does not exist yet, so the first reads return each default:
        ' "x", 7 and True.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".ini")
        Dim ini As New IniFile(path, Encoding.Unicode)
        Assert.Equal("x", ini.ReadString("Status", "state", "x"))
        Assert.Equal(7, ini.ReadInt("Status", "state", 7))
        Assert.True(ini.ReadBool("Status", "state", True))

        ini.WriteInt("Status", "state", 3)
        ini.Flush()
        ' A second instance rereads the flushed file; keys in other case still find state=3, and
        ' ReadBool takes that nonzero number as True.
        Dim again As New IniFile(path, Encoding.Unicode)
        Assert.Equal(3, again.ReadInt("status", "STATE", 0))
        Assert.True(again.ReadBool("Status", "state", False))
        File.Delete(path)
    End Sub

    <Fact>
    Public Sub PackageReadsItsUtf16VersionFile()
        Dim folder = CommonPath.GetTargetInstallerLocation("PKG-TEST")
        Directory.CreateDirectory(folder)
        ' The file has no CameraFPGA key; ApplicationVersion must join Machine, Version and Date
        ' with single spaces.
        File.WriteAllText(Path.Combine(folder, "Version.ini"), _
            "[Version]" & vbCrLf & "Machine=FH" & vbCrLf & "Version=Ver.6.50" & vbCrLf & "Date=2026/12/10" & vbCrLf & _
            "CameraDriver=2.1*" & vbCrLf, Encoding.Unicode)
        Try
            Dim pkg As New Package("PKG-TEST")
            Assert.True(pkg.IsExist)
            Assert.Equal("FH Ver.6.50 2026/12/10", pkg.ApplicationVersion)
            Assert.Equal("2.1*", pkg.CameraDriverVersion)
            ' A key that the file lacks gives the pattern "*", which matches anything.
            Assert.Equal("*", pkg.EcatDioDriverVersion)
            Assert.True("any version" Like pkg.EcatDioDriverVersion)
            ' A name with no folder behind it gives IsExist False.
            Assert.False(New Package("PKG-NONE").IsExist)
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
