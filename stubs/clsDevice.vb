' Stand-in for the PDA device class: there is no handheld here, so the hardware name is read
' from the environment variable MUGPDA_HARDWARE ("" when it is not set).
Namespace MUGPDAClass

    Public Class clsDevice
        Public Function GetHardware() As String
            Return "" & Environment.GetEnvironmentVariable("MUGPDA_HARDWARE")
        End Function
    End Class

End Namespace
