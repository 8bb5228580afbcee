Namespace MUGPDADisplayStatus

    ''' <summary>
    ''' A small window that shows what the program is doing.
    ''' </summary>
    Public Class clsMUGPDADisplayStatus
        ''' <summary>
        ''' A single form and label, built once in New, are reused by every DisplayStatus and
        ''' HideStatus call.
        ''' </summary>
        Private m_oForm As New Form
        Private m_lblStatus As New Label

        Public Sub New()
            m_lblStatus.Dock = DockStyle.Fill
            m_lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            m_oForm.Controls.Add(m_lblStatus)
            m_oForm.FormBorderStyle = FormBorderStyle.FixedDialog
            ' With no control box and a fixed border, the user cannot close the window from its
            ' frame.
            m_oForm.ControlBox = False
            m_oForm.ShowInTaskbar = False
            m_oForm.StartPosition = FormStartPosition.CenterScreen
            m_oForm.Size = New System.Drawing.Size(200, 80)
        End Sub

        Public Sub DisplayStatus(ByVal sTitle As String, ByVal sText As String)
            m_oForm.Text = sTitle
            m_lblStatus.Text = sText
            ' Show is modeless and returns at once. Refresh paints the new text immediately
            ' instead of waiting for the message loop.
            m_oForm.Show()
            m_oForm.Refresh()
        End Sub

        Public Sub HideStatus()
            m_oForm.Hide()
        End Sub
    End Class

End Namespace
