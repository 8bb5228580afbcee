' Stand-in for the fingerprint matcher engine. A template is the image's grey levels scaled to
' 16 x 16 (256 bytes); two templates match when they differ on average by less than
' MatchThreshold. Each call returns 0, or 1 with LastError set.
Namespace MUGPDAFPMatcher

    Public Class clsMUGPDAFPMatcher
        Private Const MatchThreshold As Integer = 8

        Public LastError As String = ""

        Private m_yaEnrolled() As Byte
        Private m_yaLoaded() As Byte

        Public Function EnrollFingerFromFile(ByVal sFile As String) As Integer
            Return Run(Sub() m_yaEnrolled = MakeTemplate(sFile))
        End Function

        Public Function WriteTemplateToFile(ByVal sFile As String) As Integer
            Return Run(Sub() System.IO.File.WriteAllBytes(sFile, m_yaEnrolled))
        End Function

        Public Function LoadTemplateFromFile(ByVal sFile As String) As Integer
            Return Run(Sub() m_yaLoaded = ReadTemplate(sFile))
        End Function

        Public Function VerifyTemplatesFromFiles(ByVal sFile1 As String, ByVal sFile2 As String, ByRef bMatch As Boolean) As Integer
            Dim bResult As Boolean
            VerifyTemplatesFromFiles = Run(Sub() bResult = Match(ReadTemplate(sFile1), ReadTemplate(sFile2)))
            bMatch = bResult
        End Function

        ''' <summary>
        ''' Compares the image with the template last loaded by LoadTemplateFromFile.
        ''' </summary>
        Public Function VerifyFingerFromFile(ByVal sFile As String, ByRef bMatch As Boolean) As Integer
            Dim bResult As Boolean
            VerifyFingerFromFile = Run(Sub() bResult = Match(MakeTemplate(sFile), m_yaLoaded))
            bMatch = bResult
        End Function

        Private Function Run(ByVal oCall As Action) As Integer
            Try
                oCall()
                Return 0
            Catch ex As Exception
                LastError = "clsMUGPDAFPMatcher: " & ex.Message
                Return 1
            End Try
        End Function

        Private Function MakeTemplate(ByVal sFile As String) As Byte()
            Dim yaTemplate(255) As Byte
            Dim iCtr As Integer

            ' Read through a stream: libgdiplus does not map the backslashes of the path.
            Using oImage As New System.Drawing.Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(sFile))), _
                oSmall As New System.Drawing.Bitmap(oImage, 16, 16)
                For iCtr = 0 To 255
                    yaTemplate(iCtr) = oSmall.GetPixel(iCtr Mod 16, iCtr \ 16).GetBrightness() * 255
                Next
            End Using

            Return yaTemplate
        End Function

        Private Function ReadTemplate(ByVal sFile As String) As Byte()
            ReadTemplate = System.IO.File.ReadAllBytes(sFile)
            If ReadTemplate.Length <> 256 Then Throw New System.IO.InvalidDataException("Not a template (" & sFile & ").")
        End Function

        Private Function Match(ByVal yaTemplate1() As Byte, ByVal yaTemplate2() As Byte) As Boolean
            Dim lDifference As Long = 0
            Dim iCtr As Integer

            For iCtr = 0 To 255
                lDifference += Math.Abs(CInt(yaTemplate1(iCtr)) - yaTemplate2(iCtr))
            Next

            Return lDifference / 256 < MatchThreshold
        End Function
    End Class

End Namespace
