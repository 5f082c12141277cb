''' <summary>
''' Models a diagram symbol that has an open and a closed form, told apart by an "_OPEN" or "_CLOSE"
''' marker in the diagram node's name. Selecting a node first derives the open/close type from that
''' name and then stores the name with the marker stripped. GetFullName puts the marker for the
''' current type back. New symbols start as open, SwitchOpenCloseType flips the type, and the
''' database overrides read the type from a loaded row or delete the symbol's property rows.
''' Failures go to objComOper.SendErrorToAm5 with the context prefix plus the method name.
''' </summary>
Public Class DDSOpenCloseSymbol
    Inherits DDSSymbol

    Private Const CLASS_NAME As String = "DDSOpenCloseSymbol" 'This Variable must be set per class

    Public Const OPEN_SHAPE As String = "O"
    Public Const CLOSE_SHAPE As String = "C"
    ''' <summary>
    ''' The suffixes are found by Contains anywhere in a name. Their lengths, 5 and 6, tell the Name
    ''' setter how many characters to cut.
    ''' </summary>
    Public Const OPEN_SUFFIX As String = "_OPEN"
    Public Const CLOSE_SUFFIX As String = "_CLOSE"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                   ByVal IsNewSymbol As Boolean, ByVal inSymbolTag As Long, ByVal inName As String)

        ' The base constructor runs before the context prefix and objComOper are set here, so
        ' neither is available to it from this class.
        MyBase.New(inSelectedNode, inPaletteName, inIndexOf, IsNewSymbol, inSymbolTag, inName)

        Try

            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                My.Application.Info.Version.ToString & "_" & ToString() & "_"
            'create object to handle communication with AM5
            objComOper = frmMain.objComOper

            ' Writes the field directly, so a new symbol is open before any node name is examined.
            SetOpenCloseTypeforNew()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try


    End Sub


    Public Overrides Property Name() As String
        Get
            Return MyBase.prvName
        End Get
        Set(ByVal value As String)
            Try

                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

                ' The setter relies on OpenCloseType being assigned first. With an Open type,
                ' "Pump_OPEN" has its last "_" at index 4, and Remove(4, 5) leaves "Pump". With a
                ' Close type, Remove(4, 6) on "Pump_CLOSE" also gives "Pump". The marker is
                ' expected to be the final underscore segment.
                If value Is Nothing Then
                    MyBase.prvName = value
                ElseIf OpenCloseType = OpenCloseSymbolTypes.Open Then
                    'Remove open/close suffix
                    If value.Contains(OPEN_SUFFIX) Then
                        MyBase.prvName = value.Remove(value.LastIndexOf("_"), OPEN_SUFFIX.Length)
                    Else
                        MyBase.prvName = value
                    End If
                ElseIf OpenCloseType = OpenCloseSymbolTypes.Close Then
                    If value.Contains(CLOSE_SUFFIX) Then
                        MyBase.prvName = value.Remove(value.LastIndexOf("_"), CLOSE_SUFFIX.Length)
                    Else
                        MyBase.prvName = value
                    End If
                ElseIf OpenCloseType = OpenCloseSymbolTypes.NotYetAssigned Then
                    ' An unassigned type keeps the value as given, marker and all.
                    MyBase.prvName = value
                Else
                    ' Any other type, such as ErrorType or NotRelevant, leaves the stored name
                    ' unchanged.
                    objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", ddsErrContext)
                End If

            Catch ex As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try

        End Set
    End Property

    Public Overrides Property OpenCloseType() As OpenCloseSymbolTypes
        Get
            Return MyBase.prvOpenCloseType
        End Get
        Set(ByVal value As OpenCloseSymbolTypes)

            Try
                'default assignment is openning symbol
                If value = OpenCloseSymbolTypes.NotYetAssigned AndAlso prvState = SymbolStates.NewOrEdit Then
                    MyBase.prvOpenCloseType = OpenCloseSymbolTypes.Open
                Else
                    MyBase.prvOpenCloseType = value
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try

        End Set
    End Property

    Public Overrides Property SelectedNode() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Try
                If MyBase.prvSelectedNode Is Nothing Then
                    Return Nothing
                Else
                    Return MyBase.prvSelectedNode
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Syncfusion.Windows.Forms.Diagram.Node)
            Try
                ' While another symbol is selected, assignments are ignored, and a Nothing value
                ' is ignored in every state.
                If prvState = SymbolStates.AnotherSymbolSelected Then
                    Exit Property
                ElseIf value IsNot Nothing Then
                    MyBase.prvSelectedNode = value

                    ' In NewOrEdit the current type is kept, normally Open from the constructor,
                    ' so a new node name without a marker is not reported. In other states the
                    ' type comes from the name, with "_OPEN" checked before "_CLOSE".
                    If prvState <> SymbolStates.NewOrEdit Then
                        If value.Name.Contains(OPEN_SUFFIX) Then
                            OpenCloseType = OpenCloseSymbolTypes.Open
                        ElseIf value.Name.Contains(CLOSE_SUFFIX) Then
                            OpenCloseType = OpenCloseSymbolTypes.Close
                        Else
                            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                            objComOper.SendErrorToAm5("0", "Symbol name does not contain open/close indication!", ddsErrContext)
                        End If
                    End If
                    ' Name is stripped using the type read from this node above.
                    Name = value.Name
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Sub SwitchOpenCloseType()

        Try

            ' Only the type changes; the stored base name stays, so "Pump" goes from "Pump_OPEN"
            ' to "Pump_CLOSE" in GetFullName.
            If OpenCloseType = OpenCloseSymbolTypes.Open Then
                OpenCloseType = OpenCloseSymbolTypes.Close
            ElseIf OpenCloseType = OpenCloseSymbolTypes.Close Then
                OpenCloseType = OpenCloseSymbolTypes.Open
            Else
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Symbol is not open nor close!", ddsErrContext)
            End If


        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    Public Overrides Function GetFullName() As String

        Try

            ' Reads the field rather than the property. Any type other than Open or Close is
            ' reported and returns Nothing.
            If prvOpenCloseType = OpenCloseSymbolTypes.Open Then
                Return Name & OPEN_SUFFIX
            ElseIf prvOpenCloseType = OpenCloseSymbolTypes.Close Then
                Return Name & CLOSE_SUFFIX
            Else
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Symbol Type is not open nor close!", ddsErrContext)
                Return Nothing
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try


    End Function

    Public Overloads Overrides Function RemoveFromDB() As Boolean

        Dim DB As DDSDB
        Dim FlagSuccess As Boolean

        Try

            DB = New DDSDB
            FlagSuccess = False

            ' The delete by Name runs only if the delete by tag succeeds. The result is True only
            ' when both return True. The stored base name is used, without the marker.
            If DB.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString(), 1) Then
                FlagSuccess = DB.DeleteByKey("SYMBOL_PROPERTY", "Name", "String", Name, 1)
            End If

            If Not FlagSuccess Then
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Record not deleted!", ddsErrContext)
            End If

            ' OldName is cleared whether or not the deletes succeeded; an exception skips this and
            ' returns the default False.
            OldName = Nothing

            Return FlagSuccess

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function LoadFromDB() As DataTable
        Dim dt As DataTable

        Try

            dt = MyBase.LoadFromDB()
            If dt IsNot Nothing Then
                ' The type comes from the first row's Open_Close_Type column. A table with no rows
                ' throws here, and the caller gets Nothing.
                OpenCloseType = GetFullOpenCloseType(dt.Rows(0).Item("Open_Close_Type").ToString())
            End If
            Return dt

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Shared, so it uses the class-level objComOper and context fields, filling objComOper from
    ''' frmMain if no instance has set it yet.
    ''' </summary>
    Public Shared Function GetOpenCloseTypeByName(ByVal inSymbolName As String) As OpenCloseSymbolTypes


        Try
            ' A Nothing or empty name is reported and returns ErrorType.
            If inSymbolName Is Nothing OrElse inSymbolName = "" Then
                If objComOper Is Nothing Then
                    objComOper = frmMain.objComOper
                End If
                ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "Symbol name is empty!", ddsErrContext)
                Return OpenCloseSymbolTypes.ErrorType
            End If

            ' A name containing both markers counts as Open, and a name with neither returns
            ' NotRelevant.
            If inSymbolName.Contains(OPEN_SUFFIX) Then
                Return OpenCloseSymbolTypes.Open
            ElseIf inSymbolName.Contains(CLOSE_SUFFIX) Then
                Return OpenCloseSymbolTypes.Close
            Else
                Return OpenCloseSymbolTypes.NotRelevant
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    Public Overrides Sub SetOpenCloseTypeforNew()
        Try
            ' Sets the field directly, skipping the OpenCloseType setter's state check.
            prvOpenCloseType = OpenCloseSymbolTypes.Open
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub


End Class
