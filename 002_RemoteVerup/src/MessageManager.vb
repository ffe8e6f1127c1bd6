' Holds the current display texts in a shared dictionary keyed by area name, and serves them to
' the UI. SetLanguage fills the dictionary from a language.xml file for the chosen code. GetText
' looks up "parent/key" strings and returns the key itself when no text is loaded for it.
Imports System.IO
Imports System.Xml

Public Class MessageManager

    ''' <summary>
    ''' XMLファイルから読み込んだ言語定義一覧を格納する.
    ''' </summary>
    Private Shared m_MessageList As New Dictionary(Of String, String)

    Public Shared Sub SetLanguage(ByVal lang As String)
        ' Path.Combine keeps "{0}" as a literal folder segment, which String.Format then replaces.
        ' Example: lang "eng" gives AssemblyLocation\lang\eng\language.xml.
        Dim LANGUAGE_FILE_NAME As String = Path.Combine(CommonPath.AssemblyLocation, "lang", "{0}", "language.xml")
        Dim languageFile As String = [String].Format(LANGUAGE_FILE_NAME, lang)


        ' A missing file returns before Clear, so any previously loaded texts stay in effect.
        If Not File.Exists(languageFile) Then
            Return
        End If

        m_MessageList.Clear()

        Dim xmlin As XmlReader

        ' XmlReaderのインスタンスを生成する 
        xmlin = XmlReader.Create(languageFile)

        ' libs ノード以外は読み飛ばす
        While xmlin.Read()
            ' Only level elements that follow an opening libs element are read. Each supplies area
            ' as the key and text as the value, and a repeated area overwrites the earlier text.
            If xmlin.IsStartElement() AndAlso xmlin.Name = "libs" Then
                ' 子ノードへ移動する
                While xmlin.Read()
                    If xmlin.IsStartElement() Then
                        ' ノードがlevelの場合
                        If xmlin.Name = "level" Then
                            ' 属性名を指定して値を取り出す
                            Dim key As String = xmlin.GetAttribute("area")
                            Dim value As String = xmlin.GetAttribute("text")

                            m_MessageList(key) = value
                        End If
                    End If
                End While
            End If
        End While

        xmlin.Close()

    End Sub


    Public Shared Function GetText(ByVal parent As String, ByVal key As String) As String
        Return GetText(parent + "/" + key)
    End Function

    Public Shared Function GetText(ByVal key As String) As String
        If m_MessageList.ContainsKey(key) Then
            Return m_MessageList(key)
        End If
        Return key
    End Function
End Class
