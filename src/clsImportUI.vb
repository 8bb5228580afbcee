Namespace MUGPDAImportUI

    ''' <summary>
    ''' A modal dialog that asks for the finger and the image file of one print.
    ''' </summary>
    Public Class clsImportUI
        Public Enum MUGPDAImportType
            mugpdaFingerBMP
        End Enum

        Public Compress As Boolean
        Public Local As Boolean
        ''' <summary>
        ''' When True, a successful OK reads the whole image file into ImageByteArray. Otherwise
        ''' ImageByteArray keeps whatever it held before.
        ''' </summary>
        Public ReturnImageByteArrayToCaller As Boolean
        Public ImageType As MUGPDAIFImportUI.clsIFImportUI.MUGPDAImageType
        Public DisplayType As MUGPDAImportType
        Public ImageByteArray() As Byte
        ''' <summary>
        ''' Set by OK to the combo's text, which is a two-digit finger number from 01 to 10.
        ''' </summary>
        Public Finger As String

        ''' <summary>
        ''' These are fields, not locals, so the Click handlers wired through WithEvents can reach
        ''' the form and read the controls after Display has built them.
        ''' </summary>
        Private m_oForm As New Form
        Private cboFinger As New ComboBox
        Private txtFile As New TextBox
        Private WithEvents btnBrowse As New Button
        Private WithEvents btnOK As New Button
        Private btnCancel As New Button

        ''' <summary>
        ''' Returns True when OK was pressed with an existing image file, False on Cancel.
        ''' </summary>
        Public Function Display() As Boolean
            Dim oPanel As New FlowLayoutPanel
            Dim iFinger As Integer

            ' Format's 00 pattern pads each number, so 3 becomes 03. SelectedIndex 0 then makes 01
            ' the default finger.
            For iFinger = 1 To 10
                cboFinger.Items.Add(Format(iFinger, "00"))
            Next
            cboFinger.DropDownStyle = ComboBoxStyle.DropDownList
            cboFinger.SelectedIndex = 0
            txtFile.Width = 200
            btnBrowse.Text = "Browse..."
            btnOK.Text = "OK"
            btnCancel.Text = "Cancel"
            ' Cancel closes the modal form through its DialogResult alone. OK has no DialogResult,
            ' so it closes the form only when btnOK_Click sets one after checking the file.
            btnCancel.DialogResult = DialogResult.Cancel

            oPanel.Dock = DockStyle.Fill
            oPanel.FlowDirection = FlowDirection.TopDown
            oPanel.Controls.AddRange(New Control() {New Label With {.Text = "Finger", .AutoSize = True}, cboFinger, _
                New Label With {.Text = "Image file (BMP)", .AutoSize = True}, txtFile, btnBrowse, btnOK, btnCancel})

            With m_oForm
                .Text = "Import Fingerprint"
                .Controls.Add(oPanel)
                .AcceptButton = btnOK
                .CancelButton = btnCancel
                .StartPosition = FormStartPosition.CenterScreen
                .Size = New System.Drawing.Size(240, 280)
                ' ShowDialog blocks until a DialogResult is set. The result is True only for OK,
                ' by which time the handler has filled Finger and, if asked, ImageByteArray.
                Display = (.ShowDialog() = DialogResult.OK)
                .Dispose()
            End With
        End Function

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
            Using oDialog As New OpenFileDialog
                oDialog.Filter = "Bitmap (*.bmp)|*.bmp|All files (*.*)|*.*"
                ' Copies the chosen path into the text box. Cancelling the file dialog leaves any
                ' typed path unchanged.
                If oDialog.ShowDialog() = DialogResult.OK Then txtFile.Text = oDialog.FileName
            End Using
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            ' A missing or empty path shows a message and returns with DialogResult unset, so the
            ' dialog stays open for another try.
            If System.IO.File.Exists(txtFile.Text) = False Then
                MsgBox("Image file does not exist (" & txtFile.Text & ").", MsgBoxStyle.OkOnly, m_oForm.Text)
                Exit Sub
            End If

            If ReturnImageByteArrayToCaller = True Then ImageByteArray = System.IO.File.ReadAllBytes(txtFile.Text)
            Finger = cboFinger.Text
            ' Setting DialogResult here ends ShowDialog in Display, which then returns True.
            m_oForm.DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
