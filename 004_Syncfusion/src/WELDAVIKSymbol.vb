' Holds the in-memory state of one diagram symbol (its selected Syncfusion node, palette, name,
' tag and open/close variant) and reads and writes its rows in the SYMBOL_PROPERTY table through
' DDSDB. On palettes whose HasOpenCloseNodes flag is set, a symbol is kept as a base name plus an
' Open or Close variant. The Name setter strips the _OPEN/_CLOSE suffix and GetFullName adds it
' back, while the database holds one row per variant under the shared base name. The constructor
' and SetSelectedNode fill the state from a node, and LoadFromDB refreshes it from the row keyed
' by Tag. The insert, update and remove methods persist it, with OldName carrying a pending rename
' until a save. Most members catch exceptions and report them through the shared objComOper, which
' the constructor fetches, so at least one instance must be constructed before any shared member
' can report.
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram

Public Class WELDAVIKSymbol

    ''' <summary>
    ''' Numeric symbol type derived from the palette name by GetTypeIDByPaletteName and stored in
    ''' TypeID, which InsertNewSymbolInDB writes and LoadFromDB reads back from Symbol_Type_ID.
    ''' </summary>
    Enum PalettesTypeID
        ErrorPalette = 0
        FreeOnTheFly = 1
        FreeEstablished = 2
        Doors = 3
        Inputs = 4
        Outputs = 5
        Controllers = 6
        Cameras = 7
        Network = 8
    End Enum

    ''' <summary>
    ''' Editing state of the symbol. SetSelectedNode does nothing while the state is
    ''' AnotherSymbolSelected, and it promotes IdleNodeNotSelected to IdleNodeSelected when a node
    ''' arrives.
    ''' </summary>
    Enum SymbolStates
        NoIdea = -2
        NoPalette = -1
        IdleNodeNotSelected = 0
        IdleNodeSelected = 1
        NewOrEdit = 2
        AnotherSymbolSelected = 3
        Preview = 4
    End Enum

    ''' <summary>
    ''' Variant of a symbol. Open, Close and NotRelevant are stored in the database as the letters
    ''' O, C and N by GetShortOpenCloseType. NotYetAssigned means the variant is still unknown, and
    ''' ErrorType is returned by GetFullOpenCloseType for a letter it does not recognise.
    ''' </summary>
    Enum OpenCloseSymbolTypes
        NotYetAssigned = 0
        Close = 1
        Open = 2
        NotRelevant = 3
        ErrorType = 9   ' We do not have Shapes for not Open/Close symbols's second sub-symbol
    End Enum

    ''' <summary>
    ''' These are shared by every instance. Each reporting path overwrites weldavikErrContext with
    ''' the prefix below plus the current method name just before it sends the error, so its value
    ''' only describes the most recent report.
    ''' </summary>
    Public Shared weldavikErrContext As String
    Public Shared messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Tags from 1 up to one less than this value mark system symbols in SetSelectedNode. For
    ''' example, tag 42 is a system symbol, while tags 10000 and 0 are not.
    ''' </summary>
    Public Const FIRST_USER_SYMBOL_TAG_ID As Long = 10000L


    ''' <summary>
    ''' Shared error reporter taken from the main form in the constructor. Every SendErrorToAm5 call
    ''' in the class goes through it, so it is Nothing until the first instance has been built.
    ''' </summary>
    Public Shared objComOper As WELDAVIKComOper

    ''' <summary>
    ''' A value of -1 means no index has been assigned; the IndexOf getter reports any negative
    ''' value.
    ''' </summary>
    Dim prvIndexof As Integer = -1                             ' Shape Name identifier in ShapeCollection    
    Public Const SYMBOL_DEFAULT_NAME = "New Symbol"    ' The default name of new symbol.
    Const NULL_STRING = ""
    Dim objPalette As WELDAVIKPalette
    Dim prvSelectedNode As Syncfusion.Windows.Forms.Diagram.Node = Nothing
    Dim prvState As SymbolStates
    Dim prvPaletteName As String
    Dim prvUpdateDateTime As String
    ''' <summary>
    ''' Copied from the palette's HasOpenCloseNodes. It decides whether names are suffix-stripped,
    ''' whether a symbol is stored as one row or two, and whether rows are keyed by Tag or by Name.
    ''' </summary>
    Dim prvHasMyPaletteOpenCloseNodes As Boolean
    Dim prvOpenCloseType As OpenCloseSymbolTypes
    Dim prvName As String

    ''' <summary>
    ''' True only when the palette is named Doors, Inputs or Outputs and the variant is Open or
    ''' Close. If an exception is caught, the property ends without a Return and so yields False.
    ''' </summary>
    Public ReadOnly Property HasOpenCloseType() As Boolean
        Get
            Try
                If Not objPalette Is Nothing Then
                    If objPalette.Name = "Doors" OrElse objPalette.Name = "Inputs" OrElse objPalette.Name = "Outputs" Then
                        If (OpenCloseType = OpenCloseSymbolTypes.Close) OrElse (OpenCloseType = OpenCloseSymbolTypes.Open) Then
                            Return True
                        End If

                    End If
                End If

                Return False

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter and the setter both report a negative index but still return or store it, so
    ''' callers receive -1 rather than an exception.
    ''' </summary>
    Public Property IndexOf() As Integer
        Get
            Try
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                If prvIndexof < 0 Then
                    objComOper.SendErrorToAm5("0", "Index of out of the range!", weldavikErrContext)
                End If

                Return prvIndexof

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Get
        Set(ByVal value As Integer)
            If (value < 0) Then
                objComOper.SendErrorToAm5("0", "Index of out of the range!", weldavikErrContext)
            End If
            prvIndexof = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the base name with no suffix; use GetFullName for the stored, suffixed
    ''' form.
    ''' </summary>
    Public Property Name() As String
        Get
            Return prvName
        End Get
        Set(ByVal value As String)
            Try
                ' A Nothing value, or a palette without open/close nodes, stores the value
                ' unchanged. ClearSelectedNode relies on this to null the name.
                If Not prvHasMyPaletteOpenCloseNodes OrElse value Is Nothing Then
                    prvName = value   ' Not for Open/Close only palette
                    Exit Property
                End If

                If prvHasMyPaletteOpenCloseNodes Then
                    ' The removal starts at the last underscore and takes the length of the
                    ' suffix, so the suffix is expected at the end of the name. For example,
                    ' "Gate_CLOSE" has its last underscore at index 4 and loses 6 characters,
                    ' leaving "Gate". The Close suffix is tested first.
                    If value.Contains(CLOSE_SUFFIX) Then
                        prvName = value.Remove(value.LastIndexOf("_"), CLOSE_SUFFIX.Length)
                    ElseIf value.Contains(OPEN_SUFFIX) Then
                        prvName = value.Remove(value.LastIndexOf("_"), OPEN_SUFFIX.Length)
                    Else
                        prvName = value
                    End If
                End If

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property

    Public ReadOnly Property IsSystemSymbol() As Boolean
        Get
            Return prvIsSystemSymbol
        End Get
    End Property

    Public ReadOnly Property PaletteName() As String
        Get
            Return prvPaletteName
        End Get
    End Property

    ''' <summary>
    ''' The setter never keeps a variant on a palette without open/close nodes: any assignment there
    ''' stores NotRelevant.
    ''' </summary>
    Public Property OpenCloseType() As OpenCloseSymbolTypes
        Get
            Return prvOpenCloseType
        End Get
        Set(ByVal value As OpenCloseSymbolTypes)
            Try
                If prvHasMyPaletteOpenCloseNodes Then
                    ' A new or edited symbol on an open/close palette cannot stay unassigned, so
                    ' it defaults to Open, which matches the first row that InsertNewSymbolInDB
                    ' writes.
                    If value = OpenCloseSymbolTypes.NotYetAssigned And prvState = SymbolStates.NewOrEdit Then
                        prvOpenCloseType = OpenCloseSymbolTypes.Open
                    Else
                        prvOpenCloseType = value
                    End If
                Else
                    prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant
                End If

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Set
    End Property
    Public Property State() As SymbolStates
        Get
            Return prvState
        End Get
        Set(ByVal value As SymbolStates)
            prvState = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the node last given to SetSelectedNode, or Nothing after ClearSelectedNode or when
    ''' no node has been set.
    ''' </summary>
    Public ReadOnly Property SelectedNode() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Try
                If Not prvSelectedNode Is Nothing Then
                    Return prvSelectedNode
                End If

                Return Nothing
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Set from the tag range in SetSelectedNode, or from the IS_System_Symbol column (1 means
    ''' True) in LoadFromDB. ClearSelectedNode does not reset it.
    ''' </summary>
    Dim prvIsSystemSymbol As Boolean        ' System Predefined Symbol
    ''' <summary>
    ''' Key of the symbol's SYMBOL_PROPERTY row (Symbol_Tag_ID). A value of 0 means no stored
    ''' symbol, and LoadFromDB refuses to load it.
    ''' </summary>
    Public Tag As Long
    Public AnimationGroupID As Long
    Public TypeID As Long


    ''' <summary>
    ''' Suffixes that mark the two variants of an open/close symbol in full names. The Name setter,
    ''' GetFullName and GetSecondBaseSymbolName all rely on them.
    ''' </summary>
    Public Const OPEN_SUFFIX As String = "_OPEN"
    Public Const CLOSE_SUFFIX As String = "_CLOSE"
    ''' <summary>
    ''' These letters match the codes written to Open_Close_Type, but the conversion functions below
    ''' use their own literals rather than these fields.
    ''' </summary>
    Public OPEN_SHAPE As String = "O"
    Public CLOSE_SHAPE As String = "C"
    Public NOT_RELEVANT_SHAPE As String = "N"


    '                         Constructor
    ' ==========================================================
    Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal objPalette As WELDAVIKPalette, ByVal inIndexOf As Integer, ByVal IsNewSymbol As Boolean)
        ' The palette flag is copied before Name is assigned so that the Name setter knows whether
        ' to strip a suffix. prvPaletteName is set before GetTypeIDByPaletteName reads it.
        Try
            ' Builds the shared prefix from the assembly name, its version and this type's name.
            ' Each report then appends the method name to this prefix.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            ' Without a palette the object is left half-built: no palette name, a variant of
            ' NotYetAssigned (0) and a tag of 0.
            If objPalette Is Nothing Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "objPalette is nothing!", weldavikErrContext)
                Exit Sub
            End If
            Me.objPalette = objPalette
            prvIsSystemSymbol = False
            prvPaletteName = objPalette.Name
            prvHasMyPaletteOpenCloseNodes = objPalette.HasOpenCloseNodes
            IndexOf = inIndexOf
            ' New symbols start as Open on open/close palettes and as NotRelevant elsewhere.
            ' Existing symbols start as NotYetAssigned until a node or LoadFromDB supplies the
            ' variant. The backing field is written directly, so the property setter's rules are
            ' skipped here.
            If IsNewSymbol Then
                If prvHasMyPaletteOpenCloseNodes Then
                    prvOpenCloseType = OpenCloseSymbolTypes.Open
                Else
                    prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant
                End If
            Else
                prvOpenCloseType = OpenCloseSymbolTypes.NotYetAssigned
            End If

            If IsNewSymbol Then ' Initial Value of control type
                State = SymbolStates.NewOrEdit
            Else
                State = SymbolStates.IdleNodeSelected
            End If

            ' Relies on prvPaletteName, which is set above. For example, a palette named
            ' "Networks" gives Network (8).
            TypeID = GetTypeIDByPaletteName()
            If Not inSelectedNode Is Nothing Then
                SetSelectedNode(inSelectedNode, inIndexOf, objPalette)
                ' This line needs SetSelectedNode to have accepted the node, which requires
                ' objPalette.SelectedPalette to be set. Otherwise SelectedNode is Nothing here and
                ' the resulting exception is handled by the Catch below.
                Name = SelectedNode.Name
                OldName = Nothing
                ' The node's Tag must convert to Long; it becomes the database key used by
                ' LoadFromDB and RemoveFromDB.
                Tag = CType(SelectedNode.Tag, Long)
            Else
                Tag = 0
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' When no reporter has been obtained yet, the exception is rethrown to the caller
            ' because there is nowhere to report it.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Else
                Throw
            End If
        End Try
    End Sub
    '                         End of Constructor
    ' ===================================================================

    Public Sub SetSelectedNode(ByVal newSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inIndexof As Integer, ByVal objPalette As WELDAVIKPalette, Optional ByVal inOpenCloseType As OpenCloseSymbolTypes = OpenCloseSymbolTypes.NotYetAssigned)
        ' The selection is locked while another symbol is selected, and nothing is changed without
        ' a palette that has a selected palette. A Nothing node clears the selection instead of
        ' being stored. The optional variant only overrides the current one when it is Open, Close
        ' or NotRelevant, so the default NotYetAssigned keeps what is already there.
        Try
            If prvState = SymbolStates.AnotherSymbolSelected Then
                Exit Sub
            End If
            If objPalette Is Nothing OrElse objPalette.SelectedPalette Is Nothing Then
                Exit Sub
            End If
            If newSelectedNode Is Nothing Then
                ClearSelectedNode(objPalette)
                Exit Sub
            End If
            prvSelectedNode = newSelectedNode
            prvHasMyPaletteOpenCloseNodes = objPalette.HasOpenCloseNodes
            Name = prvSelectedNode.Name
            ' Only the not-selected idle state moves to selected; NewOrEdit and the other states
            ' are kept as they are.
            If State = SymbolStates.IdleNodeNotSelected Then
                State = SymbolStates.IdleNodeSelected
            End If

            Tag = CType(newSelectedNode.Tag, Long)
            IndexOf = inIndexof
            ' Refreshed again before the variant is applied; Name above was already set with the
            ' current flag.
            prvHasMyPaletteOpenCloseNodes = objPalette.HasOpenCloseNodes

            If inOpenCloseType = OpenCloseSymbolTypes.Close Or inOpenCloseType = OpenCloseSymbolTypes.Open Or inOpenCloseType = OpenCloseSymbolTypes.NotRelevant Then
                prvOpenCloseType = inOpenCloseType
            End If
            prvPaletteName = objPalette.Name

            prvIsSystemSymbol = IIf(Tag > 0 And Tag < FIRST_USER_SYMBOL_TAG_ID, True, False)  ' Tag values smaller than 10000 are only for System symbols.

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Appends "(#)" when the name ends in a digit, for example "Door1" becomes "Door1(#)" while
    ''' "Door" is unchanged. An empty or Nothing name raises an exception, which is caught and
    ''' reported, and the argument is left unchanged.
    ''' </summary>
    Public Shared Sub AddOurSuffixIfRequired(ByRef inName As String)
        Try
            Dim LastCharPosition As Integer
            LastCharPosition = inName.Length - 1
            If Asc(inName(LastCharPosition)) >= Asc("0") And Asc(inName(LastCharPosition)) <= Asc("9") Then
                inName = inName & "(#)"
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles Open and Close through the OpenCloseType setter, so the setter's palette rule still
    ''' applies. Any other variant is reported and left as it is.
    ''' </summary>
    Public Sub SwitchOpenCloseType()
        Try
            If OpenCloseType = OpenCloseSymbolTypes.Open Then
                OpenCloseType = OpenCloseSymbolTypes.Close
            ElseIf OpenCloseType = OpenCloseSymbolTypes.Close Then
                OpenCloseType = OpenCloseSymbolTypes.Open
            Else
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", weldavikErrContext)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' The first pass answers from memory, for example base name "Gate" with Open gives
    ''' "Gate_OPEN". Only when the variant is unknown and the name is not the default does it reload
    ''' from the database by Tag and decide again. If the variant is still neither Open nor Close,
    ''' it reports the problem and returns Nothing.
    ''' </summary>
    Public Function GetFullName() As String
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            If Not prvHasMyPaletteOpenCloseNodes Then Return Name

            If prvOpenCloseType = OpenCloseSymbolTypes.Open Then
                Return Name & OPEN_SUFFIX
            ElseIf prvOpenCloseType = OpenCloseSymbolTypes.Close Then
                Return Name & CLOSE_SUFFIX
            Else
                If Name = SYMBOL_DEFAULT_NAME Then
                    Return Name ' In case of a newly created symbol
                End If
            End If

            ' The return value is ignored. If the load fails, the fields keep whatever they held
            ' and are checked again below.
            LoadFromDB()

            If Not prvHasMyPaletteOpenCloseNodes Then
                Return Name
            End If

            If prvOpenCloseType = OpenCloseSymbolTypes.Open Then
                Return Name & OPEN_SUFFIX
            ElseIf prvOpenCloseType = OpenCloseSymbolTypes.Close Then
                Return Name & CLOSE_SUFFIX

            Else
                If Name = SYMBOL_DEFAULT_NAME Then
                    Return Name ' In case of a newly created symbol
                End If
                objComOper.SendErrorToAm5("0", "Symbol Type is not open nor close and not even a New Symbol!", weldavikErrContext)
                Return Nothing
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the first row matching Tag and overwrites the name, animation group, update time,
    ''' palette name, type and system flag. The name goes through the setter, so any suffix is
    ''' stripped. An unrecognised Open_Close_Type returns False after those fields have already been
    ''' replaced. If an exception is caught, the function yields False.
    ''' </summary>
    Public Function LoadFromDB() As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Dim dataRecord As System.Data.DataTable
            Dim weldavikDb As New DDSDB

            ' A Tag of 0 means no stored symbol (see the Tag field), so there is nothing to load.
            If Tag = 0 Then
                objComOper.SendErrorToAm5("0", "SymbolTag = 0 cannot be loaded from DB!", weldavikErrContext)
                Return False
            End If

            dataRecord = weldavikDb.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString, 1, True)
            If dataRecord Is Nothing Then
                objComOper.SendErrorToAm5("0", " No symbol record found for SymbolID = " & Tag, weldavikErrContext)
                Return False
            End If

            AnimationGroupID = CType(dataRecord.Rows(0)("Animation_Group_ID"), Long)
            Name = dataRecord.Rows(0)("Name").ToString
            prvUpdateDateTime = dataRecord.Rows(0)("Update_Date_Time").ToString
            prvPaletteName = dataRecord.Rows(0)("Palette_Name").ToString
            TypeID = CType(dataRecord.Rows(0)("Symbol_Type_ID"), Long)
            prvIsSystemSymbol = IIf(CType(dataRecord.Rows(0)("IS_System_Symbol"), Byte) = 1, True, False)
            ' The column holds a single letter; GetFullOpenCloseType maps O, C and N, and anything
            ' else becomes ErrorType.
            prvOpenCloseType = GetFullOpenCloseType(dataRecord.Rows(0)("Open_Close_Type").ToString)
            If prvOpenCloseType = OpenCloseSymbolTypes.ErrorType Then
                objComOper.SendErrorToAm5("0", "OpenClose type database field might be corrupted!", weldavikErrContext)
                Return False
            End If

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Resets the node, the names, the state, the tag, the update time, the variant and the
    ''' animation group to empty values. Assigning Nothing to Long fields gives 0. The palette name
    ''' and the open/close flag are refreshed from the palette, while IndexOf, TypeID and the system
    ''' flag keep their values. A Nothing palette raises an exception here, which is reported, after
    ''' the earlier fields have already been cleared.
    ''' </summary>
    Public Sub ClearSelectedNode(ByVal objPalette As WELDAVIKPalette)
        Try
            prvSelectedNode = Nothing
            Name = Nothing
            OldName = Nothing
            State = SymbolStates.IdleNodeNotSelected
            Tag = Nothing
            prvUpdateDateTime = Nothing
            prvOpenCloseType = OpenCloseSymbolTypes.NotYetAssigned
            AnimationGroupID = Nothing
            prvPaletteName = objPalette.Name
            prvHasMyPaletteOpenCloseNodes = objPalette.HasOpenCloseNodes
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' On open/close palettes one symbol is stored as two rows sharing the same Name. The first row
    ''' is always stored as Open, whatever the current variant; the second is a Close row. Their
    ''' keys come back in the two ByRef arguments.
    ''' </summary>
    Public Function InsertNewSymbolInDB(ByRef FirstInsertedSymbolID As Long, ByRef SecondInsertedSymbolID As Long) As Boolean
        ' The name must be non-empty and IsSymbolNameUnique must return True before anything is
        ' written. On open/close palettes the variant is forced to Open. The first row is then
        ' re-read by Name and must carry O before the Close row, which differs in its letter and
        ' in the argument 2 instead of 1, is written. If an exception is caught, the function
        ' yields False.
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Dim NewDateTime As String
            Dim dataRecord As System.Data.DataTable
            Dim weldavikDB As New DDSDB

            '****************************************************************************
            'NOTE: Multi Tag Symbols treated like multi symbol: N Open Nodes, M Close Nodes
            'NOTE: Assumption: Multi Tag Symbols has same palette, animation, name, shapes...
            '****************************************************************************
            If Name Is Nothing OrElse Name = NULL_STRING Then
                objComOper.SendErrorToAm5("0", "Symbol Name is empty!", weldavikErrContext)
                Return False
            ElseIf Not IsSymbolNameUnique(Name) Then
                objComOper.SendErrorToAm5("0", Name & " already in use, please rename the symbol!", weldavikErrContext)
                Return False
            End If

            NewDateTime = DateString()

            If prvHasMyPaletteOpenCloseNodes Then OpenCloseType = OpenCloseSymbolTypes.Open
            If weldavikDB.InsertNewSymbol(Name, NULL_STRING, AnimationGroupID, GetShortOpenCloseType(OpenCloseType), NewDateTime, prvPaletteName, 1L, TypeID, 1, FirstInsertedSymbolID) Then
                ' Tag is updated only when the first insert succeeds, so a failed insert leaves
                ' the earlier key in place.
                Tag = FirstInsertedSymbolID
            End If

            If prvHasMyPaletteOpenCloseNodes Then
                dataRecord = weldavikDB.GetByKey("SYMBOL_PROPERTY", "Name", "String", Name, 1, True)

                If dataRecord Is Nothing OrElse dataRecord.Rows.Count = 0 Then
                    objComOper.SendErrorToAm5("0", "Trying to Insert the Close Symbol while the first not yet inserted!", weldavikErrContext)
                    Return False
                Else ' we have more than one record, first for the general name and other for the open sub-symbol.
                    If GetFullOpenCloseType(dataRecord.Rows(0)("Open_Close_Type").ToString) <> OpenCloseSymbolTypes.Open Then
                        objComOper.SendErrorToAm5("0", "Wrong first inserted symbol type!", weldavikErrContext)
                        Return False
                    End If
                End If

                ' The Close row is only attempted when the first insert produced a key.
                If FirstInsertedSymbolID > 0 Then
                    NewDateTime = DateString()
                    If Not weldavikDB.InsertNewSymbol(Name, NULL_STRING, AnimationGroupID, GetShortOpenCloseType(OpenCloseSymbolTypes.Close), NewDateTime, prvPaletteName, 1L, TypeID, 2, SecondInsertedSymbolID) Then
                        objComOper.SendErrorToAm5("0", "Second Symbol Insert Failed!", weldavikErrContext)
                        Return False
                    End If
                End If
            End If

            ' Succeeds only when every required key came back non-zero: the first key always, and
            ' the second key on open/close palettes.
            If FirstInsertedSymbolID = 0 Or (prvHasMyPaletteOpenCloseNodes And SecondInsertedSymbolID = 0) Then
                objComOper.SendErrorToAm5("0", "Second Symbol Insert Failed!", weldavikErrContext)
                Return False
            End If
            OldName = Nothing
            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Writes Name and Animation_Group_ID. On open/close palettes the rows are found by name, using
    ''' OldName when a rename is pending so that both variant rows are matched under their stored
    ''' name, for example OldName "Gate" with Name "Barrier". Elsewhere the single row is found by
    ''' Tag. If an exception is caught, the function yields False.
    ''' </summary>
    Public Function UpdateSymbolInDB(ByRef outUpdatedSymbolID As Long) As Boolean
        Try
            Dim weldavikDb As New DDSDB
            Dim ColumnNames As New ArrayList
            Dim ColumnTypes As New ArrayList
            Dim Values As New ArrayList
            Dim Updated As Boolean

            ColumnNames.Add("Name")
            ColumnNames.Add("Animation_Group_ID")
            ColumnTypes.Add("String")
            ColumnTypes.Add("Long")

            Values.Add(Name)
            Values.Add(AnimationGroupID)

            If prvHasMyPaletteOpenCloseNodes Then
                Updated = weldavikDb.UpdateByKey("SYMBOL_PROPERTY", "Name", "String", IIf(OldName Is Nothing, Name, OldName).ToString(), ColumnNames, ColumnTypes, Values, "Name", "String", Name, 2, outUpdatedSymbolID)
            Else
                Updated = weldavikDb.UpdateByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString(), ColumnNames, ColumnTypes, Values, "Name", "String", Name, 1, outUpdatedSymbolID)
            End If
            ' OldName is kept when the update fails, so a retry still finds the stored record.
            If Updated Then OldName = Nothing
            Return Updated

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Removes the row keyed by Tag. On open/close palettes it then removes rows by base Name,
    ''' reaching the other variant's row. In that case the result reflects the second delete, and
    ''' the second delete is attempted only if the first succeeded. OldName is cleared whether or
    ''' not anything was deleted.
    ''' </summary>
    Public Function RemoveFromDB() As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' Delete for table SYMBOL_PROPERTY
            Dim weldavikDb As New DDSDB
            Dim isDeleted As Boolean = False
            If Not prvHasMyPaletteOpenCloseNodes Then
                isDeleted = weldavikDb.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString(), 1, True)
            Else
                If weldavikDb.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString(), 1, True) Then
                    isDeleted = weldavikDb.DeleteByKey("SYMBOL_PROPERTY", "Name", "String", Name, 1, True)
                End If
            End If

            If Not isDeleted Then
                objComOper.SendErrorToAm5("0", "Delete Error: Record not deleted! ", weldavikErrContext)
            End If
            OldName = Nothing
            Return isDeleted

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' True when SYMBOL_POSITION_PROPERTY has at least one row for the given tag string. A Nothing
    ''' table, Nothing rows, zero rows or a caught exception all give False.
    ''' </summary>
    Public Function IsSymbolPositioned(ByVal strTag As String) As Boolean
        Try
            Dim dataRecord As System.Data.DataTable
            Dim weldavikDb As New DDSDB

            dataRecord = weldavikDb.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Tag_ID", "Long", strTag, 1, False)
            Return Not (dataRecord Is Nothing OrElse dataRecord.Rows Is Nothing OrElse dataRecord.Rows.Count <= 0)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The result is True exactly when the name lookup returns a table object, whatever that table
    ''' contains. If an exception is caught, the function yields False.
    ''' </summary>
    Public Function IsSymbolNameUnique(ByVal inName As String) As Boolean
        Try
            Dim weldavikDb As New DDSDB

            Return weldavikDb.GetByKey("SYMBOL_PROPERTY", "Name", "String", inName, 0, True) IsNot Nothing

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Swaps the variant suffix, for example "Gate_CLOSE" becomes "Gate_OPEN" and the reverse. The
    ''' Close suffix is tested first, Replace changes every occurrence, and a name without either
    ''' suffix gives Nothing. A Nothing argument raises NullReferenceException, which is the only
    ''' exception caught here and is reported.
    ''' </summary>
    Public Function GetSecondBaseSymbolName(ByVal FirstSymbolBaseName As String) As String
        Try

            If FirstSymbolBaseName.Contains(CLOSE_SUFFIX) Then
                Return FirstSymbolBaseName.Replace(CLOSE_SUFFIX, OPEN_SUFFIX)
            ElseIf FirstSymbolBaseName.Contains(OPEN_SUFFIX) Then
                Return FirstSymbolBaseName.Replace(OPEN_SUFFIX, CLOSE_SUFFIX)
            Else
                Return Nothing
            End If

        Catch ex As NullReferenceException
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps fixed palette names to PalettesTypeID values. "NOTHING" and the empty string give
    ''' FreeOnTheFly, and VB string comparison also sends a Nothing name to that case. Any other
    ''' name, including a misspelt one, gives FreeEstablished.
    ''' </summary>
    Private Function GetTypeIDByPaletteName() As Long
        Try
            Select Case prvPaletteName
                Case "Doors"
                    Return PalettesTypeID.Doors
                Case "Inputs"
                    Return PalettesTypeID.Inputs
                Case "Outputs"
                    Return PalettesTypeID.Outputs
                Case "Controllers"
                    Return PalettesTypeID.Controllers
                Case "Cameras"
                    Return PalettesTypeID.Cameras
                Case "Networks"
                    Return PalettesTypeID.Network
                Case "NOTHING", ""
                    Return PalettesTypeID.FreeOnTheFly
                Case Else
                    Return PalettesTypeID.FreeEstablished
            End Select

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Builds a date-time literal in the form the configured database expects: Access (DBType 1)
    ''' gets #MM/dd/yyyy HH:mm:ss#, and SQL Server (DBType 2) gets a quoted string in the format
    ''' from the ini settings. Any other DBType gives the empty string.
    ''' </summary>
    Private Function DateString() As String
        Try
            Dim weldavikIni As New DotNetTools.Ini
            If weldavikIni.DBType = 1 Then 'olAccess
                Return "#" & Format(Date.Now, "MM\/dd\/yyyy HH:mm:ss") & "#"
            ElseIf weldavikIni.DBType = 2 Then 'olSqlServer
                Return "'" & Format(System.DateTime.Now, weldavikIni.SQLServerDateFormatNet) & "'"
            End If

            Return NULL_STRING

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inverse of GetShortOpenCloseType for O, C and N. Any other text, including an empty column
    ''' value, is reported and returned as ErrorType, which LoadFromDB checks for.
    ''' </summary>
    Private Function GetFullOpenCloseType(ByVal ShortType As String) As OpenCloseSymbolTypes
        Try
            Select Case ShortType
                Case "O"
                    Return OpenCloseSymbolTypes.Open
                Case "C"
                    Return OpenCloseSymbolTypes.Close
                Case "N"
                    Return OpenCloseSymbolTypes.NotRelevant
                Case Else
                    weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Wrong Symbol OpenClose Type!", weldavikErrContext)
                    Return OpenCloseSymbolTypes.ErrorType
            End Select

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Encodes the variant as the letter stored in Open_Close_Type. NotYetAssigned and ErrorType
    ''' have no letter, so they are reported and give the empty string.
    ''' </summary>
    Private Function GetShortOpenCloseType(ByVal LongType As OpenCloseSymbolTypes) As String
        Try
            Select Case LongType
                Case OpenCloseSymbolTypes.Open
                    Return "O"
                Case OpenCloseSymbolTypes.Close
                    Return "C"
                Case OpenCloseSymbolTypes.NotRelevant
                    Return "N"
                Case Else
                    weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Wrong Symbol OpenClose Type!", weldavikErrContext)
                    Return ""
            End Select

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' The stored name before an unsaved rename. UpdateSymbolInDB uses it as the lookup key on
    ''' open/close palettes, and it is cleared by the constructor, ClearSelectedNode, a successful
    ''' insert or update, and any remove.
    ''' </summary>
    Public OldName As String

End Class
