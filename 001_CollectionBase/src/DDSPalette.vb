' Wraps one symbol palette from the diagram library and classifies it by name: which palettes are
' system, component or open/close palettes, and which symbol type or numeric ID a name maps to.
' Constructors set the shared error-reporting fields and, depending on the overload, the palette
' folder path, the selected palette and the palette name. The name in prvName drives the
' classification methods, while the selected palette supplies nodes for lookup, reordering and
' saving to an .edp file. Every method catches its own exceptions and reports them through the
' shared objComOper instead of rethrowing, so callers see a default result rather than an error.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSPalette
    ''' <summary>
    ''' Palette names compared by exact, case-sensitive string equality against prvName or caller
    ''' arguments; PALETTE_FREE is not read anywhere in this class.
    ''' </summary>
    Public Const DOORS As String = "Doors"
    Public Const INPUTS As String = "Inputs"
    Public Const OUTPUTS As String = "Outputs"
    Public Const CAMERAS As String = "Cameras"
    Public Const CONTROLLERS As String = "Controllers"
    Public Const NETWORKS As String = "Networks"
    Public Const INPUTS_GROUP As String = "InputsGroup"
    Public Const MAPS As String = "Maps"
    Public Const ATTACHMENTS As String = "Attachments"
    Public Const PALETTE_FREE As String = "NOTHING"


    ''' <summary>
    ''' File names built from the palette names plus the .edp extension, the same form
    ''' WriteSelectedPaletteToDisk produces from a palette's Name.
    ''' </summary>
    Public Const ATTACHMENTS_PALETTE As String = "Attachments.edp"
    Public Const DOORS_PALETTE As String = "Doors.edp"
    Public Const INPUTS_PALETTE As String = "Inputs.edp"
    Public Const OUTPUTS_PALETTE As String = "Outputs.edp"

    ''' <summary>
    ''' Palettes whose nodes have open and close states; SetHasOpenCloseNodes checks membership
    ''' here.
    ''' </summary>
    Public arrOpenClosePalettes() As String = {DOORS, INPUTS, OUTPUTS}
    ''' <summary>
    ''' Three entries are literal names with no matching constant, so IsSystemPalette accepts them
    ''' even though GetPaletteIDByName returns 0 for them.
    ''' </summary>
    Private arrSystemPalettes() As String = {DOORS, INPUTS, OUTPUTS, CAMERAS, CONTROLLERS, "NetworkSymbols", "BasicShapes", "FloorPlanShapes"}

    ''' <summary>
    ''' Networks is absent here, so IsSymbolFree reports a Networks palette as free.
    ''' </summary>
    Public arrComponentsPalettes() As String = {DOORS, INPUTS, OUTPUTS, CAMERAS, CONTROLLERS}

    ''' <summary>
    ''' These three fields are Shared, so every constructor call overwrites them for all instances,
    ''' and the last one built sets the error prefix and communication object.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared objComOper As DDSComOper
    ''' <summary>
    ''' Stays Nothing after the string and parameterless constructors; only the SymbolPalette
    ''' constructor and WriteSelectedPaletteToDisk fill it.
    ''' </summary>
    Private PaletteFolderPath As String
    Private prvName As String
    Private prvSelectedPalette As SymbolPalette = Nothing
    Private prvHasOpenCloseNodes As Boolean = False

    Public IsFreePaletteNotSaved As Boolean 'this property is not used here, 20060410

    ''' <summary>
    ''' Loads the folder path before storing the palette, and SetSelectedPalette also copies the
    ''' palette's name into prvName and sets the open/close flag.
    ''' </summary>
    Public Sub New(ByVal SelectedPalette As SymbolPalette)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            objComOper = frmMain.objComOper
            SetPaletteFolderPath()
            SetSelectedPalette(SelectedPalette)
        Catch excpt As Exception
            ' Context is the shared prefix plus the current method name; constructors check
            ' objComOper for Nothing because frmMain may not have supplied one yet, while later
            ' methods call it unchecked.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Sets only the name and the open/close flag; no palette or folder path is loaded, so Name and
    ''' SelectedPalette return Nothing and GetShortPaletteName fails until a palette is assigned.
    ''' </summary>
    Public Sub New(ByVal inPaletteName As String)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            objComOper = frmMain.objComOper
            prvName = inPaletteName
            SetHasOpenCloseNodes()
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Only sets the shared error prefix and communication object; name, palette and folder path
    ''' remain unset.
    ''' </summary>
    Public Sub New()
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            objComOper = frmMain.objComOper
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The getter reads the selected palette's own name, not prvName, so after the string
    ''' constructor it returns Nothing even though prvName holds a value.
    ''' </summary>
    Public Property Name() As String
        Get
            Try
                If Not (prvSelectedPalette Is Nothing) Then
                    Return prvSelectedPalette.Name
                Else
                    Return Nothing
                End If
            Catch excpt As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As String)
            ' Only prvName changes here; the open/close flag is not recomputed, and the getter
            ' keeps returning the palette's own name.
            prvName = Value
        End Set
    End Property

    Public Property SelectedPalette() As SymbolPalette
        Get
            Try
                If Not (prvSelectedPalette Is Nothing) Then
                    Return prvSelectedPalette
                Else
                    Return Nothing
                End If
            Catch excpt As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As SymbolPalette)
            ' Assigning Nothing is ignored by SetSelectedPalette, so the previously selected
            ' palette stays in place.
            Try
                SetSelectedPalette(Value)
            Catch excpt As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Computed from prvName when a palette is selected or in the string constructor; changing Name
    ''' later does not update it.
    ''' </summary>
    Public ReadOnly Property HasOpenCloseNodes() As Boolean
        Get
            Return prvHasOpenCloseNodes
        End Get
    End Property

    ''' <summary>
    ''' Returns True for every name not among the five component palettes, including Nothing or an
    ''' empty name; an exception yields the Boolean default False.
    ''' </summary>
    Public Function IsSymbolFree(ByVal inPaletteName As String) As Boolean
        Try
            For Each szPalette As String In arrComponentsPalettes
                If szPalette = inPaletteName Then Return False
            Next
            Return True
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns a clone, not the node stored in the palette, or Nothing when the name is not found
    ''' or no palette is selected (the Nodes access then throws and the catch returns Nothing).
    ''' </summary>
    Public Function GetSymbolByName(ByVal symbolName As String) As Node
        Try
            ' Both DDSNode helpers receive symbolName before the lookup, so that a decorated node
            ' name can match the plain name stored in the palette.
            DDSNode.RemoveSyncfusionCounter(symbolName) 'if existed
            DDSNode.RemoveFreeSymbolNameSuffix(symbolName) 'if existed
            Dim objNode As Node = prvSelectedPalette.Nodes(symbolName)
            If Not (objNode Is Nothing) Then
                Return CType(objNode.Clone(), Node)
            Else
                Return Nothing
            End If
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error: " & excpt.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Maps prvName to a symbol type; for example, prvName "Cameras" gives Camera, and any unlisted
    ''' name, such as "Maps" or Nothing, gives FreeEstablished.
    ''' </summary>
    Public Function GetNodeSelectedSymbolType() As DDSPositionSymbol.SymbolTypes
        Try
            Select Case prvName
                Case DOORS : Return DDSPositionSymbol.SymbolTypes.Door
                Case INPUTS : Return DDSPositionSymbol.SymbolTypes.Input
                Case OUTPUTS : Return DDSPositionSymbol.SymbolTypes.Output
                Case CAMERAS : Return DDSPositionSymbol.SymbolTypes.Camera
                Case CONTROLLERS : Return DDSPositionSymbol.SymbolTypes.Controller
                Case NETWORKS : Return DDSPositionSymbol.SymbolTypes.Network
                Case Else : Return DDSPositionSymbol.SymbolTypes.FreeEstablished
            End Select
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Strips the folder prefix and the four-character extension from a full path; with
    ''' PaletteFolderPath "C:\Pal\" (length 7) and input "C:\Pal\Doors.edp", step one leaves
    ''' "\Doors.edp", step two "\Doors" and step three "Doors".
    ''' </summary>
    Public Function GetShortPaletteName(ByVal inPaletteName As String) As String
        Dim szShortName As String
        Try
            ' Removes one character fewer than the folder length, leaving the trailing separator
            ' that the third Remove then drops; a Nothing folder path or too-short input throws
            ' and the catch returns Nothing.
            szShortName = inPaletteName.Remove(0, PaletteFolderPath.Length - 1)
            szShortName = szShortName.Remove(szShortName.Length - 4, 4)
            szShortName = szShortName.Remove(0, 1)
            Return szShortName
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exact match against arrSystemPalettes; an exception returns the Boolean default False.
    ''' </summary>
    Public Function IsSystemPalette(ByVal inPaletteName As String) As Boolean
        Try
            For Each Palette As String In arrSystemPalettes
                If Palette = inPaletteName Then
                    Return True
                End If
            Next
            Return False
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes: first it gathers every node whose current index in the selected palette
    ''' is at or after nodeIndex into a scratch palette, then it removes each gathered node and
    ''' appends it back to the selected palette.
    ''' </summary>
    Public Sub InsertNodeToPaletteByIndex(ByVal nodeIndex As Integer)
        Try
            Dim objTempSymbolPal As New SymbolPalette 'used to hold the moved nodes
            For Each objNode As Node In prvSelectedPalette.Nodes
                ' IndexOf is evaluated against the selected palette at each step, so the
                ' comparison uses a node's position at the moment it is visited.
                If nodeIndex <= prvSelectedPalette.Nodes.IndexOf(objNode) Then
                    objTempSymbolPal.AppendChild(objNode)
                End If

            Next
            ' Nodes are removed and appended in the order they were gathered, so they end up after
            ' the nodes below nodeIndex.
            For Each objNode As Node In objTempSymbolPal.Nodes
                prvSelectedPalette.RemoveChild(objNode)
                prvSelectedPalette.AppendChild(objNode)
            Next
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Goes through the SelectedPalette property, so with no palette selected the loop throws, the
    ''' catch reports it and the function returns False.
    ''' </summary>
    Public Function IsNodeInPalette(ByVal NodeName As String) As Boolean
        Try
            For Each node As Syncfusion.Windows.Forms.Diagram.Node In Me.SelectedPalette.Nodes
                If node.Name = NodeName Then
                    Return True
                End If
            Next
            Return False
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try

    End Function
#Region "Serialization Operations"
    ''' <summary>
    ''' Returns True only when serialization finishes; with no palette selected it reports a message
    ''' with code "0" and returns False without touching the disk.
    ''' </summary>
    Public Function WriteSelectedPaletteToDisk() As Boolean
        Dim objBinStream As FileStream = Nothing
        Try
            ' Instances built from a name or with no arguments have no folder path yet, so it is
            ' loaded here before the path is built.
            If PaletteFolderPath Is Nothing Then SetPaletteFolderPath()
            ' Set before any work so that both catch blocks below report under this method's name.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If prvSelectedPalette Is Nothing Then
                objComOper.SendErrorToAm5("0", "No Symbol Library is selected!", ddsErrContext)
                Return False
            End If
            ' PaletteFolderPath is joined with no separator, so it must end with one.
            ' PaletteFolderPath is set by the SymbolPalette constructor, or above when still unset.
            Dim PaletteFullPath As String = PaletteFolderPath & prvSelectedPalette.Name & ".edp"

            ' FileMode.Create overwrites an existing file of the same name; for folder "C:\Pal\"
            ' and palette "Doors" the target is "C:\Pal\Doors.edp".
            objBinStream = New FileStream(PaletteFullPath, FileMode.Create, FileAccess.Write)
            Dim objBinFormatter As New BinaryFormatter
            objBinFormatter.Serialize(objBinStream, prvSelectedPalette) 'serialize
            Return True
        Catch excpt As IOException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:Save Palette Failure! - " & excpt.Message, ddsErrContext)
            Return False
        Catch excpt As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:Save Palette Failure! - " & excpt.Message, ddsErrContext)
            Return False
        Finally
            ' Runs on success and on every failure path, so the file handle is released even when
            ' serialization throws partway.
            If Not (objBinStream Is Nothing) Then objBinStream.Close()
            If Not (objBinStream Is Nothing) Then objBinStream.Dispose()
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Shared, so it reports errors through the shared objComOper set by the most recent instance;
    ''' unknown names, including Nothing, return 0.
    ''' </summary>
    Public Shared Function GetPaletteIDByName(ByVal PaletteName As String) As Long
        Try
            Select Case PaletteName
                Case DOORS : Return 3
                Case INPUTS : Return 4
                Case OUTPUTS : Return 5
                Case CONTROLLERS : Return 6
                Case CAMERAS : Return 7
                Case NETWORKS : Return 8
                Case INPUTS_GROUP : Return 9
                Case MAPS : Return 10
                Case ATTACHMENTS : Return 11
                Case Else : Return 0
            End Select

        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Requires a selected palette and then tests prvName rather than the palette's own name;
    ''' AndAlso skips the name test when no palette is set.
    ''' </summary>
    Public Function IsASystemPaletteSelected() As Boolean
        Try
            Return Not (prvSelectedPalette Is Nothing) AndAlso Me.IsSystemPalette(prvName)
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Reads the folder from DDSPublicConstants built with the shared objComOper; on failure
    ''' PaletteFolderPath keeps its previous value.
    ''' </summary>
    Private Sub SetPaletteFolderPath()
        Try
            Dim objPublicConstants As New DDSPublicConstants(objComOper)
            PaletteFolderPath = objPublicConstants.PaletteFolderPath
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Reset to False first so a name outside Doors, Inputs and Outputs clears any earlier True; a
    ''' Nothing prvName matches none and leaves it False.
    ''' </summary>
    Private Sub SetHasOpenCloseNodes()
        Try
            prvHasOpenCloseNodes = False
            For Each Palette As String In arrOpenClosePalettes
                If Palette = prvName Then
                    prvHasOpenCloseNodes = True
                    Exit For
                End If
            Next
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing argument leaves the palette, prvName and the flag unchanged.
    ''' </summary>
    Private Sub SetSelectedPalette(ByVal SelectedPalette As SymbolPalette)
        Try
            If Not (SelectedPalette Is Nothing) Then
                prvSelectedPalette = SelectedPalette
                ' Must come before SetHasOpenCloseNodes, because that method reads prvName, which
                ' this property setter fills.
                Me.Name = prvSelectedPalette.Name
                SetHasOpenCloseNodes()
            End If
        Catch excpt As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpt).ToString, "Fatal Error:" & excpt.Message, ddsErrContext)
        End Try
    End Sub

End Class
