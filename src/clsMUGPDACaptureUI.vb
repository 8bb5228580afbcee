Namespace MUGPDACaptureUI

    ''' <summary>
    ''' A modal window that shows the local record R_ID (ldb\R_ID.ldb) beside the exe.
    ''' </summary>
    Public Class clsMUGPDACaptureUI
        Public FPSearchHit As Boolean
        Public Local As Boolean
        ''' <summary>
        ''' R_ID names the record file, shown in both the label and the title. For example, 1234
        ''' gives ...\ldb\1234.ldb.
        ''' </summary>
        Public R_ID As String

        Public Sub Display()
            ' The path starts from the running assembly's folder, not the current directory, so
            ' records are always looked for beside the exe.
            Dim sFile As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\ldb\" & R_ID & ".ldb"
            Dim txtRecord As New TextBox
            Dim lblID As New Label
            Dim btnClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}

            lblID.Text = "ID: " & R_ID
            If FPSearchHit = True Then lblID.Text &= " (fingerprint match)"
            lblID.Dock = DockStyle.Top

            txtRecord.Multiline = True
            txtRecord.ReadOnly = True
            txtRecord.ScrollBars = ScrollBars.Vertical
            txtRecord.Dock = DockStyle.Fill
            ' A missing file becomes text in the box rather than an exception, so the window still
            ' opens.
            If System.IO.File.Exists(sFile) = True Then
                txtRecord.Text = System.IO.File.ReadAllText(sFile)
            Else
                txtRecord.Text = "Local record does not exist (" & sFile & ")."
            End If

            Using oForm As New Form With {.Text = "Record " & R_ID, .CancelButton = btnClose, _
                .StartPosition = FormStartPosition.CenterScreen, .Size = New System.Drawing.Size(240, 280)}
                ' Controls added first are docked last, so the Fill text box takes the space left
                ' by the Top label and the Bottom button.
                oForm.Controls.AddRange(New Control() {txtRecord, lblID, btnClose})
                oForm.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
