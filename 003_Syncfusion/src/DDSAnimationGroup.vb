' Loads a palette's animation groups into a tree view and tracks which group is optioned. Each
' group becomes a top-level node tagged with its database ID, with one child per non-null state
' column naming that state. The constructor fills the tree, then reads the optioned node back into
' Tag and IsAGroupOptioned. SetOptionSelectedByGroupID later moves the option to a symbol's group,
' and replacing the tree through the property re-reads it. State names are cached per instance by
' state number, and caught errors are reported through the shared objComOper with a prefix plus
' the method name.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.SizeF
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSAnimationGroup
    Public Const CLASS_NAME As String = "DDSAnimationGroup"
    ''' <summary>
    ''' Shared by all instances and overwritten at the start of most methods, so it holds the
    ''' context of whichever method set it last.
    ''' </summary>
    Public Shared ddsErrContext As String
    ''' <summary>
    ''' Set by the constructor from frmMain; the shared lookups fill it lazily from there when no
    ''' instance has been built yet.
    ''' </summary>
    Public Shared objComOper As DDSComOper

    Public Shared messageDDSErrContext As String

    Public Name As String
    Private prvName As String

    Public IsOptionedAnimationForPalette As Boolean


    ''' <summary>
    ''' Cache of state names where state N sits at index N-1; gaps are padded with Nothing until
    ''' that state is fetched from the database.
    ''' </summary>
    Public arrListAnimationStates As ArrayList = New ArrayList
    Public IsAGroupOptioned As Boolean = False


    ''' <summary>
    ''' ID of the optioned group, copied from the optioned node's Tag.
    ''' </summary>
    Public Tag As Long
    Private prvOptionedTreeNode As TreeNodeAdv = Nothing
    Private prvOptionedAnimationGroupID As Long
    Public PaletteOptionedAnimationGroupID As Long
    Private prvTrvaAnimations As TreeViewAdv


    ''' <summary>
    ''' Order matters: the tree must be stored before loading, and loading must finish before the
    ''' optioned node is read back into Tag.
    ''' </summary>
    Public Sub New(ByVal trvaAnimations As TreeViewAdv, ByVal PaletteID As Long)
        Try
            objComOper = frmMain.objComOper
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString + "_"
            prvTrvaAnimations = trvaAnimations
            LoadPaletteAnimationGroups(PaletteID)
            SetTagBySelectedGruoupID()
            ' Marks that the option came from the palette's default rather than from a symbol's
            ' group.
            IsOptionedAnimationForPalette = True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Property trvaAnimations() As TreeViewAdv
        Get
            Return prvTrvaAnimations
        End Get
        Set(ByVal Value As TreeViewAdv)
            Try
                prvTrvaAnimations = Value
                SetTagBySelectedGruoupID()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Looks up the first row of ANIMATION_GROUPS whose Name matches. It returns False on a miss,
    ''' and on an exception it returns False by default; outAnimationGroupID is left untouched in
    ''' both cases.
    ''' </summary>
    Public Shared Function GetAnimationGroupIDFromName(ByVal inAnimationGroupName As String, ByRef outAnimationGroupID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            Dim DBTable As DataTable
            Dim DdsDb As New DDSDB
            DBTable = DdsDb.GetByKey("ANIMATION_GROUPS", "Name", "String", inAnimationGroupName, 1, True)
            If DBTable Is Nothing OrElse DBTable.Rows.Count = 0 Then
                If objComOper Is Nothing Then objComOper = frmMain.objComOper
                objComOper.SendErrorToAm5("0", "'" & inAnimationGroupName & "' not found in table = ANIMATION_GROUPS", ddsErrContext)
                Return False
            End If
            ' Only the first matching row is used if several groups share a name.
            outAnimationGroupID = CLng(DBTable.Rows(0).Item("ID"))
            Return True
        Catch ex As Exception
            If objComOper Is Nothing Then objComOper = frmMain.objComOper
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The reverse of GetAnimationGroupIDFromName, keyed on ID passed as text with type "Long";
    ''' outAnimationGroupName is set only on success.
    ''' </summary>
    Public Shared Function GetAnimationGroupNameFromID(ByVal inAnimationGroupID As Long, ByRef outAnimationGroupName As String) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            Dim DBTable As DataTable
            Dim DdsDb As New DDSDB
            DBTable = DdsDb.GetByKey("ANIMATION_GROUPS", "ID", "Long", inAnimationGroupID.ToString, 1, True)
            If DBTable Is Nothing OrElse DBTable.Rows.Count = 0 Then
                If objComOper Is Nothing Then objComOper = frmMain.objComOper
                objComOper.SendErrorToAm5("0", "'" & inAnimationGroupID & "' not found in table = ANIMATION_GROUPSANIMATION_GROUPS", ddsErrContext)
                Return False
            End If
            outAnimationGroupName = DBTable.Rows(0).Item("Name").ToString
            Return True
        Catch ex As Exception
            If objComOper Is Nothing Then objComOper = frmMain.objComOper
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Scans only top-level nodes and takes the first optioned one. If none is optioned, a failure
    ''' is reported and Tag and IsAGroupOptioned keep their previous values.
    ''' </summary>
    Public Sub SetTagBySelectedGruoupID()
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            Dim node As TreeNodeAdv
            For Each node In prvTrvaAnimations.Nodes
                If node.Optioned = True Then
                    Me.Tag = CLng(node.Tag)
                    Me.IsAGroupOptioned = True
                    Return
                End If
            Next
            objComOper.SendErrorToAm5("0", "Animation Group Selection Failure!", ddsErrContext)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the group with the given ID the only optioned top-level node and copies its ID and
    ''' text into Tag and Name. If no node matches, every node ends up un-optioned while Tag and
    ''' Name stay unchanged.
    ''' </summary>
    Public Sub SetOptionSelectedByGroupID(ByVal SymbolAnimationGroupID As Long)
        Try
            ' A zero ID is treated as no group assigned, so the tree is left as it is.
            If SymbolAnimationGroupID = 0 Then Exit Sub
            Dim node As TreeNodeAdv
            For Each node In trvaAnimations.Nodes
                If CLng(node.Tag) = SymbolAnimationGroupID Then
                    node.Optioned = True
                    Me.Tag = CLng(node.Tag)
                    Me.IsAGroupOptioned = True
                    ' The option now comes from the symbol, not the palette default.
                    Me.IsOptionedAnimationForPalette = False
                    Me.Name = node.Text
                Else
                    node.Optioned = False
                End If
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Pulses the node's size twice and then restores it. For a 100x60 node, each cycle grows it
    ''' step by step to 120x80, then sets it from 99x59 down to 80x40; the final size is 100x60
    ''' again. The steps run back to back with no delay between them.
    ''' </summary>
    Public Sub AnimateSymbol(ByVal SelectedSymbolDiagram As Node, ByVal AnimationGroupID As Long, ByVal StateAnimationID As Long)
        Dim width As Single
        Dim height As Single

        Dim sizeDiagramDefault As New System.Drawing.Size(CInt(width), CInt(height))
        Try
            ' The original size is captured first so every step is an offset from it and the
            ' restore is exact, apart from CInt rounding of non-integer sizes.
            height = SelectedSymbolDiagram.Size.Height
            width = SelectedSymbolDiagram.Size.Width
            Dim cycle As Short
            Dim sign As Integer
            For cycle = 0 To 1
                For sign = 1 To 20
                    sizeDiagramDefault.Width = CInt(width + sign)
                    sizeDiagramDefault.Height = CInt(height + sign)
                    SelectedSymbolDiagram.Size = sizeDiagramDefault
                Next
                For sign = 1 To 20
                    sizeDiagramDefault.Width = CInt(width - sign)
                    sizeDiagramDefault.Height = CInt(height - sign)
                    SelectedSymbolDiagram.Size = sizeDiagramDefault
                Next
            Next
            ' Restores the captured size, because the last inner loop leaves the node 20 units
            ' smaller.
            sizeDiagramDefault.Width = CInt(width)
            sizeDiagramDefault.Height = CInt(height)
            SelectedSymbolDiagram.Size = sizeDiagramDefault
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the rows that DDSDB returns for the palette, using the main form's
    ''' shared connection. Only the first group gets optioned, checked and selected, and the tree is
    ''' cleared before filling, so calling it again replaces the groups.
    ''' </summary>
    Public Sub LoadPaletteAnimationGroups(ByVal PaletteID As Long)
        Dim dbGroups As DataTable
        Dim nullconnection As OleDbConnection
        Dim OptionedAnimationGroupTreeNode As TreeNodeAdv
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            nullconnection = Nothing
            Dim blnGroupFirst As Boolean = False
            Dim blnGroupOptioned As Boolean = False
            OptionedAnimationGroupTreeNode = Nothing
            Dim DdsDb As New DDSDB
            nullconnection = frmMain.DBConnection
            dbGroups = DdsDb.GetPaletteAnimationGroups(PaletteID, nullconnection, False)
            ' Clearing happens after the query, so a query that throws leaves the old nodes in
            ' place.
            trvaAnimations.Nodes.Clear()
            Dim dataRowGroup As DataRow
            Dim treenodeGroup As TreeNodeAdv
            For Each dataRowGroup In dbGroups.Rows
                treenodeGroup = New TreeNodeAdv
                treenodeGroup.Text = dataRowGroup.Item("Name").ToString
                treenodeGroup.Tag = dataRowGroup.Item("ID")
                Dim dataColumn As DataColumn
                Dim i As Integer
                Dim treeNodeStateName As TreeNodeAdv
                Dim state As String
                For Each dataColumn In dataRowGroup.Table.Columns
                    ' Any non-null column whose caption starts with "State" becomes a child.
                    ' GetStateID maps captions State1_Animation_ID through State10_Animation_ID to
                    ' 1 through 10 and any other caption to "0".
                    If Not IsDBNull(dataRowGroup(dataColumn)) AndAlso dataColumn.Caption.StartsWith("State") Then
                        i += 1
                        treeNodeStateName = New TreeNodeAdv
                        state = GetStateID(dataRowGroup, dataColumn)
                        treeNodeStateName.Text = GetStateNameMemory(state)
                        ' On a cache miss the name comes from the database and is stored at its
                        ' slot, padding the list first. For example, state 4 with an empty list
                        ' adds four Nothing entries, then fills index 3. State "0" is fetched but
                        ' never cached.
                        If treeNodeStateName.Text Is Nothing Then
                            treeNodeStateName.Text = DdsDb.GetStateNameDB(state, nullconnection, False)
                            If CInt(state) > 0 Then
                                Do While Me.arrListAnimationStates.Count < CInt(state)
                                    Me.arrListAnimationStates.Add(Nothing)
                                Loop
                                Me.arrListAnimationStates.Item(CInt(state) - 1) = treeNodeStateName.Text
                            End If
                        End If
                        treenodeGroup.Nodes.Add(treeNodeStateName)
                    End If
                Next
                ' blnGroupOptioned turns True after the first group, so only the first row is
                ' optioned and selected.
                If blnGroupOptioned = False Then
                    treenodeGroup.Optioned = True
                    OptionedAnimationGroupTreeNode = treenodeGroup
                    blnGroupFirst = True
                End If
                Me.trvaAnimations.Nodes.Add(treenodeGroup)
                If blnGroupOptioned = False Then
                    If blnGroupFirst Then
                        ' Checks whatever node the tree reports as last visible at this point,
                        ' right after the first group was added.
                        Me.trvaAnimations.LastVisibleNode.Checked = True
                        Me.trvaAnimations.SelectedNode = OptionedAnimationGroupTreeNode
                        blnGroupOptioned = True
                    End If
                End If
            Next
        Catch ex As System.Data.DataException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:Animation Group:data base failure_" + ex.Message, ddsErrContext)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:Animation Group: field name failure_" + ex.Message, ddsErrContext)
        Finally
            ' Runs even when loading fails, so the palette-default flag is set regardless.
            Me.IsOptionedAnimationForPalette = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns the cached name for a numeric state ID, or Nothing so that the caller queries the
    ''' database.
    ''' </summary>
    Public Function GetStateNameMemory(ByVal strStateID As String) As String
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' Non-numeric text throws here and ends in the catch, which also returns Nothing.
            Dim stateID As Integer = CInt(strStateID)
            ' State "0" is what GetStateID returns for an unrecognised column, so it is reported
            ' and never looked up in the cache.
            If strStateID = "0" Then
                objComOper.SendErrorToAm5("0", "State ID can not be found!", ddsErrContext)
                Return Nothing
            End If
            ' The entry for state N sits at index N-1, and slots not yet filled hold Nothing. A
            ' list shorter than the id, or an empty slot, returns Nothing, so the caller falls
            ' back to the database and stores that name at its slot.
            If arrListAnimationStates.Count < stateID Then Return Nothing
            Return (CStr(arrListAnimationStates.Item(stateID - 1)))
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:State name fetching failure_" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns a state column into its state number as text. It returns "0" for a null value, a
    ''' caption not starting with "State", or an unlisted caption. On an exception it returns
    ''' Nothing.
    ''' </summary>
    Private Function GetStateID(ByVal dr As DataRow, ByVal dc As DataColumn) As String
        Try
            If IsDBNull(dr(dc)) Then Return "0"
            If Not dc.Caption.StartsWith("State") Then Return "0"
            Select Case dc.Caption
                Case "State1_Animation_ID"
                    Return ("1")
                Case "State2_Animation_ID"
                    Return ("2")
                Case "State3_Animation_ID"
                    Return ("3")
                Case "State4_Animation_ID"
                    Return ("4")
                Case "State5_Animation_ID"
                    Return ("5")
                Case "State6_Animation_ID"
                    Return ("6")
                Case "State7_Animation_ID"
                    Return ("7")
                Case "State8_Animation_ID"
                    Return ("8")
                Case "State9_Animation_ID"
                    Return ("9")
                Case "State10_Animation_ID"
                    Return ("10")
                Case Else
                    Return ("0")
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
