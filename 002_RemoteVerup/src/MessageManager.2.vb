Public Class MessageManager

    Private Shared s_langFile As IniFile = Nothing
    Private Shared s_langIdent As String = ""

    Public Shared Sub SetLanguage(ByVal languageIdent As String)

        s_langIdent = languageIdent

        ' Files are looked up next to the assembly, e.g. LANG\RemoteVerup_jpn.msg.
        Dim LangFlie As String = String.Format("LANG\RemoteVerup_{0}.msg", s_langIdent)
        Dim path As String = System.IO.Path.Combine(CommonPath.AssemblyLocation, LangFlie)
        ' A missing file falls back to "eng", so Language reports "eng" rather than the requested
        ' name.
        If Not IO.File.Exists(path) Then
            s_langIdent = "eng"
            LangFlie = String.Format("LANG\RemoteVerup_{0}.msg", s_langIdent)
            path = System.IO.Path.Combine(CommonPath.AssemblyLocation, LangFlie)
        End If
        s_langFile = New IniFile(path, System.Text.Encoding.Unicode)

    End Sub

    Public Shared ReadOnly Property Language() As String
        Get
            Return s_langIdent
        End Get
    End Property


    Public Shared Function GetText(ByVal section As String, ByVal ident As String) As String

        ' Returned when SetLanguage was never called, and passed as the default for a missing key.
        Dim ret As String = "#ERROR"

        If Not s_langFile Is Nothing Then
            ret = s_langFile.GetString(section, ident, ret)
            ' The file stores line breaks as the literal two characters \r\n.
            ret = Replace(ret, "\r\n", ControlChars.NewLine)
        End If

        Return ret

    End Function

End Class
