' DDSSymbol ties one Syncfusion diagram Node to its row in the SYMBOL_PROPERTY table, and maps
' palette names and stored Symbol_Type_ID values to symbol types. The constructor sets the
' palette, open/close kind, state, type ID and node in a fixed order, and the SelectedNode setter
' then keeps Name, Tag and State in step with the node. Shared helpers read a symbol's type,
' palette and name by tag, and strip trailing digits, "(#" tails and _CLOSE/_OPEN markers from
' names. Every member catches its own exceptions and reports them through the shared objComOper,
' using a context string built from messageDDSErrContext and the member's name.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSSymbol

    Private Const CLASS_NAME As String = "DDSSymbol"

    ''' <summary>
    ''' GetShortOpenCloseType returns this when it meets an open/close value it has no sign for.
    ''' </summary>
    Friend Const NULL_STRING As String = ""


    ''' <summary>
    ''' These IDs are the values held in the Symbol_Type_ID column. GetTypeIDByPaletteName produces
    ''' IDs 1 to 8 from palette names, while 9 and 10 only arrive from a stored row through
    ''' GetSymbolPropertiesFromDataTable.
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
    ''' Close is 1, Open is 2, NotRelevant is 3 and ErrorType is 9. GetShortOpenCloseType turns
    ''' NotRelevant, Open and Close into the N, O and C signs, and GetFullOpenCloseType reads only
    ''' "N" back.
    ''' </summary>
    Public Enum OpenCloseSymbolTypes
        NotYetAssigned = 0
        Close
        Open
        NotRelevant
        ErrorType = 9
    End Enum

    ''' <summary>
    ''' NoPalette is -1, which makes IdleNodeNotSelected 0, so a fresh prvState starts there. The
    ''' values then run IdleNodeSelected 1, NewOrEdit 2 and AnotherSymbolSelected 3.
    ''' </summary>
    Public Enum SymbolStates
        NoPalette = -1
        IdleNodeNotSelected
        IdleNodeSelected
        NewOrEdit
        AnotherSymbolSelected 'Disabled symbol selection because drawing edit is in progress
    End Enum


    ''' <summary>
    ''' NOT_RELEVANT_SHAPE and DB_NORMAL_SYMBOL_SIGN share the value "N", so a NotRelevant symbol
    ''' written with GetShortOpenCloseType reads back as NotRelevant through GetFullOpenCloseType.
    ''' </summary>
    Public Const NOT_RELEVANT_SHAPE As String = "N"

    Public Const DB_NORMAL_SYMBOL_SIGN As String = "N"
    Public Const DB_OPEN_SYMBOL_SIGN As String = "O"
    Public Const DB_CLOSE_SYMBOL_SIGN As String = "C"


    ''' <summary>
    ''' These are protected backing fields, so subclasses can write them directly and skip the
    ''' checks in the SelectedNode setter. prvUpdateDateTime is only filled from a stored row, and
    ''' cleared when the node is cleared.
    ''' </summary>
    Protected prvOpenCloseType As OpenCloseSymbolTypes
    Protected prvSelectedNode As Node = Nothing
    Protected prvState As SymbolStates
    Protected prvPaletteName As String
    Protected prvUpdateDateTime As String
    Protected prvName As String
    '   Can be used as an index to a list of DDSSymbols - currently not in use
    Protected prvIndexof As Integer = -1


    ''' <summary>
    ''' Tag holds the Symbol_Tag_ID key, and 0 means there is no stored record. OldName holds the
    ''' name a row was stored under, so that UpdateSymbolInDB can still find it after a rename. It
    ''' is cleared after a successful update, after RemoveFromDB, and whenever the node is set or
    ''' cleared.
    ''' </summary>
    Public Tag As Long
    Public AnimationGroupID As Long
    Public AnimationGroupName As String
    Public TypeID As Long
    Public OldName As String

    ''' <summary>
    ''' These Shared fields are common to every instance and to the shared helpers. ddsErrContext is
    ''' overwritten by whichever member ran last. Several shared methods load objComOper from
    ''' frmMain on demand, because they can run before any instance has been built.
    ''' </summary>
    Public Shared messageDDSErrContext As String
    Public Shared ddsErrContext As String
    Public Shared objComOper As DDSComOper

    ''' <summary>
    ''' The order of steps matters. PaletteName must be set before GetTypeIDByPaletteName reads
    ''' prvPaletteName. SetState runs before SetSelectedNode because the node setter checks the
    ''' state. inName is applied last and overrides the node's name: with node "D01" and inName
    ''' "Door A", Name ends as "Door A". When inName is Nothing, the node's name stays.
    ''' </summary>
    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal IsNewSymbol As Boolean, inSymbolTag As Long, ByVal inName As String)

        Try
            '10/04/12
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"

            objComOper = frmMain.objComOper
            PaletteName = inPaletteName
            IndexOf = inIndexOf

            SetOpenCloseTypeforNew()

            SetState(IsNewSymbol)


            TypeID = GetTypeIDByPaletteName()
            SetSelectedNode(inSelectedNode, inSymbolTag)


            If Not inName Is Nothing Then
                prvName = inName

            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

    End Sub

    '   Can be used as an index to a list of DDSSymbols - currently not in use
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
            Return prvOpenCloseType
        End Get
        Set(ByVal value As OpenCloseSymbolTypes)
            Try

                prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Overridable Property SelectedNode() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Try
                If Not prvSelectedNode Is Nothing Then
                    Return prvSelectedNode
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Syncfusion.Windows.Forms.Diagram.Node)
            Try
                ' While another symbol is being edited, every assignment is ignored, including the
                ' Nothing sent by ClearSelectedNode.
                If prvState = SymbolStates.AnotherSymbolSelected Then Exit Property


                ' Clearing resets every field taken from the node. Tag and AnimationGroupID become
                ' 0, and the open/close kind returns to NotYetAssigned. TypeID and the palette
                ' name are kept.
                If value Is Nothing Then
                    prvSelectedNode = Nothing
                    Name = Nothing
                    OldName = Nothing
                    State = SymbolStates.IdleNodeNotSelected
                    Tag = Nothing
                    prvUpdateDateTime = Nothing
                    prvOpenCloseType = OpenCloseSymbolTypes.NotYetAssigned
                    AnimationGroupID = Nothing
                Else
                    prvSelectedNode = value

                    Name = value.Name

                    ' Only the not-selected state is promoted here, so a symbol in NewOrEdit keeps
                    ' that state.
                    If State = SymbolStates.IdleNodeNotSelected Then
                        State = SymbolStates.IdleNodeSelected
                    End If


                    ' A node with no Tag gives 0. SetSelectedNode later replaces this value with
                    ' the tag passed to it.
                    Tag = IIf(value.Tag Is Nothing, 0, CLng(value.Tag))

                    prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant


                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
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
                ' A Nothing value is ignored and the previous palette is kept. A DDSPalette is
                ' built for the new name and released at once, and nothing from it is stored on
                ' this symbol.
                If Not value Is Nothing Then
                    prvPaletteName = value
                    Dim objDDSPalette As DDSPalette = Nothing
                    objDDSPalette = New DDSPalette(prvPaletteName)

                    objDDSPalette = Nothing

                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property



    ''' <summary>
    ''' Only the first row is read, from the columns Symbol_Type_ID, Palette_Name and Name. It
    ''' returns False for a missing or empty table, or for an unknown type ID. For example, a stored
    ''' type of 0 sets ErrorType, reports the value, returns False and leaves outPaletteName and
    ''' outName untouched.
    ''' </summary>
    Public Shared Function GetSymbolPropertiesFromDataTable(ByVal dtb As DataTable, ByRef outSymbolType As DDSPositionSymbol.SymbolTypes, ByRef outPaletteName As String, ByRef outName As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            If dtb Is Nothing OrElse dtb.Rows.Count = 0 Then
                Return False
            End If

            ' The column is converted implicitly to Long. A DBNull value throws and ends up in the
            ' Catch block.
            Dim dbSymbolTypeID As Long = dtb.Rows(0)("Symbol_Type_ID")

            '2013-01-04 - For some reason some symbol can be stored with a current instance of database wrong Symbol_Type=0
            Select Case dbSymbolTypeID
                Case FREE_ON_THE_FLY_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.FreeOnTheFly
                Case FREE_ESTABLISHED_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.FreeEstablished
                Case DOORS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Door
                Case INPUTS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Input
                Case OUTPUTS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Output
                Case CONTROLLERS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Controller
                Case CAMERAS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Camera
                Case NETWORK_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Network
                Case INPUT_GROUPS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.InputsGroup
                Case MAPS_SYMBOL_TYPE_ID
                    outSymbolType = DDSPositionSymbol.SymbolTypes.Map

                Case Else
                    outSymbolType = DDSPositionSymbol.SymbolTypes.ErrorType
                    ' objComOper is loaded here because a shared call may come before any
                    ' constructor has set it.
                    If objComOper Is Nothing Then objComOper = frmMain.objComOper

                    objComOper.SendErrorToAm5(0, " dbSymbolTypeID = " & CStr(dbSymbolTypeID) & " SymbolTypeID = " & CStr(dbSymbolTypeID), ddsErrContext)
                    Return False

            End Select

            outPaletteName = dtb.Rows(0)("Palette_Name").ToString
            outName = dtb.Rows(0)("Name").ToString

            Return True
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' When Tag is 0 it returns Nothing without touching the database. Otherwise it fetches the row
    ''' by Symbol_Tag_ID and copies it into this object through SetAttributesFromDBRecord, which
    ''' also replaces Name with the stored name. It then returns the table.
    ''' </summary>
    Public Overridable Function LoadFromDB() As DataTable
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            If Tag = 0 Then
                Return Nothing
            End If

            Dim objDDSDB As New DDSDB()
            Dim dtb As DataTable = Nothing

            dtb = objDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString, 1, True, Nothing, True)

            ' Only a Nothing result is checked here; an empty table would fail at Rows(0) and be
            ' reported by the Catch block.
            If dtb Is Nothing Then
                objComOper.SendErrorToAm5(0, " No symbol record found for SymbolID = '" & Tag & "'", ddsErrContext)
                Return Nothing
            End If

            SetAttributesFromDBRecord(dtb.Rows(0))

            Return dtb

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The row is deleted by the current Tag. OldName is cleared whether or not the delete
    ''' succeeded.
    ''' </summary>
    Public Overridable Function RemoveFromDB() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            Dim objDDSDB As New DDSDB()
            Dim blnResult As Boolean = Nothing

            blnResult = False

            blnResult = objDDSDB.DeleteByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString, 1)

            If Not blnResult Then
                objComOper.SendErrorToAm5(0, "Delete Error: Record not deleted! ", ddsErrContext)
            End If

            ' With OldName cleared, a later UpdateSymbolInDB that searches by name uses the
            ' current Name.
            OldName = Nothing

            Return blnResult
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    Public Overridable Function GetFullName() As String
        Return Name

    End Function

    Public Sub ClearSelectedNode()
        'To prevent multiple attempts of insert on selected node
        SelectedNode = Nothing
    End Sub

    ''' <summary>
    ''' In name mode, the row is looked up by OldName, or by Name when OldName is Nothing, so a
    ''' rename still finds its row. For example, with OldName "Door A" and Name "Door B", the row
    ''' stored as "Door A" gets Name "Door B". Otherwise the row is looked up by Tag.
    ''' </summary>
    Public Function UpdateSymbolInDB(ByRef UpdatedSymbolID As Long, Optional ByVal ShouldSearchByName As Boolean = True) As Boolean

        Try
            Dim objDDSDB As New DDSDB()
            Dim objUpdateNames As New ArrayList
            Dim objUpdateTypes As New ArrayList
            Dim objUpdateValues As New ArrayList
            Dim blnResult As Boolean
            Dim strProgramDateTime As String

            ' This string goes into the values list as Update_Date_Time, and in tag mode it is
            ' also passed to UpdateByKey.
            strProgramDateTime = Date.Now.ToString

            ' The names, types and values lists are matched by index, so all three must be
            ' extended in the same order.
            objUpdateNames.Add("Name")
            objUpdateNames.Add("Animation_Group_ID")
            objUpdateNames.Add("Update_Date_Time")
            objUpdateNames.Add("Symbol_Type_ID")

            objUpdateTypes.Add("String")
            objUpdateTypes.Add("Long")
            objUpdateTypes.Add("String")
            objUpdateTypes.Add("Long")

            objUpdateValues.Add(Name)
            objUpdateValues.Add(AnimationGroupID)
            objUpdateValues.Add(strProgramDateTime)
            objUpdateValues.Add(TypeID)

            If ShouldSearchByName Then

                blnResult = objDDSDB.UpdateByKey("SYMBOL_PROPERTY", "Name", "String", IIf(OldName Is Nothing, Name, OldName).ToString, objUpdateNames, objUpdateTypes, objUpdateValues, "Name", "String", Name, 2, UpdatedSymbolID, "Symbol_Tag_ID", True)

            Else

                blnResult = objDDSDB.UpdateByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", Tag.ToString, objUpdateNames, objUpdateTypes, objUpdateValues, "Update_Date_Time", "Date/Time", strProgramDateTime, 1, UpdatedSymbolID, "Symbol_Tag_ID", True)

            End If

            ' OldName is kept when the update fails, so a retry still finds the stored record.
            If blnResult Then OldName = Nothing
            Return blnResult



        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The result is True when GetByKey returns a table for inName, and False when it returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function IsSymbolNameUnique(ByVal inName As String) As Boolean
        Try
            Dim objDDSDB As New DDSDB()

            Return Not objDDSDB.GetByKey("SYMBOL_PROPERTY", "Name", "String", inName, 0, True, Nothing, True) Is Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' A tag of 0 returns True with NotYetKnown and leaves the name outputs untouched. Otherwise
    ''' the row is fetched by tag and decoded by GetSymbolPropertiesFromDataTable.
    ''' </summary>
    Public Shared Function GetSymbolPropertiesBySymbolTag(ByVal inSymbolTag As Long, ByRef outSymbolType As DDSPositionSymbol.SymbolTypes, ByRef outPaletteName As String, ByRef outName As String) As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            Dim objPSDDSDB As New DDSDB()
            Dim dtb As DataTable = Nothing


            If inSymbolTag = 0 Then
                outSymbolType = DDSPositionSymbol.SymbolTypes.NotYetKnown
                Return True
            End If

            dtb = objPSDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", CStr(inSymbolTag), 1, True, Nothing, True)

            If dtb Is Nothing Then
                If objComOper Is Nothing Then
                    objComOper = frmMain.objComOper

                End If
                objComOper.SendErrorToAm5(0, "No symbol record found for SymbolID = '" & CStr(inSymbolTag) & "'", ddsErrContext)

                outSymbolType = DDSPositionSymbol.SymbolTypes.ErrorType
                Return False
            End If

            Return GetSymbolPropertiesFromDataTable(dtb, outSymbolType, outPaletteName, outName)


        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The caller's string is changed in place, and the result tells whether anything was removed.
    ''' For example, "D01" becomes "D" and returns True, "Door" returns False, and "123" becomes an
    ''' empty string. Passing Nothing throws into the Catch block.
    ''' </summary>
    Public Shared Function RemoveSyncfusionCounter(ByRef inName As String) As Boolean

        Try
            Dim boolSymbolNameChanged As Boolean


            '1. remove trailing digits of the name(for transparent handling when the author change the name manually, e.g. D01, D02 etc.)
            While inName.Length > 0 AndAlso (Asc(inName.Chars(inName.Length - 1)) >= 48 AndAlso Asc(inName.Chars(inName.Length - 1)) <= 57)
                boolSymbolNameChanged = True
                inName = inName.Remove(inName.Length - 1, 1)
            End While

            RemoveSyncfusionCounter = boolSymbolNameChanged

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Removing Syncfusion suffix error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' The tail runs from the last "(#" to the end of the string, so "Gate(#2)" becomes "Gate".
    ''' Replace removes every copy of that tail, not only the last one.
    ''' </summary>
    Public Shared Sub RemoveOurSymbolNameSuffix(ByRef inName As String)

        Try

            If (inName.Contains("(#")) Then
                Dim tempName As String = inName.Substring(inName.LastIndexOf("(#"))

                inName = inName.Replace(tempName, "")
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Removing our suffix failure:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    '#126 - 2013-12-26 - Remove _CLOSE and _OPEN from shape text
    Public Shared Sub RemoveCloseOpenSuffix(ByRef inName As String)

        ' At most one kind of marker is removed, and _CLOSE is checked first. Every copy of the
        ' chosen marker goes, so "Door_CLOSE" becomes "Door" and "X_OPEN_CLOSE" becomes "X_OPEN".
        Try

            If inName.Contains("_CLOSE") Then
                inName = inName.Replace("_CLOSE", "")
            ElseIf inName.Contains("_OPEN") Then
                inName = inName.Replace("_OPEN", "")
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Removing open/close sufficx failure:" & ex.Message, ddsErrContext)
        End Try

    End Sub


    ''' <summary>
    ''' Only "N" maps to NotRelevant; every other string gives ErrorType.
    ''' </summary>
    Friend Shared Function GetFullOpenCloseType(ByVal ShortType As String) As OpenCloseSymbolTypes

        Try

            Select Case ShortType
                Case DDSSymbol.NOT_RELEVANT_SHAPE
                    Return OpenCloseSymbolTypes.NotRelevant
                Case Else
                    Return OpenCloseSymbolTypes.ErrorType
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' NotYetAssigned and ErrorType have no sign, so they are reported and give NULL_STRING.
    ''' </summary>
    Public Shared Function GetShortOpenCloseType(ByVal LongType As OpenCloseSymbolTypes) As String
        Try
            Select Case LongType
                Case OpenCloseSymbolTypes.NotRelevant
                    Return DB_NORMAL_SYMBOL_SIGN
                Case OpenCloseSymbolTypes.Open
                    Return DB_OPEN_SYMBOL_SIGN
                Case OpenCloseSymbolTypes.Close
                    Return DB_CLOSE_SYMBOL_SIGN
                Case Else
                    If objComOper Is Nothing Then
                        objComOper = frmMain.objComOper
                    End If

                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5(0, "Wrong Symbol OpenClose Type!", ddsErrContext)

                    Return NULL_STRING
            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Function

    ''' <summary>
    ''' Six palette names map to fixed IDs. Nothing, or the literal "NOTHING", gives the on-the-fly
    ''' ID 1, and any other name gives 2. For example, "Maps" returns 2, not MAPS_SYMBOL_TYPE_ID.
    ''' </summary>
    Private Function GetTypeIDByPaletteName() As Long
        Try     'Note that can't use the TypeName by default(we can for 13 symbol -but can't by palette name for ...) - this is for editing sessions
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
                    If prvPaletteName Is Nothing OrElse prvPaletteName = "NOTHING" Then
                        Return FREE_ON_THE_FLY_SYMBOL_TYPE_ID
                    Else
                        Return FREE_ESTABLISHED_SYMBOL_TYPE_ID
                    End If
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


    Public Overridable Sub SetOpenCloseTypeforNew()
        Try
            prvOpenCloseType = OpenCloseSymbolTypes.NotRelevant

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The state is set through the State property, before the node is assigned in the constructor.
    ''' </summary>
    Private Sub SetState(ByVal IsNewSymbol As Boolean)
        Try

            If IsNewSymbol Then
                State = SymbolStates.NewOrEdit
            Else
                State = SymbolStates.IdleNodeSelected

            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Sub

    ''' <summary>
    ''' When a node is given, the SelectedNode setter runs first, and it may exit early during
    ''' AnotherSymbolSelected. Name, OldName and Tag are then set directly, so they apply even in
    ''' that case. Tag takes inSymbolTag instead of the node's Tag. When no node is given, only Tag
    ''' is reset, to 0.
    ''' </summary>
    Friend Sub SetSelectedNode(ByRef inSelectedNode As Node, ByVal inSymbolTag As Long)
        Try
            If Not inSelectedNode Is Nothing Then
                SelectedNode = inSelectedNode
                Name = inSelectedNode.Name
                OldName = Nothing
                Tag = inSymbolTag
            Else
                Tag = Nothing
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Sub

    ''' <summary>
    ''' Fields are assigned in order, so a DBNull in Animation_Group_ID or Symbol_Type_ID throws
    ''' partway through and keeps the earlier assignments. The palette goes straight into
    ''' prvPaletteName, skipping the PaletteName setter and its DDSPalette.
    ''' </summary>
    Private Sub SetAttributesFromDBRecord(ByVal row As DataRow)
        Try
            AnimationGroupID = row("Animation_Group_ID")
            Name = row("Name").ToString()

            OpenCloseType = GetFullOpenCloseType(row("Open_Close_Type").ToString())

            prvUpdateDateTime = row("Update_Date_Time").ToString()
            prvPaletteName = row("Palette_Name").ToString()

            TypeID = row("Symbol_Type_ID")


        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub


End Class
