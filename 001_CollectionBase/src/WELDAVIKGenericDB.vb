Option Explicit On 

Imports System.Data.OleDb
Imports DotNetTools
Imports System
Imports System.Windows.Forms.MessageBoxIcon 'needed for MessageBox icons

''' <summary>
''' Builds SQL text for selecting, updating and deleting rows keyed on one field, runs it over OLE
''' DB and reports every failure through the shared objComOper instead of throwing; callers see
''' failure only as Nothing or False.
''' </summary>
Public Class WELDAVIKGenericDB
#Region "internal strings"
    ''' <summary>
    ''' Short failure tags placed into reported messages; the Friend ones are also readable by other
    ''' code in the assembly.
    ''' </summary>
    Friend Const ERR_CONNECTION As String = "ConnectionFailure"
    Friend Const ERR_EXECUTE As String = "ExecuteFailure"
    Private Const ERR_ADAPTOR As String = "AdaptorFailure"
    Private Const ERR_MISC As String = "MiscFailure"

    Private Const SELECT_COMMAND_FETCH_TYPE As String = "SelectCommand"
    Private Const TABLE_NAME_FETCH_TYPE As String = "TableName"

    Friend Const NULL_STRING As String = ""
#End Region '#Region "internal strings"

#Region "Internal Variables"
    ''' <summary>
    ''' Shared by all instances and by the shared IsDataTableEmpty; each method overwrites it with
    ''' the prefix plus its own name before reporting, so it reflects the most recent writer.
    ''' </summary>
    Public Shared weldavikErrContext As String
    ''' <summary>
    ''' Set only by the constructor, so until the first instance exists it is Nothing, and the
    ''' concatenations below then yield just the method name.
    ''' </summary>
    Public Shared messageWELDAVIKErrContext As String

    ''' <summary>
    ''' Taken from frmMain in the constructor. Every reporting path except the constructor's calls
    ''' it without a null check, so an instance must be built while frmMain.objComOper is set before
    ''' any error can be reported.
    ''' </summary>
    Public Shared objComOper As WELDAVIKComOper

    Dim objIni As Ini
    Dim objPublicConstants As WELDAVIKPublicConstants
#End Region '#Region "internal Variables"

#Region "Private Variables"
    ''' <summary>
    ''' Holds the last command built by GetByKey, UpdateByKey or DeleteByKey; GetDataTableResult
    ''' takes a parameter of the same name that shadows it.
    ''' </summary>
    Friend strCommand As String

    Private AccessConnectionString As String
    Private SQLConnectionString As String
    ''' <summary>
    ''' Remembers the string most recently passed to OpenConnection.
    ''' </summary>
    Private strConnection As String
    ''' <summary>
    ''' One command field reused by every method; each call replaces it with a fresh command from
    ''' the connection it uses.
    ''' </summary>
    Private Command As OleDbCommand

#End Region '#Region "Private Variables"

#Region "Constructor and Destructors"
    ''' <summary>
    ''' The prefix is built first so that later failures here already carry context, and objComOper
    ''' is assigned before WELDAVIKPublicConstants is created because it is passed into that
    ''' constructor.
    ''' </summary>
    Public Sub New()
        Try
            ' Produces "<assembly>_Version_<version>_<type name>_", to which each method appends
            ' its own name when reporting.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString() & "_" & Me.ToString() & "_"

            objComOper = frmMain.objComOper 'Initialise the error informing facility!
            objPublicConstants = New WELDAVIKPublicConstants(objComOper)
            objIni = New Ini

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Checked here because the failure may have occurred before objComOper was assigned.
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString(), "Fatal Error:" + f.Message, weldavikErrContext)
            End If
        End Try
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' OrElse short-circuits, so a Nothing table is never dereferenced; a table with zero rows also
    ''' counts as empty. If the catch runs, the function falls through and returns False.
    ''' </summary>
    Public Shared Function IsDataTableEmpty(ByVal dtb As DataTable) As Boolean
        Try
            Return dtb Is Nothing OrElse dtb.Rows Is Nothing OrElse dtb.Rows.Count = 0
        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Builds a Select on one key field and fills it through GetDataTableResult. A Nothing
    ''' Connection makes GetDataTableResult fall back to frmMain.DBConnection, and ToCloseConnection
    ''' closes only a connection the caller passed in. When ShouldTestTheResult is set, the row
    ''' count must match exactly: expecting 1 but finding 2 rows returns Nothing.
    ''' </summary>
    Public Function GetByKey(strTable As String, WhereFieldName As String, WhereFieldType As String, WhereFieldValue As String, _
                             ExpectedNumberOfResultRows As Integer, Optional ShouldTestTheResult As Boolean = True, _
                             Optional ByRef Connection As OleDbConnection = Nothing, _
                             Optional ToCloseConnection As Boolean = True) As DataTable

        Dim ResultDt As DataTable

        Try
            strCommand = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)

            ResultDt = GetDataTableResult(strCommand, Connection, ToCloseConnection)
            ' A Nothing result from GetDataTableResult makes ResultDt.Rows throw here, which lands
            ' in the catch below and also yields Nothing.
            If ShouldTestTheResult AndAlso ResultDt.Rows.Count <> ExpectedNumberOfResultRows Then
                Return Nothing
            End If

            Return ResultDt

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns an open connection that the caller then owns, or Nothing on any failure.
    ''' OpenConnectionStatus starts False and is set True only in the catch blocks, so it marks
    ''' failure rather than success.
    ''' </summary>
    Public Function OpenConnection(ConnectionString As String) As OleDbConnection
        Dim OpenConnectionStatus As Boolean
        Dim Connection As OleDbConnection = Nothing
        Dim OledbExc As OleDbException
        Dim ExcExc As Exception

        Try
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            OpenConnectionStatus = False

            strConnection = ConnectionString
            Connection = New OleDbConnection(strConnection)

            Connection.Open()
            Return Connection

        Catch OledbExc
            ' Marks failure so the Finally block closes and disposes the half-built connection.
            OpenConnectionStatus = True

            ' Reported only when the connection did not reach the open state.
            If Connection.State <> ConnectionState.Open Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OledbExc).ToString, ERR_CONNECTION, weldavikErrContext)
            End If

            Return Nothing

        Catch ExcExc
            OpenConnectionStatus = True
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ExcExc).ToString, "Fatal Error:" & ERR_MISC & "-" & ExcExc.Message, weldavikErrContext)
            Return Nothing

        Finally
            ' Finally also runs after the successful Return above, but the flag is still False
            ' then, so the returned connection is left open for the caller.
            Try
                If OpenConnectionStatus Then
                    CloseAndDisposeConnection(Connection)
                End If

            Catch f As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Runs the Update and requires exactly ExpectedNumberOfResultRows affected rows. When
    ''' ShouldValidateRecordUpdated is set, it then reselects by the test field and lets
    ''' IsRecordUpdated confirm the stored value and fill outID. If the catch runs, the function
    ''' returns the default False.
    ''' </summary>
    Public Function UpdateByKey(strTable As String, WhereFieldName As String, WhereFieldType As String, WhereFieldValue As String, _
                                arrListFieldsNameToBeUpdated As ArrayList, arrListFieldsType As ArrayList, arrListNewValues As ArrayList, _
                                TestFieldname As String, TestFieldType As String, TestFieldValue As String, ExpectedNumberOfResultRows As Integer, _
                                ByRef outID As Long, OutIDFieldName As String, Optional ShouldValidateRecordUpdated As Boolean = True) As Boolean

        Dim dtb As DataTable
        Dim strTestSelect As String
        Try
            strTestSelect = Nothing

            strCommand = BuildSQLCommand("Update", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, arrListFieldsNameToBeUpdated, arrListFieldsType, arrListNewValues)

            ' UpdateTable has already executed the statement when it reports a count mismatch;
            ' nothing here undoes it.
            If Not UpdateTable(strCommand, ExpectedNumberOfResultRows) Then
                Return False
            End If

            If ShouldValidateRecordUpdated Then
                ' Selects on the test field rather than the key, so the check is made against a
                ' value the update was expected to leave in the row.
                strTestSelect = BuildSQLCommand("Select", strTable, TestFieldname, TestFieldType, TestFieldValue, Nothing, Nothing, Nothing)
                dtb = ValidateRecordUpdated(strTestSelect)

                If dtb Is Nothing Then Return False

                Return IsRecordUpdated(dtb, TestFieldname, TestFieldType, TestFieldValue, ExpectedNumberOfResultRows, outID, OutIDFieldName)
            Else
                Return True
            End If

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Deletes by key and requires exactly ExpectedNumberOfResultRows affected rows, then reruns a
    ''' Select on the same key. True means that Select ran and returned a table; the number of rows
    ''' it found is not examined.
    ''' </summary>
    Public Function DeleteByKey(strTable As String, WhereFieldName As String, WhereFieldType As String, WhereFieldValue As String, _
                                ExpectedNumberOfResultRows As Integer) As Boolean

        Dim dtb As DataTable
        Dim strTestSelect As String

        Try
            strCommand = BuildSQLCommand("Delete", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)

            If Not UpdateTable(strCommand, ExpectedNumberOfResultRows) Then Return False

            strTestSelect = BuildSQLCommand("Select", strTable, WhereFieldName, WhereFieldType, WhereFieldValue, Nothing, Nothing, Nothing)
            dtb = ValidateRecordUpdated(strTestSelect)

            Return dtb IsNot Nothing

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Close runs only on an open connection, and Dispose always runs in Finally, even when Close
    ''' threw. Because the parameter is ByRef, the caller's variable is not set to Nothing
    ''' afterwards.
    ''' </summary>
    Public Sub CloseAndDisposeConnection(ByRef Connection As OleDbConnection)
        Try
            If Connection.State = ConnectionState.Open Then
                Connection.Close()
            End If
        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:- Connection close failure!" + f.Message, weldavikErrContext)
        Finally
            Try
                Connection.Dispose()
            Catch f As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
            End Try
        End Try
    End Sub

#End Region ' End Public Methods

#Region "Internal Methods"

    ''' <summary>
    ''' Executes a non-query on frmMain.DBConnection without checking the affected row count, unlike
    ''' UpdateTable, so it suits statements that touch no rows. Returns False when there is no
    ''' connection or on an OleDbException; other exceptions reach the outer catch and also end in
    ''' the default False.
    ''' </summary>
    Friend Function AlterTable(strUpdateCommand As String) As Boolean
        Dim Connection As OleDbConnection
        Dim OledbExc As OleDbException

        Try
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            Connection = frmMain.DBConnection

            If Connection Is Nothing Then
                Return False
            End If

            Try
                Command = Connection.CreateCommand
                Command.CommandText = strUpdateCommand
                Command.ExecuteNonQuery()

                Return True

            Catch OledbExc
                ' OleDbException.ErrorCode already carries the HRESULT, so it is sent directly
                ' here.
                objComOper.SendErrorToAm5(OledbExc.ErrorCode.ToString, ERR_EXECUTE & "_" & OledbExc.Message, weldavikErrContext)
                Return False
            End Try

        Catch f As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Fills a DataTable from a query on the caller's connection, or on frmMain.DBConnection when
    ''' none is given. The connection must already be open. Failures are reported and turned into
    ''' Nothing, with the more specific OLE DB and data exceptions caught before the general one.
    ''' </summary>
    Friend Function GetDataTableResult(strCommand As String, ByRef Connection As OleDbConnection, Optional ToCloseConnection As Boolean = False) As DataTable
        Dim dtb As DataTable
        Dim adp As OleDbDataAdapter
        Dim OleException As OleDbException
        Dim DataExc As DataException

        Try
            dtb = New DataTable
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Copied into a local so the fallback never flows back through the ByRef parameter; a
            ' caller who passed Nothing still holds Nothing afterwards.
            Dim DbConnection As OleDbConnection = Connection
            If DbConnection Is Nothing Then DbConnection = frmMain.DBConnection

            Try
                ' An unopened connection is refused rather than opened here, so callers must call
                ' OpenConnection or use the already-open main connection.
                If DbConnection Is Nothing OrElse DbConnection.State <> ConnectionState.Open Then
                    objComOper.SendErrorToAm5("0", "The unique connection is nothing or not yet opened!", weldavikErrContext)
                    Return Nothing
                End If

                dtb = New DataTable
                Command = DbConnection.CreateCommand()
                Command.CommandText = strCommand

                adp = New OleDbDataAdapter(Command)
                adp.Fill(dtb)
                Return dtb
            Catch OleException
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OleException).ToString, "Fatal Error:" & ERR_ADAPTOR & "-" & OleException.Message, weldavikErrContext)
                Return Nothing

            Catch DataExc
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(DataExc).ToString, "Fatal Error:" & ERR_ADAPTOR & "-" & DataExc.Message, weldavikErrContext)
                Return Nothing

            Catch f As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
                Return Nothing
            Finally
                ' Runs after every Return above. It closes only the caller's own connection, never
                ' the frmMain fallback, so GetByKey's default ToCloseConnection = True leaves the
                ' main connection open.
                If ToCloseConnection AndAlso Connection IsNot Nothing Then
                    Connection.Close()
                End If
            End Try

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Executes an insert, update or delete on frmMain.DBConnection and requires the affected row
    ''' count to equal ExpectedNumberOfResultRows exactly. For example, expecting 1 when the key
    ''' matched 3 rows reports the SQL text and returns False. Only OleDbException is handled here;
    ''' other exceptions propagate to the caller.
    ''' </summary>
    Friend Function UpdateTable(strUpdateCommand As String, ExpectedNumberOfResultRows As Integer) As Boolean
        Dim Connection As OleDbConnection
        Dim OledbExc As OleDbException

        Try
            Connection = frmMain.DBConnection

            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name

            If Connection Is Nothing Then
                Return False
            End If

            Command = Connection.CreateCommand
            Command.CommandText = strUpdateCommand

            If Command.ExecuteNonQuery() <> ExpectedNumberOfResultRows Then
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5("0", "Update Command Failure! SQL Command = '" & strUpdateCommand & "'", weldavikErrContext)
                Return False
            End If

            Return True
        Catch OledbExc
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            ' This catch does not return a value, so after reporting the function yields the
            ' default False.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OledbExc).ToString, "Fatal Error:" & ERR_EXECUTE & "-" & OledbExc.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same fill as GetDataTableResult but always on frmMain.DBConnection and without an open-state
    ''' check; returns Nothing when there is no connection or the query fails.
    ''' </summary>
    Friend Function ValidateRecordUpdated(strSelectCommand As String) As DataTable
        Dim dtb As DataTable
        Dim adp As OleDbDataAdapter
        Dim Connection As OleDbConnection
        Dim OledbExc As OleDbException

        Try
            dtb = Nothing
            Connection = frmMain.DBConnection

            If Connection IsNot Nothing Then
                Try
                    dtb = New DataTable
                    Command = Connection.CreateCommand
                    Command.CommandText = strSelectCommand

                    adp = New OleDbDataAdapter(Command)
                    adp.Fill(dtb)
                    Return dtb

                Catch OledbExc
                    weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(OledbExc).ToString, "Fatal Error:" & ERR_EXECUTE & "-" & OledbExc.Message, weldavikErrContext)
                End Try
            End If

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks that the reselected table has exactly the expected row count and that its first row
    ''' holds the tested value for the type "String", "Long" or "Date/Time". Any other type string
    ''' falls through to False. On a match it reads outID from the row at index
    ''' ExpectedNumberOfResultRows - 1.
    ''' </summary>
    Friend Function IsRecordUpdated(dtb As DataTable, FieldNameToTest As String, FieldTypeToTest As String, FieldValueToTest As String, ExpectedNumberOfResultRows As Integer, ByRef outID As Long, OutIDFieldName As String) As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name

            ' With ExpectedNumberOfResultRows = 0 and an empty table this passes, but Rows(0)
            ' below then throws and the catch returns False.
            If dtb Is Nothing OrElse dtb.Rows.Count <> ExpectedNumberOfResultRows Then
                Return False
            End If

            ' For strings, the doubled quotes that BuildSQLCommand writes into SQL are undone
            ' before comparing, so a test value of "A''B" matches the stored text "A'B". Longs are
            ' compared numerically, and dates by their string forms.
            If ((FieldTypeToTest = "String") AndAlso (dtb.Rows(0)(FieldNameToTest).ToString = FieldValueToTest.Replace("''", "'"))) OrElse _
                ((FieldTypeToTest = "Long") AndAlso (CLng(dtb.Rows(0)(FieldNameToTest)) = CLng(FieldValueToTest))) OrElse _
                ((FieldTypeToTest = "Date/Time") AndAlso (dtb.Rows(0)(FieldNameToTest).ToString = FieldValueToTest)) Then

                ' Reads the last expected row: with 1 expected row it reads Rows(0), with 3 it
                ' reads Rows(2).
                outID = CLng(dtb.Rows(ExpectedNumberOfResultRows - 1)(OutIDFieldName))

                ' An id of 0 is treated as not updated, even when the tested value matched.
                If outID = 0 Then
                    Return False
                End If

                Return True
            End If
        Catch f As DataException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        Catch f As Exception
            'Fix 20061026 Resolve a bug in RegQuery
            objComOper.SendErrorToAm5("Fatal Error - Application Info:Table Name = '" & dtb.TableName & "'" & Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
        End Try

        Return False
    End Function

#End Region '#Region "internal stuff"

#Region "Private stuff"

    ''' <summary>
    ''' Assembles "Update [T] Set ...", "Delete From [T] ..." or "Select * From [T] ..." with an
    ''' optional single-field Where clause. For example, Update on table Parts with fields Name and
    ''' Qty, types String and Long, values A'B and 5, and where ID of type Long equal to "7" gives
    ''' "Update [Parts] Set Name = 'A''B', Qty = 5 Where (ID=7)". Returns Nothing on any exception.
    ''' </summary>
    Friend Function BuildSQLCommand(SQLCommandType As String, strTable As String, WhereFieldName As String, WhereFieldType As String, WhereFieldValue As String, arrListFieldsNameToBeUpdated As ArrayList, arrListFieldsType As ArrayList, arrListNewValues As ArrayList) As String
        Dim lngCount As Integer, strFieldNameUpdateValues As String = "", strResult As String = "", strWhereCondition As String
        Dim lngIndex As Integer, lngJndex As Integer

        Try
            ' Single quotes are doubled so that a value like A'B stays inside the quoted SQL
            ' literal as 'A''B'.
            If Not WhereFieldValue Is Nothing AndAlso WhereFieldValue.Contains("'") Then
                WhereFieldValue = WhereFieldValue.Replace("'", "''")
            End If

            If SQLCommandType = "Update" Then

                'Add the ' symbols for the necessary variables
                lngCount = arrListFieldsNameToBeUpdated.Count
                ' The list is copied so that quoting the values does not alter the caller's
                ' ArrayList.
                arrListNewValues = New ArrayList(arrListNewValues)
                For lngIndex = 0 To lngCount - 1
                    ' Only "String" values get quotes; every other type is inserted as its plain
                    ' ToString text.
                    If arrListFieldsType(lngIndex).ToString = "String" Then
                        If (arrListNewValues(lngIndex).ToString).Contains("'") Then arrListNewValues(lngIndex) = (arrListNewValues(lngIndex).ToString).Replace("'", "''")
                        arrListNewValues(lngIndex) = "'" & (arrListNewValues(lngIndex).ToString) & "'"
                    End If
                Next

                'Build the list of Name = Value pairs!
                strFieldNameUpdateValues = ""
                For lngJndex = 0 To lngCount - 1
                    ' The last pair gets no trailing ", ". With zero fields the Set list stays
                    ' empty.
                    If lngJndex = (lngCount - 1) Then 'Build the list of the fieldnames and their values!
                        strFieldNameUpdateValues = strFieldNameUpdateValues & (arrListFieldsNameToBeUpdated(lngJndex).ToString & " = " & arrListNewValues(lngJndex).ToString)
                    Else
                        strFieldNameUpdateValues = strFieldNameUpdateValues & (arrListFieldsNameToBeUpdated(lngJndex).ToString & " = " & arrListNewValues(lngJndex).ToString) & ", "
                    End If
                Next
            End If

            ' A Nothing WhereFieldType leaves the command with no Where clause, so it applies to
            ' every row of the table.
            If Not WhereFieldType Is Nothing Then
                If WhereFieldType = "Long" Or WhereFieldType = "Integer" Then
                    ' Parsing with the invariant culture normalises the key, so " +7 " becomes 7.
                    ' A non-numeric value such as "7a" throws, and the catch below returns
                    ' Nothing.
                    strWhereCondition = " Where (" & WhereFieldName & "=" & Long.Parse(WhereFieldValue, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture) & ")"
                ElseIf WhereFieldType = "Date/Time" Then
                    ' Compares the field's str() text against the quoted value instead of
                    ' comparing it as a date.
                    strWhereCondition = " Where (str(" & WhereFieldName & ")='" & WhereFieldValue & "')"
                Else
                    strWhereCondition = " Where (" & WhereFieldName & "='" & WhereFieldValue & "')"
                End If
            Else
                strWhereCondition = ""
            End If

            If SQLCommandType = "Update" Then
                ' Update returns at once; the other branches go through strResult.
                Return SQLCommandType & " [" & strTable & "] Set " & strFieldNameUpdateValues & strWhereCondition
            ElseIf SQLCommandType = "Delete" Then
                strResult = SQLCommandType & " From [" & strTable & "]" & strWhereCondition
            Else
                ' Any command type other than Update or Delete becomes a "Select *" with the same
                ' Where clause.
                strResult = SQLCommandType & " * From [" & strTable & "]" & strWhereCondition
            End If

            Return strResult

        Catch f As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(f).ToString, "Fatal Error:" + f.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

#End Region

End Class
