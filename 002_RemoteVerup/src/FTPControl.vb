' Moves files and folder trees between the local disk and an FTP server through FtpWebRequest,
' using one request per file or directory command. Every method builds its request from a full ftp
' URL plus a user and password, and logs the path to the console. Each turns a caught exception
' into False or Nothing instead of throwing it. UploadFolder chains DeleteFolder, CreateFolder and
' SyncFolder, and SyncFolder recurses into local subfolders through CreateFolder and UploadFile.
' DownloadFolder lists the remote folder with GetFolderFileList and calls DownloadFile for each
' name. No state is shared between calls; each method opens and closes its own streams and
' response.
Imports System.Net
Imports System.IO

''' <summary>
''' FTP操作を行うClass.
''' </summary>
''' <remarks></remarks>
Public Class FTPControl

    ''' <summary>
    ''' ファイルをアップロードする.
    ''' </summary>
    ''' <param name="srcFileName">アップロードするファイル名(フルパスで).</param>
    ''' <param name="destFileName">保存する場所(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns>成功すればTrue.失敗すればFalse.</returns>
    ''' <remarks></remarks>
    Public Shared Function UploadFile(ByVal srcFileName As String, ByVal destFileName As String, _
        Optional ByVal userId As String = "anonymous", Optional ByVal pass As String = "") As Boolean
        ' Reads the whole local file into one byte array and writes it to the request stream,
        ' which the Finally block closes. Returns True only when no SystemException was raised up
        ' to that point.
        Dim ftpReq As FtpWebRequest
        Dim ftpStream As Stream = Nothing
        Dim fileStream As FileStream = Nothing

        Try
            Console.WriteLine("{0} => {1}", srcFileName, destFileName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(destFileName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'MethodにWebRequestMethods.Ftpのメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.UploadFile

            'ファイル名を英語とする場合は、Asciiを指定する
            ftpReq.UseBinary = True

            'keepAliveをFalseにする
            ftpReq.KeepAlive = False

            'ContentLengthにアップロードするファイルのサイズを指定
            Dim newFileInfo As FileInfo = New FileInfo(srcFileName)
            ' The array is sized from FileInfo.Length. The conversion to Int32 throws
            ' OverflowException for files larger than Int32.MaxValue bytes, and that is a
            ' SystemException the Catch turns into False. A zero-length file gives New Byte(-1)
            ' {}, an empty array, and so an upload of zero bytes.
            Dim fileContents As Byte() = New Byte(CType(newFileInfo.Length - 1, Int32)) {}

            ' The local stream is closed and set to Nothing right after reading, so the Finally
            ' block does not close it a second time; it is still non-Nothing there only if
            ' OpenRead succeeded and Read threw.
            fileStream = newFileInfo.OpenRead()
            fileStream.Read(fileContents, 0, fileContents.Length)
            fileStream.Close()
            fileStream = Nothing

            ftpReq.ContentLength = fileContents.Length

            'Requestのストリームに書き込む
            ftpStream = ftpReq.GetRequestStream()
            ftpStream.Write(fileContents, 0, fileContents.Length)

        Catch ex As SystemException
            ' WebException from the server and IOException from the local file both derive from
            ' SystemException. Server refusals and local read errors therefore both end here and
            ' return False after the Finally block has run.
            Console.WriteLine("{0}", ex.Message)
            Return False
        Finally
            '閉じる
            If ftpStream IsNot Nothing Then
                ftpStream.Close()
                ftpStream = Nothing
            End If
            If fileStream IsNot Nothing Then
                fileStream.Close()
                fileStream = Nothing
            End If
        End Try

        ' Reached only when nothing was caught, after the request stream has already been closed.
        Return True
    End Function

    ''' <summary>
    ''' フォルダをアップロードする.
    ''' </summary>
    ''' <param name="srcFolderName">アップロードするフォルダ名(フルパスで).</param>
    ''' <param name="destFolderName">保存する場所(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <param name="force">既存ファイル確認.</param>
    ''' <returns>成功すればTrue.失敗すればFalse.</returns>
    ''' <remarks></remarks>
    Public Shared Function UploadFolder(ByVal destFolderName As String, _
                       ByVal userId As String, ByVal pass As String, ByVal srcFolderName As String, ByVal force As Boolean) As Boolean


        ' The remote folder URL is the first parameter and the local source folder the fourth.
        ' Each step overwrites ret, so the value returned is that of SyncFolder alone. A refused
        ' delete, for example of a remote folder that does not exist yet, or a refused create does
        ' not stop the sequence.
        Dim ret As Boolean = True
        Try

            '-- FTPフォルダを一旦削除
            ret = DeleteFolder(destFolderName, userId, pass)
            '-- FTPフォルダを作成
            ret = CreateFolder(destFolderName, userId, pass)
            '-- 残ったフォルダが存在すればそれを同期の対象とする
            ret = SyncFolder(srcFolderName, destFolderName, userId, pass)


        Catch ex As Exception
            ' Any exception escaping the three steps is reported as False instead of propagating
            ' to the caller.
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' ファイルをダウンロードする.
    ''' </summary>
    ''' <param name="srcFileName">ダウンロードするファイル名(フルパスで).</param>
    ''' <param name="destFileName">保存する場所(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DownloadFile(ByVal srcFileName As String, ByVal destFileName As String, _
        Optional ByVal userId As String = "anonymous", Optional ByVal pass As String = "") As Boolean

        ' Opens a DownloadFile request and copies the response stream into a newly created local
        ' file in 256-byte chunks. Returns True if nothing threw. FileMode.Create replaces an
        ' existing destination file. If an error occurs after the file has been opened, the bytes
        ' written so far stay in it.
        Dim ftpReq As FtpWebRequest
        Dim ftpResponse As FtpWebResponse = Nothing
        Dim ftpStream As Stream = Nothing
        Dim fileStream As FileStream = Nothing

        Try
            Console.WriteLine("{0} => {1}", srcFileName, destFileName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(srcFileName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'Methodにメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.DownloadFile

            'ファイル名を英語とする場合はAsciiを指定
            ftpReq.UseBinary = True

            'ファイルが存在しない時は、例外が発生する
            ftpResponse = DirectCast(ftpReq.GetResponse(), FtpWebResponse)
            Console.WriteLine("{0}", ftpResponse.StatusDescription)

            'Responseのストリームを取得
            ftpStream = ftpResponse.GetResponseStream()
            ' FileShare.Write lets other writers open the file while it is being filled, but
            ' admits no readers.
            fileStream = New FileStream(destFileName, FileMode.Create, FileAccess.Write, _
                FileShare.Write)

            'バッファを作成
            Dim readSize As Int32 = 256
            Dim readBuff As [Byte]() = New [Byte](readSize - 1) {}

            'ファイルに書き込むループ
            While True
                ' Read returns 0 only at the end of the stream, so the loop ends once the whole
                ' file has arrived; a short read writes just the bytes received. Example: a
                ' 600-byte file is read as 256, 256 and 88 bytes, then 0 ends the loop.
                Dim size As Int32 = ftpStream.Read(readBuff, 0, readBuff.Length)
                If size = 0 Then
                    Exit While
                End If
                fileStream.Write(readBuff, 0, size)
            End While
        Catch ex As SystemException
            Console.WriteLine("{0}", ex.Message)
            Return False
        Finally
            'Close
            If fileStream IsNot Nothing Then
                ' Each resource is tested for Nothing because the failure may have happened before
                ' it was created. The local file, the response and the response stream are closed
                ' in that order.
                fileStream.Close()
                fileStream = Nothing
            End If
            If ftpResponse IsNot Nothing Then
                ftpResponse.Close()
                ftpResponse = Nothing
            End If
            If ftpStream IsNot Nothing Then
                ftpStream.Close()
                ftpStream = Nothing
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' フォルダをダウンロードする.
    ''' </summary>
    ''' <param name="srcFolderName">ダウンロードするフォルダ名(フルパスで).</param>
    ''' <param name="destFolderName">保存する場所(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <param name="force">既存ファイルの上書き.</param>
    ''' <returns>成功すればTrue.失敗すればFalse.</returns>
    ''' <remarks></remarks>
    Public Shared Function DownloadFolder(ByVal srcFolderName As String, _
                       ByVal userId As String, ByVal pass As String, ByVal destFolderName As String, ByVal force As Boolean) As Boolean


        ' The local destination folder is created only when force is True; otherwise it must
        ' already exist, or the first DownloadFile fails. CreateDirectory returns the existing
        ' folder without error when it is already there.
        Dim ret As Boolean = True
        Try

            '-- ディレクトリを作成
            If (force) Then
                ret = Directory.CreateDirectory(destFolderName).Exists
                If (ret = False) Then
                    Return ret
                End If
            End If

            '-- 対象フォルダの配下のファイルリストを取得
            Dim fileList() As String = GetFolderFileList(srcFolderName, userId, pass)

            For Each filepath As String In fileList
                Dim src = srcFolderName + "/" + filepath
                Dim dest = destFolderName + "/" + filepath
                ret = DownloadFile(src, dest, userId, pass)
                If (ret = False) Then
                    Exit For
                End If
            Next

        Catch ex As Exception
            ret = False
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' ディレクトリを作成する.
    ''' </summary>
    ''' <param name="srcFolderName">作成するFTPディレクトリ名(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function CreateFolder(ByVal srcFolderName As String, ByVal userId As String, ByVal pass As String) As Boolean

        ' Sends MakeDirectory for the URL. An error reply from the server surfaces as a
        ' WebException from GetResponse and becomes False rather than an exception.
        Dim ftpReq As FtpWebRequest
        Dim ftpResponse As FtpWebResponse = Nothing

        Try
            Console.WriteLine("{0}", srcFolderName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(srcFolderName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'Methodにメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.MakeDirectory

            ftpResponse = DirectCast(ftpReq.GetResponse(), FtpWebResponse)
            Console.WriteLine("{0}", ftpResponse.StatusDescription)

        Catch ex As SystemException
            Console.WriteLine("{0}", ex.Message)
            Return False
        Finally
            'Close
            If ftpResponse IsNot Nothing Then
                ftpResponse.Close()
                ftpResponse = Nothing
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' ディレクトリを削除する.
    ''' </summary>
    ''' <param name="srcFolderName">削除するディレクトリ名(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function DeleteFolder(ByVal srcFolderName As String, ByVal userId As String, ByVal pass As String) As Boolean

        ' Sends RemoveDirectory for the URL. Any refusal by the server, for example for a folder
        ' that does not exist, becomes False rather than an exception.
        Dim ftpReq As FtpWebRequest
        Dim ftpResponse As FtpWebResponse = Nothing

        Try
            Console.WriteLine("{0}", srcFolderName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(srcFolderName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'Methodにメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.RemoveDirectory

            ftpResponse = DirectCast(ftpReq.GetResponse(), FtpWebResponse)
            Console.WriteLine("{0}", ftpResponse.StatusDescription)

        Catch ex As SystemException
            Console.WriteLine("{0}", ex.Message)
            Return False
        Finally
            'Close
            If ftpResponse IsNot Nothing Then
                ftpResponse.Close()
                ftpResponse = Nothing
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' ディレクトリのファイルリストを取得.
    ''' </summary>
    ''' <param name="srcFolderName">対象のディレクトリ名(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetFolderFileList(ByVal srcFolderName As String, _
                              ByVal userId As String, ByVal pass As String) As String()

        ' ListDirectory returns bare names, one per line. The whole reply is read and split only
        ' on CR LF pairs, and empty entries are dropped. Example: "a.txt" CR LF "b.dll" CR LF
        ' gives {"a.txt", "b.dll"}, and an empty folder gives an empty array. On failure the
        ' method returns Nothing, which callers have to allow for.
        Dim ftpReq As FtpWebRequest
        Dim ftpResponse As FtpWebResponse = Nothing
        Dim ftpStream As Stream = Nothing
        Dim filelist() As String = Nothing

        Try
            Console.WriteLine("{0}", srcFolderName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(srcFolderName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'MethodにWebRequestMethods.Ftpのメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.ListDirectory

            '応答用のクライアントでレスポンスを受け取る
            ftpResponse = DirectCast(ftpReq.GetResponse(), FtpWebResponse)
            ftpStream = ftpResponse.GetResponseStream()

            'ファイル一覧をString配列にする
            Dim r As StreamReader = New StreamReader(ftpStream)
            Dim s As String = r.ReadToEnd()
            filelist = s.Split(New String() {ControlChars.CrLf}, StringSplitOptions.RemoveEmptyEntries)

        Catch ex As SystemException
            Console.WriteLine("{0}", ex.Message)
            Return Nothing
        Finally
            'Close
            If ftpResponse IsNot Nothing Then
                ftpResponse.Close()
                ftpResponse = Nothing
            End If
        End Try

        Return filelist
    End Function

    ''' <summary>
    ''' ファイルの存在を確認する.
    ''' </summary>
    ''' <param name="srcFileName">対象のファイル名(フルパスで).</param>
    ''' <param name="userId">ユーザーID.</param>
    ''' <param name="pass">パスワード.</param>
    ''' <returns>ファイルが存在すればTrue.存在しなければFalse.</returns>
    ''' <remarks></remarks>
    Public Shared Function IsExistFile(ByVal srcFileName As String, _
                        ByVal userId As String, ByVal pass As String) As Boolean

        ' Tests existence by requesting the file's size: a successful GetFileSize reply returns
        ' True. Any exception, whether a refused request or a malformed URI, returns False; the
        ' Catch takes Exception rather than SystemException, so no failure escapes.
        Dim ftpReq As FtpWebRequest
        Dim ftpResponse As FtpWebResponse = Nothing

        Try
            Console.WriteLine("{0}", srcFileName)

            'FtpWebRequestの作成
            ftpReq = DirectCast(WebRequest.Create(srcFileName), FtpWebRequest)

            'ログインユーザー名とパスワードを設定
            ftpReq.Credentials = New NetworkCredential(userId, pass)

            'デフォルトでは接続終了後に接続は閉じられる
            ftpReq.KeepAlive = False

            'MethodにWebRequestMethods.Ftpのメンバを指定
            ftpReq.Method = WebRequestMethods.Ftp.GetFileSize

            ftpResponse = DirectCast(ftpReq.GetResponse(), FtpWebResponse)

        Catch ex As Exception
            Return False
        Finally
            If ftpResponse IsNot Nothing Then
                ftpResponse.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' フォルダを同期する.
    ''' </summary>
    ''' <param name="srcFolderName"></param>
    ''' <param name="destFolderName"></param>
    ''' <param name="userId"></param>
    ''' <param name="pass"></param>
    ''' <returns></returns>
    ''' <remarks>様々なパターンの組み合わせが考えられる.
    ''' ＊フォルダが存在して、中身が全部同じ？
    ''' ＊フォルダが存在して、中身が全部同じでない、（片方にしかないファイルが存在する。）
    ''' </remarks>
    Private Shared Function SyncFolder(ByVal srcFolderName As String, _
                       ByVal destFolderName As String, ByVal userId As String, ByVal pass As String) As Boolean


        ' Uploads every file directly inside the local folder to the same name under
        ' destFolderName. Then, for each local subfolder, it creates the remote counterpart and
        ' recurses. It returns False at the first failed upload or failed sub-sync. The
        ' CreateFolder result is not checked, so a remote subfolder that already exists does not
        ' stop the recursion.
        Dim ret As Boolean = True
        Try

            '-- 対象フォルダの配下のファイルリストを取得
            Dim fileList() As String = GetFolderFileList(destFolderName, userId, pass)
            ' The remote listing is taken first. If it fails, fileList is Nothing and this For
            ' Each throws, so the Catch returns False before any file is uploaded.
            For Each filepath As String In fileList

                If (filepath = "") Then
                    Continue For
                End If


                Dim src = destFolderName + "/" + filepath
                Dim dest = srcFolderName + "\" + filepath

            Next

            '-- ローカルのファイルをアップロードし、サブフォルダも同様に同期する
            For Each localFile As String In Directory.GetFiles(srcFolderName)
                ' Path.GetFileName keeps only the leaf name, so each recursion level adds one path
                ' segment. Example: local root\sub\a.dll is sent to destFolderName + "/sub/a.dll".
                If Not UploadFile(localFile, destFolderName + "/" + Path.GetFileName(localFile), userId, pass) Then
                    Return False
                End If
            Next
            ' Subfolders are processed after all files of the current level, depth first.
            For Each localFolder As String In Directory.GetDirectories(srcFolderName)
                Dim destFolder = destFolderName + "/" + Path.GetFileName(localFolder)
                CreateFolder(destFolder, userId, pass)
                If Not SyncFolder(localFolder, destFolder, userId, pass) Then
                    Return False
                End If
            Next


        Catch ex As Exception
            ' Exceptions from Directory.GetFiles or GetDirectories, such as those for a missing
            ' local folder, also end here as False.
            ret = False
        End Try

        Return ret
    End Function

End Class
