Imports System.Reflection
Imports System.Runtime.InteropServices
Imports DotNetTools
Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

''' <summary>
''' Query and update helper over the application's OLE DB database. Most methods build SQL text in
''' the strCommand field. They run it through GetDataTableResult, GetFirstReturnedObjectQuery,
''' UpdateTable, AlterTable or ValidateRecordUpdated. Each of those executors uses the already-open
''' connection in frmMain.DBConnection. Most failures are caught inside the method that hits them.
''' They are reported through objComOper.SendErrorToAm5 and turned into Nothing, False, 0 or -1, so
''' callers must check the return value.
''' </summary>
Public Class DDSDB

#Region "Declarations"
    REM *******************************************************************
    REM App defaults:
    Public Const MAX_NET_CONTROLLERS As Integer = 32
    REM *******************************************************************
    REM Data access table names:
    Public Const ACTION_TABLE As String = "Action"
    Public Const PROCESS_TABLE As String = "Process"
    Public Const CAMERA_TABLE As String = "Camera"
    ''' <summary>
    ''' MAP_TABLE is compared against the table name in GetRecordsBySOCsArrList. For Map queries
    ''' outside multi-site mode, that comparison adds rows with SOC 0.
    ''' </summary>
    Public Const MAP_TABLE As String = "Map"
    REM *******************************************************************
    Private Const ERR_CONNECTION As String = "ConnectionFailure"
    Private Const ERR_ADAPTOR As String = "AdaptorFailure"
    Private Const ERR_MISC As String = "MiscFailure"
    Private Const ERR_EXECUTE As String = "ExecuteFailure"
    Private Const SELECT_COMMAND_FETCH_TYPE As String = "SelectCommand"
    Private Const TABLE_NAME_FETCH_TYPE As String = "TableName"
    Private Const NULL_STRING As String = ""
    REM *******************************************************************
    REM Table Names:
    Public Const SYMBOL_PROPERTY_TABLE As String = "SYMBOL_PROPERTY"
    ''' <summary>
    ''' CONTROLLER_TABLE is one of the component tables that GetNotConnectedComponentsNames maps to
    ''' a Symbol_Type_ID.
    ''' </summary>
    Public Const CONTROLLER_TABLE As String = "Controller"
    Public Const SYMBOL_POSITION_PROPERTY_TABLE As String = "SYMBOL_POSITION_PROPERTY"
    Public Const ANIMATION_GROUPS_TABLE As String = "ANIMATION_GROUPS"
    REM *******************************************************************
    Private AppUserID As Long
    ''' <summary>
    ''' ObjIni supplies DBType and SQLServerDateFormatNet. DBType 1 and 2 pick Access or SQL Server
    ''' date formatting and the Mid or SUBSTRING prefix function.
    ''' </summary>
    Private ObjIni As Ini
    Private objPublicConstants As WELDAVIKPublicConstants
    Private AccessConnectionString As String
    Private SQLConnectionString As String
    ''' <summary>
    ''' Holds the last connection string passed to OpenConnection. The query helpers never read it;
    ''' they use frmMain.DBConnection.
    ''' </summary>
    Private strConnection As String
    Private Connection As OleDbConnection
    ''' <summary>
    ''' Every execution helper replaces this with a fresh command from the shared connection, so it
    ''' only ever refers to the most recent statement.
    ''' </summary>
    Private Command As OleDbCommand
    ''' <summary>
    ''' Scratch SQL text shared by the whole instance. UpdateTable and AlterTable execute this field
    ''' rather than their argument, so a caller must assign strCommand immediately before calling
    ''' them, as every caller here does.
    ''' </summary>
    Private strCommand As String
    ''' <summary>
    ''' Prefix for error contexts, built as assembly name, "_Version_", version, "_", type name and
    ''' "_". It is Shared, so every DDSDB instance rebuilds the same value in its constructor.
    ''' </summary>
    Public Shared messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Prefix plus the current method name. Because it is Shared and nested helpers overwrite it, a
    ''' report made after a nested call may carry the inner helper's method name.
    ''' </summary>
    Public Shared weldavikErrContext As String
    ''' <summary>
    ''' Win32 ANSI entry point that writes a string to an attached debugger.
    ''' </summary>
    Public Declare Ansi Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpBuffer As String)
    ''' <summary>
    ''' Shared error reporter taken from frmMain by the constructor. The Shared method
    ''' IsDataTableEmpty also reports through it, so a DDSDB must have been constructed before that
    ''' path can report.
    ''' </summary>
    Public Shared objComOper As WELDAVIKComOper

    ''' <summary>
    ''' Values match the ObjIni.DBType codes. GetDataBaseType turns DBType 1 into Access and DBType
    ''' 2 into SQL.
    ''' </summary>
    Private Enum DataBaseTypes
        Access = 1
        SQL = 2
    End Enum
#End Region

    ''' <summary>
    ''' Captures frmMain.objComOper and frmMain.AppUserID, so frmMain must already hold them. The
    ''' reporter is assigned before WELDAVIKPublicConstants, which receives it. If construction
    ''' fails before the reporter exists, the catch stays silent.
    ''' </summary>
    Public Sub New()
        Try
            ' For example, this gives "<assembly>_Version_<version>_<namespace>.DDSDB_", because
            ' ToString is not overridden in this class and so returns the full type name.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString() & "_" & Me.ToString() & "_"
            objComOper = frmMain.objComOper
            ObjIni = New Ini()
            objPublicConstants = New WELDAVIKPublicConstants(objComOper)
            AppUserID = frmMain.AppUserID
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for Nothing, missing Rows or zero rows, so callers can use one test before
    ''' indexing Rows(0). IsFound is its exact inverse.
    ''' </summary>
    Public Shared Function IsDataTableEmpty(ByVal dtb As DataTable) As Boolean
        Try
            If dtb Is Nothing OrElse dtb.Rows Is Nothing OrElse dtb.Rows.Count = 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the DISTINCT SOC values of MAP rows that symbols of Symbol_Type_ID 10 on map MapID
    ''' point to through Component_ID. For example, if three such symbols point at maps with SOC 3,
    ''' 3 and 7, the list is {3, 7} as Long values. It returns Nothing when there are no rows or an
    ''' error occurs, never an empty list.
    ''' </summary>
    Public Function GetSymbolMapsSOCsArrList(ByVal MapID As Long) As ArrayList
        Dim dtb As DataTable
        Dim SOCsArrList As ArrayList
        Dim i As Integer
        Try
            strCommand = "SELECT DISTINCT MAP.SOC FROM (SYMBOL_POSITION_PROPERTY INNER JOIN  SYMBOL_PROPERTY ON SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID) INNER JOIN  MAP ON SYMBOL_POSITION_PROPERTY.Component_ID = MAP.ID  WHERE(SYMBOL_POSITION_PROPERTY.Map_ID = " & MapID.ToString() & ") And (SYMBOL_PROPERTY.Symbol_Type_ID = " & CLng(10).ToString() & ")"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If IsDataTableEmpty(dtb) Then
                Return Nothing
            End If
            SOCsArrList = New ArrayList()
            For i = 0 To dtb.Rows.Count - 1
                SOCsArrList.Add(CLng(dtb.Rows(i)("SOC")))
            Next
            Return SOCsArrList
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Grants read-write access in two steps. First, a user whose level has AllScreen = 1 passes
    ''' for every screen. Otherwise the user needs an AUTSCN row for this screen with Mode = 1. The
    ''' user is identified by frmMain.UserID, not by AppUserID.
    ''' </summary>
    Public Function IsExistReadWriteScreenModeInAuthLevel(ByVal ScreenID As Long) As Boolean
        Dim dtb As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' Any returned row ends the check with True, so the per-screen query runs only for
            ' levels without the AllScreen flag.
            strCommand = "SELECT AUTLVL.Name FROM AUTLVL INNER JOIN [USER]ON AUTLVL.ID = [USER].[Level]  WHERE (AUTLVL.AllScreen = 1)AND([USER].ID = " & frmMain.UserID.ToString() & ")"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If Not IsDataTableEmpty(dtb) Then
                Return True
            End If
            ' The screen ID is quoted as text against AUTSCN.Menu. Only Mode 1 rows count; rows
            ' with other modes leave the result False.
            strCommand = "SELECT AUTSCN.Mode FROM AUTSCN INNER JOIN (AUTLVL INNER JOIN [USER] ON AUTLVL.ID =   [USER].Level)  ON AUTSCN.Authlvl = AUTLVL.ID WHERE([USER].ID = " & frmMain.UserID.ToString() & ")AND(AUTSCN.Menu = '" & ScreenID.ToString() & "')AND (AUTSCN.Mode = 1)"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            Return Not IsDataTableEmpty(dtb)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills SOCsArrList and ModesArrList as parallel lists: entry i of each comes from the same
    ''' USERSOC row. Only rows with Mode &gt; 0 are read, and Mode is narrowed with CByte. It
    ''' returns False with the ByRef lists untouched when the user has no such rows.
    ''' </summary>
    Public Function GetUserSocsAndModes(ByRef SOCsArrList As ArrayList, ByRef ModesArrList As ArrayList, ByRef ServersArrList As ArrayList, ByVal IsMultiSite As Boolean) As Boolean
        Dim dtb As DataTable
        Dim i, j As Integer
        Try
            strCommand = "SELECT SOC_ID, Mode FROM USERSOC WHERE USER_ID = " & AppUserID.ToString() & " AND Mode > 0"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If IsDataTableEmpty(dtb) Then
                Return False
            End If
            SOCsArrList = New ArrayList()
            ModesArrList = New ArrayList()
            For i = 0 To dtb.Rows.Count - 1
                SOCsArrList.Add(CLng(dtb.Rows(i)("SOC_ID")))
                ModesArrList.Add(CByte(dtb.Rows(i)("Mode")))
            Next
            ' In single-site mode ServersArrList is not assigned at all, so it keeps whatever the
            ' caller passed in.
            If Not IsMultiSite Then
                Return True
            End If
            ' Server names come from a second query over the same USERSOC filter. In multi-site
            ' mode, an empty name result turns the whole call into False even though the SOC and
            ' mode lists are already filled.
            strCommand = "SELECT Name From SOC  WHERE (ID IN (SELECT SOC_ID FROM USERSOC WHERE (USER_ID = " & AppUserID.ToString() & ") AND (Mode > 0)))"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If IsDataTableEmpty(dtb) Then
                Return False
            End If
            ServersArrList = New ArrayList()
            For j = 0 To dtb.Rows.Count - 1
                ServersArrList.Add(CStr(dtb.Rows(j)("Name")))
            Next
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Delegates to GetRecordsBySOCsArrList. It selects every column of TableName where SOC matches
    ''' any entry of UserSocsArrList, ordered by OrderBy when that is given.
    ''' </summary>
    Public Function GetAllRecordsByUserID(ByVal TableName As String, ByVal OrderBy As String, ByVal IsMultiSite As Boolean, ByVal UserSocsArrList As ArrayList) As DataTable
        Try
            Return GetRecordsBySOCsArrList(UserSocsArrList, TableName, OrderBy, IsMultiSite)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same query as GetAllRecordsByUserID with the parameters in a different order. An empty or
    ''' Nothing SOC list yields Nothing after an error report.
    ''' </summary>
    Public Function GetRecordsBySOC(ByVal TableName As String, ByVal UserSocsArrList As ArrayList, ByVal OrderBy As String, ByVal IsMultiSite As Boolean) As DataTable
        Try
            Return GetRecordsBySOCsArrList(UserSocsArrList, TableName, OrderBy, IsMultiSite)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up the ID of the row whose Name equals the given text exactly (apostrophes are doubled
    ''' by BuildSQLCommand). It returns the first match's ID. Zero is returned both when nothing
    ''' matches and when an error occurs.
    ''' </summary>
    Public Function GetIDByName(ByVal TableName As String, ByVal Name As String) As Long
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            Dim dtb As DataTable = GetByKey(TableName, "Name", "String", Name, 1, False)
            If IsDataTableEmpty(dtb) Then
                Return 0
            End If
            Return CLng(dtb.Rows(0)("ID"))
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns each distinct network ID and name that has at least one controller. An empty result
    ''' is reported but still returned as an empty table, so callers must test rows themselves.
    ''' Nothing is returned only on an exception.
    ''' </summary>
    Public Function GetNetworksName() As DataTable
        Dim dtb As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            strCommand = "SELECT distinct Controller.ID_Net, Network.Name FROM Controller INNER JOIN Network ON Controller.ID_NET = Network.ID"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If IsDataTableEmpty(dtb) Then
                objComOper.SendErrorToAm5("0", "No network name found in DataBase!", weldavikErrContext)
            End If
            Return dtb
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Counts controllers per ID_NET and returns the largest count and the number of networks. For
    ''' example, networks with 3, 7 and 5 controllers give NumberOfNetworks = 3 and
    ''' NetMaxExistControllers = 7.
    ''' </summary>
    Public Sub GetNetworksInfo(ByRef NetMaxExistControllers As Integer, ByRef NumberOfNetworks As Integer)
        Dim dtb As DataTable
        Dim NetControllers, i As Integer
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            strCommand = "SELECT count(*) as total from controller group by ID_NET"
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            ' On an empty Controller table only NetMaxExistControllers is set, to
            ' MAX_NET_CONTROLLERS. NumberOfNetworks keeps the caller's value.
            If IsDataTableEmpty(dtb) Then
                objComOper.SendErrorToAm5("0", "Controller table is empty!", weldavikErrContext)
                NetMaxExistControllers = MAX_NET_CONTROLLERS
            Else
                NumberOfNetworks = dtb.Rows.Count
                NetMaxExistControllers = 0
                For i = 0 To dtb.Rows.Count - 1
                    NetControllers = CInt(dtb.Rows(i)("total"))
                    If NetControllers > NetMaxExistControllers Then
                        NetMaxExistControllers = NetControllers
                    End If
                Next
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of IsDataTableEmpty: True only when the table exists and has at least one row.
    ''' </summary>
    Public Function IsFound(ByVal dtb As DataTable) As Boolean
        Try
            If dtb Is Nothing OrElse dtb.Rows Is Nothing OrElse dtb.Rows.Count <= 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Counts rows whose field starts with WhereFieldValue, using the prefix form of the WHERE
    ''' clause. It returns -1 when the select failed, or when no rows came back while
    ''' AtLeastOneRecordExpected is True. With AtLeastOneRecordExpected False an empty result gives
    ''' 0, and an exception also gives 0.
    ''' </summary>
    Public Function NumberOfRecordsByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, Optional ByVal AtLeastOneRecordExpected As Boolean = True) As Integer
        Try
            ' The fixed 1 and False mean GetByStartsWithString never checks the row count itself,
            ' so every count reaches the test below.
            Dim dtb As DataTable = GetByStartsWithString(strTable, WhereFieldName, WhereFieldType, WhereFieldValue, 1, False)
            If dtb Is Nothing OrElse dtb.Rows Is Nothing OrElse (AtLeastOneRecordExpected AndAlso dtb.Rows.Count = 0) Then
                Return -1
            End If
            Return dtb.Rows.Count
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return 0
    End Function

    Public Function CountTableRecords(ByVal strTable As String) As Integer
        Dim objResult As Object
        Dim strSQL As String
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' The table name is bracketed so names that are reserved words or contain spaces still
            ' parse. ExecuteScalar returns the single count value, and a Nothing result becomes 0.
            strSQL = "SELECT count(*)FROM [" & strTable & "]"
            objResult = GetFirstReturnedObjectQuery(strSQL, Nothing, True)
            If objResult Is Nothing Then
                Return 0
            End If
            Return CInt(objResult)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Runs a Select built with IsStarsWithStringRequired True. For a String key this matches rows
    ''' whose field begins with the value; Long and Date/Time keys still use equality.
    ''' </summary>
    Public Function GetByStartsWithString(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, Optional ByVal ShouldTestTheResult As Boolean = True) As DataTable
        Dim dtb As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            strCommand = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing, True)
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            ' When the check is on, a row count different from ExpectedNumberOfResultRows is
            ' reported with the SQL text and Nothing is returned. If the select itself returned
            ' Nothing, reading Rows throws here, and the catch returns Nothing instead.
            If ShouldTestTheResult AndAlso dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                objComOper.SendErrorToAm5("0", "Wrong result rows! " & strCommand, weldavikErrContext)
                Return Nothing
            End If
            Return dtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Selects every row of the table, with ORDER BY appended verbatim only when OrderBy is
    ''' non-empty. Nothing means a build or query failure; an empty table means no rows.
    ''' </summary>
    Public Function GetAllRecords(ByVal strTable As String, ByVal OrderBy As String) As DataTable
        Dim dtb As DataTable
        Try
            strCommand = BuildSQLCommand("Select", strTable, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False)
            If OrderBy IsNot Nothing AndAlso OrderBy <> "" Then
                strCommand = strCommand & " ORDER BY " & OrderBy
            End If
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            Return dtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads every row of TableName for one SOC into the ByRef table. With ShouldBeFound False the
    ''' result is True even for zero rows. With ShouldBeFound True, zero rows or a failed query give
    ''' False, although dtb is still assigned.
    ''' </summary>
    Public Function GetAllComponentsNames(ByRef dtb As DataTable, ByVal TableName As String, ByVal ShouldBeFound As Boolean, ByVal MapSOC As Long) As Boolean
        Try
            strCommand = "Select * from [" & TableName & "] where SOC = " & MapSOC.ToString()
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If ShouldBeFound Then
                If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Fills dtb with rows the user can still place on a map. For component tables, these are rows
    ''' of the SOC that no symbol of the matching type references through Component_ID. For MAP,
    ''' these are all maps in any SOC the user holds with Mode &gt; 0. For any other table, these
    ''' are all rows of MapSOC.
    ''' </summary>
    Public Function GetNotConnectedComponentsNames(ByRef dtb As DataTable, ByVal TableName As String, ByVal MapSOC As Long, ByVal UserID As Long) As Boolean
        Dim IsComponentTable As Boolean
        Dim strSQL As String
        Try
            Select Case TableName
                ' Only these six names take the not-yet-placed filter. The comparison is on the
                ' exact string passed in.
                Case "Reader", "Input", "Output", CAMERA_TABLE, CONTROLLER_TABLE, "Network"
                    IsComponentTable = True
                Case Else
                    IsComponentTable = False
            End Select
            If IsComponentTable Then
                ' The open subquery is completed below with the table's Symbol_Type_ID: Reader 3,
                ' Input 4, Output 5, Camera 7, Controller 6, Network 8. Then "))" closes the IN
                ' list and the outer condition.
                strSQL = "Select * from [" & TableName & "] where SOC = " & MapSOC.ToString() & " AND  (ID not in ( SELECT distinct SYMBOL_POSITION_PROPERTY.Component_ID  FROM SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY ON  SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID where Symbol_Type_ID = "
                Select Case TableName
                    Case "Reader"
                        strCommand = strSQL & CLng(3).ToString()
                    Case "Input"
                        strCommand = strSQL & CLng(4).ToString()
                    Case "Output"
                        strCommand = strSQL & CLng(5).ToString()
                    Case CAMERA_TABLE
                        strCommand = strSQL & CLng(7).ToString()
                    Case CONTROLLER_TABLE
                        strCommand = strSQL & CLng(6).ToString()
                    Case "Network"
                        strCommand = strSQL & CLng(8).ToString()
                End Select
                strCommand = strCommand & "))"
            ElseIf TableName = "MAP" Then
                ' MapSOC is ignored on this branch. UserID selects the SOCs instead, so a user
                ' with several sites sees maps from all of them.
                strCommand = "Select * from [" & TableName & "] where SOC in (SELECT SOC_ID From userSOC WHERE USER_ID=" & UserID.ToString() & " AND Mode>0)"
            Else
                strCommand = "Select * from [" & TableName & "] where SOC = " & MapSOC.ToString()
            End If
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            ' True only says the query ran; an empty table still returns True.
            Return dtb IsNot Nothing
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs an equality Select on one key. When ShouldTestTheResult is True and the row count
    ''' differs from ExpectedNumberOfResultRows, it returns Nothing without a report, unlike
    ''' GetByStartsWithString. With the test off, any row count, including zero, is returned.
    ''' </summary>
    Public Function GetByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, Optional ByVal ShouldTestTheResult As Boolean = True) As DataTable
        Dim dtb As DataTable
        Try
            strCommand = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing, False)
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If ShouldTestTheResult AndAlso dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                Return Nothing
            End If
            Return dtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Two-key form of GetByKey. Both conditions are joined with AND by BuildSQLCommand2Keys, and
    ''' the same optional row-count check applies.
    ''' </summary>
    Public Function GetBy2Keys(ByVal strTable As String, ByVal WhereFieldName As String, ByVal SecondWhereFieldName As String, ByVal WhereFieldType As String, ByVal SecondWhereFieldType As String, ByVal WhereFieldValue As String, ByVal SecondWhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, Optional ByVal ShouldTestTheResult As Boolean = True) As DataTable
        Dim dtb As DataTable
        Try
            strCommand = BuildSQLCommand2Keys("Select", strTable, WhereFieldName, SecondWhereFieldName, WhereFieldType, SecondWhereFieldType, WhereFieldValue, SecondWhereFieldValue, Nothing, Nothing, Nothing, False)
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            If ShouldTestTheResult AndAlso dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                Return Nothing
            End If
            Return dtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens a new connection and hands ownership to the caller, who must close and dispose it. On
    ''' any failure the half-built connection is disposed in Finally and Nothing is returned. The
    ''' string is kept in strConnection.
    ''' </summary>
    Public Function OpenConnection(ByVal ConnectionString As String) As OleDbConnection
        Dim IsFailed As Boolean
        Dim NewConnection As OleDbConnection = Nothing
        Try
            IsFailed = False
            strConnection = ConnectionString
            NewConnection = New OleDbConnection(strConnection)
            NewConnection.Open()
            Return NewConnection
        Catch ex As OleDbException
            IsFailed = True
            ' The state check keeps a connection failure report to the case where the open
            ' actually failed.
            If NewConnection.State <> ConnectionState.Open Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), ERR_CONNECTION, weldavikErrContext)
            End If
            Return Nothing
        Catch ex As Exception
            IsFailed = True
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ERR_MISC & "-" & ex.Message, weldavikErrContext)
            Return Nothing
        Finally
            Try
                If IsFailed Then
                    CloseAndDisposeConnection(NewConnection)
                End If
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Returns the ANIMATION_GROUPS rows for one symbol type. GetDataTableResult overwrites the
    ''' ByRef Connection with frmMain.DBConnection, so the caller's variable ends up referring to
    ''' the shared connection.
    ''' </summary>
    Public Function GetPaletteAnimationGroups(ByVal SymbolTypeID As Long, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Try
            strCommand = "select * from ANIMATION_GROUPS where Symbol_Type_ID = " & CStr(SymbolTypeID)
            Return GetDataTableResult(strCommand, False, Connection, ToCloseConnection)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the animation groups of the symbol type that the given tag belongs to. The join
    ''' copies SYMBOL_PROPERTY columns into each row. As above, the ByRef Connection is replaced
    ''' with the shared connection.
    ''' </summary>
    Public Function GetSymbolTagAnimationGroups(ByVal SymbolTagID As Long, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Try
            strCommand = "SELECT * FROM (ANIMATION_GROUPS INNER JOIN SYMBOL_PROPERTY ON ANIMATION_GROUPS.Symbol_Type_ID = SYMBOL_PROPERTY.Symbol_Type_ID)WHERE SYMBOL_PROPERTY.Symbol_Tag_ID = " & CStr(SymbolTagID)
            Return GetDataTableResult(strCommand, False, Connection, ToCloseConnection)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the Caption of one COMPONENT_ANIMATION_STATES row. An ID of "0" shows a message box
    ''' and returns Nothing without querying.
    ''' </summary>
    Public Function GetStateNameDB(ByVal strStateID As String, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As String
        Dim dtb As DataTable
        Try
            If strStateID = "0" Then
                MsgBox("State ID can not be found!", MsgBoxStyle.OkOnly)
                Return Nothing
            End If
            ' Long.Parse both checks and normalises the ID. Text such as "7" becomes 7, and
            ' non-numeric text throws, which the catch turns into Nothing.
            strCommand = "select * from COMPONENT_ANIMATION_STATES where ID = " & Long.Parse(strStateID).ToString()
            dtb = GetDataTableResult(strCommand, False, Connection, ToCloseConnection)
            If dtb Is Nothing Then
                Return Nothing
            End If
            ' An empty result makes Rows(0) throw, so a missing state also ends in the catch and
            ' returns Nothing after a report.
            Return dtb.Rows(0)("Caption").ToString()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts Zoom_Level_From and Zoom_Level_To to int columns unless Zoom_Level_From already
    ''' reads back as Int32. Zoom_Level_To is altered only if the first ALTER succeeded, so a False
    ''' return can leave just the first column changed.
    ''' </summary>
    Public Function AlterTableZoomFieldsType() As Boolean
        Try
            Dim dtb As DataTable = New DataTable()
            ' The row with tag 1 is fetched only to read column types. Fill still creates the
            ' columns when no row matches, so an empty result is enough.
            dtb = GetByKey(SYMBOL_POSITION_PROPERTY_TABLE, "Symbol_Position_Tag_ID", "Long", "1", 1, False)
            If dtb.Columns("Zoom_Level_From").DataType.FullName = "System.Int32" Then
                Return True
            End If
            ' AlterTable executes strCommand, which is why the statement is assigned to the field
            ' before each call.
            strCommand = "ALTER TABLE SYMBOL_POSITION_PROPERTY ALTER COLUMN Zoom_Level_From [int] NULL"
            If AlterTable(strCommand) Then
                strCommand = "ALTER TABLE SYMBOL_POSITION_PROPERTY ALTER COLUMN Zoom_Level_To [int] NULL"
                Return AlterTable(strCommand)
            End If
            Return False
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds and runs an UPDATE that sets the listed fields on the rows matching one key. Success
    ''' depends only on UpdateTable. With ExpectedNumberOfResultRows greater than 0 the affected
    ''' count must match it; otherwise any count, including zero, is accepted.
    ''' </summary>
    Public Function UpdateByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal arrListFieldsNameToBeUpdated As ArrayList, ByVal arrListFieldsType As ArrayList, ByVal arrListNewValues As ArrayList, ByVal TestFieldname As String, ByVal TestFieldType As String, ByVal TestFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, ByRef outID As Long, ByVal OutIDFieldName As String, Optional ByVal ShouldValidateRecordUpdated As Boolean = True) As Boolean
        Try
            ' The three lists are read by index, so they must have the same length and order.
            ' String and Date/Time values are quoted by BuildSQLCommand, and other values are
            ' inserted as-is.
            strCommand = BuildSQLCommand("Update", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, arrListFieldsNameToBeUpdated, arrListFieldsType, arrListNewValues, False)
            If Not UpdateTable(strCommand, ExpectedNumberOfResultRows) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Deletes rows matching one key and checks the affected-row count through UpdateTable. It then
    ''' re-runs a Select on the same key and returns True whenever that Select itself succeeds,
    ''' whatever number of rows it finds.
    ''' </summary>
    Public Function DeleteByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer) As Boolean
        Try
            strCommand = BuildSQLCommand("Delete", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing, False)
            If Not UpdateTable(strCommand, ExpectedNumberOfResultRows) Then
                Return False
            End If
            ' ValidateRecordUpdated gives Nothing only when the connection is missing or the
            ' select fails.
            Dim strSQL As String = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing, False)
            Return ValidateRecordUpdated(strSQL) IsNot Nothing
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Two-key delete. The affected-row check uses both keys.
    ''' </summary>
    Public Function DeleteBy2Keys(ByVal strTable As String, ByVal WhereFieldName As String, ByVal SecondWhereFieldName As String, ByVal WhereFieldType As String, ByVal SecondWhereFieldType As String, ByVal WhereFieldValue As String, ByVal SecondWhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer) As Boolean
        Try
            strCommand = BuildSQLCommand2Keys("Delete", strTable, WhereFieldName, SecondWhereFieldName, WhereFieldType, SecondWhereFieldType, WhereFieldValue, SecondWhereFieldValue, Nothing, Nothing, Nothing, False)
            If Not UpdateTable(strCommand, ExpectedNumberOfResultRows) Then
                Return False
            End If
            ' The follow-up Select is built from the first key only, so rows that share that key
            ' but not the second key still appear in the check.
            Dim strSQL As String = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing, False)
            Return ValidateRecordUpdated(strSQL) IsNot Nothing
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Inserts a SYMBOL_PROPERTY row under a newly computed Symbol_Tag_ID. It then reads the row
    ''' back by name and returns the stored ID through SymbolID. Name, description and palette name
    ''' must not be Nothing, because Contains on Nothing throws and ends in the catch with False.
    ''' </summary>
    Public Function InsertNewSymbol(ByVal strNameFieldValue As String, ByVal strDescrFieldValue As String, ByVal lngAnimationGroupIDFieldValue As Long, ByVal strShapeTypeFieldValue As String, ByVal strUpdateDateTimeFieldValue As String, ByVal strPaletteNameFieldValue As String, ByVal lngSOCFieldValue As Long, ByVal lngSymbolTypeIDValue As Long, ByVal ExpectedNumberOfResultRows As Integer, ByRef SymbolID As Long) As Boolean
        Dim NewSymbolTagID As Long
        Dim dtb As DataTable
        Dim IsSystemSymbol As Short
        Dim SQLServerDateFormat, strSQL As String
        Try
            IsSystemSymbol = 0
            SQLServerDateFormat = Nothing
            ' The next tag is the current maximum plus one, but never below 10000. For example, an
            ' empty table or NULL maximum gives 10000, a maximum of 9500 gives 10000, and a
            ' maximum of 10042 gives 10043.
            strSQL = "select Max(Symbol_Tag_ID) from SYMBOL_PROPERTY"
            dtb = GetDataTableResult(strSQL, False, Nothing, False)
            If dtb Is Nothing OrElse dtb.Rows Is Nothing Then
                weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5("0", strSQL & " Error!", weldavikErrContext)
                Return False
            ElseIf dtb.Rows.Count = 0 OrElse IsDBNull(dtb.Rows(0)(0)) Then
                NewSymbolTagID = 10000
            ElseIf CLng(dtb.Rows(0)(0)) < 10000 Then
                NewSymbolTagID = 10000
            Else
                NewSymbolTagID = CLng(dtb.Rows(0)(0)) + 1
            End If
            ' For SQL Server the date text is parsed with CDate and rewritten in the configured
            ' format. For Access, or when DBType is neither 1 nor 2, the caller's text is inserted
            ' unchanged.
            If GetDataBaseType(SQLServerDateFormat) = DataBaseTypes.SQL Then
                strUpdateDateTimeFieldValue = Format(CDate(strUpdateDateTimeFieldValue), SQLServerDateFormat).ToString()
            End If
            ' Single apostrophes are doubled so each value stays one SQL string literal. For
            ' example, O'Brien becomes O''Brien.
            If strNameFieldValue.Contains("'") Then
                strNameFieldValue = strNameFieldValue.Replace("'", "''")
            End If
            If strDescrFieldValue.Contains("'") Then
                strDescrFieldValue = strDescrFieldValue.Replace("'", "''")
            End If
            If strPaletteNameFieldValue.Contains("'") Then
                strPaletteNameFieldValue = strPaletteNameFieldValue.Replace("'", "''")
            End If
            If strShapeTypeFieldValue IsNot Nothing AndAlso strShapeTypeFieldValue.Contains("'") Then
                strShapeTypeFieldValue = strShapeTypeFieldValue.Replace("'", "''")
            End If
            If strUpdateDateTimeFieldValue IsNot Nothing AndAlso strUpdateDateTimeFieldValue.Contains("'") Then
                strUpdateDateTimeFieldValue = strUpdateDateTimeFieldValue.Replace("'", "''")
            End If
            ' Text values are wrapped in quotes and numbers are inserted bare. IS_System_Symbol is
            ' always 0 here. UpdateTable requires exactly one affected row.
            strCommand = "Insert into SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Descr, Animation_Group_ID, Open_Close_Type, Update_Date_Time, Palette_Name, SOC, Symbol_Type_ID, IS_System_Symbol) Values (" & NewSymbolTagID.ToString() & ",'" & strNameFieldValue & "','" & strDescrFieldValue & "'," & CStr(lngAnimationGroupIDFieldValue) & ",'" & strShapeTypeFieldValue & "','" & strUpdateDateTimeFieldValue & "','" & strPaletteNameFieldValue & "'," & CStr(lngSOCFieldValue) & "," & CStr(lngSymbolTypeIDValue) & "," & CStr(IsSystemSymbol) & ")"
            If Not UpdateTable(strCommand, 1) Then
                Return False
            End If
            ' The read-back matches on the escaped name, so "Name = 'O''Brien'" finds the stored
            ' "O'Brien". More than ExpectedNumberOfResultRows rows with the same name make
            ' IsRecordUpdated fail.
            strSQL = "Select Name, Symbol_Tag_ID from SYMBOL_PROPERTY where Name = '" & strNameFieldValue & "'"
            dtb = ValidateRecordUpdated(strSQL)
            If dtb Is Nothing Then
                Return False
            End If
            ' IsRecordUpdated undoes the apostrophe doubling before comparing, and copies
            ' Symbol_Tag_ID into SymbolID. It returns False if that ID is 0.
            Return IsRecordUpdated(dtb, "Name", "String", strNameFieldValue, ExpectedNumberOfResultRows, SymbolID, "Symbol_Tag_ID")
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Closes the connection only if it is open, then always disposes it in Finally. A close
    ''' failure shows a message box, while a dispose failure is reported. Passing Nothing makes both
    ''' steps throw and land in those handlers.
    ''' </summary>
    Public Sub CloseAndDisposeConnection(ByRef Connection As OleDbConnection)
        Try
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message & " - Connection close failure!", MsgBoxStyle.OkOnly)
        Finally
            Try
                Connection.Dispose()
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one SYMBOL_POSITION_PROPERTY row and returns its generated Symbol_Position_Tag_ID
    ''' through outSymbolPositionID. Diagram_Update_Date_Time is concatenated with no quotes added,
    ''' so the caller must pass text that is already a valid SQL literal for the database in use.
    ''' </summary>
    Public Function InsertNewSymbolPosition(ByVal SymbolTagID As Long, ByVal ComponentID As Long, ByVal IsDisplayeAlways As Byte, ByVal Zoom_Level_From As Integer, ByVal Zoom_Level_To As Integer, ByVal ExecuteType As String, ByVal ExecutedObjID As Long, ByVal MapID As Long, ByRef Diagram_Update_Date_Time As String, ByVal SOC As Integer, ByVal ExpectedNumberOfResultRows As Integer, ByVal SymbolPositionedName As String, ByRef outSymbolPositionID As Long) As Boolean
        Dim dtb As DataTable
        Dim strSQL As String
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' Tags below 10000 must already exist in SYMBOL_PROPERTY. Those rows either have
            ' Symbol_Type_ID 6 or a Name that prefixes SymbolPositionedName. For example, symbol
            ' "Door" accepts the positioned name "Door_12", and any other tag and name pair is
            ' reported and rejected.
            If SymbolTagID < 10000 Then
                dtb = GetByKey(SYMBOL_PROPERTY_TABLE, "Symbol_Tag_ID", "Long", SymbolTagID.ToString(), 1, False)
                If dtb Is Nothing OrElse dtb.Rows Is Nothing OrElse dtb.Rows.Count = 0 OrElse Not (CLng(dtb.Rows(0)("Symbol_Type_ID")) = 6 OrElse SymbolPositionedName.StartsWith(dtb.Rows(0)("Name").ToString())) Then
                    objComOper.SendErrorToAm5("0", "Symbol Tag Error: symbol tag = '" & SymbolTagID.ToString() & "' and Symbol Name is '" & SymbolPositionedName, weldavikErrContext)
                    Return False
                End If
                dtb = Nothing
            End If
            If ExecuteType IsNot Nothing AndAlso ExecuteType.Contains("'") Then
                ExecuteType = ExecuteType.Replace("'", "''")
            End If
            ' Apostrophes in ExecuteType and SymbolPositionedName are doubled before being quoted;
            ' the numeric fields are inserted bare. Exactly one affected row is required.
            strCommand = "Insert into SYMBOL_POSITION_PROPERTY (Symbol_Tag_ID, Component_ID, Is_Display_Always, Zoom_Level_From, Zoom_Level_To, Execute_Type,  Executed_Obj_ID, Map_ID, Diagram_Update_Date_Time, SOC, Symbol_Positioned_Name) Values (" & CStr(SymbolTagID) & "," & CStr(ComponentID) & "," & CStr(IsDisplayeAlways) & "," & CStr(Zoom_Level_From) & "," & CStr(Zoom_Level_To) & ",'" & ExecuteType & "'," & CStr(ExecutedObjID) & "," & CStr(MapID) & "," & Diagram_Update_Date_Time & "," & CStr(SOC) & ",'" & IIf(SymbolPositionedName.Contains("'"), SymbolPositionedName.Replace("'", "''"), SymbolPositionedName).ToString() & "')"
            If Not UpdateTable(strCommand, 1) Then
                Return False
            End If
            ' The new row is found again by tag, positioned name, component and map. If several
            ' rows share these values, the first returned row supplies the ID.
            strSQL = "Select Symbol_Position_Tag_ID from SYMBOL_POSITION_PROPERTY where ( Symbol_Tag_ID = " & CStr(SymbolTagID) & " and Symbol_Positioned_Name = '" & IIf(SymbolPositionedName.Contains("'"), SymbolPositionedName.Replace("'", "''"), SymbolPositionedName).ToString() & "' and Component_ID = " & CStr(ComponentID) & " and Map_ID =" & CStr(MapID) & ")"
            dtb = ValidateRecordUpdated(strSQL)
            If dtb Is Nothing Then
                Return False
            End If
            ' Zero matching rows fall through to the final False.
            If dtb.Rows.Count > 0 Then
                outSymbolPositionID = CLng(dtb.Rows(0)("Symbol_Position_Tag_ID"))
                Return True
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds "Select * from T where SOC = a or SOC = b ..." from the user's SOC list. For example,
    ''' SOCs {2, 5} give "where SOC = 2 or SOC = 5". For the Map table outside multi-site mode the
    ''' query starts with "SOC = 0" instead, giving "SOC = 0 or SOC = 2 or SOC = 5".
    ''' </summary>
    Private Function GetRecordsBySOCsArrList(ByVal UserSocsArrList As ArrayList, ByVal TableName As String, ByVal OrderBy As String, ByVal IsMultiSite As Boolean) As DataTable
        Dim dtb As DataTable
        Dim NumberOfSOCs, i As Integer
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' An empty or Nothing list is reported and returns Nothing, because a WHERE clause
            ' without any SOC term could not be built.
            If UserSocsArrList Is Nothing OrElse UserSocsArrList.Count = 0 Then
                objComOper.SendErrorToAm5("0", "User has no site authorization or fatal error!", weldavikErrContext)
                Return Nothing
            End If
            NumberOfSOCs = UserSocsArrList.Count
            If Not IsMultiSite AndAlso TableName = MAP_TABLE Then
                strCommand = "Select * from " & TableName & " where SOC = 0 "
                strCommand = strCommand & " or SOC = " & UserSocsArrList(0).ToString()
            Else
                strCommand = "Select * from " & TableName & " where SOC = " & UserSocsArrList(0).ToString()
            End If
            ' The loop starts at 1 because entry 0 already opened the WHERE clause above.
            For i = 1 To NumberOfSOCs - 1
                strCommand = strCommand & " or SOC = " & UserSocsArrList(i).ToString()
            Next
            If OrderBy IsNot Nothing AndAlso OrderBy <> "" Then
                strCommand = strCommand & " ORDER BY " & OrderBy
            End If
            dtb = GetDataTableResult(strCommand, False, Nothing, True)
            Return dtb
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports through SendErrorToAm5 rather than displaying anything. It maps one of the four ERR_
    ''' keys to a fixed message, and an unknown key adds nothing. It then sends the exception
    ''' message when one is given.
    ''' </summary>
    Private Sub ShowMsgBox(ByVal ErrorType As String, ByVal e As Exception)
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            Select Case ErrorType
                Case ERR_CONNECTION
                    objComOper.SendErrorToAm5("0", "Failed to open a connection", weldavikErrContext)
                Case ERR_ADAPTOR
                    objComOper.SendErrorToAm5("0", "AnimationGroups Table Failed to work with a adaptor", weldavikErrContext)
                Case ERR_MISC
                    objComOper.SendErrorToAm5("0", "MISC error!", weldavikErrContext)
                Case ERR_EXECUTE
                    objComOper.SendErrorToAm5("0", "Execute command failure", weldavikErrContext)
            End Select
            If e IsNot Nothing Then
                objComOper.SendErrorToAm5("0", "Fatal Error:" & e.Message, weldavikErrContext)
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Central select helper. It runs strCommand on frmMain.DBConnection, fills a new DataTable and
    ''' returns it. The caller's ByRef Connection is overwritten with that shared connection. A
    ''' missing or closed connection, or any exception, is reported with the SQL text and gives
    ''' Nothing.
    ''' </summary>
    Private Function GetDataTableResult(ByVal strCommand As String, ByVal ShouldReplaceApostrophe As Boolean, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Dim dtb As DataTable
        Dim Adapter As OleDbDataAdapter
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            dtb = Nothing
            ' Optional apostrophe escaping for a single quoted value in the WHERE clause. This
            ' works on the local copy of the command text.
            If ShouldReplaceApostrophe Then
                ReplaceApostropheInWhereClause(strCommand)
            End If
            dtb = New DataTable()
            ' No connection is opened here. The shared one must already be open, and this method
            ' never closes it.
            Connection = frmMain.DBConnection
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                objComOper.SendErrorToAm5("0", "new connection is opened!", weldavikErrContext)
                Return Nothing
            End If
            If Connection IsNot Nothing Then
                dtb = New DataTable()
                Command = Connection.CreateCommand()
                Command.CommandText = strCommand
                Adapter = New OleDbDataAdapter(Command)
                ' Fill creates the columns from the result schema, so even zero rows produce a
                ' table with columns.
                Adapter.Fill(dtb)
                Return dtb
            End If
            Return Nothing
        Catch ex As OleDbException
            objComOper.SendErrorToAm5("0", strCommand, weldavikErrContext)
            objComOper.SendErrorToAm5(ex.ErrorCode.ToString(), "Fatal Error:" & ERR_ADAPTOR & "_" & ex.Message, weldavikErrContext)
            Return Nothing
        Catch ex As DataException
            objComOper.SendErrorToAm5("0", strCommand, weldavikErrContext)
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        Catch ex As Exception
            objComOper.SendErrorToAm5("0", strCommand, weldavikErrContext)
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Doubles apostrophes inside the value between the first and last apostrophe after WHERE. For
    ''' example, "... WHERE Name='O'Brien'" becomes "... WHERE Name='O''Brien'". A clause like
    ''' "Name='Bob'" has no inner apostrophe and is left unchanged.
    ''' </summary>
    Private Sub ReplaceApostropheInWhereClause(ByRef strCommand As String)
        Dim FirstApostrophePos, LastApostrophePos, ValueLength As Integer
        Dim strValue, strWhereClause As String
        Dim WherePos As Integer
        Try
            If strCommand Is Nothing OrElse strCommand = "" OrElse Not strCommand.ToUpper().Contains("WHERE") Then
                Return
            End If
            ' The keyword is found on an upper-cased copy, so "where" and "Where" also match. The
            ' first occurrence is used, even one inside a subquery.
            WherePos = strCommand.ToUpper().IndexOf("WHERE")
            strWhereClause = LTrim(strCommand.Substring(WherePos + 5))
            If strWhereClause Is Nothing OrElse strWhereClause = "" Then
                Return
            End If
            FirstApostrophePos = strWhereClause.IndexOf("'")
            LastApostrophePos = strWhereClause.LastIndexOf("'")
            If FirstApostrophePos < 0 OrElse LastApostrophePos < 0 Then
                Return
            End If
            ' The rewrite happens only when a third apostrophe sits strictly between the first and
            ' the last, which is what signals an unescaped apostrophe inside the value.
            If strWhereClause.IndexOf("'", FirstApostrophePos + 1) < LastApostrophePos Then
                ValueLength = LastApostrophePos - FirstApostrophePos
                If ValueLength <= 1 Then
                    Return
                End If
                strValue = strWhereClause.Substring(FirstApostrophePos + 1, ValueLength - 1)
                strValue = strValue.Replace("'", "''")
                ' WherePos - 1 drops the character before WHERE, normally a space, and the literal
                ' " WHERE " puts it back. In the example, "Name=" is kept, then "'O''Brien" and
                ' the final "'".
                strCommand = strCommand.Substring(0, WherePos - 1) & " WHERE " & strWhereClause.Substring(0, FirstApostrophePos) & "'" & strValue & strWhereClause.Substring(LastApostrophePos)
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row via ExecuteScalar on the shared connection. A
    ''' missing or closed connection, or any exception, is reported and gives Nothing, which
    ''' CountTableRecords turns into 0.
    ''' </summary>
    Private Function GetFirstReturnedObjectQuery(ByVal strCommand As String, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As Object
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            Connection = frmMain.DBConnection
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                objComOper.SendErrorToAm5("0", "new connection is opened!", weldavikErrContext)
                Return Nothing
            End If
            If Connection IsNot Nothing Then
                Command = Connection.CreateCommand()
                Command.CommandText = strCommand
                Return Command.ExecuteScalar()
            End If
        Catch ex As OleDbException
            objComOper.SendErrorToAm5(ex.ErrorCode.ToString(), "Fatal Error:" & ERR_ADAPTOR & "_" & ex.Message, weldavikErrContext)
        Catch ex As DataException
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a non-query on the shared connection and checks the affected-row count. An
    ''' ExpectedNumberOfResultRows of 0 or less accepts any count. For example, expected 1 and
    ''' affected 0 is reported with the SQL text and returns False.
    ''' </summary>
    Private Function UpdateTable(ByVal strUpdateCommand As String, ByVal ExpectedNumberOfResultRows As Integer) As Boolean
        Dim RowsAffected As Integer
        Dim DBConnection As OleDbConnection
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            DBConnection = frmMain.DBConnection
            If DBConnection Is Nothing Then
                Return False
            End If
            Command = DBConnection.CreateCommand()
            ' The executed text is the strCommand field, so the statement each caller just
            ' assigned there is the one that runs.
            Command.CommandText = strCommand
            RowsAffected = Command.ExecuteNonQuery()
            If ExpectedNumberOfResultRows > 0 Then
                If RowsAffected <> ExpectedNumberOfResultRows Then
                    objComOper.SendErrorToAm5("0", "Application Info: Update Command Failure! SQL Command = " & strUpdateCommand, weldavikErrContext)
                    Return False
                End If
                Return True
            End If
            Return True
        Catch ex As OleDbException
            objComOper.SendErrorToAm5(ex.ErrorCode.ToString(), ERR_EXECUTE & "_" & ex.Message, weldavikErrContext)
            Return False
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs a schema statement held in strCommand and returns True if it executes. No row count is
    ''' checked, because statements such as ALTER TABLE do not report a meaningful count.
    ''' </summary>
    Private Function AlterTable(ByVal strUpdateCommand As String) As Boolean
        Dim DBConnection As OleDbConnection
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            DBConnection = frmMain.DBConnection
            If DBConnection Is Nothing Then
                Return False
            End If
            Try
                Command = DBConnection.CreateCommand()
                Command.CommandText = strCommand
                Command.ExecuteNonQuery()
                Return True
            Catch ex As OleDbException
                objComOper.SendErrorToAm5(ex.ErrorCode.ToString(), ERR_EXECUTE & "_" & ex.Message, weldavikErrContext)
                Return False
            End Try
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Re-reads rows after an insert, update or delete on the shared connection. It returns Nothing
    ''' only when the connection is missing or the select fails; an empty table means the select
    ''' worked but matched nothing.
    ''' </summary>
    Private Function ValidateRecordUpdated(ByVal strSelectCommand As String) As DataTable
        Dim Adapter As OleDbDataAdapter
        Dim DBConnection As OleDbConnection
        Dim dtb As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            DBConnection = frmMain.DBConnection
            If DBConnection IsNot Nothing Then
                Try
                    dtb = New DataTable()
                    Command = DBConnection.CreateCommand()
                    Command.CommandText = strSelectCommand
                    Adapter = New OleDbDataAdapter(Command)
                    Adapter.Fill(dtb)
                    Return dtb
                Catch ex As OleDbException
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), ERR_EXECUTE & "_" & ex.Message, weldavikErrContext)
                    Return Nothing
                End Try
            End If
            Return Nothing
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds "Select * From [T]", "Delete From [T]" or "Update [T] Set ..." with an optional
    ''' single-key WHERE clause. For example, Select on Map with key ID, type "Long", value "5"
    ''' gives "Select * From [Map] Where (ID=5)". Any failure, such as a non-numeric Long value, is
    ''' reported and returns Nothing.
    ''' </summary>
    Private Function BuildSQLCommand(ByVal SQLCommandType As String, ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal arrListFieldsNameToBeUpdated As ArrayList, ByVal arrListFieldsType As ArrayList, ByVal arrListNewValues As ArrayList, Optional ByVal IsStarsWithStringRequired As Boolean = False) As String
        Dim NumberOfFields As Integer
        Dim strSet, strWhere, strSubstringFunction As String
        Dim i, j As Integer
        Try
            ' The key value is escaped once here, so callers pass raw text; escaping it beforehand
            ' would double the apostrophes twice.
            If WhereFieldValue IsNot Nothing AndAlso WhereFieldValue.Contains("'") Then
                WhereFieldValue = WhereFieldValue.Replace("'", "''")
            End If
            strSet = ""
            If SQLCommandType = "Update" Then
                NumberOfFields = arrListFieldsNameToBeUpdated.Count
                ' The values are copied into a new ArrayList, so the quoting below does not change
                ' the caller's list. For example, fields {Name, Count}, types {String, Long} and
                ' values {"O'Neil", 4} give "Name = 'O''Neil', Count = 4".
                arrListNewValues = New ArrayList(arrListNewValues)
                For i = 0 To NumberOfFields - 1
                    If arrListFieldsType(i).ToString() = "String" Then
                        If arrListNewValues(i).ToString().Contains("'") Then
                            arrListNewValues(i) = arrListNewValues(i).ToString().Replace("'", "''")
                        End If
                        arrListNewValues(i) = "'" & arrListNewValues(i).ToString() & "'"
                    End If
                    ' Date/Time values are quoted as given for Access (DBType 1). For SQL Server
                    ' (DBType 2) they are reformatted with SQLServerDateFormatNet. Any other
                    ' DBType leaves them unquoted.
                    If arrListFieldsType(i).ToString() = "Date/Time" Then
                        If ObjIni.DBType = 1 Then
                            arrListNewValues(i) = "'" & arrListNewValues(i).ToString() & "'"
                        ElseIf ObjIni.DBType = 2 Then
                            arrListNewValues(i) = "'" & Format(CDate(arrListNewValues(i)), ObjIni.SQLServerDateFormatNet) & "'"
                        End If
                    End If
                Next
                strSet = ""
                For j = 0 To NumberOfFields - 1
                    If j = NumberOfFields - 1 Then
                        strSet = strSet & arrListFieldsNameToBeUpdated(j).ToString() & " = " & arrListNewValues(j).ToString()
                    Else
                        strSet = strSet & arrListFieldsNameToBeUpdated(j).ToString() & " = " & arrListNewValues(j).ToString() & ", "
                    End If
                Next
            End If
            ' With no key type there is no WHERE clause, so the statement covers the whole table.
            If WhereFieldType IsNot Nothing Then
                If WhereFieldType = "Long" Then
                    strWhere = " Where (" & WhereFieldName & "=" & Long.Parse(WhereFieldValue).ToString() & ")"
                ElseIf WhereFieldType = "Date/Time" Then
                    ' Date/Time keys are matched by comparing str(field) with the given text, so
                    ' the value must be written exactly as the database renders it.
                    strWhere = " Where (str(" & WhereFieldName & ")='" & WhereFieldValue & "')"
                ElseIf Not IsStarsWithStringRequired Then
                    strWhere = " Where (" & WhereFieldName & "='" & WhereFieldValue & "')"
                Else
                    ' The prefix test compares the first Length characters of the field with the
                    ' value. For example, "abc" on Access gives "Mid (Name, 1, 3)='abc'", and SQL
                    ' Server uses SUBSTRING. The length is taken after apostrophe doubling.
                    strSubstringFunction = IIf(ObjIni.DBType = 1, "Mid", "SUBSTRING").ToString()
                    strWhere = " Where (" & strSubstringFunction & " (" & WhereFieldName & ", 1, " & CStr(WhereFieldValue.Length) & ")='" & WhereFieldValue & "')"
                End If
            Else
                strWhere = ""
            End If
            ' Update gets the SET list before the WHERE clause. Any command type other than Update
            ' or Delete falls through to the "* From" Select form.
            If SQLCommandType = "Update" Then
                Return SQLCommandType & " [" & strTable & "] Set " & strSet & strWhere
            End If
            If SQLCommandType = "Delete" Then
                Return SQLCommandType & " From [" & strTable & "]" & strWhere
            End If
            Return SQLCommandType & " * From [" & strTable & "]" & strWhere
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Two-key version of BuildSQLCommand for Select and Delete. The second key is appended with
    ''' AND using the same type rules as the first, and both values are escaped here. Update is not
    ''' built and yields Nothing.
    ''' </summary>
    Private Function BuildSQLCommand2Keys(ByVal SQLCommandType As String, ByVal strTable As String, ByVal WhereFieldName As String, ByVal SecondWhereFieldName As String, ByVal WhereFieldType As String, ByVal SecondWhereFieldType As String, ByVal WhereFieldValue As String, ByVal SecondWhereFieldValue As String, ByVal arrListFieldsNameToBeUpdated As ArrayList, ByVal arrListFieldsType As ArrayList, ByVal arrListNewValues As ArrayList, Optional ByVal IsStarsWithStringRequired As Boolean = False) As String
        Dim strWhere, strSubstringFunction As String
        Try
            If WhereFieldValue IsNot Nothing AndAlso WhereFieldValue.Contains("'") Then
                WhereFieldValue = WhereFieldValue.Replace("'", "''")
            End If
            If SecondWhereFieldValue IsNot Nothing AndAlso SecondWhereFieldValue.Contains("'") Then
                SecondWhereFieldValue = SecondWhereFieldValue.Replace("'", "''")
            End If
            If SQLCommandType = "Update" Then
                Return Nothing
            End If
            If WhereFieldType IsNot Nothing Then
                If WhereFieldType = "Long" Then
                    strWhere = " Where (" & WhereFieldName & "=" & Long.Parse(WhereFieldValue).ToString() & ")"
                ElseIf WhereFieldType = "Date/Time" Then
                    strWhere = " Where (str(" & WhereFieldName & ")='" & WhereFieldValue & "')"
                ElseIf Not IsStarsWithStringRequired Then
                    strWhere = " Where (" & WhereFieldName & "='" & WhereFieldValue & "')"
                Else
                    strSubstringFunction = IIf(ObjIni.DBType = 1, "Mid", "SUBSTRING").ToString()
                    strWhere = " Where (" & strSubstringFunction & " (" & WhereFieldName & ", 1, " & CStr(WhereFieldValue.Length) & ")='" & WhereFieldValue & "')"
                End If
            Else
                strWhere = ""
            End If
            ' Each key type is handled independently. For example, ("ID", Long, "3") with ("Name",
            ' String, "A") gives " Where (ID=3) AND (Name='A')".
            If SecondWhereFieldType IsNot Nothing Then
                If SecondWhereFieldType = "Long" Then
                    strWhere = strWhere & " AND (" & SecondWhereFieldName & "=" & Long.Parse(SecondWhereFieldValue).ToString() & ")"
                ElseIf SecondWhereFieldType = "Date/Time" Then
                    strWhere = strWhere & " AND (str(" & SecondWhereFieldName & ")='" & SecondWhereFieldValue & "')"
                ElseIf Not IsStarsWithStringRequired Then
                    strWhere = strWhere & " AND (" & SecondWhereFieldName & "='" & SecondWhereFieldValue & "')"
                Else
                    strSubstringFunction = IIf(ObjIni.DBType = 1, "Mid", "SUBSTRING").ToString()
                    strWhere = strWhere & " AND (" & strSubstringFunction & " (" & SecondWhereFieldName & ", 1, " & CStr(SecondWhereFieldValue.Length) & ")='" & SecondWhereFieldValue & "')"
                End If
            Else
                ' Second key not given: keep the first key condition.
            End If
            If SQLCommandType = "Delete" Then
                Return SQLCommandType & " From [" & strTable & "]" & strWhere
            End If
            Return SQLCommandType & " * From [" & strTable & "]" & strWhere
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps ObjIni.DBType to the enum and, for SQL Server only, returns the date format through the
    ''' ByRef argument. For Access the format argument keeps the caller's value.
    ''' </summary>
    Private Function GetDataBaseType(ByRef SQLServerDateFormatNet As String) As DataBaseTypes
        Try
            Select Case ObjIni.DBType
                Case 1
                    Return DataBaseTypes.Access
                Case 2
                    SQLServerDateFormatNet = ObjIni.SQLServerDateFormatNet
                    Return DataBaseTypes.SQL
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
        ' For any other DBType this returns Nothing, which for an enum is 0 and matches neither
        ' Access nor SQL.
        Return Nothing
    End Function

    ''' <summary>
    ''' Confirms a read-back row matches the value just written and extracts its ID. The row count
    ''' must equal ExpectedNumberOfResultRows, and the first row's field must equal the value. The
    ''' ID comes from the last expected row, and an ID of 0 counts as failure.
    ''' </summary>
    Private Function IsRecordUpdated(ByVal dtb As DataTable, ByVal FieldNameToTest As String, ByVal FieldTypeToTest As String, ByVal FieldValueToTest As String, ByVal ExpectedNumberOfResultRows As Integer, ByRef outID As Long, ByVal OutIDFieldName As String) As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            If dtb Is Nothing OrElse dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                Return False
            End If
            ' String comparison turns doubled apostrophes back into single ones, so the escaped
            ' "O''Brien" passed by InsertNewSymbol matches the stored "O'Brien". Long values are
            ' compared numerically, and Date/Time values as text.
            If (FieldTypeToTest = "String" AndAlso dtb.Rows(0)(FieldNameToTest).ToString() = FieldValueToTest.Replace("''", "'")) OrElse _
               (FieldTypeToTest = "Long" AndAlso CLng(dtb.Rows(0)(FieldNameToTest)) = CLng(FieldValueToTest)) OrElse _
               (FieldTypeToTest = "Date/Time" AndAlso dtb.Rows(0)(FieldNameToTest).ToString() = FieldValueToTest) Then
                ' With ExpectedNumberOfResultRows 1 this reads row 0. A value of 0 or less makes
                ' the index invalid and ends in the catch with False.
                outID = CLng(dtb.Rows(ExpectedNumberOfResultRows - 1)(OutIDFieldName))
                Return outID <> 0
            End If
            Return False
        Catch ex As DataException
            objComOper.SendErrorToAm5("0", "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:Table Name = " & dtb.TableName & "_" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function
End Class
