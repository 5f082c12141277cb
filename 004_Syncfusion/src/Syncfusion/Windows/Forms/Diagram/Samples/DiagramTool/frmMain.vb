Imports System.IO
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

    ''' <summary>
    ''' The symbol builder's main window: an MDI container with the palettes of Media\Palettes on
    ''' the left, the animation groups of the open symbol and the property editor on the right, and
    ''' one SymbolForm child per symbol opened from a palette.
    ''' </summary>
    Public Class frmMain
        Inherits System.Windows.Forms.Form

#Region " Shared members the other classes read"
        ''' <summary>
        ''' Built first in StartBuilder, before the command line is read; every Catch in this class
        ''' reports through it, so any step that can fail must come after it.
        ''' </summary>
        Public Shared objComOper As DDSComOper
        ''' <summary>
        ''' Filled by ParseCommandLine from the third and fourth fields of the command line; the
        ''' first two fields are not read here.
        ''' </summary>
        Public Shared UserID As Long
        Public Shared UserName As String
        ''' <summary>
        ''' Opened once in StartBuilder from the ini's ConnectionString; nothing in this class
        ''' closes it or the parameter connection below.
        ''' </summary>
        Public Shared DBConnection As OleDb.OleDbConnection
        ''' <summary>
        ''' Opened from the ini's ParamConnectionString; objParamTranslation reads through it, so it
        ''' must be open before that translation is built.
        ''' </summary>
        Public Shared uniqueConnectionParam As OleDb.OleDbConnection
#End Region

        ''' <summary>
        ''' Set to the prefix plus the current method's name at the start of each handler; a nested
        ''' call such as OpenSymbolForm overwrites it, so an error later in the caller is reported
        ''' under the callee's name.
        ''' </summary>
        Private ddsErrContext As String
        ''' <summary>
        ''' Built once in StartBuilder as the assembly name, "_Version_", the version, "_", the
        ''' form's ToString and "_"; each method appends its own name to it.
        ''' </summary>
        Private messageDDSErrContext As String
        Private objIni As DotNetTools.Ini
        Private objTranslation As DDSTranslation
        ''' <summary>
        ''' Passed to each animation group the open symbol gets; it reads through
        ''' uniqueConnectionParam in the ini's language.
        ''' </summary>
        Private objParamTranslation As DotNetTools.Translation
        ''' <summary>
        ''' The palette of the symbol in the form, replaced on each Open and New; rename, save,
        ''' remove, switch and preview all work on its SelectedPalette.
        ''' </summary>
        Private objPalette As DDSPalette
        ''' <summary>
        ''' The symbol being edited; a Tag of 0 marks one not yet stored, which decides insert or
        ''' update on save and whether rename and remove touch the database. It is Nothing after a
        ''' remove, and rename, save and switch then do nothing.
        ''' </summary>
        Private objSymbol As DDSSymbol
        ''' <summary>
        ''' Holds the door, input or output group of the open symbol, or Nothing for any other
        ''' palette; preview and save use it only when it is set.
        ''' </summary>
        Private objAnimationGroup As DDSDoorAnimationGroup
        ''' <summary>
        ''' The last preview, kept so RestoreAttachmentSizes can undo its relay resizing before the
        ''' next preview or when the form closes.
        ''' </summary>
        Private objAppendSymbol As DDSDoorAppendSymbol
        ' While the open symbol is previewed: its nodes as drawn, and the overlays the preview shows.
        Private previewDrawnNodes As Node()
        ''' <summary>
        ''' A copy of the Attachments palette taken on the first preview click and reused by later
        ''' ones, so the overlays the preview moves never touch the palette's own nodes.
        ''' </summary>
        Private objPreviewAttachmentPalette As DDSPalette
        ''' <summary>
        ''' The one SymbolForm open at a time: OpenSymbolForm closes the previous one first, and
        ''' SymbolForm_FormClosed clears this field when that form goes.
        ''' </summary>
        Private activeSymbolForm As SymbolForm

        Friend WithEvents mainFrameBarManager1 As MainFrameBarManager
        Friend WithEvents barSymbols As Bar
        ''' <summary>
        ''' WithEvents lets the Handles clauses below bind each command's Click; each ID equals its
        ''' caption except OpenClose.
        ''' </summary>
        Friend WithEvents biOpenSymbol, biNewSymbol, biRenameSymbol, biSavePalette, biRemoveSymbol, biSwitchOpenClose As BarItem
        ''' <summary>
        ''' Docked left; LoadPalettes fills it from the palette files, and the symbol commands read
        ''' its selected item.
        ''' </summary>
        Friend WithEvents PaletteGroupBar1 As PaletteGroupBar
        ''' <summary>
        ''' Docked at the top of the right panel; the animation group of the open symbol fills it,
        ''' and a click on one of its nodes runs the preview.
        ''' </summary>
        Friend WithEvents trvaAnimations As TreeViewAdv
        Private pnlRight As Panel
        ''' <summary>
        ''' Fills the right panel below the tree; frmMain_MdiChildActivate points it at the active
        ''' form's diagram.
        ''' </summary>
        Private prvPropertyEditor As PropertyEditor

        ''' <summary>
        ''' Only builds the controls; the command line, connections and palettes wait for Load, so
        ''' nothing here may depend on them.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.mainFrameBarManager1 = New MainFrameBarManager(Me)
            Me.barSymbols = New Bar(Me.mainFrameBarManager1, "Symbols")
            Me.biOpenSymbol = New BarItem
            Me.biOpenSymbol.Text = "Open"
            Me.biOpenSymbol.ID = "Open"
            Me.biNewSymbol = New BarItem
            Me.biNewSymbol.Text = "New"
            Me.biNewSymbol.ID = "New"
            Me.biRenameSymbol = New BarItem
            Me.biRenameSymbol.Text = "Rename"
            Me.biRenameSymbol.ID = "Rename"
            Me.biSavePalette = New BarItem
            Me.biSavePalette.Text = "Save"
            Me.biSavePalette.ID = "Save"
            Me.biRemoveSymbol = New BarItem
            Me.biRemoveSymbol.Text = "Remove"
            Me.biRemoveSymbol.ID = "Remove"
            Me.biSwitchOpenClose = New BarItem
            Me.biSwitchOpenClose.Text = "Open/Close"
            Me.biSwitchOpenClose.ID = "OpenClose"
            Me.barSymbols.BarName = "Symbols"
            Me.barSymbols.Caption = "Symbols"
            Me.barSymbols.BarStyle = BarStyle.Visible Or BarStyle.DrawDragBorder
            Me.barSymbols.Items.AddRange(New BarItem() {Me.biOpenSymbol, Me.biNewSymbol, Me.biRenameSymbol, Me.biSavePalette, Me.biRemoveSymbol, Me.biSwitchOpenClose})
            Me.barSymbols.Manager = Me.mainFrameBarManager1
            Me.mainFrameBarManager1.Bars.Add(Me.barSymbols)
            Me.mainFrameBarManager1.Items.AddRange(Me.barSymbols.Items)
            Me.mainFrameBarManager1.Form = Me

            Me.PaletteGroupBar1 = New PaletteGroupBar
            Me.PaletteGroupBar1.Dock = DockStyle.Left
            Me.PaletteGroupBar1.Width = 220
            Me.trvaAnimations = New TreeViewAdv
            Me.trvaAnimations.Dock = DockStyle.Top
            Me.trvaAnimations.Height = 320
            Me.prvPropertyEditor = New PropertyEditor
            Me.prvPropertyEditor.Dock = DockStyle.Fill
            Me.pnlRight = New Panel
            Me.pnlRight.Dock = DockStyle.Right
            Me.pnlRight.Width = 240
            Me.pnlRight.Controls.Add(Me.prvPropertyEditor)
            Me.pnlRight.Controls.Add(Me.trvaAnimations)

            Me.IsMdiContainer = True
            Me.ClientSize = New Size(1024, 700)
            Me.Controls.Add(Me.pnlRight)
            Me.Controls.Add(Me.PaletteGroupBar1)
            Me.Text = "Symbol Builder"
        End Sub

        ''' <summary>
        ''' The property grid of the active SymbolForm (SymbolForm reads it through MdiParent).
        ''' </summary>
        Public ReadOnly Property PropertyEditor() As PropertyEditor
            Get
                Return prvPropertyEditor
            End Get
        End Property

#Region " Start"

        Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' A second start of the program ends here, and a rejected command line ends the program
            ' before anything is shown.
            Call New WELDAVIKUser32().ValidateUniqueInstance()
            ' Command() gives the process's arguments as one string; End stops the program at
            ' once, so no FormClosing or FormClosed handler runs.
            If Not StartBuilder(Command()) Then
                End
            End If
        End Sub

        ''' <summary>
        ''' Error reporter, command line, ini, the two connections, translation, palettes. False when
        ''' the command line is rejected.
        ''' </summary>
        Public Function StartBuilder(ByVal CommandLineText As String) As Boolean
            Try
                messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' Created before the command line is parsed so that a rejected line can be
                ' reported; below the parse, the Catch at the end would find it Nothing.
                objComOper = New DDSComOper()

                ' A rejected line returns False before the ini is read, so no connection is opened
                ' and Load ends the program.
                If Not ParseCommandLine(CommandLineText) Then
                    Return False
                End If

                ' The ini gives both connection strings, the language and the application name, so
                ' it is read before either connection and before the parameter translation.
                objIni = New DotNetTools.Ini
                Dim objDB As New DDSDB
                DBConnection = objDB.OpenConnection(objIni.ConnectionString)
                uniqueConnectionParam = objDB.OpenConnection(objIni.ParamConnectionString)

                objTranslation = New DDSTranslation
                ' Needs the parameter connection opened three lines above; the language and
                ' application name come from the ini.
                objParamTranslation = New DotNetTools.Translation(uniqueConnectionParam, objIni.Language, objIni.appName)

                Dim objCustomFont As New DDSCustomFont(objComOper)
                ' Applied once all controls exist, since InitializeComponent already ran in New;
                ' the bar manager's items get the font through a call of their own.
                objCustomFont.SetCustomFontForAllFormControls(Me)
                objCustomFont.SetCustomFontToSyncfusionMainFrameBarManager(mainFrameBarManager1)

                ' Last, so the palettes' double-click handlers can already rely on the translation
                ' and both connections.
                LoadPalettes()
                Return True
            Catch ex As Exception
                ' Any failure after the command line was accepted is reported and True is still
                ' returned, so Load keeps the program running; the fields set after the failing
                ' step stay Nothing.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return True
            End Try
        End Function

        ''' <summary>
        ''' "&lt;application&gt;,&lt;language&gt;,&lt;user ID&gt;,&lt;user name&gt;", as the other programs of
        ''' the site take it; for example "1,EN,5,operator1" gives UserID 5 and UserName
        ''' "operator1". An empty line or a line without the four fields is reported and rejected.
        ''' </summary>
        Private Function ParseCommandLine(ByVal CommandLineText As String) As Boolean
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' In Visual Basic a Nothing string equals "", so a missing command line is
                ' rejected here too.
                If CommandLineText = "" Then
                    objComOper.SendErrorToAm5("0", "No arguments accepted!", ddsErrContext)
                    Return False
                End If
                ' The limit of four keeps any later commas in the user name: "1,EN,5,op,x" gives
                ' UserName "op,x". Fewer than four fields make Fields(2) or Fields(3) throw, and a
                ' user ID that is not a number makes CLng throw; both end in the Catch below.
                Dim Fields() As String = CommandLineText.Split(New Char() {","c}, 4)
                UserID = CLng(Fields(2).Trim)
                UserName = Fields(3).Trim
                Return True
            Catch ex As Exception
                ' Reported as fatal; the False makes StartBuilder return False and Load end the
                ' program.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return False
            End Try
        End Function

        Private Sub LoadPalettes()
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                Dim PaletteFolderPath As String = New DDSPublicConstants(objComOper).PaletteFolderPath
                ' Each file with the DDSPalette.EDP extension in that folder becomes a group bar
                ' item, in the order GetFiles returns them.
                For Each PaletteFile As String In Directory.GetFiles(PaletteFolderPath, "*." & DDSPalette.EDP)
                    Dim PaletteView As PaletteGroupView = PaletteGroupBar1.LoadPalette(PaletteFile)
                    ' A file the group bar cannot load gives Nothing and gets no handler; a double
                    ' click on a loaded palette opens its selected symbol as the Open command
                    ' does.
                    If PaletteView IsNot Nothing Then
                        AddHandler PaletteView.DoubleClick, AddressOf biOpenSymbol_Click
                    End If
                Next
                ' Runs once, after all files, over every group bar item.
                DDSPalette.SetSymbolPropertyOnPalette(PaletteGroupBar1.GroupBarItems, Nothing)
            Catch ex As Exception
                ' An exception stops the loop: palettes loaded before it stay, and later files are
                ' not loaded.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

#End Region

#Region " Symbol commands"

        ''' <summary>
        ''' The palette shown in the PaletteGroupBar, and the symbol selected in it (Nothing if none).
        ''' </summary>
        Private Function GetSelectedPaletteNode(ByRef outPalette As SymbolPalette) As Node
            outPalette = PaletteGroupBar1.GetPalette(PaletteGroupBar1.SelectedItem)
            ' No palette at the selected index gives Nothing for both the palette and the node.
            If outPalette Is Nothing Then Return Nothing
            ' A client that is not a PaletteGroupView makes CType throw; both callers catch and
            ' report that.
            Return CType(PaletteGroupBar1.GroupBarItems(PaletteGroupBar1.SelectedItem).Client, PaletteGroupView).SelectedNode
        End Function

        ''' <summary>
        ''' Opens the palette symbol selected in the PaletteGroupBar in a SymbolForm.
        ''' </summary>
        Private Sub biOpenSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biOpenSymbol.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                Dim Palette As SymbolPalette = Nothing
                Dim SymbolNode As Node = GetSelectedPaletteNode(Palette)
                ' With no symbol selected nothing opens, and objPalette and objSymbol keep the
                ' previous symbol.
                If SymbolNode Is Nothing Then Exit Sub
                objPalette = New DDSPalette(Palette)
                ' Built before the form opens, since OpenSymbolForm reads the symbol's name,
                ' open/close type and animation group.
                objSymbol = New DDSSymbol(SymbolNode, objPalette, Palette.Nodes.IndexOf(SymbolNode), False)
                ' Only a stored symbol (Tag not 0) has rows to load.
                If objSymbol.Tag <> 0 Then objSymbol.LoadFromDB()
                ' The form gets a clone, so drawing in it leaves the palette node unchanged until
                ' Save replaces it.
                OpenSymbolForm(CType(SymbolNode.Clone(), Node))
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' A new, empty symbol of the palette shown in the PaletteGroupBar.
        ''' </summary>
        Private Sub biNewSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biNewSymbol.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                Dim Palette As SymbolPalette = Nothing
                ' Called only for the palette; the selected node is ignored.
                GetSelectedPaletteNode(Palette)
                If Palette Is Nothing Then Exit Sub
                objPalette = New DDSPalette(Palette)
                ' No node, and as index the node count, the place after the last node, which is
                ' where Save appends the drawing; True is passed where Open passes False.
                objSymbol = New DDSSymbol(Nothing, objPalette, Palette.Nodes.Count, True)
                objSymbol.Name = DDSSymbol.SYMBOL_DEFAULT_NAME
                ' The form opens empty; its drawing becomes the palette node on Save.
                OpenSymbolForm(Nothing)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        Private Sub OpenSymbolForm(ByVal SymbolNode As Node)
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' One symbol is edited at a time.
                If activeSymbolForm IsNot Nothing Then activeSymbolForm.Close()
                activeSymbolForm = New SymbolForm(objTranslation, objSymbol)
                activeSymbolForm.MdiParent = Me
                ' Registered for each form, so each closed form runs the cleanup.
                AddHandler activeSymbolForm.FormClosed, AddressOf SymbolForm_FormClosed
                If SymbolNode IsNot Nothing Then activeSymbolForm.Diagram.Model.AppendChild(SymbolNode)
                activeSymbolForm.FileName = objSymbol.Name
                activeSymbolForm.Show()

                ' The animation groups of the door, input or output palette; other palettes have none.
                Dim IsSymbolOpen As Boolean = (objSymbol.OpenCloseType = DDSSymbol.OpenCloseSymbolTypes.Open)
                ' Compared with the palette's name, so a palette with any other name gets no group
                ' and an empty tree.
                Select Case objPalette.Name
                    Case DDSPalette.DOORS
                        objAnimationGroup = New DDSDoorAnimationGroup(trvaAnimations, objPalette, objTranslation, IsSymbolOpen, objParamTranslation)
                    Case DDSPalette.INPUTS
                        objAnimationGroup = New DDSInputAnimationGroup(trvaAnimations, objPalette, objTranslation, IsSymbolOpen, objParamTranslation)
                    Case DDSPalette.OUTPUTS
                        objAnimationGroup = New DDSOutputAnimationGroup(trvaAnimations, objPalette, objTranslation, IsSymbolOpen, objParamTranslation)
                    Case Else
                        objAnimationGroup = Nothing
                        trvaAnimations.Nodes.Clear()
                End Select
                ' A group ID of 0 means the symbol has none stored, and the tree keeps what the
                ' group's constructor set.
                If objAnimationGroup IsNot Nothing AndAlso objSymbol.AnimationGroupID <> 0 Then
                    objAnimationGroup.SetOptionSelectedByGroupID(objSymbol.AnimationGroupID)
                End If
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Renames the open symbol (RenameDialog); a stored symbol's rows follow (UpdateSymbolInDB).
        ''' </summary>
        Private Sub biRenameSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biRenameSymbol.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                If objSymbol Is Nothing Then Exit Sub
                Dim dlgRename As New DialogUtility.RenameDialog(objSymbol.Name, objTranslation.RENAME_SYMBOL_TITLE)
                ' Cancel or an empty new name leaves everything unchanged.
                If dlgRename.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK OrElse dlgRename.NewName = "" Then Exit Sub
                ' Checked before anything changes; a taken name is reported with the translated
                ' text and nothing is renamed.
                If Not objSymbol.IsSymbolNameUnique(dlgRename.NewName) Then
                    MsgBox(objTranslation.INSERT_ANOTHER_NAME, MsgBoxStyle.Exclamation, objTranslation.RENAME_SYMBOL_TITLE)
                    Exit Sub
                End If
                Dim OldName As String = objSymbol.Name
                ' OldName is set before Name changes, so the symbol carries both names into
                ' UpdateSymbolInDB.
                objSymbol.OldName = OldName
                objSymbol.Name = dlgRename.NewName
                Dim UpdatedSymbolID As Long
                ' Only a stored symbol has rows; the ID returned is not used here.
                If objSymbol.Tag <> 0 Then objSymbol.UpdateSymbolInDB(UpdatedSymbolID)
                ' The palette nodes of the symbol (both variants of a stored open/close pair) take the
                ' name, and the palette file follows; a new symbol has no node yet.
                For Each PaletteNode As Node In objPalette.SelectedPalette.Nodes
                    ' A node matches when it is the symbol's own node, or, for a stored symbol in
                    ' a palette with open/close nodes, when its name is the old name plus either
                    ' suffix.
                    If PaletteNode Is objSymbol.SelectedNode OrElse (objSymbol.Tag <> 0 AndAlso objPalette.HasOpenCloseNodes AndAlso {OldName & DDSSymbol.OPEN_SUFFIX, OldName & DDSSymbol.CLOSE_SUFFIX}.Contains(PaletteNode.Name)) Then
                        ' The old name's length is cut off and the rest kept: node "Door1_CLOSE"
                        ' renamed from Door1 to Gate becomes "Gate_CLOSE".
                        PaletteNode.Name = objSymbol.Name & PaletteNode.Name.Substring(OldName.Length)
                    End If
                Next
                ' The palette file is written at once, so it matches the renamed rows even without
                ' a Save.
                objPalette.WriteSelectedPaletteToDisk()
                If activeSymbolForm IsNot Nothing Then activeSymbolForm.FileName = objSymbol.Name
                ' Redraws the bar and its children so the new name shows.
                PaletteGroupBar1.Invalidate(True)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Puts the drawing of the open symbol into its palette, stores its database rows
        ''' (InsertNewSymbolInDB for a new symbol, UpdateSymbolInDB otherwise) and saves the palette
        ''' through SavePaletteDialog.
        ''' </summary>
        Private Sub biSavePalette_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSavePalette.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                If objSymbol Is Nothing OrElse activeSymbolForm Is Nothing Then Exit Sub
                ' The option chosen in the tree becomes the symbol's AnimationGroupID before the
                ' database write, so the rows carry it.
                If objAnimationGroup IsNot Nothing Then
                    objAnimationGroup.SetTagBySelectedGruoupID()
                    objSymbol.AnimationGroupID = objAnimationGroup.Tag
                End If
                Dim FirstSymbolID, SecondSymbolID As Long
                ' Taken before the insert, so the open/close check further down still knows the
                ' symbol was new, whatever the insert does to Tag.
                Dim IsNewSymbol As Boolean = (objSymbol.Tag = 0)
                If IsNewSymbol Then
                    ' A failed insert leaves the palette and its file untouched; the result of an
                    ' update is not checked.
                    If Not objSymbol.InsertNewSymbolInDB(FirstSymbolID, SecondSymbolID) Then Exit Sub
                Else
                    objSymbol.UpdateSymbolInDB(FirstSymbolID)
                End If

                ' The drawing (not the preview) becomes one palette node: the single node, or a group of them all.
                Dim SymbolNode As Node
                ' After a preview the form shows overlays and moved or hidden nodes;
                ' previewDrawnNodes holds clones taken before the first preview, and those are
                ' saved instead.
                Dim DrawnNodes As Node() = If(previewDrawnNodes, activeSymbolForm.Diagram.Model.Nodes.ToArray())
                ' A single node is saved as its clone; any other count, none included, becomes a
                ' Group of clones, so an empty form saves an empty group.
                If DrawnNodes.Length = 1 Then
                    SymbolNode = CType(DrawnNodes(0).Clone(), Node)
                Else
                    Dim SymbolGroup As New Group
                    For Each DrawnNode As Node In DrawnNodes
                        SymbolGroup.AppendChild(CType(DrawnNode.Clone(), Node))
                    Next
                    SymbolNode = SymbolGroup
                End If
                ' Named by GetFullName and tagged with the symbol's Tag, which for a new symbol is
                ' whatever the insert left in it.
                SymbolNode.Name = objSymbol.GetFullName()
                SymbolNode.Tag = objSymbol.Tag
                Dim Palette As SymbolPalette = objPalette.SelectedPalette
                ' The old palette node is removed and the new one appended, so a saved symbol
                ' moves to the end of its palette.
                If objSymbol.SelectedNode IsNot Nothing Then
                    Palette.RemoveChild(objSymbol.SelectedNode)
                End If
                Palette.AppendChild(SymbolNode)
                ' Only a new symbol in a palette with open/close nodes gets a second node; a
                ' stored one keeps the close node it has.
                If IsNewSymbol AndAlso objPalette.HasOpenCloseNodes Then
                    ' The second row is the close variant; it starts as a copy of the open one.
                    Dim CloseNode As Node = CType(SymbolNode.Clone(), Node)
                    CloseNode.Name = objSymbol.Name & DDSSymbol.CLOSE_SUFFIX
                    ' The close node takes the second ID the insert returned; the open node has
                    ' the symbol's Tag.
                    CloseNode.Tag = SecondSymbolID
                    Palette.AppendChild(CloseNode)
                End If
                ' The new node and its index become the symbol's selected node, so the next save
                ' replaces this node and not the removed one.
                objSymbol.SetSelectedNode(SymbolNode, Palette.Nodes.IndexOf(SymbolNode), objPalette)
                objPalette.SaveSelectedPalette()
                PaletteGroupBar1.Invalidate(True)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the open user symbol: its rows (RemoveFromDB), its palette nodes and its form;
        ''' the palette file is written again.
        ''' </summary>
        Private Sub biRemoveSymbol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biRemoveSymbol.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' Nothing happens without an open symbol, and a system symbol is never removed.
                If objSymbol Is Nothing OrElse objSymbol.IsSystemSymbol Then Exit Sub
                ' A stored symbol's rows go first; if that fails, the palette, its file and the
                ' form stay as they were.
                If objSymbol.Tag <> 0 AndAlso Not objSymbol.RemoveFromDB() Then Exit Sub
                Dim Palette As SymbolPalette = objPalette.SelectedPalette
                ' Iterates over a copy, since RemoveChild changes Nodes during the loop.
                For Each PaletteNode As Node In Palette.Nodes.ToArray()
                    ' The same match as in rename, on the current name: the symbol's own node and,
                    ' in an open/close palette, both variants; unlike rename, it also applies to a
                    ' symbol never stored.
                    If PaletteNode Is objSymbol.SelectedNode OrElse (objPalette.HasOpenCloseNodes AndAlso {objSymbol.Name & DDSSymbol.OPEN_SUFFIX, objSymbol.Name & DDSSymbol.CLOSE_SUFFIX}.Contains(PaletteNode.Name)) Then
                        Palette.RemoveChild(PaletteNode)
                    End If
                Next
                ' The file is written straight away, without the dialog Save uses.
                objPalette.WriteSelectedPaletteToDisk()
                ' Close runs SymbolForm_FormClosed, which clears the tree and preview; the field
                ' is cleared again for a form that was already closed.
                If activeSymbolForm IsNot Nothing Then activeSymbolForm.Close()
                activeSymbolForm = Nothing
                ' With no symbol, rename, save, switch and remove do nothing until a symbol is
                ' opened or made.
                objSymbol = Nothing
                PaletteGroupBar1.Invalidate(True)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Shows the other variant of an open/close pair (Door1_OPEN and Door1_CLOSE) in the form;
        ''' a symbol that is not one of a pair is reported (SwitchOpenCloseType) and stays.
        ''' </summary>
        Private Sub biSwitchOpenClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSwitchOpenClose.Click
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                If objSymbol Is Nothing Then Exit Sub
                Dim OldType As DDSSymbol.OpenCloseSymbolTypes = objSymbol.OpenCloseType
                objSymbol.SwitchOpenCloseType()
                ' SwitchOpenCloseType leaves the type unchanged for a symbol that is not one of a
                ' pair; that case has been reported and the form stays.
                If objSymbol.OpenCloseType = OldType Then Exit Sub
                ' The other variant is looked up by the switched full name; when its node is
                ' missing the form stays as it is, with the symbol's type already switched.
                Dim SymbolNode As Node = objPalette.GetSymbolByName(objSymbol.GetFullName())
                If SymbolNode Is Nothing Then Exit Sub
                ' The type is passed with the node so the symbol records which variant it now
                ' holds.
                objSymbol.SetSelectedNode(SymbolNode, objPalette.SelectedPalette.Nodes.IndexOf(SymbolNode), objPalette, objSymbol.OpenCloseType)
                ' OpenSymbolForm closes the current form and opens a clone of the other variant,
                ' rebuilding the animation tree for its type.
                OpenSymbolForm(CType(SymbolNode.Clone(), Node))
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Choosing a state in the animation tree previews the open symbol in the states optioned:
        ''' its nodes are locked (Preview), the open or close variant (a copy of the palette's) is
        ''' shown and the overlays of the Attachments palette are appended, sized from it; a relay
        ''' turned on pulses in size and an alarm frame blinks.
        ''' </summary>
        Private Sub trvaAnimations_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles trvaAnimations.NodeMouseClick
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                ' Runs only for a palette with an animation group and while a form is open.
                If objAnimationGroup Is Nothing OrElse activeSymbolForm Is Nothing Then Exit Sub
                objAnimationGroup.ValidateOptions()
                ' The relay overlay of the previous preview gets its size back before a new one is
                ' drawn.
                RestoreAttachmentSizes()
                ' Only the first click takes the snapshot of the drawing and the Attachments copy;
                ' later clicks reuse them, so Save keeps writing the drawing from before any
                ' preview.
                If previewDrawnNodes Is Nothing Then
                    previewDrawnNodes = activeSymbolForm.Diagram.Model.Nodes.ToArray().Select(Function(DrawnNode) CType(DrawnNode.Clone(), Node)).ToArray()
                    objPreviewAttachmentPalette = CopyOfPalette(objPalette.GetPaletteByName(DDSPalette.ATTACHMENTS, PaletteGroupBar1))
                End If
                ' SymbolForm_FormClosed sets this back to IdleNodeSelected when the form goes.
                objSymbol.State = DDSSymbol.SymbolStates.Preview
                ' The overlays are attached to the form's first node.
                Dim SymbolNode As Node = activeSymbolForm.Diagram.Model.Nodes(0)
                ' A fresh copy on each click, so the open and close variants taken from it never
                ' leave the selected palette.
                Dim PreviewPalette As DDSPalette = CopyOfPalette(objPalette.SelectedPalette)
                ' Doors use all four states of the tree and inputs all but the relay; any other
                ' palette with a group, that is outputs, uses only the open/close state.
                Select Case objPalette.Name
                    Case DDSPalette.DOORS
                        objAppendSymbol = New DDSDoorAppendSymbol(activeSymbolForm.Diagram, SymbolNode, objAnimationGroup.OpenCloseState, objAnimationGroup.ArmedState, objAnimationGroup.RelayState, objAnimationGroup.AlarmState, objPreviewAttachmentPalette, PreviewPalette)
                    Case DDSPalette.INPUTS
                        objAppendSymbol = New DDSInputAppendSymbol(activeSymbolForm.Diagram, SymbolNode, objAnimationGroup.OpenCloseState, objAnimationGroup.ArmedState, DDSDoorAppendSymbol.RelayAnimationStates.NoRelay, objAnimationGroup.AlarmState, objPreviewAttachmentPalette, PreviewPalette)
                    Case Else
                        objAppendSymbol = New DDSOutputAppendSymbol(activeSymbolForm.Diagram, SymbolNode, objAnimationGroup.OpenCloseState, DDSDoorAppendSymbol.ArmedAnimationStates.NoArm, DDSDoorAppendSymbol.RelayAnimationStates.NoRelay, DDSDoorAppendSymbol.AlarmAnimationStates.NoAlarm, objPreviewAttachmentPalette, PreviewPalette)
                End Select
                objAppendSymbol.PrepareAttachSymbolForAnimationState()
                objAppendSymbol.AnimateByAppending()
                ' Only a relay turned on pulses in size; the other relay states are undone by
                ' RestoreAttachmentSizes.
                If objAppendSymbol.RelayAnimationState = DDSDoorAppendSymbol.RelayAnimationStates.RelayOn Then
                    objAppendSymbol.BlinkBySizeChanging(objAppendSymbol.prvRelayOnAttachSymbol, 2, 5, 1, 0)
                End If
                ' Forced and left-open-too-long alarms blink; the other alarm states stay steady.
                If objAppendSymbol.AlarmAnimationState = DDSDoorAppendSymbol.AlarmAnimationStates.Forced OrElse objAppendSymbol.AlarmAnimationState = DDSDoorAppendSymbol.AlarmAnimationStates.LeftOpenTooLong Then
                    objAppendSymbol.BlinkByVisibleInvisible(2, 1)
                End If
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' The preview moves, hides and locks the nodes it shows: it works on copies, and the
        ''' palettes keep their own.
        ''' </summary>
        Private Shared Function CopyOfPalette(ByVal Palette As SymbolPalette) As DDSPalette
            ' A new SymbolPalette that no group bar item shows; only the nodes are copied, each as
            ' a clone.
            Dim PaletteCopy As New SymbolPalette
            For Each PaletteNode As Node In Palette.Nodes
                PaletteCopy.AppendChild(CType(PaletteNode.Clone(), Node))
            Next
            Return New DDSPalette(PaletteCopy)
        End Function

        ''' <summary>
        ''' The relay overlay of the last preview (a copy of the Attachments palette's) gets back the
        ''' size it has in the palette.
        ''' </summary>
        Private Sub RestoreAttachmentSizes()
            ' Nothing to undo when no preview ran since the last restore.
            If objAppendSymbol Is Nothing Then Exit Sub
            ' Each relay state that resized its overlay has its own restore; the other states
            ' changed no size.
            Select Case objAppendSymbol.RelayAnimationState
                Case DDSDoorAppendSymbol.RelayAnimationStates.RelayOn
                    objAppendSymbol.SetOriginalRelaysSize()
                Case DDSDoorAppendSymbol.RelayAnimationStates.AlwaysOpen
                    objAppendSymbol.SetOriginalRelayAlwaysOpenSizes()
                Case DDSDoorAppendSymbol.RelayAnimationStates.AlwaysClosed
                    objAppendSymbol.SetOriginalRelayAlwaysClosedSizes()
            End Select
            ' Cleared so a second call, from the next preview or from the form's closing, does
            ' nothing.
            objAppendSymbol = Nothing
        End Sub

        ''' <summary>The animation tree of the symbol goes with its form.</summary>
        Private Sub SymbolForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
            ' Runs when the user closes the form and also when OpenSymbolForm or the Remove
            ' command closes it.
            RestoreAttachmentSizes()
            trvaAnimations.Nodes.Clear()
            objAnimationGroup = Nothing
            ' The snapshot and the attachment copy belong to the closed form; the next form takes
            ' fresh ones on its first preview.
            previewDrawnNodes = Nothing
            objPreviewAttachmentPalette = Nothing
            ' A symbol left in Preview goes back to IdleNodeSelected.
            If objSymbol IsNot Nothing AndAlso objSymbol.State = DDSSymbol.SymbolStates.Preview Then objSymbol.State = DDSSymbol.SymbolStates.IdleNodeSelected
            ' Only the tracked form clears the field.
            If sender Is activeSymbolForm Then activeSymbolForm = Nothing
        End Sub

        Private Sub frmMain_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
            ' The property editor follows whichever SymbolForm is activated; other MDI children
            ' leave it as it is.
            If TypeOf Me.ActiveMdiChild Is SymbolForm Then
                activeSymbolForm = CType(Me.ActiveMdiChild, SymbolForm)
                prvPropertyEditor.Diagram = activeSymbolForm.Diagram
            End If
        End Sub

#End Region

    End Class
End Namespace
