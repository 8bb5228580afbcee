Namespace MUGPDARetrieveUI

    ''' <summary>
    ''' A modal list of the local records (ldb\*.ldb beside the exe). The chosen one opens with
    ''' clsMUGPDACaptureUI.
    ''' </summary>
    Public Class clsMUGPDARetrieveUI
        Public Local As Boolean

        ''' <summary>
        ''' These are fields so btnOpen_Click can read the list. Display disposes the form once the
        ''' dialog ends.
        ''' </summary>
        Private m_oForm As New Form
        Private WithEvents lstRecords As New ListBox
        Private WithEvents btnOpen As New Button
        Private btnClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}

        Public Sub Display()
            Dim sPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\ldb"
            Dim sFile As String

            ' Without the ldb folder the list is simply empty. Each *.ldb file appears under its
            ' name without extension, so 1234.ldb shows as 1234.
            If System.IO.Directory.Exists(sPath) = True Then
                For Each sFile In System.IO.Directory.GetFiles(sPath, "*.ldb")
                    lstRecords.Items.Add(System.IO.Path.GetFileNameWithoutExtension(sFile))
                Next
            End If

            lstRecords.Dock = DockStyle.Fill
            btnOpen.Text = "Open"
            btnOpen.Dock = DockStyle.Bottom

            With m_oForm
                .Text = "Local Records"
                ' lstRecords is added first, so it fills whatever space the two Bottom-docked
                ' buttons leave.
                .Controls.AddRange(New Control() {lstRecords, btnOpen, btnClose})
                .CancelButton = btnClose
                .StartPosition = FormStartPosition.CenterScreen
                .Size = New System.Drawing.Size(240, 280)
                .ShowDialog()
                .Dispose()
            End With
        End Sub

        Private Sub btnOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOpen.Click, lstRecords.DoubleClick
            ' With nothing selected, Open does nothing. A double click on the list runs this same
            ' handler.
            If lstRecords.SelectedItem Is Nothing Then Exit Sub

            With New MUGPDACaptureUI.clsMUGPDACaptureUI
                .Local = Local
                ' The item is the bare file name, so clsMUGPDACaptureUI rebuilds ldb\<name>.ldb
                ' from it. FPSearchHit stays False, so no match note is shown.
                .R_ID = lstRecords.SelectedItem
                .Display()
            End With
        End Sub
    End Class

End Namespace
