' Maps a diagram symbol placed on a map to its row in the SYMBOL_POSITION_PROPERTY table, and to
' the DDSSymbol it shows, in both directions. Loading goes through LoadObjectsFromDB, which reads
' the position row into the public fields and then loads the symbol row through ObjSymbol. Saving
' goes through SavePositionPropertiesInDB for new rows and UpdatePositionPropertiesInDB for
' existing ones. Paired converters keep the enum values and the stored codes aligned: symbol types
' are stored as numbers and execute types as strings. Every instance shares objComOper and
' ddsErrContext. Each method writes its own name into ddsErrContext before it reports a failure
' through SendErrorToAm5.
Imports System.Collections
Imports System.Data
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

''' <summary>
''' Base class for positioned symbols, with shared database helpers. Most methods catch their own
''' exceptions, report them and return the default of their return type (False, Nothing or 0), so
''' callers must test the result rather than wait for an exception.
''' </summary>
Public MustInherit Class DDSPositionSymbol

    ''' <summary>
    ''' Opens the "(#n)" suffix that AddExtendedByRecordCountName appends to a symbol name.
    ''' </summary>
    Public Const FREE_SYMBOL_NAME_SUFFIX As String = "(#"
    Public Const NULL_STRING As String = ""
    ''' <summary>
    ''' Default zoom range given to every new position, from 5 to 200.
    ''' </summary>
    Public Const INIT_ZOOM_LEVEL_FROM As Short = 5
    Public Const INIT_ZOOM_LEVEL_TO As Short = 200

    Public Const OPEN_PROPERTY As String = "OpenProperty"
    ''' <summary>
    ''' Column name used both when reading a position row and when updating one, so one change here
    ''' covers both paths.
    ''' </summary>
    Public Const IS_DISPLAY_ALWAYS As String = "Is_Display_Always"
    ''' <summary>
    ''' Placeholder table name for execute types that have no target object;
    ''' SetExecuteObjNameFromIDAndType checks for it to skip the table lookup.
    ''' </summary>
    Public Const NO_EXECUTE_TABLE As String = "No_Execute_Table"
    Public Const NO_EXECUTE_OBJ_NAME As String = "No_Execute_Obj_Name"

    Private Const CLASS_NAME As String = "DDSPositionSymbol"
    ''' <summary>
    ''' In memory, an execute type is this enum: None is 0 and the later members take 1 to 5
    ''' implicitly. In the database it is stored only as the string codes from
    ''' ConvertToDBExecuteType, so reordering these members does not change stored data.
    ''' </summary>
    Public Enum ExecuteTypes
        ErrorType = -1
        None = 0
        OpenPropertiesScreen
        ActivateAction
        ActivateProcess
        ActivateCamera
        SelectMap
    End Enum


    'Common variables for all DDSObjects
    Public Shared ddsErrContext As String
    ''' <summary>
    ''' Shared by all instances and set from frmMain. Only the constructor,
    ''' GetSymbolPropertiesByPositionTag and ConvertToDBSymbolTypeID assign it, so one of them must
    ''' run before any other shared method reports an error.
    ''' </summary>
    Public Shared objComOper As DDSComOper
    ''' <summary>
    ''' Prefix for error contexts: assembly name, version and the instance's ToString text, ending
    ''' in "_". Each method appends its own name to it.
    ''' </summary>
    Public Shared messageDDSErrContext As String

    Friend objTranslation As DDSTranslation

    ''' <summary>
    ''' Set to True in the constructor and read through IsUniqueConnection.
    ''' </summary>
    Friend prvIsUniqueConnection As Boolean

    Public SymbolType As DDSSymbol.SymbolTypes
    Public ObjSymbol As DDSSymbol
    ''' <summary>
    ''' Key of this position's row. Zero means no row is known yet: LoadObjectsFromDB then loads
    ''' only the symbol, and SavePositionPropertiesInDB fills the key after an insert.
    ''' </summary>
    Public SymbolPositionTagID As Long
    Public SymbolTagID As Long
    Public ComponentID As Long
    Public ComponentName As String
    Public IsDisplayAlways As Byte           ' Can not be Boolean since it is the DB YES/NO type
    Public ZoomLevelFrom As Integer
    Public ZoomLevelTo As Integer
    Public ExecuteType As ExecuteTypes
    Public ExecuteObjID As Long
    Public ExecuteObjName As String
    Public ExecuteTable As String
    ''' <summary>
    ''' For loaded positions this holds "&lt;MapID&gt;.edd". SavePositionPropertiesInDB turns the
    ''' file name without its extension back into the Map_ID, so it must be numeric.
    ''' </summary>
    Public DiagramName As String
    Public MapID As Long
    Public SymbolPositionedName As String
    Public DiagramUpdateDateTime As Date
    Public SOC As Integer
    Public SiteName As String
    ''' <summary>
    ''' The symbol type as last read from the database, kept beside SymbolType, which the caller can
    ''' change through SetType.
    ''' </summary>
    Friend LastSavedSymbolType As DDSSymbol.SymbolTypes

    ''' <summary>
    ''' Builds an unsaved position with default values and creates the wrapped DDSSymbol. Exceptions
    ''' are reported and not rethrown, so the caller still gets an object, and any field assigned
    ''' after the failing step keeps its type default.
    ''' </summary>
    Public Sub New( _
        ByVal inSymbolType As DDSSymbol.SymbolTypes, _
        ByVal inSelectedNode As Node, _
        ByVal inPaletteName As String, _
        ByVal inIndexOf As Integer, _
        ByVal inShortDiagramName As String, _
        ByVal inSymbolTag As Long, _
        ByVal inPositionTag As Long, _
        ByVal inName As String, _
        ByVal inSymbolPositionedName As String)

        Try
            objComOper = frmMain.objComOper
            objTranslation = frmMain.ObjTranslation
            ' Me.ToString runs on the derived instance, so the context names the concrete subclass
            ' unless that subclass overrides ToString.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            prvIsUniqueConnection = True

            ' Must initialize this field or anyone who tries to save this will be in trouble !!!
            ' See DDSSource.GetAllControllers() which calls SavePositionPropertiesInDB() which
            ' calls UpdatePositionPropertiesInDB() which calls VerifySymbolTagIsUnique() which calls
            ' GetSymbolPropertiesByPositionTag() !!!
            SymbolPositionTagID = inPositionTag

            SymbolTagID = inSymbolTag
            ComponentID = 0
            ComponentName = Nothing
            ' Defaults: always displayed, zoom range 5 to 200, no execute action, no component, an
            ' empty site name and the current time as the update time.
            IsDisplayAlways = 1
            ZoomLevelFrom = INIT_ZOOM_LEVEL_FROM
            ZoomLevelTo = INIT_ZOOM_LEVEL_TO
            ExecuteType = ExecuteTypes.None
            ExecuteObjID = 0
            DiagramName = inShortDiagramName
            SymbolPositionedName = inSymbolPositionedName
            DiagramUpdateDateTime = Date.Now
            SOC = 0
            SiteName = DDSPositionSymbol.NULL_STRING
            ' The type passed in counts as already saved until
            ' LoadSymbolFromDBAndSetAppropPositionAttributes replaces it with the loaded type.
            LastSavedSymbolType = inSymbolType

            ' Without a palette name the palette index is forced to -1, whatever inIndexOf is. The
            ' symbol's tag is the symbol tag passed in, not the position tag.
            ObjSymbol = New DDSSymbol(inSelectedNode, inPaletteName, CInt(IIf(inPaletteName Is Nothing, -1, inIndexOf)), False, inSymbolTag, inName)
            SymbolType = inSymbolType
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                ' Reports only if the shared handle was set by the earlier line or before, since
                ' the failure may come from reading frmMain itself.
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub


    Public ReadOnly Property IsUniqueConnection() As Boolean
        Get
            Return Me.prvIsUniqueConnection
        End Get
    End Property

    ''' <summary>
    ''' Resolves a position tag to its symbol's properties in two lookups: position row to
    ''' Symbol_Tag_ID, then DDSSymbol.GetSymbolPropertiesBySymbolTag. The out parameters are filled
    ''' only on the paths that reach them.
    ''' </summary>
    Public Shared Function GetSymbolPropertiesByPositionTag( _
        ByVal inPositionTag As Long, _
        ByRef outSymbolTag As Long, _
        ByRef outSymbolType As DDSSymbol.SymbolTypes, _
        ByRef outPaletteName As String, _
        ByRef outName As String) As Boolean

        Dim mydtb As DataTable
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Fills the shared handle itself because it can be called before any instance exists.
            If objComOper Is Nothing Then
                objComOper = frmMain.objComOper
            End If
            Dim objDDSDB As New DDSDB
            mydtb = Nothing

            ' Tag 0 is a position that was never saved. The method returns True with type
            ' NotYetKnown and no database access; outSymbolTag, outPaletteName and outName are
            ' left as the caller passed them.
            If inPositionTag = 0 Then
                outSymbolType = DDSSymbol.SymbolTypes.NotYetKnown
                Return True
            End If

            mydtb = objDDSDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", inPositionTag.ToString, 1, True)
            ' Only a missing table is checked here; the first row is then read directly.
            If mydtb Is Nothing Then
                objComOper.SendErrorToAm5("0", "No symbol position record found for SymbolPositionID = " & inPositionTag, ddsErrContext)
                outSymbolType = DDSSymbol.SymbolTypes.ErrorType
                Return False
            End If

            outSymbolTag = CLng(mydtb.Rows(0).Item("Symbol_Tag_ID"))
            ' The result and the remaining out values come from the symbol-level lookup.
            Return (DDSSymbol.GetSymbolPropertiesBySymbolTag(outSymbolTag, outSymbolType, outPaletteName, outName))

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts a stored symbol type ID to the enum: IDs 1 to 10 map in the order below, and
    ''' anything else gives ErrorType. ConvertToDBSymbolTypeID is the exact inverse, so both must
    ''' change together.
    ''' </summary>
    Public Shared Function ConvertTypeIDToSymbolType(ByVal DBTypeID As Long) As DDSSymbol.SymbolTypes
        Try
            Select Case DBTypeID
                Case 1 : Return DDSSymbol.SymbolTypes.FreeOnTheFly
                Case 2 : Return DDSSymbol.SymbolTypes.FreeEstablished
                Case 3 : Return DDSSymbol.SymbolTypes.Door
                Case 4 : Return DDSSymbol.SymbolTypes.Input
                Case 5 : Return DDSSymbol.SymbolTypes.Output
                Case 6 : Return DDSSymbol.SymbolTypes.Controller
                Case 7 : Return DDSSymbol.SymbolTypes.Camera
                Case 8 : Return DDSSymbol.SymbolTypes.Network
                Case 9 : Return DDSSymbol.SymbolTypes.InputsGroup
                Case 10 : Return DDSSymbol.SymbolTypes.Map
                Case Else : Return DDSSymbol.SymbolTypes.ErrorType
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Copies one SYMBOL_POSITION_PROPERTY row into the fields, resolves the execute target's name
    ''' and rebuilds the diagram name. It returns False if the target cannot be resolved. A missing
    ''' column or a DBNull value throws on conversion, which is caught, reported and turned into
    ''' False.
    ''' </summary>
    Public Overridable Function SetAttributesFromDBRecord(ByVal row As DataRow) As Boolean
        Try
            SymbolPositionTagID = CLng(row("Symbol_Position_Tag_ID"))
            SymbolTagID = CLng(row("Symbol_Tag_ID"))
            ' Keeps the wrapped symbol's tag in step with the position row, so a later
            ' ObjSymbol.LoadFromDB reads the matching symbol row.
            ObjSymbol.Tag = SymbolTagID
            ComponentID = CLng(row("Component_ID"))
            IsDisplayAlways = CByte(row(IS_DISPLAY_ALWAYS))
            ZoomLevelFrom = CInt(row("Zoom_Level_From"))
            ZoomLevelTo = CInt(row("Zoom_Level_To"))

            ' Only the database "string" of execute type is saved !!!
            ConvertFromDBExecuteType(row("Execute_Type").ToString)

            ExecuteObjID = CLng(row("Executed_Obj_ID"))
            If Not SetExecuteObjNameFromIDAndType() Then Return False

            'PV 181306 change to have differnt maps with same name.
            MapID = CLng(row("Map_ID"))
            ' Example: Map_ID 17 gives DiagramName "17.edd", which SavePositionPropertiesInDB
            ' turns back into 17 through GetFileNameWithoutExtension.
            DiagramName = MapID.ToString + ".edd"

            DiagramUpdateDateTime = CDate(row("Diagram_Update_Date_Time"))
            SOC = CInt(row("SOC"))
            ' Site names are read only in multi-site mode (DDSDB.GetUserSocsAndModes), as the other callers test.
            If Not objComOper.objIni Is Nothing AndAlso objComOper.objIni.MultiSite Then SiteName = DDSMapDiagram.GetSiteNameBySOC(SOC)
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Appends "(#n)" to the name passed ByRef, where n comes from GetNumOfSymbolNameVariations.
    ''' Example: "Door" with 2 matching symbol names and 40 position rows becomes "Door(#42)". If n
    ''' is 0 or less, the name is left unchanged and the result is False.
    ''' </summary>
    Public Shared Function AddExtendedByRecordCountName(ByRef SymbolName As String) As Boolean
        Try
            Dim SymbolNumber As Integer = GetNumOfSymbolNameVariations(SymbolName)
            If SymbolNumber <= 0 Then Return False
            SymbolName += FREE_SYMBOL_NAME_SUFFIX & SymbolNumber.ToString & ")"
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The count is the number of SYMBOL_PROPERTY rows with exactly this name plus the total row
    ''' count of SYMBOL_POSITION_PROPERTY, whatever name those rows have. It grows as positions are
    ''' added, so successive calls give different suffixes. On an exception it returns 0, which
    ''' AddExtendedByRecordCountName treats as failure.
    ''' </summary>
    Public Shared Function GetNumOfSymbolNameVariations(ByVal SymbolName As String) As Integer
        Try
            Dim objDDSDB As New DDSDB
            Dim numOfSymbols As Integer = objDDSDB.NumberOfRecordsByKey("SYMBOL_PROPERTY", "Name", "String", SymbolName, True)
            Dim numOfPositions As Integer = objDDSDB.CountTableRecords("SYMBOL_POSITION_PROPERTY")
            Return (numOfSymbols + numOfPositions)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Only FreeEstablished and FreeOnTheFly count as free here.
    ''' </summary>
    Public Function IsSymbolFree() As Boolean
        Try
            ' NOT ALL THE FREE TYPES ARE LISTED IN THIS NODE !!!
            Return Me.SymbolType = DDSSymbol.SymbolTypes.FreeEstablished OrElse _
                    Me.SymbolType = DDSSymbol.SymbolTypes.FreeOnTheFly
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the position rows that have Map_ID 2 and the given positioned name; Map_ID is fixed
    ''' in this call and cannot be chosen by the caller.
    ''' </summary>
    Public Shared Function RemoveControllerSymbolFromPositionTable(ByVal NodeName As String) As Boolean
        Try
            Dim objDDSDB As New DDSDB
            Return objDDSDB.DeleteBy2Keys("SYMBOL_POSITION_PROPERTY", "Map_ID", "Symbol_Positioned_Name", "Long", "String", "2", NodeName, 0)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the symbol definition row only; position rows that point to this tag need
    ''' RemoveSymbolFromPositionTableBySymbolTag.
    ''' </summary>
    Public Shared Function RemoveSymbolFromSymbolPropertyTable(ByVal SymbolTagID As Long) As Boolean
        Try
            Dim objDDSDB As New DDSDB
            Return objDDSDB.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", SymbolTagID.ToString, 1)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The parameter hides the field of the same name, so the row deleted is the one passed in, not
    ''' necessarily this instance's own row.
    ''' </summary>
    Public Function RemoveSymbolFromPositionTableByPositionTag(ByVal SymbolPositionTagID As Long) As Boolean
        Try
            Dim objDDSDB As New DDSDB
            Return objDDSDB.DeleteByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", SymbolPositionTagID.ToString, 1)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Removes every placement of one symbol, matched on Symbol_Tag_ID rather than on the position
    ''' key.
    ''' </summary>
    Public Shared Function RemoveSymbolFromPositionTableBySymbolTag(ByVal SymbolTagID As Long) As Boolean
        Try
            Dim objDDSDB As New DDSDB
            Return objDDSDB.DeleteByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Tag_ID", "Long", SymbolTagID.ToString, 1)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    ''' <summary>
    ''' Resolves ExecuteObjName from ExecuteType and ExecuteObjID. It picks the table through
    ''' SetExecuteTableFromType, then reads the Name column of the row whose ID matches. It returns
    ''' False if the type is invalid or no such row exists.
    ''' </summary>
    Public Function SetExecuteObjNameFromIDAndType() As Boolean
        Dim objDDSDB As New DDSDB
        Try
            Dim mydtb As DataTable
            Dim ExecuteObjIDString As String = ExecuteObjID.ToString
            If Not SetExecuteTableFromType() Then Return False
            ' No lookup is needed when the type has no target table or no object is chosen (ID 0);
            ' the name then holds the NO_EXECUTE_OBJ_NAME placeholder.
            If ExecuteTable = NO_EXECUTE_TABLE OrElse ExecuteObjID = 0 Then
                ExecuteObjName = NO_EXECUTE_OBJ_NAME
                Return True
            End If

            mydtb = objDDSDB.GetByKey(ExecuteTable, "ID", "Long", ExecuteObjIDString, 1, True)
            If mydtb Is Nothing OrElse mydtb.Rows.Count = 0 Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "'" & ExecuteObjIDString & "' not found in table = '" & ExecuteTable & "'", ddsErrContext)
                Return False
            End If
            ExecuteObjName = mydtb.Rows(0).Item("Name").ToString
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Reverse of SetExecuteObjNameFromIDAndType: sets the type and name, then looks up the ID by
    ''' Name. The type and name are assigned before the lookup, so they stay changed even when it
    ''' fails and ExecuteObjID keeps its old value. If several rows share the name, the first row's
    ''' ID is used.
    ''' </summary>
    Public Function SetExecuteTypeAndIDFromName(ByVal inExecuteObjName As String, ByVal inExecuteType As ExecuteTypes) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ExecuteType = inExecuteType
            ExecuteObjName = inExecuteObjName
            If Not SetExecuteTableFromType() Then Return False

            Dim objDDSDB As New DDSDB
            Dim mydtb As DataTable
            mydtb = objDDSDB.GetByKey(ExecuteTable, "Name", "String", ExecuteObjName, 0, False)
            If mydtb Is Nothing OrElse mydtb.Rows.Count = 0 Then
                objComOper.SendErrorToAm5("0", "'" & ExecuteObjName & "' not found in table = '" & ExecuteTable & "'", ddsErrContext)
                Return False
            End If
            ExecuteObjID = CLng(mydtb.Rows(0).Item("ID"))
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Writes the stored ID (1 to 10) for a symbol type into DBSymbolTypeID and returns True.
    ''' ErrorType, NotYetKnown and any unmapped value return False and leave the output unset. Must
    ''' stay the inverse of ConvertTypeIDToSymbolType.
    ''' </summary>
    Public Shared Function ConvertToDBSymbolTypeID(ByVal inSymbolType As DDSSymbol.SymbolTypes, ByRef DBSymbolTypeID As Long) As Boolean
        Try
            DDSPositionSymbol.ddsErrContext = DDSPositionSymbol.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' These two states exist only in memory and have no stored ID.
            If inSymbolType = DDSSymbol.SymbolTypes.ErrorType OrElse inSymbolType = DDSSymbol.SymbolTypes.NotYetKnown Then
                If objComOper Is Nothing Then
                    objComOper = frmMain.objComOper
                End If
                objComOper.SendErrorToAm5("0", "Symbol type error!", ddsErrContext)
                Return False
            End If

            Select Case inSymbolType
                Case DDSSymbol.SymbolTypes.FreeOnTheFly : DBSymbolTypeID = 1
                Case DDSSymbol.SymbolTypes.FreeEstablished : DBSymbolTypeID = 2
                Case DDSSymbol.SymbolTypes.Door : DBSymbolTypeID = 3
                Case DDSSymbol.SymbolTypes.Input : DBSymbolTypeID = 4
                Case DDSSymbol.SymbolTypes.Output : DBSymbolTypeID = 5
                Case DDSSymbol.SymbolTypes.Controller : DBSymbolTypeID = 6
                Case DDSSymbol.SymbolTypes.Camera : DBSymbolTypeID = 7
                Case DDSSymbol.SymbolTypes.Network : DBSymbolTypeID = 8
                Case DDSSymbol.SymbolTypes.InputsGroup : DBSymbolTypeID = 9
                Case DDSSymbol.SymbolTypes.Map : DBSymbolTypeID = 10
                Case Else
                    objComOper.SendErrorToAm5("0", "Symbol type error!", ddsErrContext)
                    Return False
            End Select
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' True only when a symbol is wrapped and it has a selected diagram node.
    ''' </summary>
    Public Function IsNodeSelected() As Boolean
        Try
            Return (Me.ObjSymbol IsNot Nothing AndAlso Me.ObjSymbol.SelectedNode IsNot Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Formats the current time as a literal for the configured database: Access gets #MM/dd/yyyy
    ''' HH:mm:ss#, with the slashes escaped so the culture's date separator cannot replace them. SQL
    ''' Server gets a quoted string in the format set in the ini file. Any other database type gets
    ''' an empty string.
    ''' </summary>
    Private Function DateString() As String
        Try
            Dim myIni As New DotNetTools.Ini
            If myIni.DBType = enumDBType.Access_MDAC_ADOX Then
                Return "#" + Format(System.DateTime.Now, "MM\/dd\/yyyy HH:mm:ss") + "#"
            ElseIf myIni.DBType = enumDBType.SQL_Server_SQLDMO Then
                Return "'" + Format(System.DateTime.Now, myIni.SQLServerDateFormatNet) + "'"
            Else
                Return DDSPositionSymbol.NULL_STRING
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new position row when IsPositionSymbolNew is True and stores the new key in
    ''' SymbolPositionTagID and outSymbolPositionID. For an existing position it writes nothing and
    ''' returns True once the execute type converts, so updates must go through
    ''' UpdatePositionPropertiesInDB.
    ''' </summary>
    Public Function SavePositionPropertiesInDB(ByVal IsPositionSymbolNew As Boolean, ByRef outSymbolPositionID As Long, ByVal NodeName As String, ByVal MapSOC As Integer) As Boolean
        Try
            Dim DBExecuteType As String = DDSPositionSymbol.NULL_STRING
            ' Checked first, so an invalid execute type fails before any database write, for new
            ' and existing positions alike.
            If Not ConvertToDBExecuteType(ExecuteType, DBExecuteType) Then Return False

            If IsPositionSymbolNew Then
                'Add new position symbol
                Dim DateString As String = Me.DateString()
                ' The node name becomes the positioned name only for new rows; the name of an
                ' existing row is written only by UpdatePositionPropertiesInDB.
                SymbolPositionedName = NodeName

                Dim objDDSDB As New DDSDB
                ' The Map_ID comes from DiagramName without its extension: "17.edd" gives 17. A
                ' non-numeric name makes CLng throw, and the exception is reported and returned as
                ' False. The row's site number is the MapSOC argument, not the SOC field.
                If Not objDDSDB.InsertNewSymbolPosition(ObjSymbol.Tag, ComponentID, IsDisplayAlways, ZoomLevelFrom, _
                                                        ZoomLevelTo, DBExecuteType, ExecuteObjID, _
                                                        CLng(System.IO.Path.GetFileNameWithoutExtension(DiagramName)), DateString, MapSOC, 1, SymbolPositionedName, outSymbolPositionID) Then Return False

                SymbolPositionTagID = outSymbolPositionID
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Writes this instance's fields over its existing position row, matched on
    ''' SymbolPositionTagID, and may first update the wrapped symbol row. The execute type is
    ''' converted before any write, so an invalid type changes nothing.
    ''' </summary>
    Public Function UpdatePositionPropertiesInDB() As Boolean
        Try
            Dim DBExecuteType As String = DDSPositionSymbol.NULL_STRING
            If Not ConvertToDBExecuteType(ExecuteType, DBExecuteType) Then Return False

            'PV 177146 Do not update symbol with tag <= 300, it is not unique !
            If SymbolTagID > 300 AndAlso Not ObjSymbol.UpdateSymbolInDB(0, False) Then Return False

            ' The column, type and value lists are parallel: the nth entry of each describes the
            ' same column. All three must keep the same length (10) and order.
            Dim ColumnsArrayList As New ArrayList
            ColumnsArrayList.Add("Symbol_Tag_ID")
            ColumnsArrayList.Add("Component_ID")
            ColumnsArrayList.Add(IS_DISPLAY_ALWAYS)
            ColumnsArrayList.Add("Zoom_Level_From")
            ColumnsArrayList.Add("Zoom_Level_To")
            ColumnsArrayList.Add("Execute_Type")
            ColumnsArrayList.Add("Executed_Obj_ID")
            ColumnsArrayList.Add("Diagram_Update_Date_Time")
            ColumnsArrayList.Add("Symbol_Positioned_Name")
            ColumnsArrayList.Add("SOC")

            Dim TypesArrayList As New ArrayList
            TypesArrayList.Add("Long")
            TypesArrayList.Add("Long")
            TypesArrayList.Add("Yes/No")
            TypesArrayList.Add("Integer")
            TypesArrayList.Add("Integer")
            TypesArrayList.Add("String")
            TypesArrayList.Add("Long")
            TypesArrayList.Add("Date/Time")
            TypesArrayList.Add("String")
            TypesArrayList.Add("Integer")

            Dim ValuesArrayList As New ArrayList
            ValuesArrayList.Add(SymbolTagID)
            ValuesArrayList.Add(ComponentID)
            ValuesArrayList.Add(IsDisplayAlways)
            ValuesArrayList.Add(ZoomLevelFrom)
            ValuesArrayList.Add(ZoomLevelTo)
            ValuesArrayList.Add(DBExecuteType)
            ValuesArrayList.Add(ExecuteObjID)
            ' The stored update time is today's date turned to a string, not the
            ' DiagramUpdateDateTime field.
            ValuesArrayList.Add(System.DateTime.Today.ToString)
            ValuesArrayList.Add(SymbolPositionedName)
            ValuesArrayList.Add(SOC)


            Dim objDDSDB As New DDSDB
            Return objDDSDB.UpdateByKey("SYMBOL_POSITION_PROPERTY", _
                                        "Symbol_Position_Tag_ID", "Long", SymbolPositionTagID.ToString, _
                                        ColumnsArrayList, TypesArrayList, ValuesArrayList, Nothing, Nothing, Nothing, 1, 0, Nothing, False)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Loads the position row, if there is one, and then the symbol row. It returns the symbol's
    ''' DataTable, or Nothing if a step fails. With position tag 0 only the symbol is loaded, using
    ''' the tag already on ObjSymbol.
    ''' </summary>
    Public Overridable Function LoadObjectsFromDB() As System.Data.DataTable
        Try
            Dim mydtb As DataTable = Nothing
            If SymbolPositionTagID = 0 Then
                mydtb = LoadSymbolFromDBAndSetAppropPositionAttributes()
            Else
                ' Loading the position first sets ObjSymbol.Tag from the row, so the symbol load
                ' that follows reads the symbol this position refers to. The position table in
                ' mydtb is then replaced by the symbol table.
                If LoadPositionAndSetAttributes(mydtb) Then
                    mydtb = LoadSymbolFromDBAndSetAppropPositionAttributes()
                Else            'Position was not found, return Nothing
                    Return Nothing
                End If
            End If
            Return mydtb
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Default header text for the property screen, from the translation object; subclasses may
    ''' override it.
    ''' </summary>
    Public Overridable Function GetSymbolPositionPropertyHeader() As String
        Try
            Return objTranslation.GENERAL_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets the in-memory type and writes its stored ID into ObjSymbol.TypeID. For ErrorType or
    ''' NotYetKnown, SymbolType is still changed while the method returns False.
    ''' </summary>
    Public Overridable Function SetType(ByVal inSymbolType As DDSSymbol.SymbolTypes) As Boolean
        Try
            SymbolType = inSymbolType
            Return ConvertToDBSymbolTypeID(SymbolType, ObjSymbol.TypeID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the table that holds the execute target: Action, Camera, Process or Map. None and
    ''' OpenPropertiesScreen use the NO_EXECUTE_TABLE placeholder. Any other value, including
    ''' ErrorType, returns False and leaves ExecuteTable unchanged.
    ''' </summary>
    Private Function SetExecuteTableFromType() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Select Case ExecuteType
                Case ExecuteTypes.ActivateAction : ExecuteTable = "Action"
                Case ExecuteTypes.ActivateCamera : ExecuteTable = "Camera"
                Case ExecuteTypes.ActivateProcess : ExecuteTable = "Process"
                Case ExecuteTypes.SelectMap : ExecuteTable = "Map"
                Case ExecuteTypes.None, _
                        ExecuteTypes.OpenPropertiesScreen : ExecuteTable = NO_EXECUTE_TABLE
                Case Else
                    objComOper.SendErrorToAm5("0", "Execute type error! - '" & CInt(ExecuteType) & "'", ddsErrContext)
                    Return False
            End Select
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Loads the wrapped symbol and copies its tag and converted type into this position.
    ''' LastSavedSymbolType is set to match. If no symbol table is returned, the fields stay as they
    ''' were and Nothing is passed on.
    ''' </summary>
    Private Function LoadSymbolFromDBAndSetAppropPositionAttributes() As DataTable
        Try
            Dim mydtb As DataTable = ObjSymbol.LoadFromDB
            If mydtb IsNot Nothing Then
                SymbolTagID = ObjSymbol.Tag
                SymbolType = ConvertTypeIDToSymbolType()
                LastSavedSymbolType = SymbolType
                ' A TypeID outside 1 to 10 turns the whole load into a failure, even though the
                ' symbol row was read.
                If SymbolType = DDSSymbol.SymbolTypes.ErrorType Then
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Symbol type is ErrorType!'", ddsErrContext)
                    Return Nothing
                End If
            End If
            Return mydtb
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads this instance's position row into dtb, which the caller receives ByRef, and applies it
    ''' through SetAttributesFromDBRecord. The result is False if the row is missing or cannot be
    ''' applied.
    ''' </summary>
    Private Function LoadPositionAndSetAttributes(ByRef dtb As DataTable) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Dim objDDSDB As New DDSDB
            dtb = objDDSDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", SymbolPositionTagID.ToString, 1, True)
            Dim row As DataRow
            If dtb Is Nothing Then
                objComOper.SendErrorToAm5("0", "No symbol record found for SymbolID = '" & SymbolPositionTagID & "'", ddsErrContext)
                Return False
            End If
            ' Only the first row is used, since the lookup is by the position's unique tag.
            row = dtb.Rows(0)
            Return SetAttributesFromDBRecord(row)
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Instance overload that converts the wrapped symbol's TypeID through the shared mapping.
    ''' </summary>
    Private Function ConvertTypeIDToSymbolType() As DDSSymbol.SymbolTypes
        Try
            Return ConvertTypeIDToSymbolType(ObjSymbol.TypeID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Gives the string code stored in the Execute_Type column. It must match
    ''' ConvertFromDBExecuteType exactly: a code written here but not recognised there would load as
    ''' ErrorType.
    ''' </summary>
    Private Function ConvertToDBExecuteType(ByVal inExecuteType As ExecuteTypes, ByRef DBExecuteType As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Select Case inExecuteType
                Case ExecuteTypes.ActivateAction : DBExecuteType = "ACTION"
                Case ExecuteTypes.ActivateCamera : DBExecuteType = "CAMERA"
                Case ExecuteTypes.ActivateProcess : DBExecuteType = "PROCESS"
                Case ExecuteTypes.OpenPropertiesScreen : DBExecuteType = "OPEN_PROPERTIES"
                Case ExecuteTypes.SelectMap : DBExecuteType = "MAP"
                Case ExecuteTypes.None : DBExecuteType = "NOTHING_CHECKED"
                Case ExecuteTypes.ErrorType
                    objComOper.SendErrorToAm5("0", "Execute type is ErrorType!", ddsErrContext)
                    Return False
                Case Else
                    objComOper.SendErrorToAm5("0", "Execute type failure!", ddsErrContext)
                    Return False
            End Select
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Parses a stored Execute_Type code into ExecuteType. Matching is exact and case-sensitive.
    ''' Any other string, including an empty one, sets ErrorType and returns False.
    ''' </summary>
    Private Function ConvertFromDBExecuteType(ByVal DBExecuteType As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Select Case DBExecuteType
                Case "ACTION" : ExecuteType = ExecuteTypes.ActivateAction
                Case "CAMERA" : ExecuteType = ExecuteTypes.ActivateCamera
                Case "PROCESS" : ExecuteType = ExecuteTypes.ActivateProcess
                Case "OPEN_PROPERTIES" : ExecuteType = ExecuteTypes.OpenPropertiesScreen
                Case "MAP" : ExecuteType = ExecuteTypes.SelectMap
                Case "NOTHING_CHECKED"
                    ExecuteType = ExecuteTypes.None
                Case Else
                    ExecuteType = ExecuteTypes.ErrorType
                    objComOper.SendErrorToAm5("0", "Execute type is ErrorType!", ddsErrContext)
                    Return False
            End Select
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

End Class
