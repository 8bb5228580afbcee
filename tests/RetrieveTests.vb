''' <summary>
''' Checks retrieval by fingerprint end to end: a print is imported, compared with templates under
''' ldb, and a matching record opens marked as a fingerprint hit. The constructor draws two gradient
''' BMPs at 0 and 90 degrees and enrolls the first. It saves that template under record 1234 for
''' finger 02 and record 0001 for finger 03. Import builds the step that fills the import dialog,
''' and each test chains it with ReadRecord or Answer to follow the windows the program opens.
''' </summary>
Public Class RetrieveTests
    Private ReadOnly m_sTemplate As String = Path.Combine(ExePath, "FingerImage.bmp.tmpl")

    Public Sub New()
        If Directory.Exists(LdbPath) Then Directory.Delete(LdbPath, True)
        Directory.CreateDirectory(LdbPath)
        File.WriteAllText(Path.Combine(LdbPath, "1234.ldb"), "Name: Jane Doe" & vbCrLf)
        ' Deleted first so the Theory can tell whether this run wrote a template beside the exe.
        File.Delete(m_sTemplate)
        WritePrint("print.bmp", 0)
        ' One image runs black to white across, the other down, so their 16 by 16 grey templates
        ' are far apart. print.bmp against its own template differs by 0.
        WritePrint("other.bmp", 90)
        ' Record 0001 has the same print, but for finger 03: a search for finger 02 must not try it.
        With New MUGPDAFPMatcher.clsMUGPDAFPMatcher
            .EnrollFingerFromFile(Path.Combine(ExePath, "print.bmp"))
            .WriteTemplateToFile(Path.Combine(LdbPath, "1234.ldb.02.bmp.tmpl"))
            .WriteTemplateToFile(Path.Combine(LdbPath, "0001.ldb.03.bmp.tmpl"))
        End With
    End Sub

    ''' <summary>Writes a BMP whose grey level runs from black to white at the given angle.</summary>
    Private Sub WritePrint(ByVal sFile As String, ByVal sAngle As Single)
        Using oBitmap As New System.Drawing.Bitmap(64, 64), oGraphics = System.Drawing.Graphics.FromImage(oBitmap), _
            oBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New System.Drawing.Rectangle(0, 0, 64, 64), System.Drawing.Color.Black, System.Drawing.Color.White, sAngle)
            oGraphics.FillRectangle(oBrush, 0, 0, 64, 64)
            oBitmap.Save(Path.Combine(ExePath, sFile), System.Drawing.Imaging.ImageFormat.Bmp)
        End Using
    End Sub

    Private Function Import(ByVal sFinger As String, ByVal sFile As String) As Func(Of Form, Boolean)
        Return Function(oForm)
                   If oForm.Text <> "Import Fingerprint" Then Return False
                   ' Sets the combo and the path directly, then presses OK, which accepts the path
                   ' only if the file exists.
                   Controls(oForm).OfType(Of ComboBox).Single().SelectedItem = sFinger
                   Controls(oForm).OfType(Of TextBox).Single().Text = Path.Combine(ExePath, sFile)
                   Return Press(oForm, "OK")
               End Function
    End Function

    <Theory>
    <InlineData("Cogent", False)>
    <InlineData("cogent", True)>
    Public Sub Retrieve_MatchingPrint_OpensThatRecordAsFingerprintHit(ByVal sMatcher As String, ByVal bEnrolled As Boolean)
        Dim oTexts As New List(Of String)
        ' Both spellings must find record 1234, but a template beside the exe is expected only for
        ' the lowercase cogent.
        WriteIni("FPMatcher=" & sMatcher & vbCrLf)

        Run(ClickMain("Retrieve by Fingerprint"), Import("02", "print.bmp"), ReadRecord(oTexts), ClickMain("Exit"))

        Assert.Contains("ID: 1234 (fingerprint match)", oTexts)
        Assert.Contains("Name: Jane Doe" & vbCrLf, oTexts)
        ' The imported image is expected to be copied byte for byte to FingerImage.bmp beside the
        ' exe.
        Assert.Equal(File.ReadAllBytes(Path.Combine(ExePath, "print.bmp")), File.ReadAllBytes(Path.Combine(ExePath, "FingerImage.bmp")))
        Assert.Equal(bEnrolled, File.Exists(m_sTemplate))
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub Retrieve_OtherPrint_GivesNoMatch()
        WriteIni("FPMatcher=Other" & vbCrLf)

        ' F1, sent to the focused control, must start the same retrieval as the button.
        Run(Function(f) MainForm(f) IsNot Nothing AndAlso Key(MainForm(f), Keys.F1), Import("02", "other.bmp"), Answer("OK"), ClickMain("Exit"))

        ' other.bmp must match no template, leaving the single no-match message.
        Assert.Equal({"No match found."}, Messages)
    End Sub

    <Fact>
    Public Sub Retrieve_NoImageOrCancelDoesNothing_MissingLdbSaysSo()
        WriteIni("FPMatcher=Cogent" & vbCrLf)
        Directory.Delete(LdbPath, True)

        ' The missing none.bmp keeps the dialog open after its message, so the next step cancels
        ' it. The second attempt uses a real image, but ldb has been deleted.
        Run(ClickMain("Retrieve by Fingerprint"), Import("02", "none.bmp"), Answer("OK"), _
            Function(f) f.Text = "Import Fingerprint" AndAlso Press(f, "Cancel"), _
            ClickMain("Retrieve by Fingerprint"), Import("02", "print.bmp"), Answer("OK"), ClickMain("Exit"))

        ' Cancel is expected to show no message, so only these two appear, in this order.
        Assert.Equal({"Image file does not exist (" & Path.Combine(ExePath, "none.bmp") & ").", _
            "Local DB directory does not exist (" & ExePath & "\ldb)."}, Messages)
    End Sub
End Class
