' Holds the position-level properties of one diagram symbol and moves them between these fields
' and the SYMBOL_POSITION_PROPERTY table through DDSDB, while the DDSSymbol in ObjSymbol carries
' the symbol-level data. Loading goes through SetAttributesFromDBRecord, which decodes the stored
' execute-type text and then resolves the executed object's name from its own table. Saving goes
' through UpdatePositionPropertiesInDB, which encodes the execute type, updates the symbol and
' then updates the position row. Symbol types and execute types pass through paired converters
' that map enum members to database numbers or strings and back. The shared objComOper and error
' prefix are assigned only in the constructor, so error reporting depends on an instance having
' been created first.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Diagram

Public MustInherit Class DDSPositionSymbol

    Public Const FREE_SYMBOL_NAME_SUFFIX As String = "(#"
    Public Const NULL_STRING As String = ""
    Public Const INIT_ZOOM_LEVEL_FROM As Short = 100
    Public Const INIT_ZOOM_LEVEL_TO As Short = 100

    ''' <summary>
    ''' Values 1 to 10 equal the Type_ID numbers that the converters below store, e.g. Camera is 7
    ''' both here and in the table. Attachments (11) is a member but has no database ID, so both
    ''' converters treat it as an error.
    ''' </summary>
    Public Enum SymbolTypes
        ''' <summary>
        ''' Both markers are negative so they cannot collide with a database ID; NotYetKnown is what
        ''' GetSymbolPropertiesByPositionTag reports for a position tag of 0.
        ''' </summary>
        ErrorType = -1
        NotYetKnown = -2
        FreeOnTheFly = 1
        FreeEstablished
        Door
        Input
        Output
        Controller
        Camera
        Network
        InputsGroup
        Map
        Attachments
        ' Other names the callers give the members above
        Doors = Door : Inputs = Input : Outputs = Output : Controllers = Controller : Cameras = Camera : Networks = Network : Maps = Map
        Reader_Input = Input : Analog = Input : Digital = Door : Relay = Output : Elevator_Controller = Controller
        Camara = Camera : NetworkAmNet = Network : MESH_Network = Network : InputGroup = InputsGroup : Input_Group = InputsGroup
        MapIcon = Map : Map_Node = Map : LinkingAction = Map : ActiveAlarms = Attachments
        Action = FreeEstablished : Actions = FreeEstablished : NotASymbol = FreeEstablished : Annotation = FreeEstablished
        Procedure = FreeOnTheFly : Processes = FreeOnTheFly : ActionCall = FreeOnTheFly : Free = FreeOnTheFly : FreeShape = FreeOnTheFly : FreeSymbol = FreeOnTheFly
        ' Kinds no symbol of this program has
        Shutter = 101 : KeyPad : TriCam : TextArea
    End Enum

    ''' <summary>
    ''' The numbered members run from NothingChecked 0 to SelectMap 5. The database stores them as
    ''' text through ConvertToDBExecuteType and ConvertFromDBExecuteType, not as these numbers.
    ''' </summary>
    Public Enum ExecuteTypes
        ErrorType = -1
        NothingChecked = 0
        OpenPropertiesScreen
        ActivateAction
        ActivateProcess
        ActivateCamera
        SelectMap
        ''' <summary>
        ''' [Nothing] is bracketed because Nothing is a keyword; like the other aliases, it shares
        ''' its target's value.
        ''' </summary>
        [Nothing] = NothingChecked : Action = ActivateAction : Process = ActivateProcess : Camera = ActivateCamera : MapNode = SelectMap
    End Enum

    Public Const OPEN_PROPERTY As String = "OpenProperty"
    Public Const IS_DISPLAY_ALWAYS As String = "Is_Display_Always"
    Public Const ACTION_TABLE As String = "Action"
    Public Const PROCESS_TABLE As String = "Process"
    Public Const NO_EXECUTE_TABLE As String = "No_Execute_Table"
    Public Const NO_EXECUTE_OBJ_NAME As String = "No_Execute_Obj_Name"


    ''' <summary>
    ''' Private; the base GetSymbolPositionPropertyHeader returns it unless a derived class
    ''' overrides that method.
    ''' </summary>
    Const GENERAL_TITLE As String = " Symbol Property"

    ''' <summary>
    ''' Shared by every instance: ddsErrContext holds the context of the latest reported error, and
    ''' messageDDSErrContext is the prefix each constructor rebuilds, so the most recently created
    ''' instance sets the prefix for all.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared weldavikErrContext, messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Assigned from frmMain.objComOper by each constructor; the catch blocks of the other members
    ''' call it without a null check.
    ''' </summary>
    Public Shared objComOper As DDSComOper

    ''' <summary>
    ''' Symbol-level data that the position fields are kept in step with, e.g.
    ''' SetAttributesFromDBRecord copies SymbolTagID into its Tag and SetType writes its TypeID.
    ''' </summary>
    Public ObjSymbol As DDSSymbol
    ''' <summary>
    ''' Key of this position's SYMBOL_POSITION_PROPERTY row, used by UpdatePositionPropertiesInDB.
    ''' </summary>
    Public SymbolPositionTagID As Long
    Public SymbolTagID As Long
    Public ComponentID As Long
    Public ComponentName As String
    ''' <summary>
    ''' Held inverted relative to the Is_Display_Always column: a stored 1 loads as 0, and a 0 here
    ''' is saved as 1, so the load and save sides must change together.
    ''' </summary>
    Public IsDisplayAlways As Byte
    Public ZoomLevelFrom As Integer = INIT_ZOOM_LEVEL_FROM
    Public ZoomLevelTo As Integer = INIT_ZOOM_LEVEL_TO
    Public ExecuteType As ExecuteTypes
    Public ExecuteObjID As Long
    Public ExecuteObjName As String
    ''' <summary>
    ''' Derived from ExecuteType by SetExecuteTableFromType; it is never read from or written to a
    ''' row itself.
    ''' </summary>
    Public ExecuteTable As String
    Public DiagramName As String
    Public DiagramUpdateDateTime As Date
    Public SOC As Integer
    Public SymbolType As SymbolTypes
    ''' <summary>
    ''' Set at construction and after a symbol load, so it records the type last created or read,
    ''' while SymbolType may change through SetType.
    ''' </summary>
    Public LastSavedSymbolType As SymbolTypes


    ''' <summary>
    ''' Fills every field with a default except the tags, type and diagram name it is given, then
    ''' builds the DDSSymbol. If anything throws, the error is reported and the instance is left
    ''' partly filled, since a constructor cannot return failure.
    ''' </summary>
    Public Sub New(ByVal inSymbolType As SymbolTypes, ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)

        Try
            ' Rebuilt on every construction from the assembly name, version and Me.ToString(), and
            ' used as the prefix of every error context.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"

            objComOper = frmMain.objComOper

            SymbolPositionTagID = inPositionTag
            SymbolTagID = inSymbolTag
            ComponentID = 0
            ComponentName = Nothing
            IsDisplayAlways = 1
            ZoomLevelFrom = INIT_ZOOM_LEVEL_FROM
            ZoomLevelTo = INIT_ZOOM_LEVEL_TO
            ExecuteType = ExecuteTypes.NothingChecked
            ExecuteObjID = 0
            DiagramName = inShortDiagramName
            DiagramUpdateDateTime = Date.Now
            SOC = 1 'default
            SymbolType = inSymbolType
            LastSavedSymbolType = inSymbolType
            ' IIf evaluates both branches and returns Object, hence the CInt. With no palette name
            ' the index passed is -1 whatever inIndexOf is, e.g. Nothing and 5 give -1.
            ObjSymbol = New DDSSymbol(inSelectedNode, inPaletteName, CInt(IIf(inPaletteName Is Nothing, -1, inIndexOf)), False, inSymbolTag, inName)

        Catch ex As Exception
            ' The If guards the concatenation in case the failure came before the prefix was
            ' built.
            ddsErrContext = If(messageDDSErrContext Is Nothing, "", messageDDSErrContext) & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Checked here because frmMain.objComOper may itself be Nothing when construction
            ' fails.
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Resolves a position tag to its symbol tag and component through SYMBOL_POSITION_PROPERTY,
    ''' then passes the symbol tag to DDSSymbol.GetSymbolPropertiesBySymbolTag for the type, palette
    ''' and name. The ByRef outputs are set only as far as the lookup gets.
    ''' </summary>
    Public Function GetSymbolPropertiesByPositionTag(ByVal inPositionTag As Long, ByRef outSymbolTag As Long, ByRef outSymbolType As SymbolTypes, ByRef outPaletteName As String, ByRef outName As String, ByRef outComponentID As Long) As Boolean

        Try
            Dim objDB As New DDSDB
            Dim tbl As DataTable = Nothing

            'if there is no any position on the symbol -> symbol type is not yet set
            If inPositionTag = 0 Then
                ' Returns True with only outSymbolType set; the other outputs keep the caller's
                ' values.
                outSymbolType = SymbolTypes.NotYetKnown
                Return True
            End If

            tbl = objDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", inPositionTag.ToString(), 1, True, Nothing, True)

            ' Only Nothing counts as not found. An empty table makes Rows(0) throw, which ends in
            ' the catch and returns False.
            If tbl Is Nothing Then
                outSymbolType = SymbolTypes.ErrorType
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5("0", "No symbol position record found for SymbolPositionID = '" & CStr(inPositionTag) & "'!", ddsErrContext)
                Return False
            End If

            ' Both columns go through CLng, so a DBNull in either throws and ends in the catch.
            outSymbolTag = CLng(tbl.Rows(0).Item("Symbol_Tag_ID"))
            outComponentID = CLng(tbl.Rows(0).Item("Component_ID"))

            Return DDSSymbol.GetSymbolPropertiesBySymbolTag(outSymbolTag, outSymbolType, outPaletteName, outName)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Loads one SYMBOL_POSITION_PROPERTY row into the fields. The execute type must be decoded
    ''' before ExecuteObjID and the name lookup, because SetExecuteObjNameFromIDAndType reads both.
    ''' </summary>
    Public Overridable Sub SetAttributesFromDBRecord(ByVal row As DataRow)

        Try
            SymbolPositionTagID = CLng(row.Item("Symbol_Position_Tag_ID"))
            SymbolTagID = CLng(row.Item("Symbol_Tag_ID"))
            ObjSymbol.Tag = SymbolTagID

            ComponentID = CLng(row.Item("Component_ID"))
            If CLng(row.Item(IS_DISPLAY_ALWAYS)) = 1 Then
                IsDisplayAlways = 0
            Else
                IsDisplayAlways = 1
            End If
            ZoomLevelFrom = CInt(row.Item("Zoom_Level_From"))
            ZoomLevelTo = CInt(row.Item("Zoom_Level_To"))
            ' Its return value is ignored: unknown text leaves ExecuteType as ErrorType, and the
            ' name lookup below then fails inside SetExecuteTableFromType.
            ConvertFromDBExecuteType(row.Item("Execute_Type").ToString)
            ExecuteObjID = CLng(row.Item("Executed_Obj_ID"))
            ' On failure the method leaves early, so DiagramName, DiagramUpdateDateTime and SOC
            ' keep their earlier values while the fields above already hold the new row's values.
            If Not SetExecuteObjNameFromIDAndType() Then Exit Sub
            DiagramName = row.Item("Diagram_Name").ToString
            DiagramUpdateDateTime = CDate(row.Item("Diagram_Update_Date_Time"))
            SOC = CInt(row.Item("SOC"))

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Instance form that reads ObjSymbol.TypeID; LoadSymbolFromDBAndSetAppropPositionAttributes
    ''' calls it right after loading the symbol.
    ''' </summary>
    Public Function ConvertTypeIDToSymbolType() As SymbolTypes

        Try
            Return ConvertTypeIDToSymbolType(ObjSymbol.TypeID)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Inverse of ConvertToDBSymbolTypeID for IDs 1 to 10, e.g. 9 gives InputsGroup. Any other ID,
    ''' such as 0 or 11, gives ErrorType.
    ''' </summary>
    Public Shared Function ConvertTypeIDToSymbolType(ByVal TypeID As Long) As SymbolTypes

        Try
            Select Case TypeID
                Case 1   'Type_ID of FreeOnTheFly'
                    ConvertTypeIDToSymbolType = SymbolTypes.FreeOnTheFly

                Case 2   'Type_ID of FreeEstablished'
                    ConvertTypeIDToSymbolType = SymbolTypes.FreeEstablished

                Case 3   'Type_ID of Door'
                    ConvertTypeIDToSymbolType = SymbolTypes.Door

                Case 4   'Type_ID of Input'
                    ConvertTypeIDToSymbolType = SymbolTypes.Input

                Case 5   'Type_ID of Output'
                    ConvertTypeIDToSymbolType = SymbolTypes.Output

                Case 6   'Type_ID of Controller'
                    ConvertTypeIDToSymbolType = SymbolTypes.Controller

                Case 7   'Type_ID of Camera'
                    ConvertTypeIDToSymbolType = SymbolTypes.Camera

                Case 8   'Type_ID of Network'
                    ConvertTypeIDToSymbolType = SymbolTypes.Network

                Case 9   'Type_ID of InputsGroup'
                    ConvertTypeIDToSymbolType = SymbolTypes.InputsGroup

                Case 10   'Type_ID of Map'
                    ConvertTypeIDToSymbolType = SymbolTypes.Map

                Case Else
                    ConvertTypeIDToSymbolType = SymbolTypes.ErrorType

            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Fills ExecuteObjName from ExecuteType and ExecuteObjID, which must already be set, and sets
    ''' ExecuteTable along the way. For example, ActivateAction with ID 42 reads the row with ID 42
    ''' from the Action table and takes its Name.
    ''' </summary>
    Public Function SetExecuteObjNameFromIDAndType() As Boolean

        Try
            Dim objDB As New DDSDB
            Dim tbl As DataTable
            Dim ID As String = ExecuteObjID.ToString

            If Not SetExecuteTableFromType() Then
                Return False
            End If

            ' NothingChecked, OpenPropertiesScreen or an ID of 0 all give the placeholder name
            ' without any query.
            If ExecuteTable = NO_EXECUTE_TABLE OrElse ExecuteObjID = 0 Then
                ExecuteObjName = NO_EXECUTE_OBJ_NAME
                Return True
            End If

            tbl = objDB.GetByKey(ExecuteTable, "ID", "Long", ID, 1, True, Nothing, True)

            ' A missing row is reported and returns False, leaving ExecuteObjName unchanged.
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5("0", "'" & ID & "' not found in table = '" & ExecuteTable & "'!", ddsErrContext)
                Return False
            End If

            ExecuteObjName = tbl.Rows(0).Item("Name").ToString

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Reverse of SetExecuteObjNameFromIDAndType: it stores the given type and name first, so they
    ''' stay set even when the lookup fails. It then searches the Name column and takes ID from the
    ''' first row returned.
    ''' </summary>
    Public Function SetExecuteTypeAndIDFromName(ByVal inExecuteObjName As String, ByVal inExecuteType As ExecuteTypes) As Boolean

        Try
            Dim tbl As DataTable
            Dim objDB As DDSDB

            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ExecuteType = inExecuteType
            ExecuteObjName = inExecuteObjName

            If Not SetExecuteTableFromType() Then
                Return False
            End If

            objDB = New DDSDB

            tbl = objDB.GetByKey(ExecuteTable, "Name", "String", ExecuteObjName, 0, False, Nothing, True)

            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                objComOper.SendErrorToAm5("0", "'" & ExecuteObjName & "' not found in table = '" & ExecuteTable & "'!", ddsErrContext)
                Return False
            End If

            ExecuteObjID = CLng(tbl.Rows(0).Item("ID"))

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Maps members 1 to 10 to the same numbers, e.g. Network gives 8. ErrorType, NotYetKnown,
    ''' Attachments and the 101 to 104 kinds are reported and return False with DBSymbolTypeID not
    ''' assigned.
    ''' </summary>
    Public Function ConvertToDBSymbolTypeID(ByVal inSymbolType As SymbolTypes, ByRef DBSymbolTypeID As Long) As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Rejects the two negative markers before the mapping, with the same message that Case
            ' Else uses.
            If inSymbolType = SymbolTypes.ErrorType OrElse inSymbolType = SymbolTypes.NotYetKnown Then
                objComOper.SendErrorToAm5("0", "Symbol type error!", ddsErrContext)
                Return False
            End If

            Select Case inSymbolType
                Case SymbolTypes.FreeOnTheFly
                    DBSymbolTypeID = 1
                Case SymbolTypes.FreeEstablished
                    DBSymbolTypeID = 2
                Case SymbolTypes.Door
                    DBSymbolTypeID = 3
                Case SymbolTypes.Input
                    DBSymbolTypeID = 4
                Case SymbolTypes.Output
                    DBSymbolTypeID = 5
                Case SymbolTypes.Controller
                    DBSymbolTypeID = 6
                Case SymbolTypes.Camera
                    DBSymbolTypeID = 7
                Case SymbolTypes.Network
                    DBSymbolTypeID = 8
                Case SymbolTypes.InputsGroup
                    DBSymbolTypeID = 9
                Case SymbolTypes.Map
                    DBSymbolTypeID = 10
                Case Else
                    objComOper.SendErrorToAm5("0", "Symbol type error!", ddsErrContext)
                    Return False
            End Select

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    Public Function IsNodeSelected() As Boolean

        Try
            ' AndAlso stops before SelectedNode is read when ObjSymbol is Nothing.
            Return ObjSymbol IsNot Nothing AndAlso (ObjSymbol.SelectedNode IsNot Nothing)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Saves the position in order. The execute type is encoded first, so an invalid type writes
    ''' nothing; then the symbol row is updated through ObjSymbol; then the SYMBOL_POSITION_PROPERTY
    ''' row keyed by SymbolPositionTagID. These are separate calls, so a failure in the last one
    ''' leaves the symbol update in place.
    ''' </summary>
    Public Function UpdatePositionPropertiesInDB() As Boolean

        ' Created outside the Try, so an exception here reaches the caller instead of being
        ' reported.
        Dim objDB As New DDSDB
        Dim FieldNameList As ArrayList
        Dim FieldVarTypeList As ArrayList
        Dim FieldValueList As ArrayList
        Dim DBExecuteType As String

        Try
            DBExecuteType = ""

            If Not ConvertToDBExecuteType(ExecuteType, DBExecuteType) Then Return False
            If Not ObjSymbol.UpdateSymbolInDB(0, False) Then Return False

            ' The three lists are matched by index: each field name, its type name and its value
            ' must sit at the same position, so a new column needs an entry in all three.
            FieldNameList = New ArrayList
            FieldVarTypeList = New ArrayList
            FieldValueList = New ArrayList

            FieldNameList.Add("Component_ID")
            FieldNameList.Add(IS_DISPLAY_ALWAYS)
            FieldNameList.Add("Zoom_Level_From")
            FieldNameList.Add("Zoom_Level_To")
            FieldNameList.Add("Execute_Type")
            FieldNameList.Add("Executed_Obj_ID")
            FieldNameList.Add("Diagram_Update_Date_Time")

            FieldVarTypeList.Add("Long")
            FieldVarTypeList.Add("Yes/No")
            FieldVarTypeList.Add("Integer")
            FieldVarTypeList.Add("Integer")
            FieldVarTypeList.Add("String")
            FieldVarTypeList.Add("Long")
            FieldVarTypeList.Add("String")

            FieldValueList.Add(ComponentID)
            ' Undoes the inversion made on load: 0 here is written as 1, anything else as 0.
            FieldValueList.Add(CByte(If(IsDisplayAlways = 0, 1, 0)))
            FieldValueList.Add(ZoomLevelFrom)
            FieldValueList.Add(ZoomLevelTo)
            FieldValueList.Add(DBExecuteType)
            FieldValueList.Add(ExecuteObjID)
            ' Writes today's date as text in the current culture's format, with the time at
            ' midnight, rather than the DiagramUpdateDateTime field.
            FieldValueList.Add(Date.Today.ToString)

            If Not objDB.UpdateByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", SymbolPositionTagID.ToString, FieldNameList, FieldVarTypeList, FieldValueList, Nothing, Nothing, Nothing, 1, 0, Nothing, False) Then Return False

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' The base title keeps its leading space.
    ''' </summary>
    Public Overridable Function GetSymbolPositionPropertyHeader() As String
        Return (GENERAL_TITLE)
    End Function


    ''' <summary>
    ''' Sets SymbolType and pushes its database number into ObjSymbol.TypeID. SymbolType is assigned
    ''' first, so when the conversion fails it holds the new type while TypeID keeps the old number.
    ''' </summary>
    Public Overridable Function SetType(ByVal inSymbolType As SymbolTypes) As Boolean

        Try
            SymbolType = inSymbolType
            If Not ConvertSymbolTypeToDBSymbolTypeID() Then Return False

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Picks the table that ExecuteType names: ActivateAction gives Action, ActivateCamera gives
    ''' Camera, ActivateProcess gives Process and SelectMap gives MAP. NothingChecked or
    ''' OpenPropertiesScreen give the NO_EXECUTE_TABLE marker, which SetExecuteObjNameFromIDAndType
    ''' checks before querying. ErrorType or any other value is reported and returns False.
    ''' </summary>
    Private Function SetExecuteTableFromType() As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            Select Case ExecuteType
                Case ExecuteTypes.ActivateAction
                    ExecuteTable = ACTION_TABLE
                Case ExecuteTypes.ActivateCamera
                    ExecuteTable = "Camera"
                Case ExecuteTypes.ActivateProcess
                    ExecuteTable = PROCESS_TABLE
                Case ExecuteTypes.SelectMap
                    ExecuteTable = "MAP"
                Case ExecuteTypes.NothingChecked, ExecuteTypes.OpenPropertiesScreen
                    ExecuteTable = NO_EXECUTE_TABLE
                Case Else
                    objComOper.SendErrorToAm5("0", "Execute type error! - '" & CStr(ExecuteType) & "'!", ddsErrContext)
                    Return False
            End Select

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Writes the number for SymbolType into ObjSymbol.TypeID through the ByRef argument of
    ''' ConvertToDBSymbolTypeID.
    ''' </summary>
    Private Function ConvertSymbolTypeToDBSymbolTypeID() As Boolean

        Try
            If Not ConvertToDBSymbolTypeID(SymbolType, ObjSymbol.TypeID) Then Return False

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Loads the symbol through ObjSymbol.LoadFromDB and copies its tag and decoded type into the
    ''' position fields. When the load returns Nothing, the fields are left untouched.
    ''' </summary>
    Private Function LoadSymbolFromDBAndSetAppropPositionAttributes() As DataTable

        Try
            Dim objTable As DataTable

            objTable = ObjSymbol.LoadFromDB()

            If objTable IsNot Nothing Then
                SymbolTagID = ObjSymbol.Tag
                SymbolType = ConvertTypeIDToSymbolType()
                LastSavedSymbolType = Me.SymbolType

                ' Returns Nothing for an unknown stored type, although SymbolType and
                ' LastSavedSymbolType already hold ErrorType at this point.
                If SymbolType = SymbolTypes.ErrorType Then
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5("0", "Symbol type is ErrorType!", ddsErrContext)
                    Return Nothing
                End If

            End If

            Return objTable

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Encodes ExecuteType as the text kept in the Execute_Type column. ConvertFromDBExecuteType
    ''' must accept exactly these strings, e.g. SelectMap is stored as MAP and read back as
    ''' SelectMap.
    ''' </summary>
    Private Function ConvertToDBExecuteType(ByVal inExecuteType As ExecuteTypes, ByRef DBExecuteType As String) As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            Select Case inExecuteType
                Case ExecuteTypes.ActivateAction
                    DBExecuteType = "ACTION"
                Case ExecuteTypes.ActivateCamera
                    DBExecuteType = "CAMERA"
                Case ExecuteTypes.ActivateProcess
                    DBExecuteType = "PROCESS"
                Case ExecuteTypes.OpenPropertiesScreen
                    DBExecuteType = "OPEN_PROPERTIES"
                Case ExecuteTypes.SelectMap
                    DBExecuteType = "MAP"
                Case ExecuteTypes.NothingChecked
                    DBExecuteType = "NOTHING_CHECKED"
                Case ExecuteTypes.ErrorType
                    objComOper.SendErrorToAm5("0", "Execute type is ErrorType!", ddsErrContext)
                    Return False
                Case Else
                    objComOper.SendErrorToAm5("0", "Execute type failure!", ddsErrContext)
                    Return False
            End Select

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Decodes Execute_Type text into ExecuteType. Any text not produced by ConvertToDBExecuteType,
    ''' including the empty string that a DBNull column gives through ToString, sets ErrorType and
    ''' returns False.
    ''' </summary>
    Private Function ConvertFromDBExecuteType(ByVal DBExecuteType As String) As Boolean
        Try
            Select Case DBExecuteType
                Case "ACTION"
                    ExecuteType = ExecuteTypes.ActivateAction
                Case "CAMERA"
                    ExecuteType = ExecuteTypes.ActivateCamera
                Case "PROCESS"
                    ExecuteType = ExecuteTypes.ActivateProcess
                Case "OPEN_PROPERTIES"
                    ExecuteType = ExecuteTypes.OpenPropertiesScreen
                Case "MAP"
                    ExecuteType = ExecuteTypes.SelectMap
                Case "NOTHING_CHECKED"
                    ExecuteType = ExecuteTypes.NothingChecked
                Case Else
                    ExecuteType = ExecuteTypes.ErrorType
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5("0", "Execute type is ErrorType!", ddsErrContext)
                    Return False
            End Select

            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

End Class
