' Describes the installer package for one software type. The constructor reads Version.ini from
' that type's installer location and keeps an application version line plus four version patterns.
' IsNeedFPGAUpdate and IsNeedDriverUpdate compare those patterns, using VB's Like operator, with
' the versions that FZ_VBSupport reports for the controller.
Imports System.IO
Public Class Package

    Private m_type As String = ""
    Private m_app As String
    Private m_camFpga As String
    Private m_camDriver As String
    Private m_ecatFpga As String
    Private m_ecatDriver As String

    Public Sub New(ByVal softwareType As String)

        m_type = softwareType

        Dim verFile As String = Path.Combine(CommonPath.GetTargetInstallerLocation(softwareType), "Version.ini")
        ' Keys missing from the file default to "*", which Like matches against any string, so an
        ' absent entry does not call for an update. The application line falls back to empty
        ' parts.
        Dim ini As IniFile = New IniFile(verFile, System.Text.Encoding.Unicode)

        m_app = [String].Format("{0} {1} {2}", ini.ReadString("Version", "Machine", ""), _
                       ini.ReadString("Version", "Version", ""), _
                       ini.ReadString("Version", "Date", ""))

        m_camFpga = ini.ReadString("Version", "CameraFPGA", "*")
        m_camDriver = ini.ReadString("Version", "CameraDriver", "*")
        m_ecatFpga = ini.ReadString("Version", "EcatDioFPGA", "*")
        m_ecatDriver = ini.ReadString("Version", "EcatDioDriver", "*")
    End Sub

    Public ReadOnly Property IsExist As Boolean
        Get
            ' Existence is judged by a folder named after the type under
            ' CommonPath.AssemblyLocation.
            Dim dirPath = Path.Combine(CommonPath.AssemblyLocation, m_type)
            Return Directory.Exists(dirPath)
        End Get
    End Property

    Public ReadOnly Property ApplicationVersion As String
        Get
            Return m_app
        End Get
    End Property

    Public ReadOnly Property CameraFpgaVersion As String
        Get
            Return m_camFpga
        End Get
    End Property

    Public ReadOnly Property CameraDriverVersion As String
        Get
            Return m_camDriver
        End Get
    End Property

    Public ReadOnly Property EcatDioFpgaVersion As String
        Get
            Return m_ecatFpga

        End Get
    End Property

    Public ReadOnly Property EcatDioDriverVersion As String
        Get
            Return m_ecatDriver

        End Get
    End Property

    Public Function IsNeedFPGAUpdate() As Boolean
        Dim ret = True

        ' Both the camera and the EtherCAT FPGA versions must match their patterns for the update
        ' to be skipped. Example: the pattern "1.2*" matches "1.20" and "1.2" but not "1.30".
        If ((FZ_VBSupport.GetCameraFPGAVersion Like m_camFpga) AndAlso _
            (FZ_VBSupport.GetEcatFPGAVersion Like m_ecatFpga)) Then
            ret = False
        End If

        Return ret
    End Function

    Public Function IsNeedDriverUpdate() As Boolean
        Dim ret = True

        ' Same rule for the drivers. WorkValidating treats a needed driver update as a hard stop,
        ' while a needed FPGA update only produces a warning.
        If ((FZ_VBSupport.GetCameraDriverVersion Like m_camDriver) AndAlso _
            (FZ_VBSupport.GetEcatDriverVersion Like m_ecatDriver)) Then
            ret = False
        End If

        Return ret
    End Function
End Class
