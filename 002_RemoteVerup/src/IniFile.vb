Imports System.IO
Imports System.Text

''' <summary>
''' INIファイルの読み書きを行うClass. The whole file is read once by New and written back by Flush,
''' in the encoding it was opened with. Section and key names ignore case.
''' </summary>
Public Class IniFile

    Private m_path As String
    Private m_encoding As Encoding
    Private m_sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal path As String, ByVal encoding As Encoding)
        m_path = path
        m_encoding = encoding

        ' A missing file leaves the table empty, so every read gives its default.
        If Not File.Exists(path) Then
            Return
        End If

        Dim section As String = ""
        For Each line As String In File.ReadAllLines(path, encoding)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                section = line.Substring(1, line.Length - 2).Trim()
            ElseIf line.Contains("=") AndAlso Not line.StartsWith(";") Then
                Dim pos As Integer = line.IndexOf("="c)
                SetValue(section, line.Substring(0, pos).Trim(), line.Substring(pos + 1).Trim())
            End If
        Next
    End Sub

    Private Sub SetValue(ByVal section As String, ByVal key As String, ByVal value As String)
        If Not m_sections.ContainsKey(section) Then
            m_sections(section) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        End If
        m_sections(section)(key) = value
    End Sub

    Public Function ReadString(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        If m_sections.ContainsKey(section) AndAlso m_sections(section).ContainsKey(key) Then
            Return m_sections(section)(key)
        End If
        Return defaultValue
    End Function

    Public Function ReadInt(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer) As Integer
        Dim value As Integer
        If Integer.TryParse(ReadString(section, key, ""), value) Then
            Return value
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' "true"/"false" in any case, or a number that is True when it is not 0.
    ''' </summary>
    Public Function ReadBool(ByVal section As String, ByVal key As String, ByVal defaultValue As Boolean) As Boolean
        Dim text As String = ReadString(section, key, "")
        Dim value As Boolean
        Dim number As Integer
        If Boolean.TryParse(text, value) Then
            Return value
        ElseIf Integer.TryParse(text, number) Then
            Return number <> 0
        End If
        Return defaultValue
    End Function

    ''' <summary>
    ''' Changes the table only; Flush writes it to the file.
    ''' </summary>
    Public Sub WriteInt(ByVal section As String, ByVal key As String, ByVal value As Integer)
        SetValue(section, key, value.ToString())
    End Sub

    Public Sub Flush()
        Dim lines As New List(Of String)
        For Each section In m_sections
            lines.Add("[" & section.Key & "]")
            For Each pair In section.Value
                lines.Add(pair.Key & "=" & pair.Value)
            Next
        Next
        File.WriteAllLines(m_path, lines, m_encoding)
    End Sub

End Class
