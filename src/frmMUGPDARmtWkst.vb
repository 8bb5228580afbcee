' A kiosk-style main form that checks a fingerprint against the templates stored in a local "ldb"
' folder beside the executable, and that can list or wipe those local records. Load requires the
' MUGPDAWkst.ini file, then Initialize reads the matcher name from it and lays out the screen. The
' retrieve button captures a finger image, writes it to disk and, depending on the matcher name,
' enrolls it as a template. It then walks the stored templates for the same finger until one
' verifies, and opens the matched record by the tag cut from its file name. Helpers report failure
' by returning nonzero and leaving text in m_sLastError, which the calling handler shows.
Imports System.IO

Public Class frmMUGPDARmtWkst

#Region "Declarations"
    ''' <summary>
    ''' Always ends in a backslash, so file and folder names are appended directly, as in
    ''' "MUGPDAWkst.ini" or "ldb\".
    ''' </summary>
    Private m_sPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\"
    ''' <summary>
    ''' Set once by Initialize from the configuration; its value decides whether the retrieve flow
    ''' enrolls and writes a template of the captured image before comparing.
    ''' </summary>
    Private m_sFPMatcher As String = ""

    Private m_oDevice As New MUGPDAClass.clsDevice

    ''' <summary>
    ''' Created in Load only after the ini check passes, so it is still Nothing if Load leaves early
    ''' for a missing ini.
    ''' </summary>
    Private m_oMUGPDADisplayStatus As MUGPDADisplayStatus.clsMUGPDADisplayStatus

    ''' <summary>
    ''' Shared error channel: Initialize and RetrieveLocalFingerprintImageTemplatesByFinger fill it
    ''' before returning nonzero, and the caller displays it.
    ''' </summary>
    Private m_sLastError As String
#End Region

    Private Sub frmMUGPDARmtWkst_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'On Error GoTo L0

        If System.IO.File.Exists(m_sPath & "MUGPDAWkst.ini") = False Then
            m_sLastError = "Configuration file does not exist (" & m_sPath & "MUGPDAWkst.ini)."
            MsgBox(m_sLastError, MsgBoxStyle.OkOnly, Me.Text)
            ' Exit is only queued here, so the Exit Sub that follows is what stops Load from going
            ' on to Initialize.
            mnuFileExit_Click(New Object, New System.EventArgs)
            Exit Sub
        End If

        m_oMUGPDADisplayStatus = New MUGPDADisplayStatus.clsMUGPDADisplayStatus
        m_oMUGPDADisplayStatus.DisplayStatus(Me.Text, "Initializing")

        If Initialize() <> 0 Then
            ' The status window is hidden before the message box so it does not stay on screen
            ' behind the error.
            m_oMUGPDADisplayStatus.HideStatus()
            MsgBox(m_sLastError, MsgBoxStyle.OkOnly, Me.Text)
            btnExit_Click(New Object, New System.EventArgs)
            Exit Sub
        End If

        System.Windows.Forms.Application.DoEvents()

        m_oMUGPDADisplayStatus.HideStatus()

        Exit Sub
L0:
        m_oMUGPDADisplayStatus.HideStatus()
        MsgBox("frmMUGPDARmtWkst.Initialize: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Exclamation)
        btnExit_Click(New Object, New System.EventArgs)
    End Sub

    Private Function Initialize() As Integer
        'On Error GoTo L0
        Dim lRC As Integer
        Dim oConfig As MUGPDAClass.clsConfig

        ' Preset to the failure code so every early Exit Function reports failure; only reaching
        ' the end sets 0.
        Initialize = 1

        ' Layout and the version label come before the configuration load, so the screen is
        ' arranged even when loading then fails.
        PlaceControls()
        DisplayVersion()

        oConfig = New MUGPDAClass.clsConfig
        lRC = oConfig.LoadConfiguration(m_sPath & "MUGPDAWkst.ini")
        If lRC <> 0 Then
            m_sLastError = oConfig.LastError
            Exit Function
        End If

        m_sFPMatcher = oConfig.FPMatcher

        ' Only on this hardware do the button captions gain the F1, F2 and F4 hints; DoKeyDown
        ' handles those keys on any hardware.
        If m_oDevice.GetHardware = "DSVIISC" Then
            btnRetrievebyFingerprint.Text &= " - F1"
            btnListLocalRecords.Text &= " - F2"
            btnExit.Text &= " - F4"
        End If

        System.Windows.Forms.Application.DoEvents()

        Initialize = 0

        Exit Function
L0:
        m_sLastError = "frmMUGPDARmtWkst.Initialize: " & Err.Number & " - " & Err.Description
        Exit Function
    End Function

    Private Sub PlaceControls()
        Dim iHeight As Long, iTop As Long, iLeft As Long, iWidth As Long

        Dim oMUGPDADisplayForm As New MUGPDADisplayForm.clsMUGPDADisplayForm

        oMUGPDADisplayForm.GetWorkingDimensions(Me, iTop, iLeft, iHeight, iWidth, InputPanel1)

        With btnExit
            ' Controls are stacked upward from the bottom of the working area: Exit and Clear
            ' share the lowest row, then List, Retrieve and the version label, each placed above
            ' the one below it.
            .Top = iTop + iHeight - (.Height + 8)
        End With

        btnClearRecords.Top = btnExit.Top
        btnListLocalRecords.Top = btnExit.Top - (btnListLocalRecords.Height + 8)
        btnRetrievebyFingerprint.Top = btnListLocalRecords.Top - (btnRetrievebyFingerprint.Height + 8)
        lblVersion.Top = btnRetrievebyFingerprint.Top - (lblVersion.Height + 2)

        ' The full width is set first so Left comes out as an 8-pixel margin; the width is then
        ' cut to 65%. With iWidth 240: Left 8, Clear 146 wide, Exit 67 wide at Left 165, ending at
        ' 232, 8 pixels from the edge.
        btnClearRecords.Width = iWidth - 16
        btnClearRecords.Left = (iWidth - btnClearRecords.Width) / 2
        btnClearRecords.Width = (iWidth - 16) * 0.65
        btnExit.Width = (iWidth - 16) * 0.3
        btnExit.Left = btnClearRecords.Left + btnClearRecords.Width + ((iWidth - 16) * 0.05)

        btnListLocalRecords.Width = iWidth - 16
        btnListLocalRecords.Left = btnClearRecords.Left

        btnRetrievebyFingerprint.Width = iWidth - 16
        btnRetrievebyFingerprint.Left = btnClearRecords.Left

        lblVersion.Width = iWidth - 16
        lblVersion.Left = btnClearRecords.Left

        With pbLogo
            .Top = iTop
            ' The logo fills the space from the top of the working area down to 5 pixels above the
            ' version label, and its width follows from that height by a fixed ratio before it is
            ' centred.
            .Height = lblVersion.Top - (.Top + 5)
            .Width = .Height * 1.3297872340425532
            .Left = (iWidth - .Width) / 2
            .Visible = True
        End With

        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub DisplayVersion()

        lblVersion.Text = "Ver. " & System.Reflection.Assembly.GetCallingAssembly.GetName.Version.Major & "." & _
            System.Reflection.Assembly.GetCallingAssembly.GetName.Version.Minor

        lblVersion.Visible = True

    End Sub

    Private Sub btnListLocalRecords_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnListLocalRecords.Click
        'On Error GoTo L0

        With New MUGPDARetrieveUI.clsMUGPDARetrieveUI
            .Local = -1
            .Display()
        End With

        Exit Sub
L0:
        MsgBox("frmMUGPDARmtWkst.btnListLocalRecords_Click: " & Err.Number & " - " & Err.Description, _
            MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    Private Sub btnRetrievebyFingerprint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrievebyFingerprint.Click
        'On Error GoTo L0
        Dim sFPImageFile As String = m_sPath & "FingerImage.bmp"
        Dim sFPImageTemplateFile As String = m_sPath & "FingerImage.bmp.tmpl"
        Dim oCapture As MUGPDAImportUI.clsImportUI

        Dim sFinger As String
        Dim bResult As Boolean
        Dim bVerification As Boolean
        Dim iCtr As Integer
        Dim lRC As Integer
        Dim oMUGPDACaptureUI As MUGPDACaptureUI.clsMUGPDACaptureUI
        Dim oFS As FileStream
        Dim yaImageByteArray() As Byte
        Dim sFileName As String
        Dim sFileNames() As String
        Dim sTag As String

        oCapture = New MUGPDAImportUI.clsImportUI
        With oCapture
            .Compress = False
            .Local = True
            ' The captured image must come back as a byte array, because it is written to
            ' FingerImage.bmp below for the matcher to read.
            .ReturnImageByteArrayToCaller = True
            .ImageType = MUGPDAIFImportUI.clsIFImportUI.MUGPDAImageType.mugpdaBMP
            .DisplayType = MUGPDAImportUI.clsImportUI.MUGPDAImportType.mugpdaFingerBMP
            bResult = .Display
        End With

        If bResult = False Then
            Exit Sub
        End If

        System.Windows.Forms.Application.DoEvents()

        m_oMUGPDADisplayStatus.DisplayStatus(Me.Text, "Searching")

        yaImageByteArray = oCapture.ImageByteArray

        sFinger = oCapture.Finger

        ' The old image is deleted first because FileMode.CreateNew throws when the file already
        ' exists.
        If File.Exists(sFPImageFile) = True Then File.Delete(sFPImageFile)

        oFS = New FileStream(sFPImageFile, FileMode.CreateNew, FileAccess.Write)
        oFS.Write(yaImageByteArray, 0, yaImageByteArray.Length)
        oFS.Close()

        With New MUGPDAFPMatcher.clsMUGPDAFPMatcher
            ' For matchers other than this one, the captured image is enrolled and saved as
            ' FingerImage.bmp.tmpl, which each stored template is later verified against; the
            ' named matcher skips that step.
            If m_sFPMatcher <> "Cogent" Then
                m_oMUGPDADisplayStatus.DisplayStatus(Me.Text, "Enrolling Print")

                lRC = .EnrollFingerFromFile(sFPImageFile)
                If lRC <> 0 Then
                    m_oMUGPDADisplayStatus.HideStatus()
                    MsgBox(.LastError, MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If

                lRC = .WriteTemplateToFile(sFPImageTemplateFile)
                If lRC <> 0 Then
                    m_oMUGPDADisplayStatus.HideStatus()
                    MsgBox(.LastError, MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If
            End If

            lRC = RetrieveLocalFingerprintImageTemplatesByFinger(sFinger, sFileNames)
            If lRC <> 0 Then
                m_oMUGPDADisplayStatus.HideStatus()
                MsgBox(m_sLastError, MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If

            bVerification = False

            ' Directory.GetFiles returns an empty array when nothing matches, so this guard leaves
            ' bVerification False and the no-match response is shown.
            If sFileNames.Length > 0 Then
                For iCtr = LBound(sFileNames) To UBound(sFileNames)
                    sFileName = sFileNames(iCtr)

                    ' The counter is zero-based, so the status shows 1 for the first candidate.
                    m_oMUGPDADisplayStatus.DisplayStatus(Me.Text, "Verifying (" & (iCtr + 1).ToString & ")")

                    ' Runs for every candidate under either matcher; the named-matcher branch
                    ' below passes only the image path, so it depends on the template loaded here.
                    lRC = .LoadTemplateFromFile(sFileName)
                    If lRC <> 0 Then
                        m_oMUGPDADisplayStatus.HideStatus()
                        MsgBox(.LastError, MsgBoxStyle.OkOnly, Me.Text)
                        Exit Sub
                    End If

                    If m_sFPMatcher <> "Cogent" Then
                        lRC = .VerifyTemplatesFromFiles(sFPImageTemplateFile, sFileName, bVerification)
                        If lRC <> 0 Then
                            m_oMUGPDADisplayStatus.HideStatus()
                            MsgBox(.LastError, MsgBoxStyle.OkOnly, Me.Text)
                            Exit Sub
                        End If
                    ElseIf m_sFPMatcher = "Cogent" Then
                        lRC = .VerifyFingerFromFile(sFPImageFile, bVerification)
                        If lRC <> 0 Then
                            m_oMUGPDADisplayStatus.HideStatus()
                            MsgBox(.LastError, MsgBoxStyle.OkOnly, Me.Text)
                            Exit Sub
                        End If
                    End If

                    If bVerification = True Then
                        ' Strips the folder prefix and the 16-character ".ldb.XX.bmp.tmpl" suffix,
                        ' which assumes a two-character finger code. With m_sPath "C:\App\" and
                        ' file "C:\App\ldb\R123.ldb.01.bmp.tmpl": prefix length 11, start 12,
                        ' length 31-27 = 4, giving "R123".
                        sTag = Mid(sFileName, Len(m_sPath & "ldb\") + 1, Len(sFileName) - (Len(".ldb.XX.bmp.tmpl") + Len(m_sPath & "ldb\")))
                        ' The search stops at the first verified candidate, so the order GetFiles
                        ' returns decides which record opens when several match.
                        Exit For
                    End If
                Next
            End If
        End With

        m_oMUGPDADisplayStatus.HideStatus()

        ' The status is already hidden, so either result window appears on a clear screen.
        If bVerification = False Then
            With New MUGPDAFingerVerifyResponse.clsMUGPDAFingerVerifyResponse
                .Display(MUGPDAFingerVerifyResponse.clsMUGPDAFingerVerifyResponse.FingerVerifyType.mugpdaNoMatch, _
                    False, Nothing)
            End With
        ElseIf bVerification = True Then
            oMUGPDACaptureUI = New MUGPDACaptureUI.clsMUGPDACaptureUI
            With oMUGPDACaptureUI
                .FPSearchHit = True
                .Local = True
                .R_ID = sTag
                .Display()
            End With
        End If

        Exit Sub
L0:
        m_oMUGPDADisplayStatus.HideStatus()
        MsgBox("frmMUGPDARmtWkst.btnRetrievebyFingerprint_Click: " & Err.Number & " - " & Err.Description, _
            MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    ''' <summary>
    ''' Returns 0 with sFileNames holding the full paths of the templates stored for this finger, or
    ''' 1 with m_sLastError set when the ldb folder is missing, in which case sFileNames is left
    ''' untouched.
    ''' </summary>
    Private Function RetrieveLocalFingerprintImageTemplatesByFinger(ByVal sFinger As String, ByRef sFileNames() As String) As Integer
        'On Error GoTo L0
        Dim sPath As String = m_sPath & "ldb"

        RetrieveLocalFingerprintImageTemplatesByFinger = 1

        If System.IO.Directory.Exists(sPath) = False Then
            m_sLastError = "Local DB directory does not exist (" & sPath & ")."
            Exit Function
        End If

        ' Matches names such as "<tag>.ldb.<finger>.bmp.tmpl"; the tag extraction in the retrieve
        ' handler relies on this naming.
        sFileNames = System.IO.Directory.GetFiles(sPath, "*.ldb." & sFinger & ".bmp.tmpl")

        RetrieveLocalFingerprintImageTemplatesByFinger = 0

        Exit Function
L0:
        m_sLastError = "frmMUGPDARmtWkst.RetrieveLocalFingerprintImageTemplatesByFinger: " & _
            Err.Number & " - " & Err.Description
        Exit Function
    End Function

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        mnuFileExit_Click(sender, e)
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Posted, not called: under Mono, Application.Exit inside Load disposes the form that
        ' Application.Run is still showing.
        BeginInvoke(New MethodInvoker(AddressOf Application.Exit))
    End Sub


    ''' <summary>
    ''' Shared key handler wired to the form and to each button, so F1, F2 and F4 work whichever
    ''' control has focus; other keys, F3 included, do nothing.
    ''' </summary>
    Private Sub DoKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            btnRetrievebyFingerprint_Click(New Object, New EventArgs)
        ElseIf e.KeyCode = Keys.F2 Then
            btnListLocalRecords_Click(New Object, New EventArgs)
        ElseIf e.KeyCode = Keys.F4 Then
            btnExit_Click(New Object, New EventArgs)
        End If
    End Sub

    Private Sub btnExit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnExit.KeyDown
        DoKeyDown(sender, e)
    End Sub

    Private Sub btnClearRecords_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnClearRecords.KeyDown
        DoKeyDown(sender, e)
    End Sub

    Private Sub btnListLocalRecords_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnListLocalRecords.KeyDown
        DoKeyDown(sender, e)
    End Sub

    Private Sub btnRetrievebyFingerprint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnRetrievebyFingerprint.KeyDown
        DoKeyDown(sender, e)
    End Sub

    Private Sub frmMUGPDARmtWkst_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        DoKeyDown(sender, e)
    End Sub

    Private Sub btnClearRecords_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearRecords.Click
        'On Error GoTo L0
        Dim sFile As String
        Dim sFiles() As String
        Dim sPath As String = m_sPath & "ldb"

        ' Checked before the confirmation prompt, so a missing folder is reported without asking.
        If IO.Directory.Exists(sPath) = False Then
            m_sLastError = "Local DB directory does not exist (" & sPath & ")."
            MsgBox(m_sLastError, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        If MsgBox("Are you sure?", MsgBoxStyle.YesNo, "Delete All Local Records.") = MsgBoxResult.Yes Then
            ' Every file directly in ldb is deleted, not only template files; subfolders are not
            ' touched.
            sFiles = IO.Directory.GetFiles(sPath)

            For Each sFile In sFiles
                IO.File.Delete(sFile)
            Next

            MsgBox("Complete.", MsgBoxStyle.OkOnly, Me.Text)
        End If

        Exit Sub
L0:
        m_sLastError = "frmMUGPDARmtWkst.btnClearRecords_Click: " & Err.Number & " - " & Err.Description
        MsgBox(m_sLastError, MsgBoxStyle.OkOnly, Me.Text)
    End Sub

    Public Shared Sub Main()
        ' Runs the project's default instance of this form as the main window, so closing it ends
        ' the application.
        Application.Run(My.Forms.frmMUGPDARmtWkst)
    End Sub

End Class
