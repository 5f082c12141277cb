' Wraps a Syncfusion SymbolPalette and sorts palette names into fixed groups, such as open/close,
' component and system palettes. Shared helpers load ".edp" palette files from the folder that
' DDSPublicConstants reports into a PaletteGroupBar, restyle its group views and can strip "_OPEN"
' nodes from open/close palettes. Instance members keep a selected palette and a separate name
' (prvName), map that name to a symbol type or numeric ID, and save the palette through a naming
' dialog and BinaryFormatter. Each method catches its own exceptions and reports them through the
' shared objComOper, with a context string built from messageDDSErrContext plus the method name. A
' constructor must have run first, because the shared helpers rely on those shared fields.
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System
Imports System.Runtime.Serialization.Formatters.Binary

Public Class DDSPalette
    Public Const CLASS_NAME As String = "DDSPalette"
    Public Const DOORS As String = "Doors"
    Public Const INPUTS As String = "Inputs"
    Public Const OUTPUTS As String = "Outputs"
    Public Const CAMERAS As String = "Cameras"
    Public Const CONTROLLERS As String = "Controllers"
    Public Const NETWORKS As String = "Networks"
    Public Const PALETTE_FREE As String = "NOTHING"
    Public Const MISC As String = "Miscellaneous"
    ''' <summary>
    ''' Doors, Inputs and Outputs are the palettes that can hold "_OPEN" node variants;
    ''' IsOpenClosePalette and SetHasOpenCloseNodes test against this list.
    ''' </summary>
    Public Shared arrOpenClosePalettes As String() = {DOORS, INPUTS, OUTPUTS}
    ''' <summary>
    ''' Used only by IsSystemPalette; it includes the literal "Attachments" and leaves out Networks.
    ''' </summary>
    Private arrSystemPalettes As String() = {DOORS, INPUTS, OUTPUTS, CAMERAS, CONTROLLERS, "Attachments", MISC}
    Public Shared arrDefaultDisplayedPalettes As String() = {DOORS, INPUTS, OUTPUTS, CAMERAS, CONTROLLERS, MISC}
    ''' <summary>
    ''' Names treated as component palettes by IsSymbolFree; any other name, Networks and
    ''' Miscellaneous included, counts as free.
    ''' </summary>
    Public arrComponentsPalettes As String() = {DOORS, INPUTS, OUTPUTS, CAMERAS, CONTROLLERS}
#Region "Shared Fields"
    ''' <summary>
    ''' These shared fields belong to the class, not to an instance, so each constructor overwrites
    ''' them for all instances and for the shared helpers.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared objComOper As DDSComOper
#End Region
#Region "Private Members"
    Private PaletteFolderPath As String
    Private prvName As String
    ''' <summary>
    ''' Name's getter reads this palette's name, while its setter writes prvName, so the two can
    ''' drift apart.
    ''' </summary>
    Private prvSelectedPalette As SymbolPalette = Nothing
    Private prvHasOpenCloseNodes As Boolean = False
#End Region
    Public IsFreePaletteNotSaved As Boolean

#Region "Constructors"
    ''' <summary>
    ''' objComOper is fetched first so the catch can report a failure. SetSelectedPalette runs last
    ''' because it copies the palette name into prvName and then derives HasOpenCloseNodes from it.
    ''' </summary>
    Public Sub New(ByVal SelectedPalette As SymbolPalette)
        Try
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            SetPaletteFolderPath()
            SetSelectedPalette(SelectedPalette)
        Catch ex As Exception
            ' Falls back to an empty prefix if the failure came before messageDDSErrContext was
            ' built.
            ddsErrContext = If(messageDDSErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' No palette is selected and no folder path is set here, so Name returns Nothing despite
    ''' prvName being set. WriteSelectedPaletteToDisk fetches the path lazily.
    ''' </summary>
    Public Sub New(ByVal inPaletteName As String)
        Try
            ' Me.ToString yields the type's full name, since this class doesn't override ToString.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            prvName = inPaletteName
            SetHasOpenCloseNodes()
        Catch ex As Exception
            ddsErrContext = If(messageDDSErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the shared reporting fields; there is no palette, name or folder path until the
    ''' properties are assigned.
    ''' </summary>
    Public Sub New()
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = If(messageDDSErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
#End Region

#Region "Public Properties"
    Public Property Name() As String
        Get
            Try
                If Not prvSelectedPalette Is Nothing Then
                    Return prvSelectedPalette.Name
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As String)
            ' Writes prvName only; the selected palette keeps its own name, and HasOpenCloseNodes
            ' is not recomputed.
            prvName = Value
        End Set
    End Property

    Public Property SelectedPalette() As SymbolPalette
        Get
            Try
                If Not prvSelectedPalette Is Nothing Then
                    Return prvSelectedPalette
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As SymbolPalette)
            Try
                ' SetSelectedPalette ignores Nothing, so assigning Nothing keeps the previous
                ' palette.
                SetSelectedPalette(Value)
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public ReadOnly Property HasOpenCloseNodes() As Boolean
        Get
            ' Set only when a palette is selected or by the name constructor, from prvName at that
            ' moment.
            Dim ReturnValue As Boolean = prvHasOpenCloseNodes
            Return ReturnValue
        End Get
    End Property

#End Region

#Region "Public Shared Functions"
    ''' <summary>
    ''' Gives every PaletteGroupView client in the group bar the same flow-view look, then sets
    ''' spacing, font and tooltips on the one view passed in.
    ''' </summary>
    Public Shared Sub SetSymbolPropertyOnPalette(ByRef GroupBarItems1 As Syncfusion.Windows.Forms.Tools.GroupBar.GroupBarItemCollection, _
                                                 ByVal PaletteGroupView1 As Syncfusion.Windows.Forms.Diagram.Controls.PaletteGroupView, _
                                                 Optional ByVal LastPaletteOnly As Boolean = False, _
                                                 Optional ByVal IsPaletteEmpty As Boolean = False)
        Try
            For Each gbi As Syncfusion.Windows.Forms.Tools.GroupBarItem In GroupBarItems1
                If TypeOf (gbi.Client) Is PaletteGroupView Then
                    Dim pgv As PaletteGroupView = DirectCast(gbi.Client, PaletteGroupView)
                    pgv.FlowView = True
                    pgv.ShowFlowViewItemText = True
                    pgv.FlatLook = True
                    pgv.SelectedItemColor = Color.FromArgb(193, 216, 241)
                    pgv.SelectingItemColor = Color.FromArgb(227, 239, 255)
                    pgv.FlowViewItemTextLength = 60
                End If
            Next gbi
            With PaletteGroupView1
                .ImageSpacing = 0
                .TextSpacing = 0
                ' Keeps the current font family and forces size 9.
                .Font = New Font(.Font.Name, 9)
                .SmallImageView = False
                .ShowToolTips = True
            End With
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the name exactly equals one of the three open/close palette names; if
    ''' an exception is reported, the function returns its default False.
    ''' </summary>
    Public Shared Function IsOpenClosePalette(ByVal PaletteName As String) As Boolean
        Try
            For Each OCP As String In arrOpenClosePalettes
                If PaletteName = OCP Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Inverse test against the five component palettes; for example, "Cameras" gives False and
    ''' "Networks" gives True.
    ''' </summary>
    Public Function IsSymbolFree(ByVal inPaletteName As String) As Boolean
        Try
            For Each PaletteName As String In arrComponentsPalettes
                If PaletteName = inPaletteName Then
                    Return False
                End If
            Next PaletteName
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Builds the file path as PaletteFolderPath &amp; PaletteName &amp; ".edp", the same rule
    ''' WriteSelectedPaletteToDisk uses, so a palette saved under a name can be loaded back by that
    ''' name. Returns Nothing when the group bar can't load the file.
    ''' </summary>
    Public Shared Function LoadPalette(ByVal PaletteName As String, ByRef PaletteGroupBar1 As PaletteGroupBar, _
                                       ByVal ShouldHideOPenNodes As Boolean) As PaletteGroupView
        Try
            Dim NewDDSConst As New DDSPublicConstants(objComOper)
            Dim NewPaletteGroupView As PaletteGroupView = PaletteGroupBar1.LoadPalette(NewDDSConst.PaletteFolderPath & PaletteName & ".edp")
            If NewPaletteGroupView Is Nothing Then
                ' objComOper is fetched again in case no constructor has set it yet.
                If objComOper Is Nothing Then
                    objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
                End If
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5("0", "Cannot open Palette = '" & PaletteName & "'", ddsErrContext)
                Return Nothing
            Else
                ' Open nodes are removed only when the caller asks for it and the name is an
                ' open/close palette; InvisiblePaletteOpenNodes then checks the loaded palette's
                ' own name again.
                If ShouldHideOPenNodes = True AndAlso IsOpenClosePalette(PaletteName) Then
                    InvisiblePaletteOpenNodes(NewPaletteGroupView)
                End If
            End If
            ' Restyles every group view in the bar, not just the new one.
            SetSymbolPropertyOnPalette(PaletteGroupBar1.GroupBarItems, NewPaletteGroupView, False, False)
            NewPaletteGroupView.Refresh()
            Return NewPaletteGroupView
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Widens the view by 7 units for each character the longest node name has beyond 8. For
    ''' example, names of length 12, 10 and 15 add 28, then nothing, then 21: 49 in total, which is
    ''' 7 times (15 - 8).
    ''' </summary>
    Public Shared Sub FixPaletteNodeNames(ByRef outPgv As PaletteGroupView)
        Try
            Dim iLongestName As Integer = 8
            For Each XNode As Node In outPgv.Palette.Nodes
                If XNode.Name.Length > iLongestName Then
                    ' iLongestName briefly holds the growth in characters before it is reset to
                    ' the new longest length.
                    iLongestName = XNode.Name.Length - iLongestName
                    outPgv.Width += iLongestName * 7
                    iLongestName = XNode.Name.Length
                End If
            Next
            outPgv.Palette.UpdateIcons()
            outPgv.Refresh()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Shared Sub InvisiblePaletteOpenNodes(ByRef outPgv As PaletteGroupView)
        Try
            ' The context is set up front because this method's catch doesn't rebuild it.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If IsOpenClosePalette(outPgv.Palette.Name) = False Then
                Exit Sub
            End If

            ' Matching nodes are collected first and removed in a second loop, so the Nodes
            ' collection is not modified while it is being enumerated.
            Dim OpenNodes As New System.Collections.Generic.List(Of Node)
            For Each XNode As Node In outPgv.Palette.Nodes
                ' String.Contains is an ordinal, case-sensitive match, so only names with the
                ' exact upper-case "_OPEN" are removed.
                If XNode.Name.Contains("_OPEN") Then
                    OpenNodes.Add(XNode)
                End If
            Next
            For Each XNode As Node In OpenNodes
                outPgv.Palette.RemoveChild(XNode)
            Next
            outPgv.Palette.UpdateIcons()
            outPgv.Refresh()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Error when :Save Palette Failure!" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "Public and similar functions"
    ''' <summary>
    ''' Maps prvName, not the palette's current name, to a symbol type. Nothing gives FreeOnTheFly,
    ''' and any other unlisted name, Miscellaneous included, gives FreeEstablished.
    ''' </summary>
    Public Function GetNodeSelectedSymbolType() As DDSSymbol.SymbolTypes
        Try
            Select Case prvName
                Case DOORS
                    Return DDSSymbol.SymbolTypes.Door
                Case INPUTS
                    Return DDSSymbol.SymbolTypes.Input
                Case OUTPUTS
                    Return DDSSymbol.SymbolTypes.Output
                Case CAMERAS
                    Return DDSSymbol.SymbolTypes.Camera
                Case CONTROLLERS
                    Return DDSSymbol.SymbolTypes.Controller
                Case NETWORKS
                    Return DDSSymbol.SymbolTypes.Network
                Case Else
                    If prvName Is Nothing Then
                        Return DDSSymbol.SymbolTypes.FreeOnTheFly
                    End If
                    Return DDSSymbol.SymbolTypes.FreeEstablished
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Strips the folder and a four-character extension from a full palette path. With a
    ''' 10-character PaletteFolderPath and the input PaletteFolderPath &amp; "Doors.edp" (19
    ''' characters), the first Remove drops 9 characters and leaves the folder's last character plus
    ''' "Doors.edp". The second drops ".edp", and the third drops that leftover character, giving
    ''' "Doors". If the folder path is unset or the input is too short, the exception is reported
    ''' and Nothing is returned.
    ''' </summary>
    Public Function GetShortPaletteName(ByVal inPaletteName As String) As String
        Try
            Dim OutPalName As String = inPaletteName.Remove(0, Me.PaletteFolderPath.Length - 1)
            OutPalName = OutPalName.Remove(OutPalName.Length - 4, 4)
            OutPalName = OutPalName.Remove(0, 1)
            Return OutPalName
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exact match against the system list, so "Attachments" counts and "Networks" does not.
    ''' </summary>
    Public Function IsSystemPalette(ByVal inPaletteName As String) As Boolean
        Try
            For Each PaletteName As String In arrSystemPalettes
                If PaletteName = inPaletteName Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The context is set here because the outer catch reuses it. If an exception is reported, the
    ''' function returns its default False.
    ''' </summary>
    Public Function SaveSelectedPalette() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Goes through the SelectedPalette property, which returns the same field that is
            ' written below.
            If SelectedPalette Is Nothing Then
                objComOper.SendErrorToAm5("0", "No Library selected to be save!", ddsErrContext)
                Return False
            End If
            Using SavePalForm As New DialogUtility2.SavePaletteDialog(Me.SelectedPalette)
                Dim ans As DialogResult = SavePalForm.ShowDialog()
                If ans <> DialogResult.OK Then
                    Return False
                End If
                ' The palette is renamed before it is written, so the file is named after the text
                ' typed in the dialog. The rename stays even if the write then fails.
                prvSelectedPalette.Name = SavePalForm.txtPaletteName.Text
            End Using
            Return WriteSelectedPaletteToDisk()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Each node whose current index is nodeIndex or higher is collected into a scratch palette.
    ''' Each collected node is then removed from the selected palette and appended again, in the
    ''' scratch palette's order. A nodeIndex of 0 or less takes every node; one at or past the node
    ''' count takes none.
    ''' </summary>
    Public Sub InsertNodeToPaletteByIndex(ByVal nodeIndex As Integer)
        Try
            Dim TempPalette As New Syncfusion.Windows.Forms.Diagram.SymbolPalette
            For Each XNode As Node In prvSelectedPalette.Nodes
                ' IndexOf is evaluated against the selected palette at each step, so the test uses
                ' each node's live position.
                If nodeIndex > prvSelectedPalette.Nodes.IndexOf(XNode) Then
                    '' do nothing
                Else
                    TempPalette.AppendChild(XNode)
                End If
            Next
            For Each XNode As Node In TempPalette.Nodes
                prvSelectedPalette.RemoveChild(XNode)
                prvSelectedPalette.AppendChild(XNode)
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Exact name comparison. With no palette selected, the null reference is reported and the
    ''' function returns False.
    ''' </summary>
    Public Function IsNodeInPalette(ByVal NodeName As String) As Boolean
        Try
            For Each XNode As Node In SelectedPalette.Nodes
                If XNode.Name = NodeName Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The folder path is fetched on demand, because only the palette constructor sets it.
    ''' </summary>
    Public Function WriteSelectedPaletteToDisk() As Boolean
        Try
            If PaletteFolderPath Is Nothing Then SetPaletteFolderPath()
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim fs As System.IO.FileStream = Nothing
            If prvSelectedPalette Is Nothing Then
                objComOper.SendErrorToAm5("0", "No Symbol Library is selected!", ddsErrContext)
                Return False
            End If
            Dim PalettePath As String = Me.PaletteFolderPath & prvSelectedPalette.Name & ".edp"
            Try
                ' FileMode.Create overwrites an existing file of the same name.
                fs = New System.IO.FileStream(PalettePath, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Dim formatter1 As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                formatter1.Serialize(fs, prvSelectedPalette)
                ' The Finally block still runs and closes the stream before this True reaches the
                ' caller.
                Return True
            Catch ioE As System.IO.IOException
                ' I/O failures are reported apart from other errors, with their own message text.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ioE).ToString(), _
                                          "Fatal Error:Save Palette Failure! _ " & ioE.Message, ddsErrContext)
                Return False
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
                                          "Fatal Error:Save Palette Failure!" & ex.Message, ddsErrContext)
                Return False
            Finally
                Try
                    ' fs stays Nothing if the FileStream constructor threw, so both cleanup steps
                    ' are guarded.
                    If Not fs Is Nothing Then
                        fs.Close()
                    End If
                    Dim esd As IDisposable = fs
                    If esd IsNot Nothing Then
                        esd.Dispose()
                    End If
                Catch exa As Exception
                    objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exa).ToString(), _
                                              "Fatal Error:" & exa.Message, ddsErrContext)
                End Try
            End Try
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Doors, Inputs, Outputs and Controllers give 1 to 4; any other name, Cameras and Networks
    ''' included, gives 0.
    ''' </summary>
    Public Function GetPaletteIDByName(ByVal PaletteName As String) As Long
        Try
            Select Case PaletteName
                Case DOORS
                    Return 1
                Case INPUTS
                    Return 2
                Case OUTPUTS
                    Return 3
                Case CONTROLLERS
                    Return 4
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Needs both a selected palette and a prvName in the system list. Because it tests prvName, a
    ''' later Name assignment can change the result without changing the palette.
    ''' </summary>
    Public Function IsASystemPaletteSelected() As Boolean
        Try
            If prvSelectedPalette Is Nothing OrElse IsSystemPalette(prvName) = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
#End Region

#Region "More or less Functions"
    ''' <summary>
    ''' Linear scan of the bar by index, returning the first palette whose name matches. It returns
    ''' Nothing when none match, or after an exception has been reported.
    ''' </summary>
    Public Shared Function GetPaletteByName(ByVal PaletteName As String, ByRef inPaletteGroupBar As PaletteGroupBar) As SymbolPalette
        Try
            For i As Integer = 0 To inPaletteGroupBar.PaletteCount - 1
                If inPaletteGroupBar.GetPalette(i).Name = PaletteName Then
                    Return inPaletteGroupBar.GetPalette(i)
                End If
            Next i
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
        Return Nothing
    End Function

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Creates a new DDSPublicConstants with the shared objComOper each time and copies its folder
    ''' path.
    ''' </summary>
    Private Sub SetPaletteFolderPath()
        Try
            Dim Palette_ As New DDSPublicConstants(objComOper)
            PaletteFolderPath = Palette_.PaletteFolderPath
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub SetHasOpenCloseNodes()
        Try
            ' Reset first so that selecting a palette outside the open/close list clears a value
            ' left by an earlier palette.
            prvHasOpenCloseNodes = False
            For Each OCP As String In arrOpenClosePalettes
                If OCP = prvName Then
                    prvHasOpenCloseNodes = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Sub SetSelectedPalette(ByVal SelectedPalette As SymbolPalette)
        Try
            ' A Nothing argument is ignored, and the previous palette, name and flag stay as they
            ' were.
            If Not SelectedPalette Is Nothing Then
                prvSelectedPalette = SelectedPalette
                ' Copies the palette name into prvName through the Name setter; this has to come
                ' before SetHasOpenCloseNodes, which reads prvName.
                Name = prvSelectedPalette.Name
                SetHasOpenCloseNodes()
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

End Class
