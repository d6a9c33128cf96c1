''' <summary>
''' Each job through Form1's buttons, with the stand-in control as the program joins them.
''' Dialogs are answered from a timer started before the click.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the class for each Fact, so every test gets its own shown
    ''' Form1 and its own temporary folder, and Dispose runs after each test.
    ''' </summary>
    Private ReadOnly form As New Form1()
    ''' <summary>
    ''' A fresh, randomly named folder under the temp path holds the files that the tests open or
    ''' save; Dispose deletes it with everything inside.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Private ReadOnly Property Box As TextBox
        Get
            ' The stub control holds exactly one TextBox, so Single finds the document text and
            ' would throw if that layout changed.
            Return form.AxEDOffice1.Controls.OfType(Of TextBox)().Single()
        End Get
    End Property

    Private Shared Function All(ByVal parent As Control) As IEnumerable(Of Control)
        ' Walks the control tree depth first, yielding each child's descendants before the child
        ' itself, so buttons and combo boxes nested in a dialog's panels are found too.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) All(c).Concat({c}))
    End Function

    ''' <summary>Does act, and hands the first window besides the test's own form that opens to answer.</summary>
    Private Sub Answering(ByVal act As Action, ByVal answer As Action(Of Form))
        ' The timer must be started before act, because act opens a modal dialog and does not
        ' return until that dialog closes; the Windows Forms timer still ticks inside the dialog's
        ' message loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Every 100 ms it looks for the most recently opened visible form other than the
                ' test's own; nothing found means the dialog is not up yet, so the next tick tries
                ' again.
                Dim window = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot form AndAlso f.Visible)
                If window Is Nothing Then Return
                ' The timer is disposed before answer runs, so each window is answered once even
                ' if answering takes longer than a tick.
                timer.Dispose()
                answer(window)
            End Sub
        timer.Start()
        act()
    End Sub

    Private Shared Sub Press(ByVal dialog As Form, ByVal text As String)
        ' Ampersands are removed so that a mnemonic caption such as "&Open" matches "Open"; First
        ' throws when no button matches.
        All(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = text).PerformClick()
    End Sub

    Private Sub OpenFile(ByVal button As Button, ByVal name As String, ByVal text As String)
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, text)
        Answering(AddressOf button.PerformClick, Sub(dialog) ChooseFile(dialog, file, "Open"))
    End Sub

    Private Shared Sub ChooseFile(ByVal dialog As Form, ByVal file As String, ByVal button As String)
        ' The dialog's editable combo box is taken as its file-name field, and typing the full
        ' path there chooses the file.
        All(dialog).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        Press(dialog, button)
    End Sub

    <Fact>
    Public Sub StartShowsHostOfficeAndEndsWhenItCloses()
        Dim shown As Form1 = Nothing, holdsControl As Boolean
        ' The program's entry point runs with no arguments and blocks until its main window
        ' closes, so shown is already disposed when the asserts run.
        Answering(Sub() GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}),
                  Sub(window)
                      shown = CType(window, Form1)
                      holdsControl = shown.Controls.Contains(shown.AxEDOffice1)
                      window.Close()
                  End Sub)
        Assert.Equal("Host Office", shown.Text)
        Assert.True(holdsControl)
        Assert.True(shown.IsDisposed)
    End Sub

    <Fact>
    Public Sub NewCreatesTheChosenTypeAndCancelLeavesTheDocument()
        Answering(AddressOf form.btnNew.PerformClick,
                  Sub(dialog)
                      ' Index 1 makes GetChooseType return 2, and the assert shows that Form1 maps
                      ' type 2 to Excel.
                      dialog.Controls.OfType(Of ListBox)().Single().SelectedIndex = 1
                      Press(dialog, "OK")
                  End Sub)
        Assert.Equal("Excel.Application", form.AxEDOffice1.GetCurrentProgID())
        Box.Text = "kept"
        ' Cancel makes GetChooseType return 0, and Form1 must then leave the current document and
        ' its text alone.
        Answering(AddressOf form.btnNew.PerformClick, Sub(dialog) Press(dialog, "Cancel"))
        Assert.Equal("kept", Box.Text)
    End Sub

    <Fact>
    Public Sub OpenShowsTheChosenFile()
        OpenFile(form.btnOpen, "letter.docx", "Dear reader")
        Assert.Equal("Word.Application", form.AxEDOffice1.GetCurrentProgID())
        Assert.Equal("Dear reader", Box.Text)
        Assert.False(Box.ReadOnly)
    End Sub

    <Fact>
    Public Sub OpenReadOnlyLimitsWordAndExcelAndKeepsTheLimits()
        OpenFile(form.OpenReadOnly, "sums.csv", "1,2")
        Assert.Equal("Excel.Application", form.AxEDOffice1.GetCurrentProgID())
        Assert.True(Box.ReadOnly)
        Assert.False(Box.ShortcutsEnabled)
        ' Drag and drop stays allowed for an Excel document; only Word's limits turn it off.
        Assert.True(Box.AllowDrop)

        OpenFile(form.OpenReadOnly, "letter.doc", "Dear reader")
        Assert.Equal("Dear reader", Box.Text)
        Assert.True(Box.ReadOnly)
        Assert.False(Box.AllowDrop)
        Assert.Empty(Box.ContextMenu.MenuItems)
        Assert.All(form.AxEDOffice1.Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)(), Sub(b) Assert.False(b.Enabled))

        ' A plain Open afterwards clears ReadOnly, because SetDocument resets it, but the copy hot
        ' key stays off, since the control keeps its limits across documents.
        OpenFile(form.btnOpen, "letter.rtf", "Dear reader")
        Assert.False(Box.ShortcutsEnabled)
        Assert.False(Box.ReadOnly)
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheDocumentWhereTheUserChooses()
        form.AxEDOffice1.CreateNew("Word.Application")
        Box.Text = "Dear reader"
        Dim file = Path.Combine(folder, "letter.docx")
        Answering(AddressOf form.btnSaveAs.PerformClick, Sub(dialog) ChooseFile(dialog, file, "Save"))
        Assert.Equal("Dear reader", IO.File.ReadAllText(file))
    End Sub

    <Fact>
    Public Sub CloseLeavesNoDocument()
        OpenFile(form.btnOpen, "plan.mpp", "tasks")
        form.btnClose.PerformClick()
        Assert.Equal("", form.AxEDOffice1.GetCurrentProgID())
        Assert.Equal("", Box.Text)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheDocumentAndPrintPrintsItOnOk()
        Dim preview As PrintPreviewDialog = Nothing
        ' Opening the preview once gives the test the control's PrintDocument, so it can count
        ' print runs.
        Answering(AddressOf form.btnPreview.PerformClick,
                  Sub(dialog)
                      preview = CType(dialog, PrintPreviewDialog)
                      dialog.Close()
                  End Sub)
        Box.Text = "printed page"
        Dim printed = 0
        ' Preview passes also raise EndPrint, so only runs whose controller is not a preview are
        ' counted.
        AddHandler preview.Document.EndPrint, Sub() If Not preview.Document.PrintController.IsPreview Then printed += 1
        Answering(AddressOf form.btnPrint.PerformClick, Sub(dialog) Press(dialog, "Cancel"))
        Assert.Equal(0, printed)
        Answering(AddressOf form.btnPrint.PerformClick, Sub(dialog) Press(dialog, "OK"))
        Assert.Equal(1, printed)
    End Sub

    <Fact>
    Public Sub ToolbarsTogglesTheControlsToolbar()
        Dim bar = form.AxEDOffice1.Controls.OfType(Of ToolStrip)().Single()
        form.btnToolbars.PerformClick()
        Assert.False(form.AxEDOffice1.Toolbars)
        Assert.False(bar.Visible)
        form.btnToolbars.PerformClick()
        Assert.True(form.AxEDOffice1.Toolbars)
        Assert.True(bar.Visible)
    End Sub

    <Fact>
    Public Sub AboutShowsTheControlsAboutBox()
        Dim title As String = Nothing
        Answering(AddressOf form.btnAbout.PerformClick,
                  Sub(dialog)
                      title = dialog.Text
                      dialog.Close()
                  End Sub)
        Assert.Equal("About", title)
    End Sub

    <Fact>
    Public Sub AutomatingTypesIntoWordAndFillsA2InExcel()
        form.AxEDOffice1.CreateNew("Word.Application")
        Box.Text = "ab"
        Box.SelectionStart = 1
        form.Automating.PerformClick()
        ' TypeText replaces the empty selection at caret 1, so "ab" becomes "a", then the typed
        ' text, then "b".
        Assert.Equal("aThis the First textb", Box.Text)

        form.AxEDOffice1.CreateNew("Excel.Application")
        Box.Text = "x" & vbTab & "y"
        form.Automating.PerformClick()
        ' Range "A2" gives column 0 and row index 2 - 1 = 1, so the first line "x<tab>y" is kept
        ' and the text becomes the second line.
        Assert.Equal({"x" & vbTab & "y", "This is the First Text"}, Box.Lines)
    End Sub
End Class
