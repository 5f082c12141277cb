Imports Syncfusion.DiagramNative
Imports System.Data.OleDb
Imports System.Object
Imports System.Data.SqlClient ''' for Configuration Data Base
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports DotNetTools
''' <summary>
''' Wraps the shared OLE DB connection in frmMain.DBConnection with helpers that build SQL text,
''' read rows into DataTables and run update, insert or delete statements checked against an
''' expected affected-row count. Failures are reported through objComOper.SendErrorToAm5 instead of
''' being thrown, so public methods return Nothing or False and callers must test the result.
''' </summary>
Public Class DDSDB

    '============================Constant Decleration Area ==================================
    Const ERR_CONNECTION As String = "ConnectionFailure"
    Const ERR_ADAPTOR As String = "AdaptorFailure"
    Const ERR_MISC As String = "MiscFailure"
    Const ERR_EXECUTE As String = "ExecuteFailure"

    Const SELECT_COMMAND_FETCH_TYPE As String = "SelectCommand"
    Const TABLE_NAME_FETCH_TYPE As String = "TableName"
    Const NULL_STRING As String = ""
    '''==========================================================================================
    Public Const SYMBOL_PROPERTY_TABLE As String = "SYMBOL_PROPERTY"
    Public Const SYMBOL_POSITION_PROPERTY_TABLE As String = "SYMBOL_POSITION_PROPERTY"
    Public Const COMPONENT_ANIMATION_STATES_TABLE As String = "COMPONENT_ANIMATION_STATES"

    '''====================================================================================================================
    '''                                   Member State Variables
    '''====================================================================================================================
    Dim messageDDSErrContext As String
    ''' <summary>
    ''' Per-call error context: most methods set it to messageDDSErrContext plus their own method
    ''' name before reporting, so a report from a method that does not set it carries the name of
    ''' the last method that did.
    ''' </summary>
    Dim ddsErrContext As String
    ''' <summary>
    ''' Taken from frmMain in the constructor; every catch block after the constructor calls it
    ''' directly, so it has to be non-null for errors to be reported.
    ''' </summary>
    Dim objComOper As DDSComOper
    Dim strConnection As String ''' holds the connection name for use inside this component only
    Dim Connection As OleDbConnection
    ''' <summary>
    ''' Shared by GetDataTableResult, UpdateTable and DeleteByKey; each call replaces it with a
    ''' fresh command created from the current connection.
    ''' </summary>
    Dim Command As OleDbCommand
    ''' <summary>
    ''' UpdateTable executes the text held in this field, so callers assign their update, insert or
    ''' delete statement here immediately before calling it.
    ''' </summary>
    Dim strCommand As String '''holds the command string

    '''====================================================================================================================
    '''                                   Constructors and destructors
    '''====================================================================================================================
    ' DDSDB CLASS Constructor
    Public Sub New()
        Try
            ' Prefix for every error context: assembly name, "_Version_", the assembly version,
            ' this object's ToString (the type name unless overridden) and a trailing underscore;
            ' each method appends its own name.
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString() + "_"
            ' The reporting object is shared with the main form rather than created here, so
            ' errors go through the same channel as the rest of the application.
            objComOper = frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The null test is needed here because the failure may have happened before objComOper
            ' was assigned.
            If Not (objComOper Is Nothing) Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub
    '''   ====================================================================================================             
    '''   open connection to the created data base 
    '''   Format should be: 'Provider=Microsoft.Jet.OLEDB.4.0; Data Source="+DbfFullPathName+"'
    '''   The strConnectionName input should contain the part after the “=” mark
    '''   ====================================================================================================
    Public Function GetByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, _
                             ByVal WhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, _
                             Optional ByVal ShouldTestTheResult As Boolean = True) As DataTable
        Try
            Dim ReturnDtbl As DataTable ''' holds the ReturnDataSet (with all the fields from all tables in dataset
            ' Builds "Select * From <table> Where (...)"; a WhereFieldType of "Long" leaves the
            ' value unquoted after checking that it parses, and any other type quotes it with its
            ' apostrophes doubled.
            strCommand = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)
            ' GetDataTableResult ignores the Nothing passed here and always uses
            ' frmMain.DBConnection.
            ReturnDtbl = GetDataTableResult(strCommand, Nothing, True)
            ' Exact row-count check: with ExpectedNumberOfResultRows = 1, a key matching zero or
            ' two rows yields Nothing. If the query failed, ReturnDtbl is Nothing and reading Rows
            ' throws, which the catch reports before returning Nothing. With ShouldTestTheResult =
            ' False, whatever came back is returned, possibly Nothing.
            If (ShouldTestTheResult AndAlso ReturnDtbl.Rows.Count <> ExpectedNumberOfResultRows) Then
                Return Nothing
            End If
            Return ReturnDtbl
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens a new OleDbConnection from the full connection string and returns it open, or reports
    ''' the failure and returns Nothing; the caller owns the returned connection and must close it,
    ''' for example with CloseAndDisposeConnection.
    ''' </summary>
    Public Function OpenConnection(ByVal ConnectionString As String) As OleDbConnection
        Dim ConnectionErrorOccured As Boolean
        Dim NewConnection As OleDbConnection = Nothing ''' holds the ReturnConnection from this conn
        '''=============================
        ''' Exception handeling section
        Try
            ConnectionErrorOccured = False
            strConnection = ConnectionString
            NewConnection = New OleDbConnection(strConnection)
            NewConnection.Open()
            Return NewConnection
        Catch OleDbExc As OleDbException
            ConnectionErrorOccured = True
            ' The OLE DB failure is reported only when the connection never reached the Open
            ' state.
            If NewConnection.State <> ConnectionState.Open Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OleDbExc).ToString(), ERR_CONNECTION, ddsErrContext)
            End If
            Return Nothing
        Catch ex As Exception
            ConnectionErrorOccured = True
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:MiscFailure-" + ex.Message, ddsErrContext)
            Return Nothing
        Finally
            Try
                ' The flag limits cleanup to failed attempts; a successful connection is returned
                ' open and is not touched by this Finally block.
                If ConnectionErrorOccured Then CloseAndDisposeConnection(NewConnection)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Try
    End Function
    ''' <summary>
    ''' SymbolTypeID is a Long, so the concatenated SQL can only contain digits and a sign; the
    ''' result holds the ANIMATION_GROUPS rows of that symbol type.
    ''' </summary>
    Public Function GetPaletteAnimationGroups(ByVal SymbolTypeID As Long, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Try
            strCommand = "select * from ANIMATION_GROUPS where Symbol_Type_ID = " & SymbolTypeID
            ' GetDataTableResult overwrites the Connection argument with frmMain.DBConnection;
            ' because it is ByRef, the caller's variable ends up referring to that shared
            ' connection.
            Return GetDataTableResult(strCommand, Connection, ToCloseConnection)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    '''   ====================================================================================================
    ''' Creats the DataTable of the animation groups that belong to a symbol tag
    '''   ====================================================================================================
    Public Function GetSymbolTagAnimationGroups(ByVal SymbolTagID As Long, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Try
            ' The join on Symbol_Type_ID lets the tag's type select the groups: a tag whose row
            ' has Symbol_Type_ID 3 returns every ANIMATION_GROUPS row of type 3, each combined
            ' with that tag's SYMBOL_PROPERTY columns.
            strCommand = "SELECT * FROM (ANIMATION_GROUPS INNER JOIN SYMBOL_PROPERTY ON ANIMATION_GROUPS.Symbol_Type_ID = SYMBOL_PROPERTY.Symbol_Type_ID)" _
                         & "WHERE SYMBOL_PROPERTY.Symbol_Tag_ID = " & SymbolTagID
            Return GetDataTableResult(strCommand, Connection, ToCloseConnection)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Looks up one row of the animation-states table, as returned by GetAllStateNamesFromParamDB,
    ''' by state ID and symbol type ID. On a match it fills AnimationStateName and AnimationStateID
    ''' from that row and returns its Caption; otherwise it returns Nothing.
    ''' </summary>
    Public Function GetStateNameFromDTB(ByVal dtbNames As DataTable, ByVal strSymbolTypeID As String, ByVal strStateID As String, ByRef AnimationStateID As Long, ByRef AnimationStateName As String) As String

        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' A missing or empty table is reported and returns Nothing before any lookup is tried.
            If dtbNames Is Nothing OrElse dtbNames.Rows Is Nothing OrElse dtbNames.Rows.Count = 0 Then
                objComOper.SendErrorToAm5("0", COMPONENT_ANIMATION_STATES_TABLE + " table is empty!", ddsErrContext)
                Return Nothing
            End If

            ' The text "0" for either ID is treated as an unset key and reported as not found
            ' without scanning the rows.
            If strStateID = "0" Then
                objComOper.SendErrorToAm5("0", "State ID = " + strStateID + " can not be found! ", ddsErrContext)
                Return Nothing
            End If

            If strSymbolTypeID = "0" Then
                objComOper.SendErrorToAm5("0", "State type ID = " + strSymbolTypeID + " can not be found! ", ddsErrContext)
                Return Nothing
            End If

            ' The first matching row wins. The comparison is on ToString text, so a strStateID of
            ' "07" does not match a stored 7; pass IDs formatted the way the column values print.
            For Each r As DataRow In dtbNames.Rows
                ''' Test valuse
                If (r("ID").ToString = strStateID) AndAlso (r("Symbol_Type_ID").ToString = strSymbolTypeID) Then
                    AnimationStateName = r("AnimationStatusName").ToString()
                    ' CLng throws if AnimationStatusID is DBNull; the catch reports this and the
                    ' function falls through to return Nothing.
                    AnimationStateID = CLng(r("AnimationStatusID"))
                    Return r("Caption").ToString
                End If
            Next
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
        Return Nothing
    End Function

    Public Function GetAllStateNamesFromParamDB(ByVal objTrans As Translation) As DataTable
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Reads the whole COMPONENT_ANIMATION_STATES table through the given Translation
            ' object; this is the table GetStateNameFromDTB expects.
            Return objTrans.GetAllTableRecords(COMPONENT_ANIMATION_STATES_TABLE)

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs "Update &lt;table&gt; Set ... Where (...)" and then re-reads rows by a separate test
    ''' field. Returns True only when the update affected exactly ExpectedNumberOfResultRows rows,
    ''' the test query returns that many rows, the first row's test field equals TestFieldValue, and
    ''' the last expected row's non-zero Symbol_Tag_ID has been written to SymbolID.
    ''' </summary>
    Public Function UpdateByKey(ByVal strTable As String, _
                                ByVal WhereFieldName As String, _
                                ByVal WhereFieldType As String, _
                                ByVal WhereFieldValue As String, _
                                ByVal arrListFieldsNameToBeUpdated As ArrayList, _
                                ByVal arrListFieldsType As ArrayList, _
                                ByVal arrListNewValues As ArrayList, _
                                ByVal TestFieldname As String, _
                                ByVal TestFieldType As String, _
                                ByVal TestFieldValue As String, _
                                ByVal ExpectedNumberOfResultRows As Integer, _
                                ByRef SymbolID As Long _
                                ) As Boolean
        Try
            Dim ReturnDataTable As DataTable ''' holds the ReturnDataSet of the updated entire updated table

            ' The three ArrayLists are parallel: item i of each gives a field name, its type
            ' ("String" or "Long") and its new value.
            strCommand = BuildSQLCommand("Update", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, arrListFieldsNameToBeUpdated, arrListFieldsType, arrListNewValues)

            Dim SelectCommandStr As String
            ' The test field is independent of the key, so the confirming select can find the row
            ' by a value the update has just set.
            SelectCommandStr = BuildSQLCommand("Select", strTable, TestFieldname, TestFieldType, TestFieldValue, Nothing, Nothing, Nothing)

            ReturnDataTable = UpdateTable(strCommand, SelectCommandStr, ExpectedNumberOfResultRows)
            If ReturnDataTable Is Nothing Then Return False
            ' The re-read table must contain a Symbol_Tag_ID column; otherwise the lookup in
            ' IsRecordUpdated throws and the result is False.
            Return IsRecordUpdated(ReturnDataTable, TestFieldname, TestFieldType, TestFieldValue, ExpectedNumberOfResultRows, SymbolID)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' After reporting, control leaves the function without a Return, so the Boolean result
            ' is its default, False.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function
    Public Function DeleteByKey(ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, _
                                ByVal WhereFieldValue As String, ByVal ExpectedNumberOfResultRows As Integer, _
                                Optional ByVal ShouldValidate As Boolean = True) As Boolean

        Try
            ' Builds "Delete From <table> Where (...)" into strCommand, the field that UpdateTable
            ' executes.
            strCommand = BuildSQLCommand("Delete", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)
            Dim SelectCommandStr As String
            SelectCommandStr = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)
            ' With validation, the delete must affect exactly ExpectedNumberOfResultRows rows; the
            ' select that follows only has to run without failure, and its rows are not checked.
            If ShouldValidate Then ''' test only if it should need to...
                Return (UpdateTable(strCommand, SelectCommandStr, ExpectedNumberOfResultRows) IsNot Nothing)
            Else
                ' The unvalidated path runs the delete directly on the shared connection and
                ' returns True whatever the affected-row count, including zero.
                Command = frmMain.DBConnection.CreateCommand
                Command.CommandText = strCommand
                Command.ExecuteNonQuery()
                Return True
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' After reporting, the function ends without a Return, so it yields the default False.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Inserts a user symbol row into SYMBOL_PROPERTY with a newly computed Symbol_Tag_ID, then
    ''' reads it back by name. Returns True when the read-back passes IsRecordUpdated, which also
    ''' places the stored Symbol_Tag_ID in SymbolID.
    ''' </summary>
    Public Function InsertNewSymbol(ByVal strNameFieldValue As String, ByVal strDescrFieldValue As String, ByVal lngAnimationGroupIDFieldValue As Long, ByVal strShapeTypeFieldValue As String, ByVal strUpdateDateTimeFieldValue As String, ByVal strPaletteNameFieldValue As String, ByVal lngSOCFieldValue As Long, ByVal lngSymbolTypeIDValue As Long, ByVal ExpectedNumberOfResultRows As Integer, ByRef SymbolID As Long) As Boolean
        Dim ReturnDataTable As DataTable ''' holds the ReturnDataSet of the updated entire updated table
        Dim Symbol_Tag_ID_FieldValue As Long ''' holds the NEW Symbol Tag ID
        ' IS_System_Symbol is 0 for every row inserted by this method.
        Dim SymbolIsSystemSymbol As Short = 0 ''' default for user applied symbol
        Dim SQLCaommand As String
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ''' IMPORTANT LINE - this line is calculating which is the next Symbol_Tag_ID in the table 
            ''' the next Symbol_Tag_ID is NOT auto numbered. hence we must do it manually
            '''========================
            ''' STEP 1 - look for the last symbol_tag_id
            SQLCaommand = "select Max(Symbol_Tag_ID) from SYMBOL_PROPERTY"
            ' Max over an empty table returns one row holding DBNull, which the ElseIf below
            ' handles.
            ReturnDataTable = GetDataTableResult(SQLCaommand, Nothing, False)
            If (ReturnDataTable Is Nothing) OrElse (ReturnDataTable.Rows Is Nothing) Then
                objComOper.SendErrorToAm5("0", SQLCaommand + " Error!", ddsErrContext)
                Return False
            ElseIf ReturnDataTable.Rows.Count = 0 OrElse IsDBNull(ReturnDataTable.Rows(0).Item(0)) Then
                ' Tag IDs start at 10000: an empty table or a NULL max gives 10000, a max of 57
                ' also gives 10000, and a max of 10234 gives 10235.
                Symbol_Tag_ID_FieldValue = 10000
            Else
                ''' Test valuse
                If (CLng(ReturnDataTable.Rows(0).Item(0)) < 10000) Then
                    Symbol_Tag_ID_FieldValue = 10000
                Else
                    Symbol_Tag_ID_FieldValue = CLng(ReturnDataTable.Rows(0).Item(0)) + 1
                End If
            End If

            '''==================
            If (strNameFieldValue.Contains("'")) Then
                ' Apostrophes are doubled so that each value stays a single SQL string literal:
                ' Valve'A becomes Valve''A.
                strNameFieldValue = strNameFieldValue.Replace("'", "''")
            End If
            If (strDescrFieldValue.Contains("'")) Then
                strDescrFieldValue = strDescrFieldValue.Replace("'", "''")
            End If
            If strPaletteNameFieldValue.Contains("'") Then strPaletteNameFieldValue = strPaletteNameFieldValue.Replace("'", "''")
            ' The shape type may be Nothing; when concatenated below, it becomes an empty string
            ' between the quotes.
            If strShapeTypeFieldValue IsNot Nothing AndAlso strShapeTypeFieldValue.Contains("'") Then strShapeTypeFieldValue = strShapeTypeFieldValue.Replace("'", "''")
            ' Numeric values go in unquoted. strUpdateDateTimeFieldValue is also inserted without
            ' quotes, so the caller must pass it already in a form the database accepts as a
            ' literal.
            strCommand = "Insert into SYMBOL_PROPERTY (Symbol_Tag_ID, Name, Descr, Animation_Group_ID, Open_Close_Type, Update_Date_Time, Palette_Name, SOC, Symbol_Type_ID, IS_System_Symbol) " & _
                         "Values (" & Symbol_Tag_ID_FieldValue.ToString & ",'" & _
                                      strNameFieldValue & "','" & _
                                      strDescrFieldValue & "'," & _
                                      lngAnimationGroupIDFieldValue & ",'" & _
                                      strShapeTypeFieldValue & "'," & _
                                      strUpdateDateTimeFieldValue & ",'" & _
                                      strPaletteNameFieldValue & "'," & _
                                      lngSOCFieldValue & "," & _
                                      lngSymbolTypeIDValue & "," & _
                                      SymbolIsSystemSymbol & ")"

            ' The read-back uses the escaped name, so it returns every row with that name.
            ' IsRecordUpdated then requires their count to equal ExpectedNumberOfResultRows.
            SQLCaommand = "Select Name, Symbol_Tag_ID from SYMBOL_PROPERTY where Name = '" + strNameFieldValue + "'"
            ' strCommand holds the insert, which UpdateTable executes and requires to affect
            ' exactly one row.
            ReturnDataTable = UpdateTable(strCommand, SQLCaommand, 1)
            If ReturnDataTable Is Nothing Then Return False

            ' IsRecordUpdated undoes the apostrophe doubling before comparing, so the stored
            ' Valve'A matches the escaped Valve''A.
            Return IsRecordUpdated(ReturnDataTable, "Name", "String", strNameFieldValue, ExpectedNumberOfResultRows, SymbolID)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function
    ''' <summary>
    ''' Closes the connection only if it is open and shows a message box if closing fails. It then
    ''' always attempts Dispose, reporting a dispose failure through objComOper.
    ''' </summary>
    Public Sub CloseAndDisposeConnection(ByRef Connection As OleDbConnection)
        Try
            If Connection.State = ConnectionState.Open Then Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message + " - Connection close failure!")
        Finally
            Try
                Connection.Dispose()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub

    '''====================================================================================================================
    '''Creats the DataTable from a given strCommand which builds a complete SQL command
    '''=========================================================================
    Private Function GetDataTableResult(ByVal strCommand As String, ByRef Connection As OleDbConnection, ByVal ToCloseConnection As Boolean) As DataTable
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim DdsDataTable As New DataTable        '  Data table for the DDSDB file itself
            Dim DdsDataAdapter As OleDbDataAdapter   '  Data adapter for the DDSDB
            Connection = frmMain.DBConnection


            ' No connection is opened here; a missing or closed shared connection only produces a
            ' report and Nothing.
            If (Connection Is Nothing) OrElse (Connection.State <> ConnectionState.Open) Then
                objComOper.SendErrorToAm5("0", "new connection is opened! " + strCommand, ddsErrContext)
                Return Nothing
            End If
            If Not (Connection Is Nothing) Then
                DdsDataTable = New DataTable
                Command = Connection.CreateCommand
                Command.CommandText = strCommand
                DdsDataAdapter = New OleDbDataAdapter(Command)
                ' Fill runs the command through the adapter and loads the returned rows and
                ' columns into DdsDataTable.
                DdsDataAdapter.Fill(DdsDataTable)

                Return DdsDataTable
            Else : Return Nothing
            End If

            '''====================================================
        Catch OleDBExc As OleDbException
            ' The three catch clauses differ only in their message prefix, and each returns
            ' Nothing.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OleDBExc).ToString(), "Fatal Error:AdaptorFailure_" + OleDBExc.Message, ddsErrContext)
            Return Nothing
        Catch DataExc As DataException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(DataExc).ToString(), "Fatal Error:" + DataExc.Message, ddsErrContext)
            Return Nothing
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Shows no dialog: for a recognised ERR_ key it sends the fixed message, and when an exception
    ''' is given it also sends that exception's message, both through objComOper.
    ''' </summary>
    Private Sub ShowMsgBox(ByVal ErrorType As String, ByVal e As Exception)
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            Select Case ErrorType
                Case ERR_CONNECTION
                    objComOper.SendErrorToAm5("0", "Failed to open a connection", ddsErrContext)
                Case ERR_ADAPTOR
                    objComOper.SendErrorToAm5("0", "AnimationGroups Table Failed to work with a adaptor", ddsErrContext)
                Case ERR_MISC
                    objComOper.SendErrorToAm5("0", "MISC error!", ddsErrContext)
                Case ERR_EXECUTE
                    objComOper.SendErrorToAm5("0", "Execute command failure", ddsErrContext)
            End Select
            If Not e Is Nothing Then
                objComOper.SendErrorToAm5("0", "Fatal Error:" + e.Message, ddsErrContext)
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Executes the statement in the strCommand field and requires its affected-row count to equal
    ''' ExpectedNumberOfResultRows. It then runs strSelectCommand on the same command object and
    ''' returns its rows; strUpdateCommand appears only in the failure message.
    ''' </summary>
    Private Function UpdateTable(ByVal strUpdateCommand As String, ByVal strSelectCommand As String, ByVal ExpectedNumberOfResultRows As Integer) As DataTable
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim DdsDataTable As DataTable   '  Data table for the DDSDB file itself
            Dim DdsDataAdapter As OleDbDataAdapter   '  Data adapter for the DDSDB file itself
            Dim ConnectionOfTableUpdate As OleDbConnection
            ConnectionOfTableUpdate = frmMain.DBConnection

            ' When the shared connection is missing, the method returns Nothing without sending a
            ' report.
            If ConnectionOfTableUpdate Is Nothing Then Return Nothing
            Command = ConnectionOfTableUpdate.CreateCommand
            Command.CommandText = strCommand
            ' ExecuteNonQuery returns the affected-row count for update, insert and delete. A
            ' mismatch, such as 0 rows when 1 was expected, is reported and yields Nothing before
            ' the select runs; the executed statement is not undone.
            If (Command.ExecuteNonQuery <> ExpectedNumberOfResultRows) Then
                objComOper.SendErrorToAm5("0", "Application Info: Update Command Failure! SQL Command = " + strUpdateCommand, ddsErrContext)
                Return Nothing
            End If

            DdsDataTable = New DataTable
            ' The same command object is reused, with its text replaced by the verification query.
            Command.CommandText = strSelectCommand
            DdsDataAdapter = New OleDbDataAdapter(Command)
            DdsDataAdapter.Fill(DdsDataTable)

            Return DdsDataTable

        Catch OleDBExc As OleDbException
            ' Only OleDbException is caught here; any other exception reaches the caller's catch
            ' block.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OleDBExc).ToString(), "ExecuteFailure_" + OleDBExc.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Builds Select, Update or Delete text from a table, one key field and, for Update, parallel
    ''' lists of fields, types and values. It returns Nothing after reporting if a "Long" value
    ''' fails to parse or a list access throws.
    ''' </summary>
    Private Function BuildSQLCommand(ByVal SQLCommandType As String, ByVal strTable As String, ByVal WhereFieldName As String, ByVal WhereFieldType As String, ByVal WhereFieldValue As String, ByVal arrListFieldsNameToBeUpdated As ArrayList, ByVal arrListFieldsType As ArrayList, ByVal arrListNewValues As ArrayList) As String
        Try
            Dim NumberOfParameters As Integer
            Dim strNewSqlCommand As String = ""       '''part one of the new select sql command
            Dim strWherePart As String      '''Part two of the new select sql command
            ' Apostrophes in the key value are doubled before it is placed in the Where part.
            If WhereFieldValue IsNot Nothing Then If WhereFieldValue.Contains("'") Then WhereFieldValue = WhereFieldValue.Replace("'", "''")

            If SQLCommandType = "Update" Then
                ''' preparing the set parameters for the update part (each with his own type needed)
                NumberOfParameters = arrListFieldsNameToBeUpdated.Count
                ' The method works on a copy, so the quoting below does not alter the caller's
                ' list of new values.
                arrListNewValues = New ArrayList(arrListNewValues)
                For i As Integer = 0 To NumberOfParameters - 1
                    ' "String" values become quoted literals. "Long" values are only checked by
                    ' Long.Parse, whose result is discarded, so an unparsable value throws and the
                    ' method returns Nothing. Any other type name is inserted as it stands.
                    If arrListFieldsType.Item(i).ToString = "String" Then
                        If (arrListNewValues(i).ToString.Contains("'")) Then
                            arrListNewValues(i) = (arrListNewValues(i).ToString().Replace("'", "''"))
                        End If
                        arrListNewValues(i) = "'" + arrListNewValues(i).ToString + "'"
                    ElseIf arrListFieldsType.Item(i).ToString = "Long" Then
                        Long.Parse(arrListNewValues(i).ToString(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
                    End If
                Next

                ''' start preparing the update command
                strNewSqlCommand = ""
                ' Assignments are joined with ", " and none follows the last: fields [Name, SOC],
                ' types [String, Long] and values [A'B, 5] give "Name = 'A''B', SOC = 5".
                For i As Integer = 0 To NumberOfParameters - 1
                    If i = NumberOfParameters - 1 Then
                        strNewSqlCommand = strNewSqlCommand + _
                                           arrListFieldsNameToBeUpdated.Item(i).ToString() + " = " + arrListNewValues.Item(i).ToString()
                    Else
                        strNewSqlCommand = strNewSqlCommand + _
                                           arrListFieldsNameToBeUpdated.Item(i).ToString() + " = " + arrListNewValues.Item(i).ToString() + ", "
                    End If
                Next
            End If

            ' A "Long" key is parsed to reject non-numeric text and then inserted unquoted, so
            ' Symbol_Tag_ID 10001 gives " Where (Symbol_Tag_ID=10001)"; every other type is
            ' quoted.
            If WhereFieldType = "Long" Then
                Long.Parse(WhereFieldValue, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
                strWherePart = " Where (" + WhereFieldName + "=" + WhereFieldValue + ")"
            Else : strWherePart = " Where (" + WhereFieldName + "='" + WhereFieldValue + "')"
            End If
            ''' insert BLANK space between update and next word to match the correct sql update syntax
            If SQLCommandType = "Update" Then
                ' With the example above this gives "Update SYMBOL_PROPERTY Set Name = 'A''B', SOC
                ' = 5 Where (Symbol_Tag_ID=10001)".
                Return SQLCommandType + " " + strTable + " Set " + strNewSqlCommand + strWherePart

            ElseIf SQLCommandType = "Delete" Then
                ' This gives "Delete From <table> Where (...)", with no column list.
                Return SQLCommandType + " From " + strTable + strWherePart
            Else
                ' Any command type other than Update or Delete, "Select" included, yields "<type>
                ' * From <table>" followed by the Where part.
                Return SQLCommandType + " * From " + strTable + strWherePart
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Checks a re-read table: its row count must equal ExpectedNumberOfResultRows, and the first
    ''' row's test field must equal the expected value. "String" fields are compared as text with
    ''' the doubled apostrophes undone, "Long" fields as Long, and any other type returns False.
    ''' </summary>
    Private Function IsRecordUpdated(ByVal dtb As DataTable, ByVal FieldNameToTest As String, ByVal FieldTypeToTest As String, ByVal FieldValueToTest As String, ByVal ExpectedNumberOfResultRows As Integer, ByRef SymbolID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' When ExpectedNumberOfResultRows is 0 and no rows came back, this check passes, but
            ' reading Rows(0) below throws and the catch returns False.
            If dtb Is Nothing OrElse dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                Return False
            ElseIf FieldTypeToTest = "String" AndAlso dtb.Rows(0).Item(FieldNameToTest).ToString() = FieldValueToTest.Replace("''", "'") Then

            ElseIf FieldTypeToTest = "Long" AndAlso CLng(dtb.Rows(0).Item(FieldNameToTest)) = CLng(FieldValueToTest) Then
            Else
                Return False
            End If
            ' Symbol_Tag_ID is read from the last expected row: with 1 expected it uses row 0, so
            ' a value of 10005 sets SymbolID to 10005 and returns True, while a value of 0 returns
            ' False.
            SymbolID = CLng(dtb.Rows(ExpectedNumberOfResultRows - 1).Item("Symbol_Tag_ID"))
            Return SymbolID <> 0
        Catch dataExc As DataException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(dataExc).ToString(), "Fatal Error:" + dataExc.Message, ddsErrContext)
            Return False
        Catch ex As Exception
            ' The table name is added to the report to help trace errors such as a missing column.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:Table Name = " + dtb.TableName + "_" + ex.Message, ddsErrContext)
            Return False
        End Try
    End Function
End Class
