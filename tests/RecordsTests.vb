''' <summary>
''' Drives the main window's list and clear commands through User.Run against a fresh ldb folder
''' beside the exe. The constructor writes a configuration naming FPMatcher, two record files, one
''' 256-byte template and a keep subfolder. Each call to Run passes one step per window expected to
''' appear. The assertions then check what those steps noted and what remains on disk.
''' </summary>
Public Class RecordsTests
    Public Sub New()
        WriteIni("FPMatcher=Cogent" & vbCrLf)
        If Directory.Exists(LdbPath) Then Directory.Delete(LdbPath, True)
        ' keep is a folder, so GetFiles does not count it, and it must survive clearing.
        Directory.CreateDirectory(Path.Combine(LdbPath, "keep"))
        File.WriteAllText(Path.Combine(LdbPath, "1234.ldb"), "Name: Jane Doe" & vbCrLf)
        File.WriteAllText(Path.Combine(LdbPath, "5678.ldb"), "Name: John Roe" & vbCrLf)
        ' This template counts as a third file for GetFiles, yet the list must show only the two
        ' .ldb names.
        File.WriteAllBytes(Path.Combine(LdbPath, "5678.ldb.02.bmp.tmpl"), New Byte(255) {})
    End Sub

    <Fact>
    Public Sub List_F2ShowsTheRecordsAndOpensTheChosenOne()
        Dim oItems As New List(Of String), oTexts As New List(Of String)

        Run(Function(f) MainForm(f) IsNot Nothing AndAlso Key(MainForm(f), Keys.F2), _
            Function(f)
                If f.Text <> "Local Records" Then Return False
                oItems.AddRange(Controls(f).OfType(Of ListBox).Single().Items.Cast(Of String))
                Controls(f).OfType(Of ListBox).Single().SelectedItem = "5678"
                Return Press(f, "Open")
            End Function, _
            ReadRecord(oTexts), _
            Function(f)
                If f.Text <> "Local Records" Then Return False
                f.Close()
                Return True
            End Function, _
            ClickMain("Exit"))

        ' The listing order is not asserted, so the items are sorted before comparing.
        Assert.Equal({"1234", "5678"}, oItems.OrderBy(Function(s) s))
        Assert.Contains("ID: 5678", oTexts)
        Assert.Contains("Name: John Roe" & vbCrLf, oTexts)
    End Sub

    <Fact>
    Public Sub Clear_AsksThenDeletesEveryFileOfLdb()
        Run(ClickMain("Clear All Records"), Answer("No"), ClickMain("Exit"))
        ' Answering No must leave all three files in place.
        Assert.Equal(3, Directory.GetFiles(LdbPath).Length)

        Run(ClickMain("Clear All Records"), Answer("Yes"), Answer("OK"), ClickMain("Exit"))
        Assert.Empty(Directory.GetFiles(LdbPath))
        Assert.True(Directory.Exists(Path.Combine(LdbPath, "keep")))
        Assert.Equal({"Are you sure?", "Complete."}, Messages)

        Directory.Delete(LdbPath, True)
        Run(ClickMain("Clear All Records"), Answer("OK"), ClickMain("Exit"))
        ' With ldb gone, the program is expected to report the folder as missing instead of
        ' failing.
        Assert.Equal({"Local DB directory does not exist (" & ExePath & "\ldb)."}, Messages)
    End Sub

    <Fact>
    Public Sub Exit_F4AndFileExitEndTheProgram()
        Run(Function(f) MainForm(f) IsNot Nothing AndAlso Key(MainForm(f), Keys.F4))
        Run(Function(f) MainForm(f) IsNot Nothing AndAlso f.BeginInvoke(New MethodInvoker(AddressOf MainForm(f).mnuFileExit.PerformClick)) IsNot Nothing)
    End Sub
End Class
