' Loads a native support library at run time and exposes its exports as shared functions for
' querying and driving the controller. Binding must run first: it resolves each export by name and
' stores a delegate in a shared field, and every wrapper invokes that field directly. Text results
' come back through StringBuilder buffers sized by the caller, or, in GetSystemData2, through a
' native pointer that is handed back afterwards. A zero return code means success, and a failure
' yields an empty string. Higher-level helpers combine these calls to derive the controller
' address, language, software type string and version, and to run commands on the controller by
' sending macro text through SetSystemData.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Imports System.IO

Imports Microsoft.Win32

Public Class FZ_VBSupport


    ''' <summary> DLL 呼び出し </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function LoadLibraryEx( _
        ByVal filename As String, _
        ByVal hReservedNull As IntPtr, _
        ByVal dwFlags As FZ_VBSupport.LoadLibraryFlags) As IntPtr
    End Function

    ''' <summary>
    ''' CharSet.Ansi is used because GetProcAddress takes export names only as ANSI strings; the
    ''' function has no wide-character variant.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Private Shared Function GetProcAddress( _
        ByVal handle As IntPtr, _
        ByVal functionname As String) As IntPtr
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)> _
    Private Shared Function FreeLibrary( _
        ByVal handle As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Each delegate mirrors one native export's signature. LPWStr makes strings cross the boundary
    ''' as UTF-16. A StringBuilder parameter is an output buffer whose capacity, chosen by the
    ''' caller, bounds what the native side may write.
    ''' </summary>
    Private Delegate Function _GetSystemInfoDelegate(ByVal kind As FZ_VBSupport.SystemInfoKind) As Integer
    ''' <summary>
    ''' This delegate receives a native string pointer through the ByRef IntPtr.
    ''' _GetSystemData1Delegate takes that same pointer back, and GetSystemData2 always calls the
    ''' two as a pair.
    ''' </summary>
    Private Delegate Function _GetSystemData0Delegate( _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent0 As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent1 As String, _
                        ByRef commData As IntPtr) As Integer
    Private Delegate Function _GetSystemData1Delegate(ByVal commData As IntPtr) As Integer
    Private Delegate Function _GetSystemDataDelegate( _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent0 As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent1 As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal data As StringBuilder) As Integer
    Private Delegate Function _SetSystemDataDelegate( _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent0 As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal dataIdent1 As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal data As String) As Integer

    Private Delegate Function _GetRemoteOperationInfoDelegate(ByVal kind As FZ_VBSupport.RemoteOperationInfoKind, _
                                                              <MarshalAs(UnmanagedType.LPWStr)> ByVal info As StringBuilder) As Integer
    Private Delegate Function _GetApplicationVersionDelegate(ByVal kind As FZ_VBSupport.VersionKind, _
                                                              <MarshalAs(UnmanagedType.LPWStr)> ByVal info As StringBuilder) As Integer
    Private Delegate Function _IsExistFileDelegate( _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal fileName As String) As Integer
    Private Delegate Function _GetFileDelegate( _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal srcFileName As String, _
                        <MarshalAs(UnmanagedType.LPWStr)> ByVal destFileName As String) As Integer

    Private Delegate Function _GetFzPathDelegate(ByVal kind As FZ_VBSupport.FzPathKind, _
                                                              <MarshalAs(UnmanagedType.LPWStr)> ByVal destPath As StringBuilder) As Integer


    ''' <summary>
    ''' Delegate fields filled in by Binding. A field that is still Nothing throws
    ''' NullReferenceException when its wrapper invokes it.
    ''' </summary>
    Private Shared dlgGetSystemInfo2 As _GetSystemInfoDelegate = Nothing
    Private Shared dlgGetSystemData0 As _GetSystemData0Delegate = Nothing
    Private Shared dlgGetSystemData1 As _GetSystemData1Delegate = Nothing
    Private Shared dlgGetSystemData As _GetSystemDataDelegate = Nothing
    Private Shared dlgSetSystemData As _SetSystemDataDelegate = Nothing
    Private Shared dlgGetRemoteOperationInfo As _GetRemoteOperationInfoDelegate = Nothing
    Private Shared dlgGetApplicationVersion As _GetApplicationVersionDelegate = Nothing
    Private Shared dlgIsExistFile As _IsExistFileDelegate = Nothing
    Private Shared dlgGetFile As _GetFileDelegate = Nothing
    Private Shared dlgGetFzPath As _GetFzPathDelegate = Nothing

    ''' <expansion>FZ_VBSupport.dll バインディング.</expansion>
    Public Shared Sub Binding(ByVal filePath As String)
        ' LOAD_WITH_ALTERED_SEARCH_PATH makes the loader look for the DLL's own dependencies in
        ' the folder of the absolute path given, rather than in the executable's folder. If
        ' loading fails, the method returns silently and every delegate stays Nothing. The handle
        ' is not freed here, which keeps the resolved function pointers valid.
        Dim handle As IntPtr
        Dim procAddress As IntPtr
        handle = LoadLibraryEx(filePath, IntPtr.Zero, LoadLibraryFlags.LOAD_WITH_ALTERED_SEARCH_PATH)
        If handle = IntPtr.Zero Then
            Return
        End If

        ' Export names are looked up exactly as written, and several differ from the VB wrapper
        ' names: GetSystemInfo2 backs GetSystemInfo, and SetSystemData2 backs SetSystemData. A
        ' name the DLL lacks yields IntPtr.Zero. GetDelegateForFunctionPointer rejects a null
        ' pointer with an exception that Binding does not catch.
        procAddress = GetProcAddress(handle, "GetSystemInfo2")
        dlgGetSystemInfo2 = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetSystemInfoDelegate)), _GetSystemInfoDelegate)

        procAddress = GetProcAddress(handle, "_GetSystemData2_0")
        dlgGetSystemData0 = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetSystemData0Delegate)), _GetSystemData0Delegate)

        procAddress = GetProcAddress(handle, "_GetSystemData2_1")
        dlgGetSystemData1 = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetSystemData1Delegate)), _GetSystemData1Delegate)

        procAddress = GetProcAddress(handle, "GetSystemData")
        dlgGetSystemData = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetSystemDataDelegate)), _GetSystemDataDelegate)

        procAddress = GetProcAddress(handle, "SetSystemData2")
        dlgSetSystemData = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_SetSystemDataDelegate)), _SetSystemDataDelegate)

        procAddress = GetProcAddress(handle, "GetRemoteOperationInfo")
        dlgGetRemoteOperationInfo = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetRemoteOperationInfoDelegate)), _GetRemoteOperationInfoDelegate)

        procAddress = GetProcAddress(handle, "GetApplicationVersion")
        dlgGetApplicationVersion = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetApplicationVersionDelegate)), _GetApplicationVersionDelegate)

        procAddress = GetProcAddress(handle, "IsExistFile")
        dlgIsExistFile = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_IsExistFileDelegate)), _IsExistFileDelegate)

        procAddress = GetProcAddress(handle, "GetFile")
        dlgGetFile = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetFileDelegate)), _GetFileDelegate)

        procAddress = GetProcAddress(handle, "GetFzPath")
        dlgGetFzPath = DirectCast( _
        Marshal.GetDelegateForFunctionPointer(procAddress, _
        GetType(_GetFzPathDelegate)), _GetFzPathDelegate)

    End Sub

    ''' <summary>
    ''' システム情報取得
    ''' </summary>
    ''' <param name="kind">取得するシステム情報種別を指定します。</param>
    ''' <returns>
    ''' システム情報の値
    ''' </returns>
    ''' <expansion>リモート情報取得用.</expansion>
    Public Shared Function GetSystemInfo(ByVal kind As FZ_VBSupport.SystemInfoKind) As Integer
        Dim nTmp As Integer
        ' Returns the native integer unchanged. There is no separate status code, so the meaning
        ' of the value depends on kind.
        nTmp = dlgGetSystemInfo2.Invoke(kind)

        Return nTmp

    End Function

    ''' <summary>
    ''' システムデータ取得
    ''' </summary>
    ''' <param name="dataIdent0">取得するデータ種別0を表す文字列を指定します。</param>
    ''' <param name="dataIdent1">取得するデータ種別1を表す文字列を指定します。</param>
    ''' <param name="data">取得した文字列が格納されます。</param>
    ''' <returns>
    ''' 0: 正常
    ''' -1: エラー
    ''' -2: 該当する取得データが取得不能
    ''' -3: dataIdent0、dataIdent1に渡した文字列が本関数で実装している判定基準の長さより長い
    ''' </returns> 
    ''' <expansion>システムデータを取得する.</expansion>
    Public Shared Function GetSystemData( _
                    ByVal dataIdent0 As String, _
                    ByVal dataIdent1 As String, _
                    ByRef data As String) As Integer
        Dim nTmp As Integer

        ' Uses a 256-character output buffer. data is taken from the buffer only on a zero return
        ' and is otherwise set to an empty string, so callers must test the return code rather
        ' than the string.
        Dim sb As New StringBuilder(256)
        nTmp = dlgGetSystemData.Invoke(dataIdent0, dataIdent1, sb)

        If (0 = nTmp) Then
            data = sb.ToString()
        Else
            data = ""
        End If
        Return nTmp

    End Function

    ''' <expansion>VariableData用</expansion>
    ''' <summary>
    ''' システムデータ取得
    ''' </summary>
    ''' <param name="dataIdent0">取得するデータ種別0を表す文字列を指定します。</param>
    ''' <param name="dataIdent1">取得するデータ種別1を表す文字列を指定します。</param>
    ''' <param name="data">取得した文字列が格納されます。</param>
    ''' <returns>
    ''' 0: 正常
    ''' -1: エラー
    ''' -2: 該当する取得データが取得不能
    ''' -3: dataIdent0、dataIdent1に渡した文字列が本関数で実装している判定基準の長さより長い
    ''' </returns> 
    ''' <expansion>システムデータを取得する.</expansion>
    Public Shared Function GetSystemData2( _
                    ByVal dataIdent0 As String, _
                    ByVal dataIdent1 As String, _
                    ByRef data As String) As Integer

        Dim tempPtr As IntPtr
        Dim ret As Integer
        ' A variant with no fixed buffer. The first export returns a pointer to a native UTF-16
        ' string, which PtrToStringUni copies. The pointer is then passed to the second export in
        ' every case, including failure, so the copy must stay ahead of that call.
        ret = dlgGetSystemData0.Invoke(dataIdent0, dataIdent1, tempPtr)

        If (0 = ret) Then
            data = Marshal.PtrToStringUni(tempPtr)
        Else
            data = ""
        End If

        dlgGetSystemData1.Invoke(tempPtr)

        Return ret

    End Function

    ''' <summary>
    ''' システムデータ設定.
    ''' </summary>
    ''' <param name="dataIdent0">取得するデータ種別0を表す文字列を指定します。</param>
    ''' <param name="dataIdent1">取得するデータ種別1を表す文字列を指定します。</param>
    ''' <param name="data">設定値.</param>
    ''' <returns>
    ''' 0: 正常
    ''' -1: エラー
    ''' -2: 設定失敗
    ''' </returns> 
    ''' <expansion>システムデータを設定する.</expansion>
    Public Shared Function SetSystemData( _
                    ByVal dataIdent0 As String, _
                    ByVal dataIdent1 As String, _
                    ByVal data As String) As Integer
        Dim nTmp As Integer

        ' Forwards both identifiers and the value, and returns the native code. RemoteExecute and
        ' RemoteExecuteVerup use the Macro_IO/Direct pair to submit a command line.
        nTmp = dlgSetSystemData.Invoke(dataIdent0, dataIdent1, data)

        Return nTmp

    End Function

    ''' <summary>
    ''' リモートオペレーション情報取得
    ''' </summary>
    ''' <param name="kind">取得するリモートオペレーション情報種別を指定します。</param>
    ''' <returns>
    ''' リモートオペレーション情報の値
    ''' </returns>
    ''' <expansion>リモートオペレーション情報取得用.</expansion>
    Public Shared Function GetRemoteOperationInfo(ByVal kind As FZ_VBSupport.RemoteOperationInfoKind) As String
        Dim nTmp As Integer
        ' Uses a 256-character buffer. A nonzero code returns an empty string, and
        ' GetControllerIPAddress then reduces that to an empty address.
        Dim sb As New StringBuilder(256)
        nTmp = dlgGetRemoteOperationInfo.Invoke(kind, sb)

        If nTmp = 0 Then
            Return (sb.ToString())
        End If

        Return ""

    End Function

    ''' <summary>
    ''' パス取得
    ''' </summary>
    ''' <param name="kind">取得するパス種別を指定します。</param>
    ''' <returns>
    ''' パス
    ''' </returns>
    ''' <expansion>fzpathを得る</expansion>
    Public Shared Function GetFzPath(ByVal kind As FZ_VBSupport.FzPathKind) As String
        Dim nTmp As Integer
        ' Paths get a 1024-character buffer, larger than the other text queries. On failure the
        ' result is empty, and RemoteExecuteVerup's Directory.GetParent call then throws on the
        ' empty path.
        Dim sb As New StringBuilder(1024)
        nTmp = dlgGetFzPath.Invoke(kind, sb)

        If nTmp = 0 Then
            Return (sb.ToString())
        End If

        Return ""


    End Function

    ''' <summary>
    ''' コントローラのIPAddress取得
    ''' </summary>
    Public Shared Function GetControllerIPAddress() As String
        Dim ctlStr As String
        Dim remoteCtlIp As String

        ctlStr = FZ_VBSupport.GetRemoteOperationInfo(FZ_VBSupport.RemoteOperationInfoKind.Destination)
        ' Keeps the text before the first space, then the text before the first "(". Example:
        ' "host(name) extra" becomes "host(name)" and then "host". An empty input gives an empty
        ' result, because VB Split on an empty string returns one empty element.
        remoteCtlIp = Split(Split(ctlStr, " ")(0), "(")(0)

        Return remoteCtlIp
    End Function

    ''' <summary>
    ''' ManipulationLanguageの取得.
    ''' </summary>
    Public Shared Function GetLanguage() As String
        Dim topDirName As String = ""

        ' Any nonzero code falls back to "eng". MessageManager.SetLanguage uses the returned value
        ' as the name of the language folder.
        Dim ret = FZ_VBSupport.GetSystemData("Configuration", "language", topDirName)
        If (ret <> 0) Then
            topDirName = "eng"
        End If

        Return topDirName
    End Function

    ''' <summary>
    ''' タイプ文字列を取得.
    ''' </summary>
    Public Shared Function GetSoftwareType() As String
        Dim typeFzx As String = ""

        ' The hardware ID is tested before the controller model. An ID equal to the FH2 constant
        ' wins first, then any ID with the FHV7 bit set; only then does the model code choose, and
        ' an unknown model is treated as Standard. Program and Package use the result as a folder
        ' name, so it has to match those folder names exactly.
        Dim ctlId = GetSystemInfo(SystemInfoKind.HardwareID)
        If ctlId = FZ_VBSupport.HardwareId.FH2 Then
            typeFzx = "FH2-XXX"
        ElseIf (ctlId And FZ_VBSupport.HardwareId.FHV7) Then
            typeFzx = "FHV7-XXX"
        Else
            Select Case GetSystemInfo(FZ_VBSupport.SystemInfoKind.ControllerModel)
                Case FZ_VBSupport.ControllerModel.Standard
                    typeFzx = "FZ-XXX"
                Case FZ_VBSupport.ControllerModel.FH
                    typeFzx = "FH-XXX"
                Case FZ_VBSupport.ControllerModel.FHL
                    typeFzx = "FHL-XXX"
                Case Else
                    typeFzx = "FZ-XXX"
            End Select
        End If

        ' The suffix is appended to whichever string was chosen. Example: a standard model running
        ' the Handling software ID turns "FZ-XXX" into "FZ-XXX-H".
        Dim sId = GetSystemInfo(FZ_VBSupport.SystemInfoKind.SoftwareID)
        If sId = FZ_VBSupport.SoftwareId.Handling Then
            typeFzx = typeFzx & "-H"
        End If

        Return typeFzx

    End Function

    ''' <summary>
    ''' バージョン文字列を取得
    ''' </summary>
    Private Shared Function GetApplicationVersion(ByVal kind As FZ_VBSupport.VersionKind) As String

        Dim nTmp As Integer
        ' Shared by all the version getters. A nonzero code gives an empty string, which in
        ' Package's Like comparisons matches only a pattern such as "*".
        Dim sb As New StringBuilder(256)
        nTmp = dlgGetApplicationVersion.Invoke(kind, sb)

        If nTmp = 0 Then
            Return (sb.ToString())
        End If

        Return ""
    End Function
    Public Shared Function GetCameraFPGAVersion() As String
        Return GetApplicationVersion(FZ_VBSupport.VersionKind.LocalCameraFPGAVersion)
    End Function

    Public Shared Function GetCameraDriverVersion() As String
        Return GetApplicationVersion(FZ_VBSupport.VersionKind.LocalCameraDriverVersion)
    End Function

    Public Shared Function GetEcatFPGAVersion() As String
        Return GetApplicationVersion(FZ_VBSupport.VersionKind.LocalEcatFpgaVersion)
    End Function

    Public Shared Function GetEcatDriverVersion() As String
        Return GetApplicationVersion(FZ_VBSupport.VersionKind.LocalEcatDriverVersion)
    End Function

    Public Shared Function GetApplicationFullVersion() As String

        Dim local_type As String
        Dim local_ver As String
        Dim local_date As String

        ' The type, version and creation date are joined with single spaces. A part that failed is
        ' empty, which leaves a doubled space rather than raising an error.
        local_type = GetApplicationVersion(FZ_VBSupport.VersionKind.LocalType)
        local_ver = GetApplicationVersion(FZ_VBSupport.VersionKind.LocalVersion)
        local_date = GetApplicationVersion(FZ_VBSupport.VersionKind.LocalCreateDate)

        Return String.Format("{0} {1} {2}", local_type, local_ver, local_date)

    End Function

    Public Shared Function IsSupportedVersion() As Boolean

        ' Compares the version scaled by 100. A captured "6.30" becomes 630 and passes, while
        ' "6.2" becomes 620 and fails. A version that cannot be parsed gives 0 and is therefore
        ' unsupported.
        Return GetControllerVersionInt() >= 630

    End Function

    Private Shared Function GetControllerVersionInt() As Integer

        Dim verTxt As String = GetApplicationVersion(FZ_VBSupport.VersionKind.LocalVersion)

        ' The dot after Ver is not escaped, so it matches any single character; "Ver 6.30" also
        ' matches, and IgnoreCase accepts "ver.". Only the first match in the text is used.
        Dim reg = New Regex("Ver.([0-9]+\.[0-9]+)", _
                RegexOptions.IgnoreCase)

        Dim m = reg.Match(verTxt)

        If (m Is Nothing) OrElse (Not m.Success) OrElse (m.Groups.Count < 2) Then
            Return 0
        End If

        ' InvariantCulture keeps "." as the decimal separator whatever the machine's locale. CInt
        ' rounds the product to the nearest integer, which absorbs small binary errors such as 6.2
        ' * 100 landing just above 620.
        Dim ver As Integer = CInt(Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) * 100)

        Return ver

    End Function

    ''' <summary>
    ''' リモートファイル実行
    ''' </summary>
    ''' <param name="exe">実行するファイル</param>
    ''' <param name="arguments">引数</param>
    ''' <param name="wait">終了するまで待つならTrue</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoteExecute(ByVal exe As String, ByVal arguments As String, ByVal wait As Boolean) As Boolean
        ' Builds a one-line macro statement and submits it through SetSystemData; the trailing
        ' True or False is Shell's wait argument, taken from wait. The arguments are wrapped in
        ' Chr$(34), the double-quote character, while exe sits inside the string literal. Example:
        ' exe "C:\a.exe", arguments "x" and wait True give Shell "C:\a.exe
        ' "+Chr$(34)+"x"+Chr$(34), True. The result comes from SetSystemData alone; the program's
        ' exit status is not read.
        Dim scriptFormat = "Shell ""{0}  ""+Chr$(34)+""{1}""+Chr$(34), False"
        If (wait) Then
            scriptFormat = "Shell ""{0}  ""+Chr$(34)+""{1}""+Chr$(34), True"
        End If

        Dim script = String.Format(scriptFormat, exe, arguments)

        Dim ret = SetSystemData("Macro_IO", "Direct", script)

        Return (0 = ret)
    End Function

    Public Shared Function RemoteExecuteVerup() As Boolean

        ' The trailing backslash is trimmed first, because GetParent of "D:\a\core\" returns
        ' "D:\a\core" itself rather than "D:\a". The verup folder and its startup.lnk then sit
        ' beside the core folder. Example: "D:\a\core\" gives input "D:\a\verup" and link
        ' "D:\a\verup\startup.lnk".
        Dim corePath = GetFzPath(FZ_VBSupport.FzPathKind.CoreRAPath)
        corePath = corePath.TrimEnd("\"c)
        corePath = Directory.GetParent(corePath).ToString()

        Dim input = Path.Combine(corePath, "verup")
        Dim lnk As String = Path.Combine(corePath, "verup\startup.lnk")

        ' The link and folder paths are each quoted with Chr$(34), and the literal argument a sits
        ' between them. The trailing False is the wait argument, unlike the deployer call in
        ' Program, which passes True.
        Dim scriptFormat = "Shell  ""{0} ""+Chr$(34)+""{1}""+Chr$(34)+"" a ""+Chr$(34)+""{2}""+Chr$(34), False"

        Dim script = String.Format(scriptFormat, "Tool\FZ-CoreRA.exe", lnk, input)

        Dim ret = SetSystemData("Macro_IO", "Direct", script)

        Return (0 = ret)
    End Function

    Public Shared Function IsExistFile(ByVal path As String) As Boolean
        ' Any nonzero native return counts as present, and zero counts as absent.
        Dim ret = dlgIsExistFile.Invoke(path)

        Return Not (0 = ret)
    End Function

    Public Shared Function GetFile(ByVal srcFileName As String, ByVal destFileName As String) As Integer
        ' Returns the native code unchanged; callers decide what a nonzero value means.
        Dim ret = dlgGetFile.Invoke(srcFileName, destFileName)
        Return ret
    End Function

    '#---------------------------------------------------------#
    '#        定数定義ここから                                 #
    '#---------------------------------------------------------#
    ''' <summary>
    ''' システム情報種別を表す列挙型です。
    ''' </summary>
    Public Enum SystemInfoKind As Integer
        ''' <summary>
        ''' システム種別を指します。各値の意味は、#SystemTypeに記載されているものとします。
        ''' </summary>
        SystemType = 0
        ''' <summary>
        ''' CPU種別を指します。各値の意味は、#CpuTypeに記載されているものとします。
        ''' </summary>
        CpuType = 1
        ''' <summary>
        ''' システム搭載メモリサイズをMB単位で指します。
        ''' </summary>
        SystemMemorySize = 2
        ''' <summary>
        ''' 使用する入出力ボード種別を指します。各値の意味は、#PioTypeに記載されているものとします。
        ''' </summary>
        PioType = 3
        ''' <summary>
        ''' コントローラのモデルを指します。各値の意味は、#ControllerModelに記載されているものとします。
        ''' </summary>
        ControllerModel = 4
        ''' <summary>
        ''' 接続可能なカメラ種別を指します。
        ''' </summary>
        CameraType = 5
        ''' <summary>
        ''' 動作OS種別を指します。 各値の意味は、#OsTypeに記載されているものとします。
        ''' </summary>
        OsType = 6
        ''' <summary>
        ''' ソフトウェアIDを指します。各値の意味は、#SoftwareIdに記載されているものとします。
        ''' </summary>
        SoftwareID = 7
        ''' <summary>
        ''' EtherCAT ON/OFF状況を指します。 各値の意味は #EtherCatに記載されているものとします。
        ''' </summary>
        EtherCAT = 8
        ''' <summary>
        ''' ハードウェアIDを指します。 各値の意味は #HardwareIdに記載されているものとします。
        ''' </summary>
        HardwareID = 9
        ''' <summary>
        ''' bspのバージョンを指します。
        ''' </summary>
        bspVersion = 10
        ''' <summary>
        ''' fpgaのバージョンを指します。
        ''' </summary>
        fpgaVersion = 11
        ''' <summary>
        ''' 取得可能なカメラ接続台数を指します。
        ''' </summary>
        MaxCameraCount = 100
    End Enum

    ''' <summary>
    ''' リモートオペレーション情報種別を表す列挙型です。
    ''' </summary>
    Public Enum RemoteOperationInfoKind As Integer
        ''' <summary>
        ''' 接続先情報を指します。
        ''' </summary>
        Destination = 0
    End Enum

    ''' <summary>
    ''' バージョン情報種別を表す列挙型です。
    ''' </summary>
    Public Enum VersionKind As Integer
        ''' <summary>
        ''' 自身のエディション種別を指します。 "ORIGINAL"の文字列を返します。
        ''' </summary>
        OwnType = 0
        ''' <summary>
        ''' 自身のバージョンを指します。
        ''' </summary>
        OwnVersion = 1
        ''' <summary>
        ''' 自身の生成日を指します。
        ''' </summary>
        OwnCreateDate = 2

        ''' <summary>
        ''' 自身のOS名を指します。
        ''' </summary>
        OwnOSName = 10
        ''' <summary>
        ''' 自身のOSバージョンを指します。
        ''' </summary>
        OwnOSVersion = 11
        ''' <summary>
        ''' 自身のOS生成日を指します。
        ''' </summary>
        OwnOSCreateDate = 12

        ''' <summary>
        ''' 自身のカメラドライバー名を指します。
        ''' </summary>
        OwnCameraDriverName = 20
        ''' <summary>
        ''' 自身のカメラドライバーバージョンを指します。
        ''' </summary>
        OwnCameraDriverVersion = 21
        ''' <summary>
        ''' 自身のカメラドライバー生成日を指します。
        ''' </summary>
        OwnCameraDriverDate = 22
        ''' <summary>
        ''' 自身のカメラFPGAバージョンを指します。
        ''' </summary>
        OwnCameraFpgaVersion = 25

        ''' <summary>
        ''' 自身のソフトマシンドライバー名を指します。
        ''' </summary>
        OwnEcatDriverName = 30
        ''' <summary>
        ''' 自身のソフトマシンドライバーバージョンを指します。
        ''' </summary>
        OwnEcatDriverVersion = 31
        ''' <summary>
        ''' 自身のソフトマシンドライバー生成日を指します。
        ''' </summary>
        OwnEcatDriverDate = 32

        ''' <summary>
        ''' 自身のソフトマシンFPGAバージョンを指します。
        ''' </summary>
        OwnEcatFpgaVersion = 35

        ''' <summary>
        ''' 操作ローカルのエディション種別を指します。 "ORIGINAL"の文字列を返します。
        ''' </summary>
        LocalType = 100
        ''' <summary>
        ''' 操作ローカルのバージョンを指します。
        ''' </summary>
        LocalVersion = 101
        ''' <summary>
        ''' 操作ローカルの生成日を指します。
        ''' </summary>
        LocalCreateDate = 102

        ''' <summary>
        ''' 操作ローカルのOS名を指します。
        ''' </summary>
        LocalOSName = 110
        ''' <summary>
        ''' 操作ローカルのOSバージョンを指します。
        ''' </summary>
        LocalOSVersion = 111
        ''' <summary>
        ''' 操作ローカルのOS生成日を指します。
        ''' </summary>
        LocalOSCreateDate = 112

        ''' <summary>
        ''' 操作ローカルのカメラドライバー名を指します。
        ''' </summary>
        LocalCameraDriverName = 120
        ''' <summary>
        ''' 操作ローカルのカメラドライバーバージョンを指します。
        ''' </summary>
        LocalCameraDriverVersion = 121
        ''' <summary>
        ''' 操作ローカルのカメラドライバー生成日を指します。
        ''' </summary>
        LocalCameraDriverDate = 122

        ''' <summary>
        ''' 操作ローカルのカメラFPGAバージョンを指します。
        ''' </summary>
        LocalCameraFPGAVersion = 125

        ''' <summary>
        ''' 操作ローカルのソフトマシンドライバー名を指します。
        ''' </summary>
        LocalEcatDriverName = 130
        ''' <summary>
        ''' 操作ローカルのソフトマシンドライバーバージョンを指します。
        ''' </summary>
        LocalEcatDriverVersion = 131
        ''' <summary>
        ''' 操作ローカルのソフトマシンドライバー生成日を指します。
        ''' </summary>
        LocalEcatDriverDate = 132

        ''' <summary>
        ''' 操作ローカルのソフトマシンFPGAバージョンを指します。
        ''' </summary>
        LocalEcatFpgaVersion = 135
    End Enum

    ''' <summary>
    ''' パス種別を表す列挙型です。
    ''' </summary>
    Public Enum FzPathKind As Integer
        ''' <summary>
        ''' コントローラ上のフレームワーク関連ファイルをコピーするフォルダ
        ''' </summary>
        Root = 0
        ''' <summary>
        ''' データストレージ直下フォルダを取得する
        ''' </summary>
        DataStorage = 1
        ''' <summary>
        ''' 設定系データを格納するフォルダ直下を取得する
        ''' </summary>
        SettingData = 2
        ''' <summary>
        ''' 設定系データを格納するフォルダ名称(ルート)を取得する
        ''' </summary>
        SettingDataRoot = 3
        ''' <summary>
        ''' コアRAのPath取得
        ''' </summary>
        CoreRAPath = 10
        ''' <summary>
        ''' シーン・グループデータのPathの取得
        ''' </summary>
        SceneGroupData = 10000
    End Enum
    ''' <summary>
    ''' ソフトウェアIDを示す定数
    ''' </summary>
    Private Class SoftwareId
        ''' <summary>
        ''' デフォルト
        ''' </summary>
        Public Const [Default] As Integer = 0
        ''' <summary>
        ''' ハンドリングアプリケーション
        ''' </summary>
        Public Const Handling As Integer = 81
    End Class
    ''' <summary>
    ''' ハードウェアIDを示すビットパターン
    ''' </summary>
    Private Class HardwareId
        ''' <summary>
        ''' FH2
        ''' </summary>
        Public Const FH2 As Integer = 4
        ''' <summary>
        ''' FHV7
        ''' </summary>
        Public Const FHV7 As Integer = &H8
    End Class

    '#---------------------------------------------------------#
    '#        定数定義ここまで                                 #
    '#---------------------------------------------------------#
    Private Class ControllerModel
        ''' <summary>
        ''' 標準モデルFZ-XXXシリーズ
        ''' </summary>
        Public Const Standard As Integer = &H0
        ''' <summary>
        ''' FHオプション
        ''' </summary>
        Public Const FH As Integer = &H100
        ''' <summary>
        ''' FHLオプション
        ''' </summary>
        Public Const FHL As Integer = &H101
    End Class

    ''' <summary>
    ''' Win32 LoadLibraryEx flag values, combinable as bits. Binding passes only
    ''' LOAD_WITH_ALTERED_SEARCH_PATH.
    ''' </summary>
    <Flags()> _
    Public Enum LoadLibraryFlags As UInteger
        DONT_RESOLVE_DLL_REFERENCES = &H1
        LOAD_IGNORE_CODE_AUTHZ_LEVEL = &H10
        LOAD_LIBRARY_AS_DATAFILE = &H2
        LOAD_LIBRARY_AS_DATAFILE_EXCLUSIVE = &H40
        LOAD_LIBRARY_AS_IMAGE_RESOURCE = &H20
        LOAD_WITH_ALTERED_SEARCH_PATH = &H8
    End Enum


End Class
