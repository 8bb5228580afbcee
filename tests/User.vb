''' <summary>
''' Starts the program as its Main does while a timer plays the user's part: on every tick the
''' current step is given the newest window shown, until it returns True and the next one starts.
''' </summary>
Public Module User
    ''' <summary>The folder of the exe, where the program looks for MUGPDAWkst.ini and ldb.</summary>
    Public ReadOnly ExePath As String = Path.GetDirectoryName(GetType(frmMUGPDARmtWkst).Assembly.Location)
    Public ReadOnly LdbPath As String = Path.Combine(ExePath, "ldb")

    ''' <summary>The texts of the message boxes answered in the last Run, in order.</summary>
    Public Messages As New List(Of String)

    Public Sub Run(ByVal ParamArray oSteps() As Func(Of Form, Boolean))
        Dim iStep As Integer = 0
        Dim iTicks As Integer = 0
        Dim oTimer As New Timer With {.Interval = 100}

        Messages.Clear()
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                                    iTicks += 1
                                    If iStep < oSteps.Length AndAlso oForm IsNot Nothing AndAlso oSteps(iStep)(oForm) Then iStep += 1
                                    ' A program that waits for a step that never comes is closed, window by window.
                                    If iTicks >= 300 AndAlso oForm IsNot Nothing Then oForm.Close()
                                End Sub
        oTimer.Start()
        frmMUGPDARmtWkst.Main()
        oTimer.Dispose()
        Assert.Equal(oSteps.Length, iStep)
        Assert.True(iTicks < 300, "The program did not end.")
    End Sub

    Public Function MainForm(ByVal oForm As Form) As frmMUGPDARmtWkst
        Return TryCast(oForm, frmMUGPDARmtWkst)
    End Function

    ''' <summary>A step that presses a button of the main window.</summary>
    Public Function ClickMain(ByVal sButton As String) As Func(Of Form, Boolean)
        Return Function(oForm) MainForm(oForm) IsNot Nothing AndAlso Press(oForm, sButton)
    End Function

    ''' <summary>A step that notes all texts of the record window and closes it.</summary>
    Public Function ReadRecord(ByVal oTexts As List(Of String)) As Func(Of Form, Boolean)
        Return Function(oForm)
                   If oForm.Text.StartsWith("Record ") = False Then Return False
                   oTexts.AddRange(Controls(oForm).Select(Function(c) c.Text))
                   oForm.Close()
                   Return True
               End Function
    End Function

    ''' <summary>The text of a message box, Nothing for any other window.</summary>
    Public Function MessageText(ByVal oForm As Form) As String
        Dim oField = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If oField Is Nothing Then Return Nothing
        Return oField.GetValue(oForm)
    End Function

    ''' <summary>A step that notes the text of the message box shown and presses its button.</summary>
    Public Function Answer(ByVal sButton As String) As Func(Of Form, Boolean)
        Return Function(oForm)
                   If MessageText(oForm) Is Nothing Then Return False
                   Messages.Add(MessageText(oForm))
                   Return Press(oForm, sButton)
               End Function
    End Function

    ''' <summary>Presses the window's button once this tick has ended, as a modal window it opens
    ''' must not stop the timer.</summary>
    Public Function Press(ByVal oForm As Form, ByVal sButton As String) As Boolean
        Dim oButton As Button = Controls(oForm).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton)
        oForm.BeginInvoke(New MethodInvoker(AddressOf oButton.PerformClick))
        Return True
    End Function

    ''' <summary>Sends the key to the main window's button that has the focus.</summary>
    Public Function Key(ByVal oForm As frmMUGPDARmtWkst, ByVal eKey As Keys) As Boolean
        Dim oControl As Control = If(oForm.ActiveControl, oForm)
        Dim oOnKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        oForm.BeginInvoke(New MethodInvoker(Sub() oOnKeyDown.Invoke(oControl, {New KeyEventArgs(eKey)})))
        Return True
    End Function

    Public Iterator Function Controls(ByVal oParent As Control) As IEnumerable(Of Control)
        For Each oControl As Control In oParent.Controls
            Yield oControl
            For Each oChild In Controls(oControl)
                Yield oChild
            Next
        Next
    End Function

    Public Sub WriteIni(ByVal sText As String)
        File.WriteAllText(Path.Combine(ExePath, "MUGPDAWkst.ini"), sText)
    End Sub
End Module
