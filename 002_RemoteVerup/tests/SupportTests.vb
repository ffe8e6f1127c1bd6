''' <summary>
''' FZ_VBSupport's rules, through the FZ-VBSupport.dll stand-in.
''' </summary>
Public Class SupportTests

    ''' <summary>
    ''' Each row sets HardwareID, ControllerModel and SoftwareID. In both rows that have SoftwareID
    ''' 81, the type name gains the -H suffix of the same row with SoftwareID 0, and model &amp;H100
    ''' and model 7 with no other ID give different families.
    ''' </summary>
    <Theory>
    <InlineData(4, 0, 0, "FH2-XXX")>
    <InlineData(12, &H100, 0, "FHV7-XXX")>
    <InlineData(0, 0, 81, "FZ-XXX-H")>
    <InlineData(0, &H100, 0, "FH-XXX")>
    <InlineData(0, &H101, 81, "FHL-XXX-H")>
    <InlineData(0, 7, 0, "FZ-XXX")>
    Public Sub SoftwareTypeFollowsTheControllerIds(ByVal hardware As Integer, ByVal model As Integer, _
                                                   ByVal software As Integer, ByVal expected As String)
        Dim ctl As New Controller("HardwareID=" & hardware, "ControllerModel=" & model, "SoftwareID=" & software)
        Assert.Equal(expected, FZ_VBSupport.GetSoftwareType())
    End Sub

    ''' <summary>
    ''' The de-DE row runs under a culture whose decimal separator is a comma and still expects
    ''' Ver.6.10 to be refused; the culture is restored in Finally so that later tests are
    ''' unaffected.
    ''' </summary>
    <Theory>
    <InlineData("Ver.6.29", False, "en-US")>
    <InlineData("Ver.6.30", True, "en-US")>
    <InlineData("Ver.6.10", False, "de-DE")>
    Public Sub RemoteUpdateNeedsVersion630(ByVal version As String, ByVal supported As Boolean, ByVal culture As String)
        Dim ctl As New Controller("LocalVersion=" & version)
        Dim saved = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(culture)
        Try
            Assert.Equal(supported, FZ_VBSupport.IsSupportedVersion())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    <Fact>
    Public Sub SystemDataAndPathsComeFromTheController()
        ' A setting line written as section/key becomes system data; an unknown key must give a
        ' nonzero result and set data to an empty string.
        Dim ctl As New Controller("Configuration/language=jpn")
        Dim data As String = Nothing
        Assert.Equal(0, FZ_VBSupport.GetSystemData2("Configuration", "language", data))
        Assert.Equal("jpn", data)
        Assert.NotEqual(0, FZ_VBSupport.GetSystemData2("Configuration", "none", data))
        Assert.Equal("", data)
        Assert.Equal("C:\FZ\CoreRA\", FZ_VBSupport.GetFzPath(FZ_VBSupport.FzPathKind.CoreRAPath))
        Assert.Equal(ctl.Address, FZ_VBSupport.GetControllerIPAddress())
    End Sub

End Class
