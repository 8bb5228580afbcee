Namespace MUGPDAFingerVerifyResponse

    ''' <summary>
    ''' Tells the user the outcome of a fingerprint search that opened no record.
    ''' </summary>
    Public Class clsMUGPDAFingerVerifyResponse
        Public Enum FingerVerifyType
            mugpdaNoMatch
        End Enum

        Public Sub Display(ByVal eType As FingerVerifyType, ByVal bVerification As Boolean, ByVal oRecord As Object)
            MsgBox("No match found.", MsgBoxStyle.OkOnly, "Fingerprint Verification")
        End Sub
    End Class

End Namespace
