Namespace MUGPDAClass

    ''' <summary>
    ''' The configuration, read from Key=Value lines.
    ''' </summary>
    Public Class clsConfig
        Public LastError As String = ""
        Public FPMatcher As String = ""

        ''' <summary>
        ''' Returns 0 with FPMatcher set. Returns 1 with LastError set if the file cannot be read
        ''' or holds no FPMatcher.
        ''' </summary>
        Public Function LoadConfiguration(ByVal sFile As String) As Integer
            Dim sLine As String
            Dim iPos As Integer
            Dim bFPMatcher As Boolean = False

            LoadConfiguration = 1

            Try
                For Each sLine In System.IO.File.ReadAllLines(sFile)
                    iPos = InStr(sLine, "=")
                    If iPos > 0 AndAlso Trim(Left(sLine, iPos - 1)) = "FPMatcher" Then
                        FPMatcher = Trim(Mid(sLine, iPos + 1))
                        bFPMatcher = True
                    End If
                Next
            Catch ex As Exception
                LastError = "clsConfig.LoadConfiguration: " & ex.Message
                Exit Function
            End Try

            If bFPMatcher = False Then
                LastError = "FPMatcher is not set in the configuration file (" & sFile & ")."
                Exit Function
            End If

            LoadConfiguration = 0
        End Function
    End Class

End Namespace
