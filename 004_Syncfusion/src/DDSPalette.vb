' Wraps one diagram symbol palette, or only a palette category name, and answers questions about
' it: which built-in category it belongs to, whether its nodes have open/close states, its numeric
' category ID, and where it is stored on disk. The constructor that takes a live SymbolPalette
' copies the palette's name; the other takes a bare name. Both first pick up the shared
' error-reporting object from the main form and resolve the palette folder, and the stored name
' then drives every category check. Saving shows a dialog, may rename the palette, and
' binary-serializes it into the folder as name plus the edp extension. Most members catch their
' own exceptions and report them through the shared object, so callers get a default result
' (False, 0 or Nothing) instead of an exception.
Option Strict On
Option Explicit On

Imports System.IO

Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls

Public Class DDSPalette

    Public Const DOOR_NUMOF_BUILTIN_SYMBOLS As Integer = 12
    Public Const INPUT_NUMOF_BUILTIN_SYMBOLS As Integer = 2
    Public Const OUTPUT_NUMOF_BUILTIN_SYMBOLS As Integer = 4
    Public Const CONTROLLER_NUMOF_BUILTIN_SYMBOLS As Integer = 4
    Public Const CAMERA_NUMOF_BUILTIN_SYMBOLS As Integer = 1
    Public Const NETWOEK_NUMOF_BUILTIN_SYMBOLS As Integer = 1


    ''' <summary>
    ''' File extension appended after a dot when a palette is written to disk, so a palette named
    ''' Doors is stored as Doors.edp.
    ''' </summary>
    Public Const EDP As String = "edp"
    ''' <summary>
    ''' Category names; prvName is compared against these by plain string equality in the membership
    ''' arrays below and in GetPaletteIDByName.
    ''' </summary>
    Public Const DOORS As String = "Doors"
    Public Const INPUTS As String = "Inputs"
    Public Const OUTPUTS As String = "Outputs"
    Public Const CONTROLLERS As String = "Controllers"
    Public Const CAMERAS As String = "Cameras"
    Public Const NETWORK As String = "Networks"
    Public Const INPUTS_GROUP As String = "InputsGroup"
    Public Const MAPS As String = "Maps"
    Public Const ATTACHMENTS As String = "Attachments"
    Public Const BASIC_SHAPES As String = "BasicShapes"
    Public Const FLOOR_PLAN_SHAPES2 As String = "FloorPlan Shapes"
    Public Const FLOOR_PLAN_SHAPES As String = "FloorPlanShapes"
    Public Const MISC As String = "Miscellaneous"
    ''' <summary>
    ''' Palettes whose names appear here get HasOpenCloseNodes = True; the array is public, so
    ''' changing its contents changes later SetHasOpenCloseNodes results on this instance.
    ''' </summary>
    Public arrOpenClosePalettes() As String = {DOORS, INPUTS, OUTPUTS}
    ''' <summary>
    ''' Membership decides IsSystemPalette, and through IsASystemPaletteSelected whether
    ''' SaveSelectedPalette keeps the palette's name instead of taking the one typed in the dialog.
    ''' </summary>
    Private arrSystemPalettes() As String = {DOORS, INPUTS, OUTPUTS, CAMERAS, ATTACHMENTS, MISC}
    Private arrAnimatablePalettes() As String = {DOORS, INPUTS, OUTPUTS}
    ''' <summary>
    ''' Category name used by every membership and ID lookup; set by the Name setter, by the string
    ''' constructor, or copied from the palette in SetSelectedPalette.
    ''' </summary>
    Private prvName As String   'might go with property name
    ''' <summary>
    ''' Stays Nothing when built from a name only; methods that walk its Nodes then fail and report
    ''' through their catch blocks.
    ''' </summary>
    Private prvSelectedPalette As SymbolPalette = Nothing
    Private prvHasOpenCloseNodes As Boolean = False
    Private PaletteFolderPath As String
    ''' <summary>
    ''' Shared, not per instance: reporting code overwrites it with the prefix plus a method name
    ''' before calling the error sink.
    ''' </summary>
    Public Shared ddsErrContext As String
    ''' <summary>
    ''' Prefix made of assembly name, version and class name, rebuilt by each constructor.
    ''' </summary>
    Public Shared messageDDSErrContext As String
    ''' <summary>
    ''' Shared error sink taken from the main form; the constructors assign it before anything else
    ''' uses it, and most catch blocks call it without a null check.
    ''' </summary>
    Public Shared objComOper As DDSComOper
    Public IsFreePaletteNotSaved As Boolean

    ''' <summary>
    ''' Builds from a live palette: its name is copied, so Name, the category checks and the
    ''' open/close flag all follow the palette's own name. If SelectedPalette is Nothing, nothing is
    ''' selected and prvName stays Nothing.
    ''' </summary>
    Public Sub New(ByVal SelectedPalette As SymbolPalette)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                                   My.Application.Info.Version.ToString & "_" & _
                                   Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            ' Must come after objComOper is assigned, because SetPaletteFolderPath passes the
            ' shared object to DDSPublicConstants.
            Me.SetPaletteFolderPath()
            Me.SetSelectedPalette(SelectedPalette)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Only the constructors guard against a missing error sink, since a failure here can
            ' happen before objComOper is set.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds from a category name only; no palette is selected, so SelectedPalette and the Name
    ''' getter return Nothing until a palette is assigned, while the category checks already work on
    ''' the given name.
    ''' </summary>
    Public Sub New(ByVal inPaletteName As String)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                                   My.Application.Info.Version.ToString & "_" & _
                                   Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            Me.SetPaletteFolderPath()
            prvName = inPaletteName
            Me.SetHasOpenCloseNodes()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reading and writing differ: reading returns the selected palette's name (Nothing when none
    ''' is selected), while writing only changes prvName, which drives the category checks, and
    ''' leaves the palette itself unrenamed.
    ''' </summary>
    Public Property Name() As String
        Get
            Try
                If (Not prvSelectedPalette Is Nothing) Then
                    Return prvSelectedPalette.Name
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get
        Set(ByVal value As String)
            prvName = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns Nothing when nothing is selected; the setter goes through
    ''' SetSelectedPalette, so assigning Nothing is ignored and the previous palette stays selected.
    ''' </summary>
    Public Property SelectedPalette() As SymbolPalette
        Get
            Try
                If (Not prvSelectedPalette Is Nothing) Then
                    Return prvSelectedPalette
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get
        Set(ByVal Value As SymbolPalette)
            Try
                Me.SetSelectedPalette(Value)
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Fixed when the name is set through a constructor or SetSelectedPalette; a later write to
    ''' Name does not recompute it.
    ''' </summary>
    Public ReadOnly Property HasOpenCloseNodes() As Boolean
        Get
            Return prvHasOpenCloseNodes
        End Get
    End Property

    ''' <summary>
    ''' Applies one visual style to the palette views in a group bar and to one extra palette view.
    ''' With LastPaletteOnly, only the item at index Count - 1 is styled; for example, with 5 items
    ''' only index 4 is styled. Items whose client is not a PaletteGroupView are skipped. ByRef only
    ''' passes the collection reference, and the items are changed in place.
    ''' </summary>
    Public Shared Sub SetSymbolPropertyOnPalette(ByRef GroupBarItems1 As Syncfusion.Windows.Forms.Tools.GroupBar.GroupBarItemCollection, ByVal PaletteGroupView1 As PaletteGroupView, Optional ByVal LastPaletteOnly As Boolean = False, Optional ByVal IsPaletteEmpty As Boolean = False)
        Try
            Dim GroupBarItem As Syncfusion.Windows.Forms.Tools.GroupBarItem
            Dim PaletteGroupVw As PaletteGroupView

            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' set the properties for the GroupBarItems
            For Each GroupBarItem In GroupBarItems1

                ' IndexOf is evaluated only when LastPaletteOnly is True, and then once per item,
                ' scanning the collection each time.
                If (LastPaletteOnly = False) OrElse (GroupBarItems1.IndexOf(GroupBarItem) = GroupBarItems1.Count - 1) Then

                    If TypeOf (GroupBarItem.Client) Is PaletteGroupView Then

                        PaletteGroupVw = CType(GroupBarItem.Client, PaletteGroupView)
                        PaletteGroupVw.FlowView = True
                        PaletteGroupVw.ShowFlowViewItemText = True
                        PaletteGroupVw.FlatLook = True

                        ' Light blue highlight for the selected item and a paler one while an item
                        ' is being selected.
                        PaletteGroupVw.SelectedItemColor = Color.FromArgb(193, 216, 241)
                        PaletteGroupVw.SelectingItemColor = Color.FromArgb(227, 239, 255)

                        PaletteGroupVw.FlowViewItemTextLength = 60
                    End If
                End If

            Next

            ' The second view is optional; Nothing leaves it untouched.
            If PaletteGroupView1 IsNot Nothing Then

                With PaletteGroupView1
                    .ImageSpacing = 0
                    .TextSpacing = 0
                    .Font = New Font("Arial", 9.0!)
                    .SmallImageView = False
                    .ShowToolTips = True

                End With

            End If

        Catch ex As Exception
            ' ddsErrContext was set at the top, so the report names this method.
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:Save Palette Failure!_" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Linear scan of the bar's palettes by exact name; returns the first match, or Nothing when
    ''' none matches or the scan fails.
    ''' </summary>
    Public Function GetPaletteByName(ByVal PaletteName As String, ByRef inPaletteGroupBar As Controls.PaletteGroupBar) As SymbolPalette
        Try
            For PaletteIndex As Integer = 0 To inPaletteGroupBar.PaletteCount - 1
                If (inPaletteGroupBar.GetPalette(PaletteIndex).Name = PaletteName) Then
                    Return inPaletteGroupBar.GetPalette(PaletteIndex)
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                 "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Finds the first node in the selected palette whose name contains symbolName after a trailing
    ''' digit is trimmed. Example: Door3 becomes Door; Door12 ends with 2, loses one character and
    ''' becomes Door1. A name ending in 20 matches none of the suffixes and is searched unchanged.
    ''' </summary>
    Public Function GetSymbolByName(ByVal symbolName As String) As Node
        Dim myNode As Node = Nothing
        Try
            myNode = Nothing
            ' Only one character is removed whichever suffix matched, so a two-digit ending keeps
            ' its first digit.
            If symbolName.EndsWith("1") OrElse _
               symbolName.EndsWith("2") OrElse _
               symbolName.EndsWith("3") OrElse _
               symbolName.EndsWith("4") OrElse _
               symbolName.EndsWith("5") OrElse _
               symbolName.EndsWith("6") OrElse _
               symbolName.EndsWith("7") OrElse _
               symbolName.EndsWith("8") OrElse _
               symbolName.EndsWith("9") OrElse _
               symbolName.EndsWith("10") OrElse _
               symbolName.EndsWith("11") OrElse _
               symbolName.EndsWith("12") OrElse _
               symbolName.EndsWith("13") OrElse _
               symbolName.EndsWith("14") OrElse _
               symbolName.EndsWith("15") OrElse _
               symbolName.EndsWith("16") OrElse _
               symbolName.EndsWith("17") OrElse _
               symbolName.EndsWith("18") OrElse _
               symbolName.EndsWith("19") Then

                symbolName = symbolName.Remove(symbolName.Length - 1)    'remove the last index of the name
            End If

            For Each GetNode As Node In prvSelectedPalette.Nodes
                ' Contains, not equality: the first node whose name includes the trimmed text
                ' wins, so node order decides between candidates; for example, Door matches both
                ' Door and DoorLeft.
                If GetNode.Name.Contains(symbolName) Then
                    myNode = GetNode
                    Exit For
                End If
            Next

            Return myNode
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                  "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Turns a full palette file path into the bare palette name, assuming inPaletteName starts
    ''' with PaletteFolderPath and ends with a four-character extension such as .edp. Example: with
    ''' a folder of length 10 and a path of folder + Doors.edp (length 19), removing 9 characters
    ''' leaves the folder's last character plus Doors.edp. Dropping the last 4 leaves that character
    ''' plus Doors, and dropping the first leaves Doors.
    ''' </summary>
    Public Function GetShortPaletteName(ByVal inPaletteName As String) As String
        Try
            Dim StartIndex As Integer
            Dim LastIndex As Integer
            Dim shortName As String
            StartIndex = PaletteFolderPath.Length() - 1
            shortName = inPaletteName.Remove(0, StartIndex)
            LastIndex = shortName.Length - 4
            shortName = shortName.Remove(LastIndex, 4)
            shortName = shortName.Remove(0, 1)
            Return shortName
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Exact match against arrSystemPalettes; an unlisted name, including Nothing, gives False.
    ''' </summary>
    Public Function IsSystemPalette(ByVal inPaletteName As String) As Boolean
        Dim Site As String
        Try
            For Each Site In arrSystemPalettes
                If (Site = inPaletteName) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Checks the stored category name, which can differ from the selected palette's current name
    ''' if Name was written separately.
    ''' </summary>
    Public Function IsSystemPalette() As Boolean
        Try
            Return IsSystemPalette(prvName)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same exact-match check against arrAnimatablePalettes, which lists the same three categories
    ''' as arrOpenClosePalettes.
    ''' </summary>
    Public Function IsAnimatablePalette() As Boolean
        Dim Site As String
        Try
            For Each Site In arrAnimatablePalettes
                If (Site = prvName) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Asks for confirmation through SavePaletteDialog, then writes to disk. Returns False when
    ''' nothing is selected or the dialog is not closed with OK. A user palette takes the name typed
    ''' in the dialog, which also becomes its file name; a system palette keeps its name, so its
    ''' existing file is overwritten.
    ''' </summary>
    Public Function SaveSelectedPalette() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            If (SelectedPalette Is Nothing) Then
                objComOper.SendErrorToAm5("0", "No Library selected to be saved!", ddsErrContext)
                Return False
            End If

            Using savedPaletteDlg As New DialogUtility2.SavePaletteDialog(SelectedPalette)
                If (savedPaletteDlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK) Then
                    Return False
                End If
                ' prvName is not updated here, so category checks keep using the name the palette
                ' had when it was selected.
                If Not IsASystemPaletteSelected() Then prvSelectedPalette.Name = savedPaletteDlg.txtPaletteName.Text
            End Using

            Return WriteSelectedPaletteToDisk()
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Takes every node from nodeIndex onward, removes it and appends it again at the end, in the
    ''' order collected. Collecting into a scratch SymbolPalette first means the removals happen
    ''' after the loop over prvSelectedPalette.Nodes has finished. Example: with nodeIndex 2, nodes
    ''' at indices 2, 3 and onward are collected; a nodeIndex of 0 or below selects every node.
    ''' </summary>
    Public Sub InsertNodeToPaletteByIndex(ByVal nodeIndex As Integer)
        Try
            Dim selectedNodes As New SymbolPalette
            For Each node As Node In prvSelectedPalette.Nodes
                ' IndexOf is recomputed for each node, so each test scans the node list again.
                If (nodeIndex <= prvSelectedPalette.Nodes.IndexOf(node)) Then
                    selectedNodes.AppendChild(node)
                End If
            Next
            For Each NodeRemovedFromPalette As Node In selectedNodes.Nodes
                prvSelectedPalette.RemoveChild(NodeRemovedFromPalette)
                prvSelectedPalette.AppendChild(NodeRemovedFromPalette)
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Uses exact name equality, unlike the substring match in GetSymbolByName. With no palette
    ''' selected, the loop throws, the error is reported and the result is False.
    ''' </summary>
    Public Function IsNodeInPalette(ByVal NodeName As String) As Boolean
        Try
            For Each exsitNode As Node In Me.SelectedPalette.Nodes
                If (exsitNode.Name = NodeName) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Binary-serializes the whole selected palette into the palette folder as name.edp, replacing
    ''' any file of that name. Returns True on success and False when nothing is selected or writing
    ''' fails; in every case the Finally block closes the stream if it was opened.
    ''' </summary>
    Public Function WriteSelectedPaletteToDisk() As Boolean
        Dim paletteFilestream As FileStream = Nothing
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim paletteBinaryFormater As BinaryFormatter
            Dim paletteFullPath As String

            If (prvSelectedPalette Is Nothing) Then
                objComOper.SendErrorToAm5("0", "No Symbol Library is selected!", ddsErrContext)
                Return False
            End If

            ' Plain concatenation with no separator added, so PaletteFolderPath must already end
            ' with one; a palette named Doors becomes folder + Doors.edp.
            paletteFullPath = PaletteFolderPath & prvSelectedPalette.Name & "." & EDP

            ' FileMode.Create truncates an existing file before writing.
            paletteFilestream = New FileStream(paletteFullPath, FileMode.Create, FileAccess.Write)
            paletteBinaryFormater = New BinaryFormatter

            paletteBinaryFormater.Serialize(paletteFilestream, prvSelectedPalette)

            Return True
        Catch ioExp As IO.IOException
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ioExp).ToString, _
                                      "Fatal Error:Save Palette Failure!_" & ioExp.Message, ddsErrContext)
            Return False
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:Save Palette Failure!_" & ex.Message, ddsErrContext)
            Return False
        Finally
            Try
                If (paletteFilestream IsNot Nothing) Then
                    paletteFilestream.Close()
                    CType(paletteFilestream, IDisposable).Dispose()
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                           "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Maps a category name to a fixed numeric ID: Doors 3, Inputs 4, Outputs 5, Controllers 6,
    ''' Cameras 7, Networks 8. Any other name, including Nothing, gives 0.
    ''' </summary>
    Public Function GetPaletteIDByName(PaletteName As String) As Long
        Try
            Select Case PaletteName
                Case DOORS
                    Return 3
                Case INPUTS
                    Return 4
                Case OUTPUTS
                    Return 5
                Case CONTROLLERS
                    Return 6
                Case CAMERAS
                    Return 7
                Case NETWORK
                    Return 8
                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same mapping, applied to the stored category name prvName.
    ''' </summary>
    Public Function GetPaletteIDByName() As Long
        Try
            Return GetPaletteIDByName(prvName)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' True only when a palette object is selected and the stored name is a system category, so a
    ''' name-only instance gives False until a palette is assigned.
    ''' </summary>
    Public Function IsASystemPaletteSelected() As Boolean
        Try
            Return ((Not prvSelectedPalette Is Nothing) AndAlso (Me.IsSystemPalette(prvName)))
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Reads the folder from DDSPublicConstants, which is constructed with the shared objComOper.
    ''' Both constructors call this before any path is built, and GetShortPaletteName and
    ''' WriteSelectedPaletteToDisk depend on the result.
    ''' </summary>
    Private Sub SetPaletteFolderPath()
        Try
            Dim ddsPath As New DDSPublicConstants(objComOper)
            PaletteFolderPath = ddsPath.PaletteFolderPath
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the flag to False first, so a name outside arrOpenClosePalettes clears an earlier
    ''' True.
    ''' </summary>
    Private Sub SetHasOpenCloseNodes()
        Try
            Dim Site As String
            prvHasOpenCloseNodes = False    'set default
            For Each Site In arrOpenClosePalettes
                If (Site = prvName) Then
                    prvHasOpenCloseNodes = True
                    Return
                End If
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Ignores Nothing and keeps the current palette. Order matters: Name copies the palette name
    ''' into prvName before SetHasOpenCloseNodes, which reads prvName.
    ''' </summary>
    Private Sub SetSelectedPalette(ByVal SelectedPalette As SymbolPalette)
        Try
            If (Not SelectedPalette Is Nothing) Then
                prvSelectedPalette = SelectedPalette
                Me.Name = prvSelectedPalette.Name
                Me.SetHasOpenCloseNodes()
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
End Class
