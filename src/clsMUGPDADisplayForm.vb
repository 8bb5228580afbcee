Namespace MUGPDADisplayForm

    Public Class clsMUGPDADisplayForm
        ''' <summary>
        ''' The area the form's controls may use: its client area, less the input panel while that
        ''' is shown.
        ''' </summary>
        Public Sub GetWorkingDimensions(ByVal oForm As Form, ByRef iTop As Long, ByRef iLeft As Long, _
            ByRef iHeight As Long, ByRef iWidth As Long, ByVal oInputPanel As Microsoft.WindowsCE.Forms.InputPanel)

            iTop = oForm.ClientRectangle.Top
            iLeft = oForm.ClientRectangle.Left
            iHeight = oForm.ClientRectangle.Height
            iWidth = oForm.ClientRectangle.Width

            If oInputPanel.Enabled = True Then iHeight -= oInputPanel.Bounds.Height
        End Sub
    End Class

End Namespace
