Namespace MUGPDAIFImportUI

    ''' <summary>
    ''' Sole image type; clsImportUI keeps one in its ImageType field.
    ''' </summary>
    Public Class clsIFImportUI
        Public Enum MUGPDAImageType
            mugpdaBMP
        End Enum
    End Class

End Namespace
