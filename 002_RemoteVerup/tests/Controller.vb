''' <summary>
''' A controller of the test's own: a folder with the FZ-VBSupport.dll stand-in, bound, and its
''' settings: the given lines first (the first of a key wins), then the FTP server of the test run
''' (FTP_SETTINGS) with its emptied data folder, then the defaults of stubs/FZ-VBSupport.ini.
''' </summary>
Friend Class Controller

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly DataDir As String
    Public ReadOnly Address As String

    Public Sub New(ParamArray settings() As String)
        Dim stubs = Environment.GetEnvironmentVariable("STUBS")
        Dim server = Environment.GetEnvironmentVariable("FTP_SETTINGS")
        Dim destination = File.ReadAllLines(server).First(Function(line) line.StartsWith("Destination="))
        Address = destination.Substring("Destination=".Length).Split(" "c)(0)
        DataDir = Path.Combine(Path.GetDirectoryName(server), "Data")
        For Each entry In Directory.GetFileSystemEntries(DataDir)
            If Directory.Exists(entry) Then Directory.Delete(entry, True) Else File.Delete(entry)
        Next

        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(stubs, "bin", "fz", "FZ-VBSupport.dll"), Path.Combine(Folder, "FZ-VBSupport.dll"))
        File.WriteAllLines(Path.Combine(Folder, "FZ-VBSupport.ini"), _
            settings.Concat({destination, "DataDir=" & DataDir}).Concat(File.ReadAllLines(Path.Combine(stubs, "FZ-VBSupport.ini"))))
        FZ_VBSupport.Binding(Path.Combine(Folder, "FZ-VBSupport.dll"))
    End Sub

    Public Function MacroLines() As String()
        Dim log = Path.Combine(DataDir, "Macro.log")
        Return If(File.Exists(log), File.ReadAllLines(log), New String() {})
    End Function
End Class
