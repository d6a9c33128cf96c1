' Stand-in for the AxEDOffice ActiveX document control and the Office programs behind it,
' which can't be had here. It shows the current document as text below a toolbar.
Namespace EDOfficeLib
    ''' <summary>The commands that DisableFileCommand limits; only those with a toolbar button do more than get recorded.</summary>
    <Flags>
    Public Enum WdUIType
        NewCommand = 1
        OpenCommand = 2
        CloseCommand = 4
        SaveCommand = 8
        SaveAsCommand = 16
        PrintCommand = 32
        PrintPreviewCommand = 256
        FileCommand512 = 512
        FileCommand1024 = 1024
        FileCommand2048 = 2048
        FileCommand4096 = 4096
        CopyCommand = 8192
        FileCommand16384 = 16384
        PasteCommand = 131072
        FileCommand262144 = 262144
        FileCommand524288 = 524288
    End Enum
End Namespace

Namespace AxEDOfficeLib
    Public Class AxEDOffice
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly box As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .AllowDrop = True}
        Private ReadOnly bar As New ToolStrip
        Private WithEvents doc As New Drawing.Printing.PrintDocument
        Private progId As String = ""
        Private fileName As String
        Private disabled As EDOfficeLib.WdUIType
        Private shown As Boolean = True
        Private printKeyOff, saveKeyOff As Boolean

        Public Property OcxState As AxHost.State

        Public Sub New()
            bar.Items.Add(New ToolStripButton("Open...", Nothing, Sub() OpenFileDialog()) With {.Tag = EDOfficeLib.WdUIType.OpenCommand})
            bar.Items.Add(New ToolStripButton("Close", Nothing, Sub() CloseDoc()) With {.Tag = EDOfficeLib.WdUIType.CloseCommand})
            bar.Items.Add(New ToolStripButton("Print...", Nothing, Sub() PrintDialog()) With {.Tag = EDOfficeLib.WdUIType.PrintCommand})
            bar.Items.Add(New ToolStripButton("Print Preview", Nothing, Sub() PrintPreview()) With {.Tag = EDOfficeLib.WdUIType.PrintPreviewCommand})
            AddHandler box.DragEnter, Sub(s, e) e.Effect = If(e.Data.GetDataPresent(DataFormats.Text), DragDropEffects.Copy, DragDropEffects.None)
            AddHandler box.DragDrop, Sub(s, e) box.SelectedText = CStr(e.Data.GetData(DataFormats.Text))
            Controls.Add(box)
            Controls.Add(bar)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub CreateNew(ByVal progId As String)
            SetDocument(progId, "", Nothing)
        End Sub

        Public Function GetCurrentProgID() As String
            Return progId
        End Function

        Public Sub OpenFileDialog()
            Using dialog As New System.Windows.Forms.OpenFileDialog
                If dialog.ShowDialog() <> DialogResult.OK Then Return
                Dim type As String = ""
                Select Case Path.GetExtension(dialog.FileName).ToLowerInvariant()
                    Case ".doc", ".docx", ".rtf", ".txt" : type = "Word.Application"
                    Case ".xls", ".xlsx", ".csv" : type = "Excel.Application"
                    Case ".ppt", ".pptx" : type = "PowerPoint.Application"
                    Case ".vsd", ".vsdx" : type = "Visio.Application"
                    Case ".mpp" : type = "MSProject.Application"
                End Select
                ' The file's bytes are read as plain text whatever its type and only shown in the
                ' text box, whereas the real control, as the file's opening comment says, hands
                ' the document to the Office program behind it.
                SetDocument(type, File.ReadAllText(dialog.FileName), dialog.FileName)
            End Using
        End Sub

        Private Sub SetDocument(ByVal progId As String, ByVal text As String, ByVal fileName As String)
            Me.progId = progId
            Me.fileName = fileName
            box.Text = text
            box.ReadOnly = False
        End Sub

        ''' <summary>Writes the document's text as it is to the file the user chooses.</summary>
        Public Sub SaveFileDialog()
            Using dialog As New System.Windows.Forms.SaveFileDialog
                If dialog.ShowDialog() = DialogResult.OK Then File.WriteAllText(dialog.FileName, box.Text)
            End Using
        End Sub

        Public Sub CloseDoc()
            SetDocument("", "", Nothing)
        End Sub

        Public Sub PrintDialog()
            Using dialog As New System.Windows.Forms.PrintDialog With {.Document = doc}
                If dialog.ShowDialog() = DialogResult.OK Then doc.Print()
            End Using
        End Sub

        ''' <summary>Mono's preview leaves its own print controller on the document; the one before it comes back.</summary>
        Public Sub PrintPreview()
            Dim controller = doc.PrintController
            Using dialog As New PrintPreviewDialog With {.Document = doc}
                dialog.ShowDialog()
            End Using
            doc.PrintController = controller
        End Sub

        Private Sub doc_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs) Handles doc.PrintPage
            e.Graphics.DrawString(box.Text, box.Font, Brushes.Black, e.MarginBounds)
        End Sub

        Public Property Toolbars As Boolean
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                bar.Visible = value
            End Set
        End Property

        Public Sub DisableFileCommand(ByVal type As EDOfficeLib.WdUIType, ByVal disable As Boolean)
            disabled = If(disable, disabled Or type, disabled And Not type)
            For Each button As ToolStripItem In bar.Items
                button.Enabled = (disabled And CType(button.Tag, EDOfficeLib.WdUIType)) = 0
            Next
        End Sub

        Public Sub WordDisableCopyHotKey(ByVal disable As Boolean)
            box.ShortcutsEnabled = Not disable
        End Sub

        Public Sub WordDisableDragAndDrop(ByVal disable As Boolean)
            box.AllowDrop = Not disable
        End Sub

        Public Sub WordDisablePrintHotKey(ByVal disable As Boolean)
            printKeyOff = disable
        End Sub

        Public Sub WordDisableSaveHotKey(ByVal disable As Boolean)
            saveKeyOff = disable
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If keyData = (Keys.Control Or Keys.P) AndAlso Not printKeyOff Then
                PrintDialog()
            ElseIf keyData = (Keys.Control Or Keys.S) AndAlso Not saveKeyOff Then
                If fileName IsNot Nothing Then File.WriteAllText(fileName, box.Text)
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
            Return True
        End Function

        Public Sub DisableViewRightClickMenu(ByVal disable As Boolean)
            box.ContextMenu = If(disable, New ContextMenu(), Nothing)
        End Sub

        ''' <summary>Protection belongs to the document: the next one opens writable.</summary>
        Public Sub ProtectDoc(ByVal type As Integer)
            box.ReadOnly = True
        End Sub

        Public Sub AboutBox()
            MessageBox.Show("Stand-in for the AxEDOffice control, version " & ProductVersion, "About")
        End Sub

        Public Function GetApplication() As Object
            Return New EDOfficeLib.WordApplication With {.Selection = New EDOfficeLib.WordSelection With {.Box = box}}
        End Function

        Public Function ActiveDocument() As Object
            Return New EDOfficeLib.Workbook With {.Box = box}
        End Function
    End Class
End Namespace
