' Models a diagram symbol that comes in an open and a close variant sharing one base name, with
' the variant held in OpenCloseType and shown by appending OPEN_SUFFIX or CLOSE_SUFFIX to that
' name. Assigning SelectedNode reads the variant from the node's name (except in NewOrEdit state)
' and only then assigns Name, whose setter strips the suffix that matches the current type, so the
' type must be set before the name. GetFullName puts the suffix back. The database methods insert,
' load and delete the pair, adding a second record marked "C" under the same name. Errors are
' reported through objComOper.SendErrorToAm5 instead of being thrown, and callers see Nothing,
' False or an error enum value.
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples


Public Class DDSOpenCloseSymbol
    Inherits DDSSymbol
#Region "Constants"
    Public Const CLASS_NAME As String = "DDSOpenCloseSymbol"

#End Region

#Region "Class level attributes"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Name holds the base name without the open/close suffix. The setter strips only the suffix
    ''' that matches the current OpenCloseType. Removal starts at the last "_" in value and drops as
    ''' many characters as that suffix has, so it relies on the suffix being the tail that begins at
    ''' the last underscore. Nothing is stored as is. NotYetAssigned keeps the value whole. Any
    ''' other type reports an error and leaves the stored name unchanged.
    ''' </summary>
    Public Overrides Property Name() As String
        Get
            Return prvName
        End Get
        Set(ByVal value As String)
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

                If value Is Nothing Then
                    prvName = value
                ElseIf OpenCloseType = OpenCloseSymbolTypes.Open Then
                    If value.Contains(OPEN_SUFFIX) Then
                        prvName = value.Remove(value.LastIndexOf("_"), OPEN_SUFFIX.Length)
                    Else
                        prvName = value
                    End If
                ElseIf OpenCloseType = OpenCloseSymbolTypes.Close Then
                    If value.Contains(CLOSE_SUFFIX) Then
                        prvName = value.Remove(value.LastIndexOf("_"), CLOSE_SUFFIX.Length)
                    Else
                        prvName = value
                    End If
                ElseIf OpenCloseType = OpenCloseSymbolTypes.NotYetAssigned Then
                    prvName = value
                Else
                    objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", ddsErrContext)
                End If

            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' In NewOrEdit state a NotYetAssigned value is replaced by Open, so a symbol being created or
    ''' edited never stays unassigned. In every other state the value is stored as given.
    ''' </summary>
    Public Overrides Property OpenCloseType() As OpenCloseSymbolTypes
        Get
            Return prvOpenCloseType
        End Get
        Set(ByVal value As OpenCloseSymbolTypes)
            Try
                If value = OpenCloseSymbolTypes.NotYetAssigned AndAlso prvState = SymbolStates.NewOrEdit Then
                    prvOpenCloseType = OpenCloseSymbolTypes.Open
                Else
                    prvOpenCloseType = value
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Overrides Property SelectedNode() As Node
        Get

            Try
                If Not prvSelectedNode Is Nothing Then
                    Return prvSelectedNode
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Node)
            Try
                ' While another symbol is selected, the assignment is ignored entirely. A Nothing
                ' value is also ignored.
                If prvState = SymbolStates.AnotherSymbolSelected Then Exit Property

                If Not value Is Nothing Then
                    prvSelectedNode = value
                    ' Name is assigned after the type is read from this node. The suffix is
                    ' therefore stripped according to the type derived from this node.
                    ' In NewOrEdit the type is not derived from the node name, so it keeps the
                    ' value set for new symbols.
                    If prvState <> SymbolStates.NewOrEdit Then
                        If value.Name.Contains(OPEN_SUFFIX) Then
                            OpenCloseType = OpenCloseSymbolTypes.Open
                        ElseIf value.Name.Contains(CLOSE_SUFFIX) Then
                            OpenCloseType = OpenCloseSymbolTypes.Close
                        Else
                            ' The type keeps its previous value here, and Name below is still
                            ' assigned from the unsuffixed node name.
                            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                            objComOper.SendErrorToAm5("0", "Symbol name does not contain open/close indication!", ddsErrContext)
                        End If
                    End If
                    Name = value.Name
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

#End Region

#Region "Constructioons"
    ''' <summary>
    ''' The base constructor runs first. The type then defaults to Open whether or not IsNewSymbol
    ''' is set, and a later LoadFromDB or SelectedNode assignment can overwrite it.
    ''' </summary>
    Public Sub New(ByVal inSelectedNode As Node, _
                    ByVal inPaletteName As String, _
                    ByVal inIndexOf As Integer, _
                    ByVal IsNewSymbol As Boolean, _
                    ByVal inSymbolTag As Long, _
                    ByVal inName As String)

        MyBase.new(inSelectedNode, inPaletteName, inIndexOf, IsNewSymbol, inSymbolTag, inName)
        Try
            objComOper = DiagramTool.frmMain.objComOper
            Me.SetOpenCloseTypeforNew()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' The guard is needed because the failure may have come from fetching objComOper
            ' itself.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The toggle goes through the OpenCloseType setter but leaves Name untouched, so only the
    ''' suffix added by GetFullName changes. NotYetAssigned and other types are reported, not
    ''' switched.
    ''' </summary>
    Public Sub SwitchOpenCloseType()
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If OpenCloseType = OpenCloseSymbolTypes.Open Then
                OpenCloseType = OpenCloseSymbolTypes.Close
            ElseIf OpenCloseType = OpenCloseSymbolTypes.Close Then
                OpenCloseType = OpenCloseSymbolTypes.Open
            Else
                objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", ddsErrContext)
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "Public CallBack Methods"
    ''' <summary>
    ''' GetFullName is the inverse of the Name setter: it rebuilds the suffixed name from the stored
    ''' base name and prvOpenCloseType. Any other type yields Nothing after an error report.
    ''' </summary>
    Public Overrides Function GetFullName() As String
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If prvOpenCloseType = OpenCloseSymbolTypes.Open Then Return (Name & OPEN_SUFFIX)
            If prvOpenCloseType = OpenCloseSymbolTypes.Close Then Return (Name & CLOSE_SUFFIX)
            objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", ddsErrContext)
            Return Nothing
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The base insert runs first, and if it fails no close record is attempted. The result is True
    ''' only when both IDs end up nonzero. A zero first ID is therefore treated as failure even
    ''' though the second insert was skipped. On an exception the function ends without a Return and
    ''' yields False.
    ''' </summary>
    Public Overrides Function InsertNewSymbolInDB(ByRef FirstInsertedSymbolID As Long, ByRef SecondInsertedSymbolID As Long) As Boolean
        Dim objDDSdb As DDSDB
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not MyBase.InsertNewSymbolInDB(FirstInsertedSymbolID, SecondInsertedSymbolID) Then Return False
            objDDSdb = New DDSDB
            If FirstInsertedSymbolID > 0 Then
                ' Insert close symbol
                If Not objDDSdb.InsertNewSymbol(Me.Name, "", Me.AnimationGroupID, _
                                                MyGetShortOpenCloseType(OpenCloseSymbolTypes.Close), _
                                                System.DateTime.Today.ToString, _
                                                prvPaletteName, 1, Me.TypeID, 2, SecondInsertedSymbolID) Then
                    objComOper.SendErrorToAm5("0", "Second Symbol Insert Failed!", ddsErrContext)
                    Return False
                End If
            End If
            If FirstInsertedSymbolID = 0 OrElse SecondInsertedSymbolID = 0 Then
                objComOper.SendErrorToAm5("0", "Second Symbol Insert Failed!", ddsErrContext)
                Return False
            End If

            OldName = Nothing ' The symbol was saved with the new name in the database, so, NO old name any more!!!!
            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)


        End Try
    End Function

    ''' <summary>
    ''' The close record is deleted by name only after the delete by tag succeeds, so the result is
    ''' True only when both deletes succeed. OldName is cleared even when they fail. An exception
    ''' yields the default False.
    ''' </summary>
    Public Overrides Function RemoveFromDB() As Boolean
        Dim objDDSdb As New DDSDB
        Dim CloseSymbolDeleted As Boolean
        Try
            CloseSymbolDeleted = False
            ' When removing from DB, first remove the open symbol and only if delete was performed, remove the corresponding close symbol
            If objDDSdb.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Me.Tag.ToString, 1) Then
                CloseSymbolDeleted = objDDSdb.DeleteByKey("SYMBOL_PROPERTY", "Name", "String", Me.Name, 1)
            End If

            If Not CloseSymbolDeleted Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Delete Error: Record not deleted!", ddsErrContext)
            End If

            OldName = Nothing
            Return (CloseSymbolDeleted)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    Public Overrides Function LoadFromDB() As DataTable
        Try
            Dim dt As DataTable = MyBase.LoadFromDB()
            ' The type comes from the "O"/"C" code in the first row's Open_Close_Type column. A
            ' table with no rows makes Rows(0) throw, which is caught and turns the result into
            ' Nothing.
            If dt IsNot Nothing Then Me.OpenCloseType = GetFullOpenCloseType(dt.Rows(0).Item("Open_Close_Type").ToString)
            Return dt
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' GetOpenCloseTypeByName is Shared, so it sets the shared objComOper itself before it can
    ''' report an empty name. The open suffix is tested first, so a name containing both suffixes
    ''' counts as Open. A name with neither suffix is NotRelevant rather than an error.
    ''' </summary>
    Public Shared Function GetOpenCloseTypeByName(ByVal inSymbolName As String) As OpenCloseSymbolTypes
        Try
            If inSymbolName Is Nothing OrElse inSymbolName = "" Then
                If DDSSymbol.objComOper Is Nothing Then
                    DDSSymbol.objComOper = DiagramTool.frmMain.objComOper
                End If
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Delete Error: Record not deleted!", ddsErrContext)
                Return OpenCloseSymbolTypes.ErrorType
            ElseIf inSymbolName.Contains(OPEN_SUFFIX) Then
                Return OpenCloseSymbolTypes.Open
            ElseIf inSymbolName.Contains(CLOSE_SUFFIX) Then
                Return OpenCloseSymbolTypes.Close
            Else
                Return OpenCloseSymbolTypes.NotRelevant
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The field is written directly, bypassing the OpenCloseType setter and its state check.
    ''' </summary>
    Public Overrides Sub SetOpenCloseTypeforNew()
        Try
            prvOpenCloseType = OpenCloseSymbolTypes.Open
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Maps the one-letter database code back to the enum. The comparison is case-sensitive, so "o"
    ''' or an empty string becomes ErrorType with a report.
    ''' </summary>
    Private Function GetFullOpenCloseType(ByVal ShortType As String) As OpenCloseSymbolTypes
        Dim FullType As OpenCloseSymbolTypes

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Select Case ShortType

                Case "O"
                    FullType = OpenCloseSymbolTypes.Open
                Case "C"
                    FullType = OpenCloseSymbolTypes.Close
                Case Else
                    objComOper.SendErrorToAm5("0", "Wrong Symbol OpenClose Type!", ddsErrContext)
                    FullType = OpenCloseSymbolTypes.ErrorType
            End Select
            Return FullType
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' MyGetShortOpenCloseType is the inverse of GetFullOpenCloseType. Any type other than Open or
    ''' Close gives an empty string after an error report.
    ''' </summary>
    Private Function MyGetShortOpenCloseType(ByVal LongType As OpenCloseSymbolTypes) As String

        Try
            Select Case LongType
                Case OpenCloseSymbolTypes.Open
                    Return "O"
                Case OpenCloseSymbolTypes.Close
                    Return "C"
                Case Else
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Wrong Symbol OpenClose Type!", ddsErrContext)
                    Return ""
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return ""
        End Try
    End Function


#End Region

End Class
