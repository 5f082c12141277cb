' Models one diagram symbol and keeps it in step with the SYMBOL_PROPERTY and
' SYMBOL_POSITION_PROPERTY tables through DDSDB. An instance is built from a Syncfusion diagram
' Node and a palette name, and it derives a numeric type ID and a state. It can then load, insert,
' update or delete its row, keyed by the Tag (Symbol_Tag_ID) or by Name. Shared helpers strip name
' suffixes ("(#n)", trailing digits, "_OPEN"/"_CLOSE") so that variants of one symbol resolve to
' the same base name, and they convert between the one-letter open/close signs stored in the
' database and the enum. Every method catches its own exceptions and reports them through the
' shared objComOper, building the context string from the shared messageDDSErrContext.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSSymbol
    ''' <summary>
    ''' Empty string used as the "no value" result of GetShortOpenCloseType and as the blank second
    ''' argument of DDSDB.InsertNewSymbol.
    ''' </summary>
    Friend Const NULL_STRING As String = ""
    ''' <summary>
    ''' Database Symbol_Type_ID values, 1 to 10. They line up with SymbolTypes: ErrorType is -1 and
    ''' the members after it count up from 0, so FreeOnTheFly = 1 through Map = 10.
    ''' </summary>
    Public Const FREE_ON_THE_FLY_SYMBOL_TYPE_ID As Long = 1
    Public Const FREE_ESTABLISHED_SYMBOL_TYPE_ID As Long = 2
    Public Const DOORS_SYMBOL_TYPE_ID As Long = 3
    Public Const INPUTS_SYMBOL_TYPE_ID As Long = 4
    Public Const OUTPUTS_SYMBOL_TYPE_ID As Long = 5
    Public Const CONTROLLERS_SYMBOL_TYPE_ID As Long = 6
    Public Const CAMERAS_SYMBOL_TYPE_ID As Long = 7
    Public Const NETWORK_SYMBOL_TYPE_ID As Long = 8
    Public Const INPUT_GROUPS_SYMBOL_TYPE_ID As Long = 9
    Public Const MAPS_SYMBOL_TYPE_ID As Long = 10
    ''' <summary>
    ''' These hold the same letters as the DB_*_SIGN constants, but they are instance fields rather
    ''' than constants, so each symbol carries its own copy and callers can reassign them.
    ''' </summary>
    Public OPEN_SHAPE As String = "O"
    Public CLOSE_SHAPE As String = "C"
    Public NOT_RELEVANT_SHAPE As String = "N"
    'Symbol name Suffixes w/o ChrW(32)
    Public Const OPEN_SUFFIX As String = "_OPEN"
    Public Const CLOSE_SUFFIX As String = "_CLOSE"
    ''' <summary>
    ''' One-letter signs stored in the Open_Close_Type column. GetShortOpenCloseType and
    ''' ConvertToLongOpenCloseTypeName translate between these and OpenCloseSymbolTypes.
    ''' </summary>
    Public Const DB_NORMAL_SYMBOL_SIGN As String = "N"
    Public Const DB_OPEN_SYMBOL_SIGN As String = "O"
    Public Const DB_CLOSE_SYMBOL_SIGN As String = "C"
    Private Const CLASS_NAME As String = "DDSSymbol"
    ''' <summary>
    ''' Shared across all instances and shared methods. Each catch block overwrites it with the
    ''' failing method's name before reporting, so it only reflects the most recent error.
    ''' </summary>
    Public Shared ddsErrContext As String
    ''' <summary>
    ''' Shared error reporter, copied from frmMain by the constructor. Several shared methods fetch
    ''' it themselves when it is still Nothing, because they can run before any DDSSymbol exists.
    ''' </summary>
    Public Shared objComOper As DDSComOper
    ''' <summary>
    ''' Prefix for error contexts, rebuilt by every constructor. It stays Nothing until the first
    ''' instance is built, and VB concatenation treats that as an empty string.
    ''' </summary>
    Public Shared messageDDSErrContext As String

    'Open/Close Symbol Types
    Public Enum OpenCloseSymbolTypes
        ''' <summary>
        ''' Underlying values: NotYetAssigned 0, Close 1, Open 2, NotRelevant 3, and ErrorType 9. A
        ''' fresh field therefore starts as NotYetAssigned.
        ''' </summary>
        NotYetAssigned
        Close
        Open
        NotRelevant
        ErrorType = 9
    End Enum

    ''' <summary>
    ''' Values run from NoPalette -1 up to AnotherSymbolSelected 3, so an unset prvState is
    ''' IdleNodeNotSelected (0). The SelectedNode setter does nothing while the state is
    ''' AnotherSymbolSelected.
    ''' </summary>
    Public Enum SymbolStates
        NoPalette = -1
        IdleNodeNotSelected
        IdleNodeSelected
        NewOrEdit
        AnotherSymbolSelected
    End Enum

    Public Enum SymbolTypes
        ErrorType = -1
        NotYetKnown
        FreeOnTheFly
        FreeEstablished
        Door
        Input
        Output
        Controller
        Camera
        Network
        InputsGroup
        Map
    End Enum

    ''' <summary>
    ''' Written directly by the constructor path, by the SelectedNode setter and through the
    ''' OpenCloseType property. GetTagByName and InsertNewSymbolInDB read it to pick the matching
    ''' database row or sign.
    ''' </summary>
    Protected prvOpenCloseType As OpenCloseSymbolTypes
    Protected prvSelectedNode As Syncfusion.Windows.Forms.Diagram.Node = Nothing
    Protected prvState As SymbolStates
    Protected prvPaletteName As String
    Protected prvUpdateDateTime As String
    Protected prvName As String
    ''' <summary>
    ''' -1 until the constructor assigns inIndexOf.
    ''' </summary>
    Protected prvIndexof As Integer = -1

    ''' <summary>
    ''' Symbol_Tag_ID of this symbol's SYMBOL_PROPERTY row. 0 means no row is known: LoadFromDB
    ''' refuses it, and GetTagByName returns it on failure.
    ''' </summary>
    Public Tag As Long
    Public AnimationGroupID As Long
    Public AnimationGroupName As String
    Public TypeID As Long
    ''' <summary>
    ''' When set, UpdateSymbolInDB searches for the row by this name instead of Name, so a rename
    ''' can find the old record. It is cleared after a successful insert, update or delete attempt
    ''' and by SetSelectedNode.
    ''' </summary>
    Public OldName As String

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
                    ByVal inPaletteName As String, _
                    ByVal inIndexOf As Integer, _
                   ByVal IsNewSymbol As Boolean, _
                   ByVal inSymbolTag As Long, _
                   ByVal inName As String)
        ' The steps below depend on one another: TypeID is derived from prvPaletteName, and the
        ' node is assigned only after the state allows the SelectedNode setter to run.
        Try
            ' Me.ToString gives the runtime type name unless a subclass overrides it, so errors
            ' from derived symbols carry their own class in the context.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Copied before anything else can fail, so the catch block below and later methods
            ' have a reporter to use.
            objComOper = frmMain.objComOper

            'IMPORTANT: DO NOT CHANGE THE ORDER BELOW !!!
            Me.PaletteName = inPaletteName
            ' Setting PaletteName also constructs a DDSPalette for that name. A Nothing palette
            ' name leaves prvPaletteName Nothing, which later yields
            ' FREE_ON_THE_FLY_SYMBOL_TYPE_ID.
            Me.IndexOf = inIndexOf

            ' This call is overridable, so a derived class can choose its own open/close type
            ' here, before the node is attached. The base version stores NotRelevant.
            Call Me.SetOpenCloseTypeforNew()

            'Status should be before node and name properties
            Me.SetState(IsNewSymbol)

            ' GetTypeIDByPaletteName reads prvPaletteName, so this line must follow the
            ' PaletteName assignment above. Otherwise every symbol would resolve to
            ' FREE_ON_THE_FLY_SYMBOL_TYPE_ID.
            Me.TypeID = Me.GetTypeIDByPaletteName()

            ' SetState has already produced NewOrEdit or IdleNodeSelected, never
            ' AnotherSymbolSelected, so the SelectedNode setter reached from here does not exit
            ' early. That setter fills Name and Tag, and then inSymbolTag overwrites the Tag.
            Me.SetSelectedNode(inSelectedNode, inSymbolTag)
            ' A supplied name replaces the node's name. Nothing keeps the name taken from the
            ' node.
            If (inName IsNot Nothing) Then
                prvName = inName
            End If

        Catch ex As Exception
            ' Only this catch checks objComOper for Nothing, because frmMain may not have supplied
            ' one yet. Fields set after the failing step keep their defaults.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    Public Overridable Property IndexOf() As Integer
        Get
            Return prvIndexof
        End Get
        Set(ByVal value As Integer)
            prvIndexof = value
        End Set
    End Property

    Public Overridable Property Name() As String
        Get
            Return prvName
        End Get
        Set(ByVal value As String)
            prvName = value
        End Set
    End Property

    Public Overridable Property OpenCloseType() As OpenCloseSymbolTypes
        Get
            Return Me.prvOpenCloseType
        End Get
        Set(ByVal value As OpenCloseSymbolTypes)
            ' Whatever value is assigned, the field stores NotRelevant. This includes the result
            ' of GetFullOpenCloseType written by SetAttributesFromDBRow.
            Me.prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant
        End Set
    End Property

    Public Overridable Property SelectedNode() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Try
                ' Both branches return the field's value, so the getter just returns the stored
                ' node, or Nothing when none is attached.
                If Not (Me.prvSelectedNode Is Nothing) Then
                    Return prvSelectedNode
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

                Return Nothing
            End Try
        End Get
        Set(ByVal value As Syncfusion.Windows.Forms.Diagram.Node)
            Try
                ' While another symbol is selected, an assignment is ignored entirely, including
                ' assigning Nothing through ClearSelectedNode.
                If (Me.prvState = SymbolStates.AnotherSymbolSelected) Then
                    Exit Property
                End If

                ' Nothing detaches the node and resets the symbol to an empty idle state. The Long
                ' fields Tag and AnimationGroupID become 0 when assigned Nothing.
                If (value Is Nothing) Then
                    prvSelectedNode = Nothing

                    Name = Nothing
                    OldName = Nothing
                    State = SymbolStates.IdleNodeNotSelected

                    Tag = Nothing
                    prvUpdateDateTime = Nothing

                    ' Detaching returns the type to NotYetAssigned, which GetTagByName rejects
                    ' until a type is set again.
                    prvOpenCloseType = OpenCloseSymbolTypes.NotYetAssigned
                    AnimationGroupID = Nothing
                Else
                    prvSelectedNode = value
                    Name = value.Name
                    ' Attaching a node only promotes IdleNodeNotSelected to IdleNodeSelected.
                    ' NewOrEdit is left as it is.
                    If Me.State = SymbolStates.IdleNodeNotSelected Then
                        Me.State = SymbolStates.IdleNodeSelected
                    End If

                    ' IIf evaluates both arguments, so the CType runs even when the node's Tag is
                    ' Nothing. Converting Nothing to Long gives 0, so both routes produce 0 in
                    ' that case. A non-numeric Tag throws and lands in the catch, leaving
                    ' prvOpenCloseType unchanged.
                    Tag = CType(IIf(value.Tag Is Nothing, 0, CType(value.Tag, Long)), Long)

                    prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant

                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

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

    Public Property PaletteName() As String
        Get
            Return prvPaletteName
        End Get
        Set(ByVal value As String)
            Try
                ' Nothing is ignored, so the previous palette name survives.
                If value IsNot Nothing Then
                    prvPaletteName = value

                    'DDSPalette reads DB
                    Dim palette As New DDSPalette(prvPaletteName)
                    ' The palette object is used only for what its constructor does. Its reference
                    ' is dropped right away.
                    palette = Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Overridable hook called once by the constructor. The base version makes every symbol
    ''' NotRelevant (sign "N").
    ''' </summary>
    Public Overridable Sub SetOpenCloseTypeforNew()
        Try
            prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    Public Overridable Function LoadFromDB() As DataTable
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            ' Tag 0 means no row exists yet, so the lookup is skipped and Nothing is returned.
            If Me.Tag = 0 Then
                objComOper.SendErrorToAm5("0", " SymbolTag = 0 can not be loaded from DB", ddsErrContext)
                Return Nothing
            End If

            Dim dt As DataTable = Nothing
            Dim db As New DDSDB

            ' Looks up the row whose Symbol_Tag_ID equals Tag. The arguments 1 and True are passed
            ' through to DDSDB unchanged.
            dt = db.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString, 1, True)

            If dt Is Nothing Then
                ' A missing row for a non-zero tag is shown to the user rather than sent to
                ' objComOper.
                MsgBox("Symbol ID = '" & Tag.ToString & "' is corrupted. Do not use this symbol!")
                Return Nothing
            End If

            ' Only the first row is applied. Afterwards Name, TypeID, AnimationGroupID, the
            ' palette and Tag come from the database, and OpenCloseType is NotRelevant.
            Me.SetAttributesFromDBRow(dt.Rows(0))

            Return dt
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns True either after a successful insert or when a row with this name and the same
    ''' TypeID already exists. In that second case nothing is written and FirstInsertedSymbolID and
    ''' Tag are left unchanged. SecondInsertedSymbolID is never written here. An exception makes the
    ''' function return False, the Boolean default.
    ''' </summary>
    Public Overridable Function InsertNewSymbolInDB(ByRef FirstInsertedSymbolID As Long, ByRef SecondInsertedSymbolID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]

            Dim db As New DDSDB

            Dim ExistingTypeID As Long
            ' If the uniqueness check fails with an exception, it returns False and ExistingTypeID
            ' stays 0. That does not equal any TypeID that GetTypeIDByPaletteName returns (1 to
            ' 8), so the code reports "already in use".
            If (Not IsSymbolNameUniqueInPropertyTable(Me.Name, ExistingTypeID)) Then
                If ExistingTypeID = Me.TypeID Then
                    Return True
                Else
                    objComOper.SendErrorToAm5("0", Me.Name & " already in use, please rename the symbol!", ddsErrContext)
                    Return False
                End If
            End If

            ' Writes the name, the open/close sign ("N" for base symbols), today's date, the
            ' palette name, the FREE_ON_THE_FLY constant and this symbol's TypeID. On success, Tag
            ' takes the ID that the call leaves in FirstInsertedSymbolID.
            If db.InsertNewSymbol(Me.Name, _
                                     NULL_STRING, _
                                     Me.AnimationGroupID, _
                                     GetShortOpenCloseType(Me.OpenCloseType), _
                                     DateTime.Today.ToString, _
                                     prvPaletteName, _
                                     DDSSymbol.FREE_ON_THE_FLY_SYMBOL_TYPE_ID, _
                                     Me.TypeID, _
                                     1, _
                                      FirstInsertedSymbolID) Then
                'Enforce unique symbol tag
                Me.Tag = FirstInsertedSymbolID
            Else
                Return False
            End If

            ' The new row carries the current Name, so there is no older name left to search by.
            Me.OldName = Nothing

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Deletes by Tag. With Tag 0 the call targets Symbol_Tag_ID = 0. A failed delete is reported
    ''' and returns False, and an exception also returns False.
    ''' </summary>
    Public Overridable Function RemoveFromDB() As Boolean
        Dim db As DDSDB
        Try
            db = New DDSDB
            Dim ret As Boolean = False

            ret = db.DeleteByKey("SYMBOL_PROPERTY", _
              "Symbol_Tag_ID", _
              "Long", _
              Tag.ToString, _
              1)

            If Not ret Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
                objComOper.SendErrorToAm5("0", "Delete Error: Record not deleted! ", ddsErrContext)
            End If

            ' Cleared whether or not the delete succeeded.
            OldName = Nothing

            Return ret
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Overridable. The base version returns Name unchanged.
    ''' </summary>
    Public Overridable Function GetFullName() As String
        Return Name
    End Function

    'Checks that the position record with this tag refers to the same symbol tag
    Public Shared Function IsSymbolTagIdenticalToPositionTag( _
                                   ByVal Tag As Long) As Boolean
        ' Looks up the position row whose Symbol_Position_Tag_ID is Tag and compares its
        ' Symbol_Tag_ID with that same Tag. For example, position 42 pointing at symbol 42 gives
        ' True, and position 42 pointing at symbol 7 gives False. A missing row or an exception
        ' gives False.
        Try
            Dim dt As DataTable
            Dim db As New DDSDB

            dt = db.GetByKey("SYMBOL_POSITION_PROPERTY", _
                                    "Symbol_Position_Tag_ID", _
                                    "Long", _
                                    Tag.ToString, _
                                    1, _
                                    False)
            If Not db.IsFound(dt) Then
                Return False
            End If

            Return (Tag = CLng(dt.Rows(0)("Symbol_Tag_ID")))
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Strips every trailing ASCII digit (codes 48 to 57) and reports whether any were removed. For
    ''' example, "Door12" becomes "Door" and returns True, "Door" returns False, and "123" becomes
    ''' "" and returns True. A Nothing name throws inside the Try and returns False.
    ''' </summary>
    Public Shared Function RemoveSyncfusionCounter(ByRef inName As String) As Boolean
        Try
            Dim wasPreviouslyAnyCounterAdded As Boolean
            Do While (inName.Length > 0 AndAlso Asc(inName.Chars(inName.Length - 1)) >= 48 AndAlso Asc(inName.Chars(inName.Length - 1)) <= 57)
                wasPreviouslyAnyCounterAdded = True
                inName = inName.Remove(inName.Length - 1, 1)
            Loop

            Return wasPreviouslyAnyCounterAdded
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Removing Syncfusion suffix error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Shared Sub RemoveOurSymbolNameSuffix(ByRef inName As String)
        Try
            Dim tmpStr As String
            ' Takes the text from the last "(#" to the end, then removes every occurrence of that
            ' text. For example, "Door(#2)" becomes "Door". A name without "(#" is left untouched.
            If (inName.Contains("(#")) Then
                tmpStr = inName.Substring(inName.LastIndexOf("(#"))
                inName = inName.Replace(tmpStr, "")
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Removing our suffix failure:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    Public Shared Sub RemoveCloseOpenSuffix(ByRef inName As String)
        Try
            ' Only one kind of suffix is removed: if "_CLOSE" is present, any "_OPEN" stays.
            ' Replace removes every occurrence, not only one at the end, so "A_CLOSE_CLOSE"
            ' becomes "A".
            If (inName.Contains(CLOSE_SUFFIX)) Then
                inName = inName.Replace(CLOSE_SUFFIX, "")
            ElseIf (inName.Contains(OPEN_SUFFIX)) Then
                inName = inName.Replace(OPEN_SUFFIX, "")
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Removing open/close sufficx failure:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    'Converts Full Open Close Type string names to Short form signs
    Public Shared Function GetShortOpenCloseType(ByVal LongType As OpenCloseSymbolTypes) As String
        Try
            ' These literals match DB_NORMAL/OPEN/CLOSE_SYMBOL_SIGN, so the result can be compared
            ' directly with the Open_Close_Type column, as GetTagByName does.
            Select Case LongType
                Case OpenCloseSymbolTypes.NotRelevant
                    Return "N"

                Case OpenCloseSymbolTypes.Open
                    Return "O"

                Case OpenCloseSymbolTypes.Close
                    Return "C"

                Case Else
                    ' NotYetAssigned and ErrorType land here. The reporter is fetched first
                    ' because this shared method can run before any constructor has set it.
                    If objComOper Is Nothing Then
                        objComOper = frmMain.objComOper
                    End If
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
                    objComOper.SendErrorToAm5("0", "Wrong Symbol OpenClose Type!", ddsErrContext)
                    Return NULL_STRING
            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

            Return Nothing
        End Try
    End Function

    'Converts Short Open Close Type 'signs' to full string names
    Public Shared Function ConvertToLongOpenCloseTypeName(ByVal ShortType As String) As OpenCloseSymbolTypes
        Try
            ' The inverse of GetShortOpenCloseType: "N", "C" and "O" map back to their members,
            ' and any other text, including "", gives ErrorType.
            Select Case ShortType
                Case DB_NORMAL_SYMBOL_SIGN
                    Return OpenCloseSymbolTypes.NotRelevant

                Case DB_CLOSE_SYMBOL_SIGN
                    Return OpenCloseSymbolTypes.Close

                Case DB_OPEN_SYMBOL_SIGN
                    Return OpenCloseSymbolTypes.Open

                Case Else
                    Return OpenCloseSymbolTypes.ErrorType
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Appends "(#n)" to the node's current name when a variation of that name is already counted.
    ''' For example, if "Door3" counts 0 but, once its digits are stripped, "Door" counts 2, the
    ''' node becomes "Door3(#2)". The suffix goes on the unstripped node name, and only the local
    ''' copy loses its digits.
    ''' </summary>
    Public Shared Sub AddFreeSymbolSuffixIfRequired(ByRef SelectedNode As Syncfusion.Windows.Forms.Diagram.Node)
        Try
            Dim nameOccurrencesNum As Integer
            Dim nodeName As String = SelectedNode.Name

            ' The number comes from DDSPositionSymbol. Zero or a negative count means no suffix,
            ' unless the digit-stripped name has a positive count.
            nameOccurrencesNum = DDSPositionSymbol.GetNumOfSymbolNameVariations(nodeName)
            'If no name
            If (nameOccurrencesNum <= 0) Then
                'Try to strip system numbers 
                If (DDSSymbol.RemoveSyncfusionCounter(nodeName)) Then
                    'and repeat the check for original name
                    nameOccurrencesNum = DDSPositionSymbol.GetNumOfSymbolNameVariations(nodeName)
                End If
            End If

            'If any name occurrence 
            If (nameOccurrencesNum > 0) Then
                '   Then add a suffix
                SelectedNode.Name = SelectedNode.Name & "(#" & nameOccurrencesNum.ToString & ")"
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when no SYMBOL_PROPERTY row has this name. Otherwise it returns False and puts
    ''' the first matching row's Symbol_Type_ID in outSymbolTypeID. An exception returns False and
    ''' leaves outSymbolTypeID as the caller passed it.
    ''' </summary>
    Public Shared Function IsSymbolNameUniqueInPropertyTable(ByVal inName As String, _
                                                             ByRef outSymbolTypeID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]

            Dim dt As DataTable
            Dim db As New DDSDB
            dt = db.GetByKey("SYMBOL_PROPERTY", _
                                 "Name", _
                                 "String", _
                                 inName, _
                                 0, _
                                 False)
            ' A Nothing table and an empty table are both treated as "name not present".
            If (dt Is Nothing) OrElse (dt.Rows.Count = 0) Then
                'no same object
                Return True
            End If

            outSymbolTypeID = CLng(dt.Rows(0)("Symbol_Type_ID"))
            Return False
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The result depends only on whether DDSDB returns a table: a table gives True, and Nothing or
    ''' an exception gives False.
    ''' </summary>
    Public Shared Function IsSymbolNameUniqueInPositionTable(ByVal inName As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            Dim db As New DDSDB
            Dim dt As DataTable
            dt = db.GetByKey("SYMBOL_POSITION_PROPERTY", _
                             "Symbol_Positioned_Name", _
                             "String", _
                             inName, _
                             0, _
                             True)

            If (dt Is Nothing) Then
                Return False
            Else
                Return True

            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Like IsSymbolNameUniqueInPositionTable, but keyed on both the positioned name (String) and
    ''' Map_ID (Long). The result is True exactly when DDSDB returns a table.
    ''' </summary>
    Public Shared Function IsSymbolNameUniqueInMap(ByVal inName As String, ByVal strMapID As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            Dim db As New DDSDB
            Dim dt As DataTable
            dt = db.GetBy2Keys("SYMBOL_POSITION_PROPERTY", _
                             "Symbol_Positioned_Name", _
                             "Map_ID", _
                             "String", _
                             "Long", _
                             inName, _
                             strMapID, _
                             0, _
                             True)

            Return Not (dt Is Nothing)
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Resolves a tag to its SymbolTypes member, palette name and name. Tag 0 succeeds with
    ''' NotYetKnown and leaves the two string outputs untouched. A missing row or an unknown type ID
    ''' gives ErrorType and False. An exception returns False with whatever outputs were already
    ''' set.
    ''' </summary>
    Public Shared Function GetSymbolPropertiesBySymbolTag(ByVal inSymbolTag As Long, _
            ByRef outSymbolType As SymbolTypes, _
            ByRef outPaletteName As String, _
            ByRef outName As String) As Boolean
        Dim dsTable As DataTable
        Dim dbSymbolTypeID As Long
        Dim db As DDSDB

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]

            db = New DDSDB
            dsTable = Nothing

            If objComOper Is Nothing Then
                objComOper = frmMain.objComOper
            End If
            If (inSymbolTag = 0) Then
                'the symbol is not matched to any known yet symbol type
                outSymbolType = SymbolTypes.NotYetKnown
                Return True
            End If

            dsTable = db.GetByKey("SYMBOL_PROPERTY", _
                                             "Symbol_Tag_ID", _
                                             "Long", _
                                             inSymbolTag.ToString, _
                                             1, _
                                             True)

            If dsTable Is Nothing Then
                objComOper.SendErrorToAm5("0", "No symbol record found for SymbolID = '" & inSymbolTag.ToString & "'", ddsErrContext)
                'Failed Database Read
                outSymbolType = SymbolTypes.ErrorType
                Return False
            End If

            'Get symbol type by its ID
            dbSymbolTypeID = CLng(dsTable.Rows(0).Item("Symbol_Type_ID"))

            Select Case dbSymbolTypeID
                Case FREE_ON_THE_FLY_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.FreeOnTheFly
                Case FREE_ESTABLISHED_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.FreeEstablished
                Case DOORS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Door
                Case INPUTS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Input
                Case OUTPUTS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Output
                Case CONTROLLERS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Controller
                Case CAMERAS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Camera
                Case NETWORK_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Network
                Case INPUT_GROUPS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.InputsGroup
                Case MAPS_SYMBOL_TYPE_ID
                    outSymbolType = SymbolTypes.Map
                Case Else
                    outSymbolType = SymbolTypes.ErrorType
                    objComOper.SendErrorToAm5("0", "dbSymbolTypeID = '" & _
                                                    dbSymbolTypeID.ToString & _
                                                    "' and SymbolID = '" & _
                                                    inSymbolTag.ToString & "'", ddsErrContext)
                    Return False
            End Select
            'Get the Palette Name
            outPaletteName = dsTable.Rows(0).Item("Palette_Name").ToString
            outName = dsTable.Rows(0).Item("Name").ToString

            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' inName is ByVal, so the stripping below changes only the local copy. inOpenCloseType is also
    ''' ByVal, so the open/close type found by GetSymbolInfoByName is not passed back to this
    ''' method's caller. Returns the found tag, or 0 when no row matches.
    ''' </summary>
    Public Shared Function GetSymbolInfoByNameVariations(ByVal inName As String, _
                                                         ByVal inOpenCloseType As OpenCloseSymbolTypes, _
                                                         ByRef outSymbolType As SymbolTypes, _
                                                         ByRef outPaletteName As String) As Long
        Try
            ' The "(#n)" suffix goes first, because while it is present the name ends in ")" and
            ' the digit strip would find nothing. For example, "Door1(#2)" becomes "Door1" and
            ' then "Door".
            RemoveOurSymbolNameSuffix(inName)
            RemoveSyncfusionCounter(inName)

            Dim symbolTag As Long = GetSymbolInfoByName(inName, inOpenCloseType, outSymbolType, outPaletteName)
            If (symbolTag = 0) Then
                'try to remove Syncfusion numeric suffix -> 1,2...n etc
                If DDSSymbol.RemoveSyncfusionCounter(inName) Then
                    'try to find original name
                    symbolTag = GetSymbolInfoByName(inName, inOpenCloseType, outSymbolType, outPaletteName)
                End If
            End If

            Return symbolTag

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns the Symbol_Tag_ID for a name after reducing it to its base form, or 0 when the name
    ''' is empty, no row matches, or more than two rows match. The out parameters are filled only
    ''' when a row is found.
    ''' </summary>
    Public Shared Function GetSymbolInfoByName(ByVal inName As String, _
                                                ByRef outOpenCloseType As OpenCloseSymbolTypes, _
                                                 ByRef outSymbolType As SymbolTypes, _
                                                 ByRef outPaletteName As String) As Long
        Try
            Dim dt As DataTable
            Dim msgText As String
            Dim db As New DDSDB
            dt = Nothing
            Dim symbolTag As Long = 0

            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]

            If objComOper Is Nothing Then
                objComOper = frmMain.objComOper
            End If

            If (inName Is Nothing) OrElse (inName = "") Then
                objComOper.SendErrorToAm5("0", "Symbol name is nothing or empty!", ddsErrContext)

                Return 0
            End If

            'Cut out suffixes to get both open-close symbols
            RemoveSyncfusionCounter(inName)
            RemoveOurSymbolNameSuffix(inName)
            RemoveCloseOpenSuffix(inName)

            dt = db.GetByKey("SYMBOL_PROPERTY", _
                         "Name", _
                        "String", _
                        inName, _
                        0, _
                        False)
            msgText = " No symbol record found for Symbol Name = "

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                Return 0
            End If
            ' An open/close pair gives at most two rows, so three or more are treated as an
            ' inconsistent table.
            If dt.Rows.Count > 2 Then
                objComOper.SendErrorToAm5("0", "Data Table rows count error!", ddsErrContext)
                Return 0
            End If

            ' All three outputs come from the first row, even when two rows match.
            outSymbolType = ConvertTypeIDToEnumSymbolTypet(CLng(dt.Rows(0)("Symbol_Type_ID")))
            outPaletteName = dt.Rows(0)("Palette_Name").ToString
            outOpenCloseType = ConvertToLongOpenCloseTypeName(dt.Rows(0)("Open_Close_Type").ToString)

            ' With two rows, the tag comes from row 1 when row 0 is Open and from row 0 otherwise.
            ' For a pair [O tag 11, C tag 12] that gives 12, and for [C 12, O 11] also 12.
            ' outOpenCloseType, however, still describes row 0.
            If dt.Rows.Count = 1 Then
                symbolTag = CLng((dt.Rows(0).Item("Symbol_Tag_ID")))
            ElseIf dt.Rows.Count = 2 Then
                If outOpenCloseType = OpenCloseSymbolTypes.Open Then
                    symbolTag = CLng((dt.Rows(1).Item("Symbol_Tag_ID")))
                Else
                    symbolTag = CLng((dt.Rows(0).Item("Symbol_Tag_ID")))
                End If

            End If

            Return symbolTag

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Goes through the SelectedNode setter, so all node-derived fields are reset, unless the state
    ''' is AnotherSymbolSelected, in which case nothing changes.
    ''' </summary>
    Public Sub ClearSelectedNode()
        Me.SelectedNode = Nothing
    End Sub

    ''' <summary>
    ''' Writes Name, AnimationGroupID, the current time and TypeID to the symbol's row, found either
    ''' by name or by Tag. UpdatedSymbolID is passed by reference to DDSDB.UpdateByKey together with
    ''' the "Symbol_Tag_ID" column name. An exception returns False.
    ''' </summary>
    Public Function UpdateSymbolInDB(ByRef UpdatedSymbolID As Long, _
                                     Optional ByVal ShouldSearchByName As Boolean = True) As Boolean
        Dim db As DDSDB
        Dim scTable As ArrayList
        Dim scTypes As ArrayList
        Dim scValues As ArrayList
        Dim sDateTime As String
        Try
            db = New DDSDB
            scTable = New ArrayList
            scTypes = New ArrayList
            scValues = New ArrayList
            sDateTime = Date.Now.ToString

            ' The three lists are parallel: entry i of scTable, scTypes and scValues describe the
            ' same column, so they must be added in the same order.
            scTable.Add("Name")
            scTable.Add("Animation_Group_ID")
            scTable.Add("Update_Date_Time")
            scTable.Add("Symbol_Type_ID")

            scTypes.Add("String")
            scTypes.Add("Long")
            scTypes.Add("Date/Time")
            scTypes.Add("Long")

            scValues.Add(Name)
            scValues.Add(AnimationGroupID)
            scValues.Add(sDateTime)
            scValues.Add(TypeID)

            Dim ret As Boolean
            ' In name mode the row is searched under OldName if a rename is pending, otherwise
            ' under Name. Name/String/Me.Name and the count 2 are passed as further arguments. In
            ' tag mode the row is found by Tag, with Update_Date_Time/sDateTime and the count 1
            ' instead.
            If ShouldSearchByName Then
                ' Symbol Updated by Name
                ret = db.UpdateByKey("SYMBOL_PROPERTY", _
                     "Name", _
                     "String", _
                     IIf(Me.OldName Is Nothing, Me.Name, Me.OldName).ToString, _
                     scTable, _
                     scTypes, _
                     scValues, _
                     "Name", _
                     "String", _
                     Me.Name, _
                     2, _
                     UpdatedSymbolID, _
                     "Symbol_Tag_ID", _
                     True)
            Else
                ' Symbol Updated by tag
                ret = db.UpdateByKey("SYMBOL_PROPERTY", _
                     "Symbol_Tag_ID", _
                     "Long", _
                     Me.Tag.ToString, _
                     scTable, _
                     scTypes, _
                     scValues, _
                     "Update_Date_Time", _
                     "Date/Time", _
                     sDateTime, _
                     1, _
                     UpdatedSymbolID, _
                     "Symbol_Tag_ID", _
                     True)
            End If

            'Symbol Name is always the same once database name's been updated
            If ret Then
                Me.OldName = Nothing
            End If

            ' OldName is kept when ret is False, so a retry searches under the stored name.
            Return ret

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Finds the tag for prvName and the current OpenCloseType and loads the matching row into this
    ''' object, which updates Tag. It returns Tag: 0 on invalid input, a missing table, an unmatched
    ''' pair or a bad row count. When a single row does not match, the previous Tag is kept. An
    ''' exception returns 0 but leaves Tag unchanged.
    ''' </summary>
    Public Function GetTagByName() As Long
        Dim dt As DataTable = Nothing
        Dim db As New DDSDB
        Dim requiredNumOfResults As Integer = 0
        Dim tagsUnanimously As Long = 0
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]

            db = New DDSDB
            dt = Nothing
            requiredNumOfResults = 0
            tagsUnanimously = 0

            ' NotYetAssigned and ErrorType have no database sign, so no lookup is attempted for
            ' them.
            If (prvName Is Nothing) OrElse (prvName = "") OrElse _
               (OpenCloseType = OpenCloseSymbolTypes.NotYetAssigned) OrElse _
               (OpenCloseType = OpenCloseSymbolTypes.ErrorType) Then
                objComOper.SendErrorToAm5("0", "Symbol name is nothing or empty!", ddsErrContext)
                Me.Tag = 0
            Else
                Select Case OpenCloseType

                    Case OpenCloseSymbolTypes.Open
                        requiredNumOfResults = 2
                        ' This permanently strips the suffix from prvName, and therefore from
                        ' Name, not just from the lookup key.
                        prvName = prvName.Replace(OPEN_SUFFIX, "")

                    Case OpenCloseSymbolTypes.Close
                        requiredNumOfResults = 2
                        prvName = prvName.Replace(CLOSE_SUFFIX, "")

                    Case OpenCloseSymbolTypes.NotRelevant
                        requiredNumOfResults = 1
                    ' Unreachable given the filter above. It sets Tag to 0 and leaves
                    ' requiredNumOfResults at 0, so the lookup below is skipped.
                    Case Else
                        objComOper.SendErrorToAm5("0", "OpenCloseType Error!", ddsErrContext)
                        Me.Tag = 0

                End Select

                If requiredNumOfResults > 0 Then
                    dt = db.GetByKey("SYMBOL_PROPERTY", _
                                                  "Name", _
                                                  "String", _
                                                  prvName, _
                                                  requiredNumOfResults, _
                                                  True)

                    Dim msgText As String
                    msgText = " No symbol record found for Symbol Name = "

                    If dt Is Nothing Then
                        Me.Tag = 0
                    ElseIf dt.Rows.Count = 1 Then
                        ' A match loads the whole row, which also replaces Name and turns
                        ' OpenCloseType into NotRelevant through the property setter.
                        If dt.Rows(0).Item("Open_Close_Type").ToString = GetShortOpenCloseType(OpenCloseType) Then
                            ' SetAttributesFromDBRow also assigns Tag from the matched row.
                            Me.SetAttributesFromDBRow(dt.Rows(0))
                        End If
                    ElseIf dt.Rows.Count = 2 Then
                        ' Both rows are checked against the wanted sign, so the row order returned
                        ' by DDSDB does not matter here.
                        If dt.Rows(0).Item("Open_Close_Type").ToString = GetShortOpenCloseType(OpenCloseType) Then
                            Me.SetAttributesFromDBRow(dt.Rows(0))
                        ElseIf dt.Rows(1).Item("Open_Close_Type").ToString = GetShortOpenCloseType(OpenCloseType) Then
                            Me.SetAttributesFromDBRow(dt.Rows(1))
                        Else
                            MsgBox(msgText & prvName)

                            Me.Tag = 0
                        End If
                    Else
                        objComOper.SendErrorToAm5("0", "Data Table rows count error!", ddsErrContext)
                        Me.Tag = 0

                    End If
                End If
            End If

            Return Me.Tag

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    'Converts OC mapped letters to full long names
    Private Function GetFullOpenCloseType(ByVal ShortType As String) As OpenCloseSymbolTypes
        Try
            Select Case ShortType
                Case DB_NORMAL_SYMBOL_SIGN
                    Return OpenCloseSymbolTypes.NotRelevant

                Case Else
                    Return OpenCloseSymbolTypes.ErrorType

            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    'Function returns DB Type IDs for symbol by palette name
    Private Function GetTypeIDByPaletteName() As Long
        Try
            Select Case prvPaletteName
                Case "Doors"
                    Return DOORS_SYMBOL_TYPE_ID
                Case "Inputs"
                    Return INPUTS_SYMBOL_TYPE_ID
                Case "Outputs"
                    Return OUTPUTS_SYMBOL_TYPE_ID
                Case "Controllers"
                    Return CONTROLLERS_SYMBOL_TYPE_ID
                Case "Cameras"
                    Return CAMERAS_SYMBOL_TYPE_ID
                Case "Networks"
                    Return NETWORK_SYMBOL_TYPE_ID
                Case Else
                    ' Nothing or the literal "NOTHING" means a free on-the-fly symbol. Any other
                    ' unmatched name, including "", gives FREE_ESTABLISHED_SYMBOL_TYPE_ID.
                    If (Me.prvPaletteName Is Nothing) OrElse (Me.prvPaletteName = "NOTHING") Then
                        Return FREE_ON_THE_FLY_SYMBOL_TYPE_ID
                    Else
                        Return FREE_ESTABLISHED_SYMBOL_TYPE_ID
                    End If

            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    'Function returns Enum SymbolTypes by SymbolID value
    Private Shared Function ConvertTypeIDToEnumSymbolTypet(ByVal TypeID As Long) As SymbolTypes
        Try
            Select Case TypeID
                Case DDSSymbol.FREE_ON_THE_FLY_SYMBOL_TYPE_ID
                    Return SymbolTypes.FreeOnTheFly
                Case DDSSymbol.FREE_ESTABLISHED_SYMBOL_TYPE_ID
                    Return SymbolTypes.FreeEstablished
                Case DDSSymbol.DOORS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Door
                Case DDSSymbol.INPUTS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Input
                Case DDSSymbol.OUTPUTS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Output
                Case DDSSymbol.CONTROLLERS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Controller
                Case DDSSymbol.CAMERAS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Camera
                Case DDSSymbol.NETWORK_SYMBOL_TYPE_ID
                    Return SymbolTypes.Network
                Case DDSSymbol.INPUT_GROUPS_SYMBOL_TYPE_ID
                    Return SymbolTypes.InputsGroup
                Case DDSSymbol.MAPS_SYMBOL_TYPE_ID
                    Return SymbolTypes.Map
                Case Else
                    Return SymbolTypes.ErrorType
            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' New symbols start in NewOrEdit. Existing ones start as IdleNodeSelected, even when no node
    ''' is passed.
    ''' </summary>
    Private Sub SetState(ByVal IsNewSymbol As Boolean)
        Try
            If IsNewSymbol Then
                Me.State = SymbolStates.NewOrEdit
            Else
                Me.State = SymbolStates.IdleNodeSelected
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    ''' <summary>
    ''' A non-null node goes through the SelectedNode setter and then gets its Name re-applied,
    ''' OldName cleared and Tag overwritten with inSymbolTag, so the node's own Tag is discarded. A
    ''' null node only zeroes Tag and leaves the other fields as they were.
    ''' </summary>
    Friend Sub SetSelectedNode(ByRef inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inSymbolTag As Long)
        Try

            If (inSelectedNode IsNot Nothing) Then
                Me.SelectedNode = inSelectedNode
                Me.Name = inSelectedNode.Name
                Me.OldName = Nothing

                'no need to read symbols table
                Me.Tag = inSymbolTag

            Else
                Tag = 0

            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    Private Sub SetAttributesFromDBRow(ByVal row As DataRow)
        Try
            ' CLng throws on DBNull, which ends the copy at that column. Because Tag is assigned
            ' last, a failed copy leaves the previous Tag in place.
            AnimationGroupID = CLng(row("Animation_Group_ID"))

            Name = row("Name").ToString
            ' The setter ignores the converted value and stores NotRelevant.
            OpenCloseType = GetFullOpenCloseType(row("Open_Close_Type").ToString)

            prvUpdateDateTime = row("Update_Date_Time").ToString

            ' Written to the field directly, bypassing the PaletteName setter, so no DDSPalette is
            ' constructed. TypeID on the next line comes from the row, not from the palette name.
            prvPaletteName = row("Palette_Name").ToString

            TypeID = CLng(row("Symbol_Type_ID"))
            Tag = CLng(row("Symbol_Tag_ID"))
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.[Name]
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

End Class
