' Wraps a database of schedules, holidays, users, sites, inputs, doors and map symbols. Each
' lookup is built as SQL text in the inherited strCommand field and run through the base class
' helpers GetDataTableResult, GetByKey, AlterTable and UpdateTable. Date checks call IsHoliday and
' then pick a per-day program column. User and site methods turn the USERSOC rows of the user
' captured at construction into parallel lists, and symbol methods resolve a map position into
' symbol, component and executed-object details through three private steps run in a fixed order.
' Because strCommand is one shared field, each method must build and run its command before
' calling another method that sets it. Most methods catch exceptions, report them through
' objComOper with the constructor's context prefix plus the method name, and return False, 0 or
' Nothing.
Option Explicit On

Imports System.Data.OleDb
Imports DotNetTools

Public Class DDSDB
    Inherits WELDAVIKGenericDB
    ''' <summary>
    ''' Snapshot of frmMain.AppUserID taken once in the constructor. Every USERSOC filter in this
    ''' class uses it, so a later change of user on the form is not seen by an existing instance.
    ''' </summary>
    Private AppUserID As Long

#Region "Constants"
    '---------------------------------------------------
    'DB Flavor
    '---------------------------------------------------
    Const ACCESS_DB As Short = 1
    ''' <summary>
    ''' Compared with Ini.DBType to choose the SQL dialect. In the ALTER TABLE methods any value
    ''' other than ACCESS_DB takes the SQL Server branch, while IsHoliday builds no query for a
    ''' value matching neither constant.
    ''' </summary>
    Const SQL_SERVER_DB As Short = 2

    '---------------------------------------------------
    'Names
    '---------------------------------------------------
    'ShapeMenusDB
    '--------------
    Const FREE_TOOLTIP_NAME As String = "Free Symbol"

    '---------------------------------------------------
    'Tables
    '---------------------------------------------------
    Public Const SYMBOL_PROPERTY_TABLE As String = "SYMBOL_PROPERTY"
    Public Const SYMBOL_POSITION_PROPERTY_TABLE As String = "SYMBOL_POSITION_PROPERTY"
    Public Const ANIMATION_GROUPS_TABLE As String = "ANIMATION_GROUPS"
    Public Const ANIMATIONS_BANK_TABLE As String = "ANIMATIONS_BANK"
    Public Const USERS_PROFILE_TABLE As String = "USERS_PROFILE"

    'Am5 Tables
    Public Const ALARM_TABLE As String = "Alarm"
    Public Const READER_TABLE As String = "Reader"
    Public Const INPUT_TABLE As String = "Input"
    Public Const OUTPUT_TABLE As String = "Output"
    ''' <summary>
    ''' Also used as a column name: GetAm5InputTableInfo and GetAm5Fields read the "Controller"
    ''' column of Input, Output and Reader rows through this constant.
    ''' </summary>
    Public Const CONTROLLER_TABLE As String = "Controller"
    Public Const CAMERA_TABLE As String = "Camera"
    Public Const NETWORK_TABLE As String = "Network"
    ''' <summary>
    ''' Looked up by ID for InputsGroup symbols in GetAm5Fields. The members of a group are read
    ''' from Join_Input, not from this table.
    ''' </summary>
    Public Const INPUTS_GROUP_TABLE As String = "IGRP"
    Public Const MAP_TABLE As String = "Map"
    Public Const ACTION_TABLE As String = "Action"
    Public Const PROCESS_TABLE As String = "Process"

    ''' <summary>
    ''' These are the exact strings stored in SYMBOL_POSITION_PROPERTY.Execute_Type.
    ''' ConvertDBExecuteTypeToEnum maps each one to an ExecuteTypes value, and any other text
    ''' becomes ErrorType.
    ''' </summary>
    Private Const DB_EXECUTE_ACTION As String = "ACTION"
    Private Const DB_EXECUTE_PROCESS As String = "PROCESS"
    Private Const DB_EXECUTE_CAMERA As String = "CAMERA"
    Private Const DB_EXECUTE_MAP As String = "MAP"
    Private Const DB_OPEN_PROPERTIES As String = "OPEN_PROPERTIES"
    ''' <summary>
    ''' Stored text for a position that runs nothing; it maps to NothingChecked.
    ''' </summary>
    Private Const DB_NONE As String = "NOTHING_CHECKED"
#End Region

    ''' <summary>
    ''' Builds the error-context prefix from the assembly name, version and type name, then copies
    ''' the shared objComOper reporter and the user ID from frmMain. Both must already be set on
    ''' frmMain, since later methods call objComOper without a null check.
    ''' </summary>
    Public Sub New()
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            objComOper = frmMain.objComOper
            'CR#90004
            AppUserID = frmMain.AppUserID
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' The failure may happen before objComOper was copied; in that case the error is
            ' dropped without any report.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True and sets DailyProgramID from the WP row's daily-program column for MyDate. A
    ''' holiday uses DLP8, and other days use DLP1 to DLP7 from Sunday to Saturday. With no row or
    ''' on an exception it returns False and leaves DailyProgramID as the caller passed it.
    ''' </summary>
    Public Function GetDailyProgramID(ByRef DailyProgramID As Long, ByVal MyDate As Date, ByVal WPID As Long) As Boolean
        Dim WpDPdt As DataTable

        Try
            ' IsHoliday overwrites strCommand, so it must run before the weekday query is built.
            ' If IsHoliday fails it returns False, and the weekday column is then used.
            If IsHoliday(MyDate) Then
                strCommand = "SELECT WP.DLP8 as dpID from WP Where  WP.ID= " & WPID
            Else
                ' Weekday with Sunday as the first day gives 1 to 7, and subtracting 1 gives 0 to
                ' 6. A Wednesday gives 4 - 1 = 3 and selects DLP4.
                Select Case Weekday(MyDate, FirstDayOfWeek.Sunday) - 1
                    Case 0 ' sunday
                        strCommand = "SELECT WP.DLP1 as dpID from WP Where  WP.ID= " & WPID
                    Case 1 ' monday
                        strCommand = "SELECT WP.DLP2 as dpID from WP Where  WP.ID= " & WPID
                    Case 2 ' tuesday
                        strCommand = "SELECT WP.DLP3 as dpID from WP Where  WP.ID= " & WPID
                    Case 3 ' wednesday
                        strCommand = "SELECT WP.DLP4 as dpID from WP Where  WP.ID= " & WPID
                    Case 4 ' thursday
                        strCommand = "SELECT WP.DLP5 as dpID from WP Where  WP.ID= " & WPID
                    Case 5 ' friday
                        strCommand = "SELECT WP.DLP6 as dpID from WP Where  WP.ID= " & WPID
                    Case 6 ' saturday
                        strCommand = "SELECT WP.DLP7 as dpID from WP Where  WP.ID= " & WPID
                End Select
            End If


            WpDPdt = GetDataTableResult(strCommand, Nothing, True)

            If IsDataTableEmpty(WpDPdt) Then
                Return False
            End If
            ' The alias is dpID but the row is read as "DPid". DataRow lookup by column name
            ' ignores case, so both refer to the same column. A DBNull value fails the conversion
            ' to Long and lands in the Catch.
            DailyProgramID = WpDPdt.Rows(0)("DPid")
            Return True

        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)

        End Try
    End Function


    ''' <summary>
    ''' Returns True when a Holiday row visible to the current user's sites matches MyDate, either
    ''' as that exact date or as a recurring Each_year entry with the same day and month. For
    ''' example, a row dated 25/12 of another year with Each_year set matches 25/12 of any year.
    ''' </summary>
    Public Function IsHoliday(ByVal MyDate As Date) As Boolean
        Dim Ini As Ini
        Dim crdt As DataTable

        Try
            Ini = New Ini
            ' Cleared so that an unrecognised DBType does not rerun a command left over from an
            ' earlier call.
            strCommand = Nothing
            '====================================================
            'In Access, this way has the advantage of not
            'having to parse the date into components
            '====================================================
            If Ini.DBType = ACCESS_DB Then
                ' Both sides are formatted to text and compared as strings. Abs(Each_year) = 1
                ' accepts Access's True, which is stored as -1. The multisite clause contains an
                ' OR, so it is wrapped in parentheses to keep it from splitting the date
                ' conditions.
                strCommand = "SELECT * FROM Holiday WHERE " & _
                " ( " & _
                "(format([date],'dd/MM/yy') = """ & Format(MyDate, "dd/MM/yy") & """) " & _
                "OR " & _
                "( Abs(Each_year) =1 AND format([date],'dd/MM') = """ & Format(MyDate, "dd/MM") & """) " & _
                ") AND (" & GetMultisiteClause() & ")"
                '====================================================
            ElseIf Ini.DBType = SQL_SERVER_DB Then
                ' SQL Server compares day, month and year parts as numbers instead of formatted
                ' text. Day and month must always match, and the year must match unless Each_year
                ' is set.
                strCommand = "SELECT * FROM Holiday WHERE " & _
                " datepart(dd,[date]) = " & DateAndTime.Day(MyDate) & _
                " AND " & _
                "datepart(MM,[date]) =" & Month(MyDate) & _
                " AND " & _
                "( (datepart(yyyy,[date]) =" & Year(MyDate) & ") OR (Abs(Each_year) =1) ) AND (" & _
                GetMultisiteClause() & ")"
            End If

            crdt = GetDataTableResult(strCommand, Nothing, True)
            Return Not (IsDataTableEmpty(crdt))

        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns the WP of the first Alarm row on InputID whose ehp row is active, or 0 when there is
    ''' none. ABS accepts Access's -1 for True. No ORDER BY is given, so when several rows match,
    ''' the database decides which comes first.
    ''' </summary>
    Public Function GetInputWP(ByVal InputID As Long) As Long
        Dim dt As DataTable
        Try
            strCommand = "SELECT alarm.WP From [alarm], ehp WHERE alarm.ehp = ehp.ID AND ABS(ehp.active) = 1 AND alarm.[Input] = " & InputID.ToString
            dt = GetDataTableResult(strCommand, Nothing, True)
            If IsDataTableEmpty(dt) Then
                Return 0
            End If
            ' A DBNull WP fails the conversion to Long, and the Catch then leaves the default 0 as
            ' the result.
            Return dt.Rows(0)("WP")
        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns a WP value, not a Boolean. Alarm rows for an inputs group store the negated group ID
    ''' in Input, so the join on -Join_Input.IGRP finds alarms on any group that contains InputID.
    ''' Returns 0 when nothing matches or on an exception.
    ''' </summary>
    Public Function IsInputsGroupOfInputArmed(ByVal InputID As Long) As Long
        Dim dt As DataTable
        Try
            strCommand = "SELECT Alarm.WP, Join_Input.ID_Input FROM Alarm INNER JOIN Join_Input ON Alarm.[Input] = -Join_Input.IGRP WHERE Join_Input.ID_Input= " & InputID.ToString
            dt = GetDataTableResult(strCommand, Nothing, True)
            If IsDataTableEmpty(dt) Then
                Return 0
            End If
            Return dt.Rows(0)("WP")
        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                        "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Runs two checks in order. A user whose authorization level has AllScreen = 1 may use every
    ''' screen; otherwise an AUTSCN row for that level and ScreenID with Mode = 1 is required. The
    ''' user comes from frmMain.UserID, read at call time, not from AppUserID.
    ''' </summary>
    Public Function IsExistReadWriteScreenModeInAuthLevel(ByVal ScreenID As Long) As Boolean
        Dim dt As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            strCommand = "SELECT AUTLVL.Name FROM AUTLVL INNER JOIN [USER]ON AUTLVL.ID = [USER].[Level]  " & _
                            "WHERE (AUTLVL.AllScreen = 1)AND([USER].ID = " & frmMain.UserID.ToString & ")"
            dt = GetDataTableResult(strCommand, Nothing, True)
            If Not IsDataTableEmpty(dt) Then
                Return True
            End If

            ' AUTSCN.Menu is compared as quoted text, so ScreenID is written into the query as a
            ' string literal.
            strCommand = "SELECT AUTSCN.Mode FROM AUTSCN INNER JOIN (AUTLVL INNER JOIN [USER] ON AUTLVL.ID = [USER].Level) " & _
                        " ON AUTSCN.Authlvl = AUTLVL.ID WHERE([USER].ID = " & frmMain.UserID.ToString & ")AND(AUTSCN.Menu = '" & _
                        ScreenID.ToString & "')AND (AUTSCN.Mode = 1)"
            dt = GetDataTableResult(strCommand, Nothing, True)
            Return Not IsDataTableEmpty(dt)
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                        "Fatal Error:" & exp.Message, weldavikErrContext)
            ' Any failure denies access by returning False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills SOCsArrList and ModesArrList as parallel lists, so index i of both comes from the same
    ''' USERSOC row with Mode above 0. In single-site mode the manager and server lists come back
    ''' empty and the result is True. In multisite mode each SOC is resolved to its managing PC,
    ''' giving ServersArrList entries of the form PC_Name_siteName.
    ''' </summary>
    Public Function GetUserSocsAndModes(ByRef SOCsArrList As ArrayList, ByRef ModesArrList As ArrayList, _
                                        ByRef ServersArrList As ArrayList, ByRef SocsManagedByArrList As ArrayList, _
                                        ByVal SitesArrList As ArrayList, ByVal IsMultiSite As Boolean) As Boolean
        Dim dt As DataTable
        Dim currPCServerID As Integer
        Dim strFieldValue As String
        Dim strItem As String
        Dim strSiteName As String

        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            strCommand = "SELECT SOC_ID, Mode FROM USERSOC WHERE USER_ID = " & AppUserID.ToString & " AND Mode > 0"

            dt = GetDataTableResult(strCommand, Nothing, True)
            ' Returns before any list is replaced, so when there are no rows the caller's ByRef
            ' lists keep whatever they held.
            If IsDataTableEmpty(dt) Then
                Return False
            End If
            SOCsArrList = New ArrayList
            ModesArrList = New ArrayList
            For i = 0 To dt.Rows.Count - 1
                SOCsArrList.Add(CLng(dt.Rows(i)("SOC_ID")))
                ' CByte throws for a Mode above 255, which ends the whole method in the Catch with
                ' False.
                ModesArrList.Add(CByte(dt.Rows(i)("Mode")))
            Next

            SocsManagedByArrList = New ArrayList
            ServersArrList = New ArrayList
            If Not IsMultiSite Then
                Return True
            End If

            For i = 0 To SOCsArrList.Count - 1
                ' A SOC ID with no SOC row is skipped without any report.
                dt = GetByKey("SOC", "ID", "Integer", SOCsArrList(i).ToString, 1, False, Nothing, True)
                If Not IsDataTableEmpty(dt) Then
                    ' The key joins the SOC's ManagedBy value and the site name read from the
                    ' same SOC row.
                    strFieldValue = dt.Rows(0).Item("ManagedBy") & "_" & dt.Rows(0).Item("Name").ToString
                    If SocsManagedByArrList.Contains(strFieldValue) Then
                        ' A repeated key is reported and not added again, so each ManagedBy and
                        ' site pair appears once.
                        objComOper.SendErrorToAm5("0", "Managedby soc duplicated!", weldavikErrContext)
                    Else
                        SocsManagedByArrList.Add(strFieldValue)
                    End If
                End If
            Next
            For i = 0 To SocsManagedByArrList.Count - 1
                ' Entries have the form "<ManagedBy>_<site name>", so the text before the first
                ' "_" is the PC ID and the rest is the site name. Example: "3_North" gives 3,
                ' which then selects the PC row.
                strSiteName = SocsManagedByArrList(i).ToString.Substring(SocsManagedByArrList(i).ToString.IndexOf("_") + 1)
                ' A ManagedBy part that CInt cannot convert throws, and the method returns False
                ' through the Catch.
                currPCServerID = CInt(SocsManagedByArrList(i).ToString.Substring(0, SocsManagedByArrList(i).ToString.IndexOf("_")))
                dt = GetByKey("PC", "ID", "Integer", currPCServerID.ToString, 1, False, Nothing, True)
                If Not IsDataTableEmpty(dt) Then
                    strItem = dt.Rows(0).Item("PC_Name") & "_" & strSiteName
                    ' Two SOCs that resolve to the same PC name and site name produce one entry.
                    If Not ServersArrList.Contains(strItem) Then
                        ServersArrList.Add(strItem)
                    End If
                End If
            Next
            ' In multisite mode at least one server is required. The user is told through a
            ' message box, not through objComOper.
            If ServersArrList.Count = 0 Then
                MsgBox("No server is found for the user!")
                Return False
            End If
            Return True
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds this computer's PC row by machine name, follows its SOC and returns that SOC's
    ''' ManagedBy value. Returns 0 when the row or the value is missing, or on an exception.
    ''' </summary>
    Public Function GetPCServerManagedByID() As Integer
        Dim dt As DataTable
        Dim error_local As Integer
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            strCommand = "SELECT  SOC.ManagedBy FROM [PC] INNER JOIN SOC ON [PC].SOC = SOC.ID  " & _
                        "WHERE [PC].PC_Name = '" & My.Computer.Name.Replace("'", "''") & "'"

            dt = GetDataTableResult(strCommand, Nothing, True)
            ' OrElse stops before Rows(0) is read on an empty table. CInt(True) is -1, which the
            ' next If treats as true, so -1 marks a missing value and 0 a found one.
            error_local = CInt(IsDataTableEmpty(dt) OrElse IsDBNull(dt.Rows(0).Item("ManagedBy")))
            If error_local Then
                objComOper.SendErrorToAm5("0", "Managedby field of the PC not found!", weldavikErrContext)
                Return 0
            End If
            Return CInt(dt.Rows(0).Item("ManagedBy"))
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' SitesArrList is always replaced, so the caller never gets back its old contents. In
    ''' single-site mode it stays empty and the result is True. Otherwise it holds the Name of each
    ''' SOC where the user's Mode is above 0, in whatever order the database returns them, and False
    ''' means there are none.
    ''' </summary>
    Public Function GetUserSitesName(ByRef SitesArrList As ArrayList, ByVal IsMultiSite As Boolean) As Boolean
        Dim dtSoc As DataTable
        Try
            SitesArrList = New ArrayList
            If Not IsMultiSite Then
                Return True
            End If
            strCommand = "SELECT Name From SOC  WHERE (ID IN (SELECT SOC_ID FROM USERSOC WHERE (USER_ID = " & AppUserID.ToString & ") AND (Mode > 0)))"
            dtSoc = GetDataTableResult(strCommand, Nothing, True)
            If IsDataTableEmpty(dtSoc) Then
                Return False
            End If
            SitesArrList = New ArrayList
            For i = 0 To dtSoc.Rows.Count - 1
                SitesArrList.Add(CStr(dtSoc.Rows(i)("Name")))
            Next
            Return True
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads every Action row of the given Type into four parallel lists, with index i of each
    ''' taken from the same row: Des2, Des1, Des4 and ID, all as strings. The lists are always new,
    ''' so with no rows or on an exception they come back empty with False. CStr on a DBNull field
    ''' throws and ends in the Catch.
    ''' </summary>
    Public Function GetGalaxyActionsExtraFields(ByVal SpecialGalaxyActionTypeID As Long, _
                                ByRef outGalaxyActionsGroupIDList As ArrayList, _
                                ByRef outGalaxyActionsControllerIDList As ArrayList, _
                                ByRef outGalaxySetUnsetEtcTypesList As ArrayList, _
                                ByRef outGalaxyActionsIDList As ArrayList) As Boolean
        Dim dt As DataTable

        Try
            outGalaxyActionsGroupIDList = New ArrayList
            outGalaxyActionsControllerIDList = New ArrayList
            outGalaxySetUnsetEtcTypesList = New ArrayList
            outGalaxyActionsIDList = New ArrayList
            strCommand = "SELECT * From [Action]  WHERE [Action].Type = " & SpecialGalaxyActionTypeID
            dt = GetDataTableResult(strCommand, Nothing, True)
            If IsDataTableEmpty(dt) Then
                Return False
            End If

            For i = 0 To dt.Rows.Count - 1
                outGalaxyActionsGroupIDList.Add(CStr(dt.Rows(i)("Des2")))
                outGalaxyActionsControllerIDList.Add(CStr(dt.Rows(i)("Des1")))
                outGalaxySetUnsetEtcTypesList.Add(CStr(dt.Rows(i)("Des4")))
                outGalaxyActionsIDList.Add(CStr(dt.Rows(i)("ID")))
            Next
            Return True
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gives the same result as GetRecordsBySOC. Both pass straight to GetRecordsBySOCsArrList,
    ''' only with the arguments in a different order.
    ''' </summary>
    Public Function GetAllRecordsByUserID(ByVal TableName As String, ByVal OrderBy As String, ByVal IsMultiSite As Boolean, ByVal UserSocsArrList As ArrayList) As DataTable
        Try
            Return GetRecordsBySOCsArrList(UserSocsArrList, TableName, OrderBy, IsMultiSite)

        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    Public Function GetRecordsBySOC(ByVal TableName As String, ByVal UserSocsArrList As ArrayList, _
                                    ByVal OrderBy As String, ByVal IsMultiSite As Boolean) As DataTable
        Try
            Return GetRecordsBySOCsArrList(UserSocsArrList, TableName, OrderBy, IsMultiSite)

        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the nullable map-ID column to USERS_PROFILE using the type syntax of the configured
    ''' database. Any flavor other than Access gets the SQL Server form. Returns AlterTable's
    ''' result, or False on an exception.
    ''' </summary>
    Public Function AddColumnLastRecentlyInusedMapID() As Boolean
        Dim Ini As Ini
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Ini = New Ini
            If Ini.DBType = ACCESS_DB Then
                strCommand = "ALTER TABLE USERS_PROFILE ADD COLUMN Last_Recently_Inused_Map_ID Long"
            Else
                strCommand = "ALTER TABLE USERS_PROFILE ADD Last_Recently_Inused_Map_ID [int] NULL"
            End If

            Return AlterTable(strCommand)
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Adds five integer columns to Map in one ALTER statement, using ADD COLUMN with Long for
    ''' Access and ADD with int otherwise. Both branches name the same five columns; only the order
    ''' of the last two differs, which affects column position alone.
    ''' </summary>
    Public Function AddOverviewColumnsToMapTable() As Boolean
        Dim Ini As Ini
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Ini = New Ini
            strCommand = "ALTER TABLE " & MAP_TABLE
            If Ini.DBType = ACCESS_DB Then
                strCommand += " ADD COLUMN Diagram_Magnification Long, Overview_Top Long, Overview_Left Long, Overview_Height Long, Overview_Width Long"
            Else
                strCommand += " ADD Diagram_Magnification int, Overview_Top int, Overview_Left int, Overview_Width int, Overview_Height int"
            End If

            Return AlterTable(strCommand)
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Reads Num and the Controller column from the Input row whose ID is InputID. A missing row is
    ''' reported and returns False. Num is narrowed to Byte, so a value above 255 throws and returns
    ''' False through the Catch.
    ''' </summary>
    Public Function GetAm5InputTableInfo(ByVal InputID As Long, ByRef outComponentSeqNum As Byte, ByRef outControllerID As Long) As Boolean
        Dim arrDT As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            arrDT = GetByKey(INPUT_TABLE, "ID", "Long", InputID.ToString, 1, False, Nothing, False)
            If IsDataTableEmpty(arrDT) Then
                objComOper.SendErrorToAm5("0", "InputID = '" & InputID.ToString & "' cannot be found in Input!", weldavikErrContext)
                Return False
            End If
            outComponentSeqNum = arrDT.Rows(0)("Num")
            outControllerID = arrDT.Rows(0)(CONTROLLER_TABLE)
            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of strTable; for Map the rows are limited to SOC 0 and the user's SOCs.
    ''' OrderByFieldName is bracketed as a single column name, except for Controller, where it is
    ''' appended as raw text and may therefore hold a column list or a direction.
    ''' </summary>
    Public Function GetAllRecords(ByVal strTable As String, Optional ByVal OrderByFieldName As String = "") As DataTable
        Dim dt As DataTable
        Try
            strCommand = BuildSQLCommand("Select", strTable, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            If strTable = MAP_TABLE Then
                strCommand = strCommand & GetMultisiteWhereClause()
            End If
            If OrderByFieldName IsNot Nothing AndAlso OrderByFieldName <> "" Then
                If strTable = CONTROLLER_TABLE Then
                    strCommand = strCommand & " Order By " & OrderByFieldName
                Else
                    strCommand = strCommand & " Order By [" & OrderByFieldName & "]"
                End If
            End If
            dt = GetDataTableResult(strCommand, Nothing, False)
            Return dt
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                        "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns name, map ID, component ID and type for every positioned symbol whose Symbol_Type_ID
    ''' is 4 or 5, across all maps and with no site filter.
    ''' </summary>
    Public Function GetAllMapsIOSymbols() As DataTable
        Dim dt As DataTable
        Try
            strCommand = "SELECT SYMBOL_POSITION_PROPERTY.Symbol_Positioned_Name, SYMBOL_POSITION_PROPERTY.Map_ID, " & _
                        "SYMBOL_POSITION_PROPERTY.Component_ID, SYMBOL_PROPERTY.Symbol_Type_ID " & _
                        "FROM SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY ON SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID " & _
                        " Where SYMBOL_PROPERTY.Symbol_Type_ID = 4 or SYMBOL_PROPERTY.Symbol_Type_ID = 5 "

            dt = GetDataTableResult(strCommand, Nothing, False)
            Return dt
        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns every positioned symbol of type 3 together with its Reader's door-contact input and
    ''' first relay output, matched on Component_ID. Because of the inner join, positions whose
    ''' component has no Reader row are left out.
    ''' </summary>
    Public Function GetAllMapsDoorSymbols() As DataTable
        Dim dt As DataTable
        Try
            strCommand = "SELECT SYMBOL_POSITION_PROPERTY.Symbol_Positioned_Name, SYMBOL_POSITION_PROPERTY.Map_ID, " & _
                         "Reader.DOOR_Contact, Reader.Adr_Relay1  " & _
                         "FROM Reader INNER JOIN (SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY ON " & _
                         "SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID) ON " & _
                         "Reader.ID = SYMBOL_POSITION_PROPERTY.Component_ID  WHERE (((SYMBOL_PROPERTY.Symbol_Type_ID)=3))"
            dt = GetDataTableResult(strCommand, Nothing, False)
            Return dt
        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Inserts one USERS_PROFILE row. The networks and controllers layers always start at 0, and
    ''' the other four flags come from the arguments, concatenated as numbers into the VALUES list.
    ''' Returns False on an exception.
    ''' </summary>
    Public Function InsertNewUserProfile(ByVal UserID As Long, ByVal IsDoorsLayerVisible As Byte, _
                                         ByVal IsInputsLayerVisible As Byte, ByVal IsOutputsLayerVisible As Byte, _
                                         ByVal IsCamerasLayerVisible As Byte) As Boolean
        Try
            strCommand = "Insert into USERS_PROFILE (User_ID, Is_Networks_Layer_Visible, Is_Controllers_Layer_Visible, " & _
                            "Is_Doors_Layer_Visible, Is_Inputs_Layer_Visible, " & _
                            "Is_Outputs_Layer_Visible, Is_Cameras_Layer_Visible) " & _
                            "Values (" & UserID & "," & 0 & "," & 0 & "," & IsDoorsLayerVisible & "," & _
                            IsInputsLayerVisible & "," & IsOutputsLayerVisible & "," & IsCamerasLayerVisible & ")"

            Return UpdateTable(strCommand, 1)

        Catch exp As Exception

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Fills the door-contact input ID, its sequence number and the first relay output ID from the
    ''' Reader row, then the output's sequence number when a relay is set. A Reader whose
    ''' DOOR_Contact has no Input row returns no data, and the out values then keep what the caller
    ''' passed in.
    ''' </summary>
    Public Function GetDoorIOInfo(ByRef Connection As OleDbConnection, ByVal ReaderID As Long, ByRef outDoorInputID As Long, ByRef outDoorOutput1ID As Long, _
                            ByRef outDoorInputSeqNum As Integer, ByRef outDoorOutput1SeqNum As Byte) As Boolean
        Dim dt As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'bug id. 25807
            If ReaderID = 0 Then
                MessageBox.Show("Door symbol not connected to a reader - reader Id = 0")
                Return False
            End If
            strCommand = "SELECT [Input].Num, Reader.DOOR_Contact, Reader.Adr_Relay1 " & _
                        "from Reader INNER JOIN [Input] ON [Input].ID = Reader.DOOR_Contact  where (Reader.ID = " & ReaderID.ToString & ")"
            dt = GetDataTableResult(strCommand, Connection, False)
            If Not IsDataTableEmpty(dt) Then
                outDoorInputID = CLng(dt.Rows(0)("DOOR_Contact"))
                outDoorOutput1ID = CLng(dt.Rows(0)("Adr_Relay1"))
                outDoorInputSeqNum = CInt(dt.Rows(0)("Num"))
            End If
            ' An output ID of 0 means no relay, so its Num is not looked up and the result is
            ' True. A non-zero ID with no Output row returns False.
            If outDoorOutput1ID > 0 Then
                dt = GetByKey(OUTPUT_TABLE, "ID", "Long", outDoorOutput1ID.ToString, 1, False, Connection, False)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    Return False
                End If
                ' CByte throws for a Num above 255, which ends in the Catch with False.
                outDoorOutput1SeqNum = CByte(dt.Rows(0)("Num"))
            End If

            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same Reader-to-Input join as GetDoorIOInfo but returns only the door-contact input
    ''' ID, and here a missing row is reported before returning False.
    ''' </summary>
    Public Function GetDoorInputID(ByRef Connection As OleDbConnection, ByVal ReaderID As Long, ByRef outDoorInputID As Long) As Boolean
        Dim dt As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'bug id. 25807
            If ReaderID = 0 Then
                MessageBox.Show("Door symbol not connected to a reader - reader Id = 0")
                Return False
            End If
            strCommand = "SELECT [Input].Num, Reader.DOOR_Contact " & _
                        "from Reader INNER JOIN [Input] ON [Input].ID = Reader.DOOR_Contact  where (Reader.ID = " & ReaderID.ToString & ")"
            dt = GetDataTableResult(strCommand, Connection, False)
            If IsDataTableEmpty(dt) Then
                objComOper.SendErrorToAm5("0", "No Reader record found for ReaderID = '" & ReaderID & "'", weldavikErrContext)
                Return False
            End If

            outDoorInputID = CLng(dt.Rows(0)("DOOR_Contact"))
            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends the ID_Input of each Join_Input row for the group to the caller's list without
    ''' clearing it, so the list must already exist. A group with no members returns True and leaves
    ''' the list unchanged. A Nothing list throws inside the loop and returns False.
    ''' </summary>
    Public Function GetInputsGroupInputsInfo(ByRef Connection As OleDbConnection, ByVal InputsGroupID As Long, ByRef outInputsGroupInputsArrList As ArrayList) As Boolean
        Dim dt As DataTable
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If InputsGroupID = 0 Then
                MessageBox.Show("InputsGroup symbol not connected to a InputsGroup - InputsGroup Id = 0")
                Return False
            End If
            strCommand = "SELECT ID_Input from Join_Input where (IGRP = " & InputsGroupID.ToString & ")"
            dt = GetDataTableResult(strCommand, Connection, False)
            If IsDataTableEmpty(dt) Then
                Return True
            End If
            For i = 0 To dt.Rows.Count - 1
                outInputsGroupInputsArrList.Add(CLng(dt.Rows(i)("ID_Input")))
            Next
            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends one input ID for each door or input symbol placed on the map with a component set.
    ''' An input symbol adds its component ID, and a door adds its door-contact input found through
    ''' GetDoorInputID. The list is not cleared and may hold the same input twice, for example when
    ''' a door's contact input is also placed as an input symbol.
    ''' </summary>
    Public Function GetMapInputsInfo(ByRef Connection As OleDbConnection, ByVal MapID As Long, ByRef outMapInputsArrList As ArrayList) As Boolean
        Dim dt As DataTable
        Dim InputID As Long
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If MapID = 0 Then
                MessageBox.Show("Map symbol not connected to a Map - Map Id = 0")
                Return False
            End If
            strCommand = "SELECT SYMBOL_PROPERTY.Symbol_Type_ID, SYMBOL_POSITION_PROPERTY.Component_ID " & _
                                "FROM SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY " & _
                                "ON SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID " & _
                                "where (SYMBOL_POSITION_PROPERTY.Component_ID > 0 and  SYMBOL_POSITION_PROPERTY.Map_ID = " & MapID & _
                                        " and (SYMBOL_PROPERTY.Symbol_Type_ID = 3 or SYMBOL_PROPERTY.Symbol_Type_ID = 4))"
            dt = GetDataTableResult(strCommand, Connection, False)
            If IsDataTableEmpty(dt) Then
                Return True
            End If
            For i = 0 To dt.Rows.Count - 1
                ' The query returns only types 3 and 4, so Case Else acts as a guard that stops
                ' the whole method with False. A door whose reader lookup fails is reported by
                ' GetDoorInputID and skipped, without failing this method.
                Select Case CLng(dt.Rows(i)("Symbol_Type_ID"))
                    Case 3 'Door symbol
                        ' GetDoorInputID overwrites weldavikErrContext, so after a door row, later
                        ' reports from this method carry its name.
                        If GetDoorInputID(Connection, CLng(dt.Rows(i)("Component_ID")), InputID) Then
                            outMapInputsArrList.Add(InputID)
                        End If
                    Case 4 'Input symbol
                        outMapInputsArrList.Add(CLng(dt.Rows(i)("Component_ID")))
                    Case Else
                        objComOper.SendErrorToAm5("0", "Fatal Error:Wrong Type ID for MapId = '" & MapID.ToString & "'", weldavikErrContext)
                        Return False
                End Select
            Next
            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves one symbol position into all its display data in three steps that must run in
    ''' order: the joined position and symbol row, then the component row chosen by symbol type,
    ''' then the name of the executed object. Each step fills ByRef outputs that the next step
    ''' reads, and the first False stops the chain with only the outputs filled so far. A position
    ''' tag of 0 is returned as NotYetKnown with True, without any query.
    ''' </summary>
    Public Function GetSymbolPropertiesAndUpdateNode(ByVal inPositionTag As Long, ByRef Connection As OleDbConnection, _
                            ByRef outControllerID As Long, ByRef outComponentSeqNum As Integer, ByRef outSymbolTag As Long, _
                            ByRef outSymbolType As WELDAVIKPositionSymbol.SymbolTypes, ByRef outPaletteName As String, ByRef outName As String, _
                            ByRef outComponentID As Long, ByRef outComponentName As String, _
                            ByRef outExecuteType As WELDAVIKPositionSymbol.ExecuteTypes, ByRef outExecutedObjID As Long, _
                            ByRef outExecutedObjName As String, ByRef outIsDisplayAlways As Boolean, _
                            ByRef outZoomLevelFrom As Long, ByRef outZoomLevelTo As Long, ByRef outComponentSOC As Integer, _
                            ByRef outExecuteTypeID As Integer) As Boolean
        Dim dt As DataTable

        Try
            If inPositionTag = 0 Then
                outSymbolType = WELDAVIKPositionSymbol.SymbolTypes.NotYetKnown
                Return True
            End If
            ' The table filled by the first step carries the joined row into GetAm5Fields, which
            ' reads symbol type, palette and name from it.
            dt = New DataTable
            If Not GetSymbolPropertyJoinPositionFields(inPositionTag, Nothing, outSymbolTag, outSymbolType, outComponentID, _
                            outExecutedObjID, outExecuteType, dt, outIsDisplayAlways, outZoomLevelFrom, outZoomLevelTo, _
                            outComponentSOC) Then
                Return False
            End If
            If Not GetAm5Fields(dt, Nothing, outControllerID, outComponentSeqNum, outPaletteName, outName, outComponentID, _
                            outComponentName, outSymbolType, outExecuteType) Then
                Return False
            End If

            ' OpenPropertiesScreen has no executed object to name. GetExecuteObjectName also
            ' returns early for it, for NothingChecked and for ErrorType.
            If outExecuteType <> WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen Then
                If Not GetExecuteObjectName(Nothing, outExecuteType, outExecutedObjID, outExecutedObjName, outExecuteTypeID) Then
                    Return False
                End If
            End If
            Return True
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists the other maps, with MapID excluded, that also hold an input symbol of type 4 for
    ''' InputID. DISTINCT keeps each map once even when it holds several such symbols.
    ''' </summary>
    Public Function GetDiagramByInputID(ByVal InputID As Long, ByVal MapID As Long) As DataTable
        Try
            strCommand = "SELECT distinct Map_ID FROM SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY ON " & _
                                "SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID " & _
                                "WHERE (Symbol_Type_ID = 4) and (Component_ID = " & InputID.ToString & ") and (Map_ID <> " & MapID.ToString & ")"
            Return GetDataTableResult(strCommand, Nothing, True)
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists the other maps holding a door symbol of type 3 whose Reader uses InputID as its door
    ''' contact, so an input shown only as part of a door is found as well.
    ''' </summary>
    Public Function GetDiagramByDoorInputID(ByVal InputID As Long, ByVal MapID As Long) As DataTable
        Try
            strCommand = "Select distinct Map_ID  " & _
                "FROM Reader INNER JOIN (SYMBOL_POSITION_PROPERTY  " & _
                "INNER JOIN SYMBOL_PROPERTY ON SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = SYMBOL_PROPERTY.Symbol_Tag_ID)  " & _
                "ON Reader.ID = SYMBOL_POSITION_PROPERTY.Component_ID " & _
                "WHERE(Symbol_Type_ID = 3) And (DOOR_Contact = " & InputID.ToString & ") and (Map_ID <> " & MapID.ToString & ")"
            Return GetDataTableResult(strCommand, Nothing, True)
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds SELECT * with one "SOC = n" test per entry of UserSocsArrList, joined by OR, and puts
    ''' SOC = 0 first only for the Map table in single-site mode. For example, Map in single-site
    ''' mode with SOCs {2, 5} gives "where SOC = 0 or SOC = 2 or SOC = 5", while multisite gives
    ''' "where SOC = 2 or SOC = 5". An empty list is reported and returns Nothing.
    ''' </summary>
    Private Function GetRecordsBySOCsArrList(ByVal UserSocsArrList As ArrayList, ByVal TableName As String, _
                                             ByVal OrderBy As String, ByVal IsMultiSite As Boolean) As DataTable
        Dim dt As DataTable
        Dim socsArrLen As Integer

        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            socsArrLen = UserSocsArrList.Count
            If UserSocsArrList Is Nothing OrElse socsArrLen = 0 Then
                objComOper.SendErrorToAm5("0", "User has no site authorization or fatal error!", weldavikErrContext)
                Return Nothing
            End If
            'Select * from Alarm where SOC = 0 or SOC = 2
            If Not (IsMultiSite OrElse TableName <> MAP_TABLE) Then
                strCommand = "Select * from " & TableName & " where SOC = 0 "
                strCommand = strCommand & " or SOC = " & UserSocsArrList(0).ToString
            Else
                strCommand = "Select * from " & TableName & " where SOC = " & UserSocsArrList(0).ToString
            End If
            ' Starts at 1 because entry 0 was already written by the branch above.
            For i = 1 To socsArrLen - 1
                strCommand = strCommand & " or SOC = " & UserSocsArrList(i).ToString
            Next
            ' OrderBy is appended without brackets, so it may be any ORDER BY expression.
            If OrderBy IsNot Nothing AndAlso OrderBy <> "" Then
                strCommand = strCommand & " ORDER BY " & OrderBy
            End If
            dt = GetDataTableResult(strCommand, Nothing, True)
            Return dt
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a complete WHERE clause, with a leading space, that keeps rows with SOC 0 or with
    ''' any SOC where the current user's Mode is above 0. GetAllRecords appends it after a select
    ''' that has no WHERE of its own.
    ''' </summary>
    Private Function GetMultisiteWhereClause() As String
        Try
            Return " where SOC in ((SELECT SOC_ID From userSOC WHERE USER_ID=" & AppUserID.ToString & " AND Mode>0)) or (SOC=0)"

        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                            "Fatal Error:" & exp.Message, weldavikErrContext)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Gives the same condition without the WHERE keyword, for use inside a larger WHERE. Because
    ''' it contains an OR, callers must wrap it in parentheses, as IsHoliday does.
    ''' </summary>
    Private Function GetMultisiteClause() As String
        Try
            Return " SOC in ((SELECT SOC_ID From userSOC WHERE USER_ID=" & AppUserID.ToString & " AND Mode>0)) or (SOC=0)"

        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Looks up the Name of the action, process, map or camera that the symbol runs, plus the Type
    ''' column for actions. Types with nothing to look up return True and change no output. An
    ''' execute type outside the four cases leaves the new empty table in place and returns False,
    ''' and an exception also returns False.
    ''' </summary>
    Private Function GetExecuteObjectName(ByRef Connection As OleDbConnection, ByVal inExecuteType As WELDAVIKPositionSymbol.ExecuteTypes, ByRef inExecutedObjID As Long, _
                        ByRef outExecutedObjName As String, ByRef outExecuteTypeID As Integer) As Boolean
        Dim dt As DataTable

        Try
            If inExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.NothingChecked OrElse inExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ErrorType OrElse _
                        inExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen Then
                Return True
            End If
            dt = New DataTable
            Select Case inExecuteType
                Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction
                    dt = GetByKey(ACTION_TABLE, "ID", "Long", inExecutedObjID.ToString, 1, False, Connection, False)
                Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess
                    dt = GetByKey(PROCESS_TABLE, "ID", "Long", inExecutedObjID.ToString, 1, False, Connection, False)
                Case WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
                    dt = GetByKey(MAP_TABLE, "ID", "Long", inExecutedObjID.ToString, 1, False, Connection, False)
                Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera
                    dt = GetByKey(CAMERA_TABLE, "ID", "Long", inExecutedObjID.ToString, 1, False, Connection, False)
            End Select
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                Return False
            End If

            outExecutedObjName = dt.Rows(0)("Name").ToString
            If inExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction Then
                outExecuteTypeID = CInt(dt.Rows(0)("Type"))
            End If
            Return True
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, "Fatal Error:" & exp.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Fills symbol type, palette and name from the joined row, then replaces dtb with the
    ''' component's own row, chosen by symbol type, and reads its Name. Num and Controller are read
    ''' only for doors, inputs and outputs. Free symbols and annotations get the fixed tooltip name,
    ''' and types not listed return True with no component name.
    ''' </summary>
    Private Function GetAm5Fields(ByVal dtb As DataTable, ByRef Connection As OleDbConnection, ByRef outControllerID As Long, ByRef outComponentSeqNum As Integer, _
                                 ByRef outPaletteName As String, ByRef outName As String, ByRef outComponentID As Long, _
                                 ByRef outComponentName As String, ByRef outSymbolType As WELDAVIKPositionSymbol.SymbolTypes, _
                                 ByVal inExecuteType As WELDAVIKPositionSymbol.ExecuteTypes) As Boolean
        Try
            If WELDAVIKSymbol.GetSymbolPropertiesFromDataTable(dtb, outSymbolType, outPaletteName, outName) Then
                Select Case outSymbolType
                    Case WELDAVIKPositionSymbol.SymbolTypes.Door
                        dtb = GetByKey(READER_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.Input
                        dtb = GetByKey(INPUT_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.Output
                        dtb = GetByKey(OUTPUT_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.Controller
                        dtb = GetByKey(CONTROLLER_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.Camera
                        dtb = GetByKey(CAMERA_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.Network
                        dtb = GetByKey(NETWORK_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputsGroup
                        dtb = GetByKey(INPUTS_GROUP_TABLE, "ID", "Long", outComponentID.ToString, 1, False, Connection, False)
                    ' TextArea does no lookup, so dtb is still the joined row and the component
                    ' name becomes the SYMBOL_PROPERTY Name from that row.
                    Case WELDAVIKPositionSymbol.SymbolTypes.TextArea
                    Case WELDAVIKPositionSymbol.SymbolTypes.FreeSymbol, WELDAVIKPositionSymbol.SymbolTypes.Annotation
                        outComponentName = FREE_TOOLTIP_NAME
                        Return True
                    Case Else
                        Return True
                End Select

                ' A component ID with no row in its table fails the whole resolution.
                If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
                    Return False
                End If
                If outSymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse _
                    outSymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input OrElse _
                    outSymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output Then
                    outComponentSeqNum = dtb.Rows(0)("Num")
                    outControllerID = CLng(dtb.Rows(0)(CONTROLLER_TABLE))
                End If
                outComponentName = dtb.Rows(0)("Name").ToString
                Return True
            Else
                Return False
            End If
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the single joined position and symbol row for inPositionTag, converts its fields into
    ''' the ByRef outputs and returns the raw table through outDtb for the next step. A missing row
    ''' sets ErrorType and returns False. A DBNull in any converted field throws and returns False,
    ''' with the earlier outputs already set.
    ''' </summary>
    Private Function GetSymbolPropertyJoinPositionFields(ByVal inPositionTag As Long, ByRef Connection As OleDbConnection, ByRef outSymbolTag As Long, _
                            ByRef outSymbolType As WELDAVIKPositionSymbol.SymbolTypes, ByRef outComponentID As Long, _
                            ByRef outExecutedObjID As Long, ByRef outEexecuteType As WELDAVIKPositionSymbol.ExecuteTypes, _
                            ByRef outDtb As DataTable, ByRef outIsDisplayAlways As Boolean, _
                            ByRef outZoomLevelFrom As Long, ByRef outZoomLevelTo As Long, ByRef outComponentSOC As Integer) As Boolean
        Dim strExecuteType As String

        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            strCommand = "SELECT SYMBOL_PROPERTY.Symbol_Tag_ID, SYMBOL_POSITION_PROPERTY.Component_ID, " & _
                        "SYMBOL_POSITION_PROPERTY.Execute_Type, SYMBOL_POSITION_PROPERTY.Executed_Obj_ID , " & _
                        "SYMBOL_POSITION_PROPERTY.Is_Display_Always, SYMBOL_POSITION_PROPERTY.Zoom_Level_From " & _
                        ", SYMBOL_POSITION_PROPERTY.Zoom_Level_To , SYMBOL_PROPERTY.Symbol_Type_ID, SYMBOL_PROPERTY.Palette_Name, SYMBOL_PROPERTY.Name , " & _
                        "SYMBOL_POSITION_PROPERTY.SOC " & _
                        "FROM SYMBOL_POSITION_PROPERTY INNER JOIN SYMBOL_PROPERTY ON SYMBOL_POSITION_PROPERTY.Symbol_Tag_ID = " & _
                        "SYMBOL_PROPERTY.Symbol_Tag_ID where (SYMBOL_POSITION_PROPERTY.Symbol_Position_Tag_ID = " & inPositionTag & ")"
            outDtb = GetDataTableResult(strCommand, Connection, False)
            If outDtb Is Nothing OrElse outDtb.Rows.Count = 0 Then
                objComOper.SendErrorToAm5("0", "No symbol position record found for SymbolPositionID = '" & inPositionTag & "'", weldavikErrContext)
                outSymbolType = WELDAVIKPositionSymbol.SymbolTypes.ErrorType
                Return False
            End If

            outSymbolTag = CLng(outDtb.Rows(0)("Symbol_Tag_ID"))
            outComponentID = CLng(outDtb.Rows(0)("Component_ID"))
            ' Only a stored 1 counts as always displayed; 0 or any other byte gives False.
            outIsDisplayAlways = CBool(IIf(CByte(outDtb.Rows(0)("Is_Display_Always")) = 1, True, False))
            outZoomLevelFrom = CLng(outDtb.Rows(0)("Zoom_Level_From"))
            outZoomLevelTo = CLng(outDtb.Rows(0)("Zoom_Level_To"))
            strExecuteType = outDtb.Rows(0)("Execute_Type").ToString
            outEexecuteType = ConvertDBExecuteTypeToEnum(strExecuteType)

            ' An unrecognised Execute_Type is treated as no execute action, so
            ' GetExecuteObjectName later skips its lookup instead of failing.
            If outEexecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ErrorType Then
                outEexecuteType = WELDAVIKPositionSymbol.ExecuteTypes.NothingChecked
            End If
            outExecutedObjID = CLng(outDtb.Rows(0)("Executed_Obj_ID"))
            outComponentSOC = CInt(outDtb.Rows(0)("SOC"))
            Return True
        Catch exp As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps the exact stored Execute_Type text to the enum; an empty string or any text not listed
    ''' gives ErrorType.
    ''' </summary>
    Private Function ConvertDBExecuteTypeToEnum(ByVal strExecuteType As String) As WELDAVIKPositionSymbol.ExecuteTypes
        Try
            Select Case strExecuteType
                Case DB_EXECUTE_ACTION
                    Return WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction
                Case DB_EXECUTE_PROCESS
                    Return WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess
                Case DB_EXECUTE_CAMERA
                    Return WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera
                Case DB_EXECUTE_MAP
                    Return WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
                Case DB_OPEN_PROPERTIES
                    Return WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                Case DB_NONE
                    Return WELDAVIKPositionSymbol.ExecuteTypes.NothingChecked
                Case Else
                    Return WELDAVIKPositionSymbol.ExecuteTypes.ErrorType
            End Select
        Catch exp As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(exp).ToString, _
                                "Fatal Error:" & exp.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function
End Class
