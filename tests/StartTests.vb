''' <summary>
''' Checks how the program starts: its version label and layout, the key names added to button
''' captions for one hardware name, and the message and exit when the configuration file is missing
''' or lacks FPMatcher. The hardware name comes from the MUGPDA_HARDWARE variable. Dispose clears
''' that variable and rewrites a valid configuration, so later tests start from the same state.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Public Sub New()
        WriteIni("FPMatcher=Cogent" & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("MUGPDA_HARDWARE", Nothing)
        WriteIni("FPMatcher=Cogent" & vbCrLf)
    End Sub

    <Fact>
    Public Sub Start_OpensWithVersionAndControlsLaidOut()
        Dim sVersion As String = "", iExitBottom As Integer, iClientHeight As Integer, sCaption As String = ""

        Run(Function(f)
                If MainForm(f) Is Nothing Then Return False
                sVersion = MainForm(f).lblVersion.Text
                iExitBottom = MainForm(f).btnExit.Bottom
                iClientHeight = MainForm(f).ClientSize.Height
                sCaption = MainForm(f).btnRetrievebyFingerprint.Text
                Return Press(f, "Exit")
            End Function)

        Assert.Equal("Ver. 1.0", sVersion)
        ' The Exit button is expected to end 8 pixels above the bottom of the client area.
        Assert.Equal(iClientHeight - 8, iExitBottom)
        Assert.Equal("Retrieve by Fingerprint", sCaption)
    End Sub

    <Fact>
    Public Sub Start_OnDSVIISC_ButtonsShowTheirKeys()
        Dim sCaptions As String = ""
        Environment.SetEnvironmentVariable("MUGPDA_HARDWARE", "DSVIISC")

        Run(Function(f)
                If MainForm(f) Is Nothing Then Return False
                With MainForm(f)
                    sCaptions = .btnRetrievebyFingerprint.Text & "|" & .btnListLocalRecords.Text & "|" & .btnExit.Text
                End With
                ' On this hardware the caption includes its key, so Press must look for Exit - F4.
                Return Press(f, "Exit - F4")
            End Function)

        Assert.Equal("Retrieve by Fingerprint - F1|List Local Records - F2|Exit - F4", sCaptions)
    End Sub

    <Fact>
    Public Sub Start_WithoutConfiguration_SaysSoAndEnds()
        File.Delete(Path.Combine(ExePath, "MUGPDAWkst.ini"))
        ' No main window is expected. The only step answers the error box, and Run still requires
        ' the program to end.
        Run(Answer("OK"))
        Assert.Equal("Configuration file does not exist (" & ExePath & "\MUGPDAWkst.ini).", Messages.Single())

        WriteIni("Matcher=Cogent" & vbCrLf)
        Run(Answer("OK"))
        ' A line whose key is not exactly FPMatcher, here Matcher, is ignored, so
        ' clsConfig.LoadConfiguration reports the setting as missing.
        Assert.StartsWith("FPMatcher is not set", Messages.Single())
    End Sub
End Class
