''' <summary>
''' Hosts an embedded Office document control and wires toolbar buttons to its document commands:
''' new, open, save as, close, print, preview, toolbar display and about. Creating a document asks
''' Dialog1 for a numeric choice and maps it to an Office program ID. The read-only open turns off
''' file, copy and paste commands, shows the open dialog, then adds hotkey, menu and protection
''' limits chosen by the program ID of the loaded document. The automation button reaches into the
''' live Word or Excel object model through late-bound Object variables to write sample text.
''' </summary>
Public Class Form1

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        ' Any dialog result except None gets through, so the chosen type alone decides the
        ' outcome. For example, type 2 creates an Excel document, and a value outside 1 to 5
        ' creates nothing.
        If (Dialog1.ShowDialog <> System.Windows.Forms.DialogResult.None) Then
            If Dialog1.GetChooseType() = 1 Then
                AxEDOffice1.CreateNew("Word.Application")
            ElseIf Dialog1.GetChooseType() = 2 Then
                AxEDOffice1.CreateNew("Excel.Application")
            ElseIf Dialog1.GetChooseType() = 3 Then
                AxEDOffice1.CreateNew("PowerPoint.Application")
            ElseIf Dialog1.GetChooseType() = 4 Then
                AxEDOffice1.CreateNew("Visio.Application")
            ElseIf Dialog1.GetChooseType() = 5 Then
                AxEDOffice1.CreateNew("MSProject.Application")
            End If
        End If

    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        AxEDOffice1.OpenFileDialog()
    End Sub

    Private Sub OpenReadOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenReadOnly.Click
        '禁止用户保存文件
        AxEDOffice1.DisableFileCommand(CType(2, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(4, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(1, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(16, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(32, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(256, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(512, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(1024, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(2048, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(4096, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(262144, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(524288, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(8, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(16384, EDOfficeLib.WdUIType), True)
        '禁用复制粘贴
        AxEDOffice1.DisableFileCommand(CType(8192, EDOfficeLib.WdUIType), True)
        AxEDOffice1.DisableFileCommand(CType(131072, EDOfficeLib.WdUIType), True)

        AxEDOffice1.OpenFileDialog()
        ' The program ID is read after the dialog, so it reflects the document just opened. If it
        ' is neither Word nor Excel, neither branch runs and only the command restrictions above
        ' remain in force.
        If AxEDOffice1.GetCurrentProgID() = "Word.Application" Then
            '禁止复制,粘贴，打印，保存热键
            AxEDOffice1.WordDisableCopyHotKey(True)
            AxEDOffice1.WordDisableDragAndDrop(True)
            AxEDOffice1.WordDisablePrintHotKey(True)
            AxEDOffice1.WordDisableSaveHotKey(True)
            '禁止右键菜单
            AxEDOffice1.DisableViewRightClickMenu(True)
            ' Word and Excel receive different ProtectDoc arguments, 2 and 1, and Excel gets no
            ' drag-and-drop call.
            AxEDOffice1.ProtectDoc(2)
        ElseIf AxEDOffice1.GetCurrentProgID() = "Excel.Application" Then
            '禁止复制,粘贴，打印，保存热键
            AxEDOffice1.WordDisableCopyHotKey(True)
            AxEDOffice1.WordDisablePrintHotKey(True)
            AxEDOffice1.WordDisableSaveHotKey(True)
            '禁止右键菜单
            AxEDOffice1.DisableViewRightClickMenu(True)
            AxEDOffice1.ProtectDoc(1)
        End If

    End Sub

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        AxEDOffice1.SaveFileDialog()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        AxEDOffice1.CloseDoc()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        AxEDOffice1.PrintDialog()
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        AxEDOffice1.PrintPreview()
    End Sub

    Private Sub btnToolbars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolbars.Click
        ' This flips the current toolbar visibility on each click, so two clicks restore the
        ' starting state.
        If AxEDOffice1.Toolbars Then
            AxEDOffice1.Toolbars = False
        Else
            AxEDOffice1.Toolbars = True
        End If
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        AxEDOffice1.AboutBox()
    End Sub

    Private Sub Automating_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Automating.Click
        '编写宏实现控制word和excel的方法
        If AxEDOffice1.GetCurrentProgID() = "Word.Application" Then
            Dim objWordApp As Object
            ' The application is held as Object, so Selection and TypeText are resolved at run
            ' time and need late binding to be allowed. The text is typed at the current selection
            ' point.
            objWordApp = AxEDOffice1.GetApplication()
            objWordApp.Selection.TypeText("This the First text")
        ElseIf AxEDOffice1.GetCurrentProgID() = "Excel.Application" Then
            Dim objActDoc, objWorkSheet As Object
            '获取当前工作薄对象
            objActDoc = AxEDOffice1.ActiveDocument()
            ' Excel collections start at index 1, so this takes the first worksheet of the active
            ' workbook and writes into its cell A2.
            objWorkSheet = objActDoc.Worksheets(1)
            objWorkSheet.Range("A2").Value = "This is the First Text"
        End If
    End Sub
End Class
