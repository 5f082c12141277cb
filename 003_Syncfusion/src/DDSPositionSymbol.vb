Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Diagram.Utility.Windows
Imports System.ComponentModel
Imports System.Data
Imports System.Reflection
Imports DotNetTools

#Region "DDSMapPositionSymbol"
''' <summary>
''' Map position symbol whose component is looked up in the MAP table. Connections to it are not
''' unique.
''' </summary>
Public Class DDSMapPositionSymbol
    Inherits DDSConnectedPositionSymbol

    Private Const MAP_TITLE As String = "Map"

    Public Const MAP_TABLE As String = "MAP"
    Private Const SYMBOL_COMPONENT As String = "Map"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, _
                   ByVal inIndexOf As Integer, _
                   ByVal inShortDiagramName As String, _
                   ByVal inSymbolTag As Long, _
                   ByVal inPositionTag As Long, _
                   ByVal inName As String, _
                   ByVal inSymbolPositionedName As String, _
                   ByVal inObjIni As Ini, _
                   ByVal inObjMapDiagram As DDSMapDiagram)

        MyBase.New(DDSSymbol.SymbolTypes.Map, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)

        Try

            'Default value to NOT unique connection for Map symbol.
            prvIsUniqueConnection = False
            ' objIni may be Nothing. UpdateComponentIDFromName then skips the multi-site name
            ' handling.
            objIni = inObjIni
            ' Used only in the multi-site branch of UpdateComponentIDFromName, to find the SOC of
            ' a site.
            objMapDiagram = inObjMapDiagram
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the translated map title, or Nothing if reading the translation fails.
    ''' </summary>
    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Dim sampleSymbolComponent As String
            Try
                sampleSymbolComponent = objTranslation.MAP_TITLE
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
                sampleSymbolComponent = Nothing
            End Try
            Return sampleSymbolComponent
        End Get
    End Property

    ''' <summary>
    ''' Returns False (the Function default) when the base record load fails or an exception is
    ''' caught. The component name is resolved only after the base attributes, including
    ''' ComponentID, are set.
    ''' </summary>
    Public Overrides Function SetAttributesFromDBRecord(ByVal row As DataRow) As Boolean
        Try
            If MyBase.SetAttributesFromDBRecord(row) Then

                Return SetComponentNameFromID(MAP_TABLE, ComponentID)
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            Return SetComponentNameFromID(MAP_TABLE, inComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' In multi-site mode a name like "NetworkDiagram_North" is looked up as "NetworkDiagram" with
    ''' the SOC of site "North". All other names are looked up as given, with no SOC.
    ''' </summary>
    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Dim isUpdated As Boolean
        Try
            ' Set before the branch so the "no SOC found" message also carries this method's
            ' context.
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            'if inComponentName contains a "_" after "NetworkDiagram", then get the site name and SOC number
            If Not objIni Is Nothing AndAlso objIni.MultiSite AndAlso inComponentName.StartsWith("NetworkDiagram") AndAlso inComponentName.Contains("_") Then
                Dim name As String = inComponentName
                Dim ret As Boolean
                ' The site name is everything after the first "_", so a site name that itself
                ' holds "_" is kept whole.
                Dim strSiteName As String = inComponentName.Substring(inComponentName.IndexOf("_") + 1)
                Dim intSOC As Integer = objMapDiagram.GetSOCBySiteName(strSiteName)
                ' -1 means the site has no SOC in the Map table. The ID is left unchanged and
                ' False is returned.
                If intSOC = -1 Then
                    objComOper.SendErrorToAm5("0", "In Map table, no SOC found for 'NetworkDiagram' of site '" & strSiteName & "'!", ddsErrContext)
                    Return False
                End If
                ' Remove the site name part
                inComponentName = inComponentName.Substring(0, inComponentName.IndexOf("_"))
                ret = SetComponentIDFromName(MAP_TABLE, inComponentName, intSOC.ToString())
                ' After the lookup, ComponentName holds the full name with the site suffix, not
                ' the stripped lookup name.
                inComponentName = name
                ComponentName = name
                isUpdated = ret

                Return isUpdated
            End If
            isUpdated = SetComponentIDFromName(MAP_TABLE, inComponentName, Nothing)

            Return isUpdated
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return MyBase.GetSymbolPositionPropertyHeader() & " : " & objTranslation.MAP_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
#End Region

#Region "DDSNetworkPositionSymbol"
''' <summary>
''' Network position symbol whose component is looked up in the Network table. Its ID lookup never
''' passes an SOC.
''' </summary>
Public Class DDSNetworkPositionSymbol
    Inherits DDSConnectedPositionSymbol

    Private Const NETWORK_TITLE As String = "Network"

    Public Const NETWORK_TABLE As String = "Network"
    Private Const SYMBOL_COMPONENT As String = "Network"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, _
                   ByVal inIndexOf As Integer, _
                   ByVal inShortDiagramName As String, _
                   ByVal inSymbolTag As Long, _
                   ByVal inPositionTag As Long, _
                   ByVal inName As String, _
                   ByVal inSymbolPositionedName As String)
        MyBase.New(DDSSymbol.SymbolTypes.Network, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
    End Sub

    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Dim sampleSymbolComponent As String
            Try
                sampleSymbolComponent = objTranslation.NETWORK_TITLE
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
                sampleSymbolComponent = Nothing
            End Try
            Return sampleSymbolComponent
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the base record load fails or an exception is caught.
    ''' </summary>
    Public Overrides Function SetAttributesFromDBRecord(ByVal row As DataRow) As Boolean
        Try
            If MyBase.SetAttributesFromDBRecord(row) Then

                Return SetComponentNameFromID(NETWORK_TABLE, ComponentID)
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            Return SetComponentNameFromID(NETWORK_TABLE, inComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            Return SetComponentIDFromName(NETWORK_TABLE, inComponentName, Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return MyBase.GetSymbolPositionPropertyHeader() & " : " & objTranslation.NETWORK_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
#End Region

''' <summary>
''' Diagram model that asks the user before deleting a symbol. It also clears the tags of map
''' symbols that do not match the project database.
''' </summary>
Public Class DDSModel
    Inherits Model

    ''' <summary>
    ''' These fields are Shared, so every new DDSModel overwrites them for all instances.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared objComOper As DDSComOper

#Region "Properties"

#Region "ShouldRemoveWithoutChecking Property"
    Public ShouldRemoveWithoutChecking As Boolean
#End Region

#Region "ShouldNotRemove Property"
    Public ShouldNotRemove As Boolean
#End Region

#End Region

#Region "Constructor"
    Public Sub New()
        Try
            ' Prefix such as "<assembly>_Version_<version>_<type>_". Each method appends its own
            ' name to build ddsErrContext.
            messageDDSErrContext = My.Application.Info.AssemblyName() & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
#End Region

#Region "RemoveChild"

#Region "RemoveChild Method"
    ''' <summary>
    ''' Returns True once the node is removed, and False when the user declines or an exception is
    ''' caught. With ShouldAskConfirmation False no dialog is shown.
    ''' </summary>
    Public Function RemoveChild(ByVal SelectedNode As Node, Optional ByVal ShouldAskConfirmation As Boolean = True) As Boolean
        Try
            Dim dlg As New DDSDialog
            Dim result As DialogResult
            If ShouldAskConfirmation Then result = dlg.ShowDialog(DDSDialog.MsgTypes.RemoveSymbol)
            If ShouldAskConfirmation AndAlso result <> DialogResult.Yes Then
                Return False
            Else
                ' The flag is raised only around the base removal and cleared right after it.
                ShouldRemoveWithoutChecking = True
                Try
                    MyBase.RemoveChild(SelectedNode)
                Finally
                    ShouldRemoveWithoutChecking = False
                End Try

                Return True
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

#End Region

#End Region


#Region "Shared Methods"

#Region "ResetTagOfNotFoundMapSymbols Method"
    ''' <summary>
    ''' A node keeps its tag only when a SYMBOL_PROPERTY record is found whose name matches the node
    ''' name. That record is found either by the node's tag or by the Symbol_Tag_ID of its
    ''' SYMBOL_POSITION_PROPERTY record. Otherwise the tag is set to Nothing.
    ''' </summary>
    Public Shared Sub ResetTagOfNotFoundMapSymbols(ByRef outModel As Syncfusion.Windows.Forms.Diagram.Model)

        Dim sampleDTB As DataTable
        Dim sampleNode As Syncfusion.Windows.Forms.Diagram.Node
        Dim sampleName As String = ""
        Dim sampleTag As Long
        Dim objDDSDB As DDSDB
        ' The Try wraps the whole loop, so one failing node stops the check for all later nodes.
        ' The error names the last node reached.
        Try
            objDDSDB = New DDSDB
            For Each sampleNode In outModel.Nodes

                'check if the map symbol, MapSymbol, which is in the map, MapDiagram, has a tag or not. 
                'Then check if the map symbol exist in the SYMBOL_PROPERTY table or not by its Tag.
                'If the map symbol does not in the project then  multiple map symbol can be removed
                'in one deletion. If this is done, when the users try to export the map diagram, 
                'the export process will return a " Loading: Diagram is not consistent with the database" 
                'error message for the map symbol that does not exist in the project DB. 
                'Therefore each map symbol in the map that does not exist in the project DB is set its the Tag 
                'property to Nothing. 
                'However, if even if the map is removed from the map but is also exist in any other map. Then also
                'export works properly. 

                'For this, only if map symbol is exist in the any map its remains in the project.  
                'if a map symbol does not exist in the any map and its tag exists in SYMBOL_POSITION_PROPERTY table but not found in SYMBOL_PROPERTY 
                'is resetted
                If sampleNode.Tag Is Nothing OrElse CLng(sampleNode.Tag) <= 0 Then Continue For

                ' A non-numeric Tag makes CLng throw here, which ends the loop through the Catch.
                sampleTag = CLng(sampleNode.Tag)
                sampleName = sampleNode.Name

                'Find the Symbol position record according to tag which is in model
                sampleDTB = objDDSDB.GetByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", sampleTag.ToString(), 1, False)
                Dim inSymbolsTagSO As Long
                ' The position record links the node's tag to a symbol tag. That symbol tag is the
                ' fallback when no SYMBOL_PROPERTY record carries the node's own tag.
                If objDDSDB.IsFound(sampleDTB) Then
                    'To be able to retrieve Symbol Tag from Index 0
                    inSymbolsTagSO = CLng(sampleDTB.Rows(0)("Symbol_Tag_ID"))
                    'find if the map symbol which is in the model exist in SYMBOL_PROPERTY table
                    sampleDTB = objDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", sampleTag.ToString, 1, False)
                    If objDDSDB.IsFound(sampleDTB) Then
                        If sampleTag = inSymbolsTagSO Then
                            'the tag value of the map symbol in model and the one in SYMBOL_PROPERTY are same:
                            'reset its Tag property if the node name does not match the record
                            ResetTagIfNodeNameNotMatchesRecord(sampleDTB, sampleNode)
                        Else
                            'tag of the map symbol found in SYMBOL_POSITION_PROPERTY is not equal to the tag value
                            'of map symbol in SYMBOL_PROPERTY. This means that the map symbol is deleted from 
                            'one of the map diagram(network diagram especially) but deletion is performed but the diagram is not saved. 
                            sampleDTB = objDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", inSymbolsTagSO.ToString, 1, False)
                            ' The tag is cleared only when neither the node's tag nor the linked
                            ' symbol tag has a SYMBOL_PROPERTY record.
                            If objDDSDB.IsFound(sampleDTB) Then
                                ResetTagIfNodeNameNotMatchesRecord(sampleDTB, sampleNode)
                            Else
                                ResetNodeTag(sampleNode)
                            End If
                        End If
                    Else
                        'check if SYMBOL_PROPERTY contains the symbol tag found in SYMBOL_POSITION_PROPERTY
                        sampleDTB = objDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", inSymbolsTagSO.ToString(), 1, False)
                        If objDDSDB.IsFound(sampleDTB) Then
                            ResetTagIfNodeNameNotMatchesRecord(sampleDTB, sampleNode)
                        Else
                            ResetNodeTag(sampleNode)
                        End If
                    End If
                Else
                    'find if the map symbol which is in the model exist in SYMBOL_PROPERTY table
                    sampleDTB = objDDSDB.GetByKey("SYMBOL_PROPERTY", "Symbol_Tag_ID", "Long", sampleTag.ToString, 1, False)
                    ' No position record exists, so only the node's own tag can find its
                    ' SYMBOL_PROPERTY record.
                    If objDDSDB.IsFound(sampleDTB) Then
                        ResetTagIfNodeNameNotMatchesRecord(sampleDTB, sampleNode)
                    Else
                        ResetNodeTag(sampleNode)
                    End If
                End If
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error: Loading Symbol '" & sampleName & "' and Tag = '" & sampleTag.ToString & "' - " & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "ResetNodeTag Method"
    ''' <summary>
    ''' Clears the Tag and reports it with code "0". A node without a Tag is left alone and not
    ''' reported.
    ''' </summary>
    Public Shared Sub ResetNodeTag(ByRef node1 As Node)
        Dim inTAG As Long
        Try
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            If node1 IsNot Nothing AndAlso node1.Tag IsNot Nothing Then
                ' Read before clearing so the message can show the old tag.
                inTAG = CLng(node1.Tag)
                node1.Tag = Nothing
                objComOper.SendErrorToAm5("0", "Tag is reset for symbol '" & node1.Name & "' and Tag = '" & inTAG.ToString & "'!", ddsErrContext)
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "ResetTagIfNodeNameNotMatchesRecord Method"
    ''' <summary>
    ''' Clears the node tag when its name does not match the Name of the first row of dtb. If node1
    ''' or dtb is Nothing, nothing changes.
    ''' </summary>
    Public Shared Sub ResetTagIfNodeNameNotMatchesRecord(ByVal dtb As DataTable, ByVal node1 As Node)
        Try
            Dim strSymbolName, strSymbolNameSO As String
            ddsErrContext = messageDDSErrContext & MethodInfo.GetCurrentMethod.Name
            If node1 Is Nothing OrElse dtb Is Nothing Then Exit Sub

            strSymbolName = node1.Name

            ' strSymbolName is used for the record-starts-with test below. The other two tests use
            ' node1.Name as it stands.
            DDSSymbol.RemoveSyncfusionCounter(strSymbolName)
            strSymbolNameSO = dtb.Rows(0)("Name").ToString

            ' These count as a match: equal names, a node name that extends the record name (node
            ' "Pump3", record "Pump"), or a record name that extends strSymbolName.
            If node1.Name = strSymbolNameSO OrElse node1.Name.StartsWith(strSymbolNameSO) OrElse strSymbolNameSO.StartsWith(strSymbolName) Then Exit Sub
            'the name of the symbol does not match the found record
            'set its tag nothing
            ResetNodeTag(node1)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#End Region

End Class
