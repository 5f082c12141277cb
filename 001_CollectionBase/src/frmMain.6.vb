#Region "Imports"
Imports System
Imports System.IO
Imports System.Math
Imports System.Xml
Imports System.Array
Imports System.Convert
Imports System.Threading
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

'Imports Interop
Imports DotNetTools

Imports System.Data.OleDb
Imports DotNetTools.InputBox

Imports Syncfusion.Drawing
Imports Syncfusion.Collections
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram.Controls


#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Main Form load Event"

    Private Sub frmMain_load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim AppVersion As String
        Dim Index As Integer
        Dim NumberOfZoomRank As Integer
        Dim objArrList As Collections.ArrayList
        Dim objex As Exception
        Dim objex2 As Exception
        Dim FormTextStatusBar As String
        Dim MyFont As Font

        Try

            Cursor = Cursors.WaitCursor

            'Get the weldavikErrContext for any possible error showing
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString + "_"

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Default value depends on AutoSelectLastAlarm option 
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            If biAutoSelectLastAlarm.Checked Then
                ' The -1 and 0 starting values depend on the AutoSelectLastAlarm option being
                ' checked at load.
                userSelectedInputID = -1
            Else
                userSelectedInputID = 0
            End If

            'Handle eventual command line to get User AAuthorization and user configuration
            objCommandLine = New WELDAVIKCommandLineAndAuthorization()
            ' End stops the whole application at once, so no later step runs and the form never
            ' shows.
            If Not (objCommandLine.ParseCommandLine(Command(), UserAuthorization, AppLang, AppUserID, AppUserName, ConfirmAuthorised, ConfirmAllAuthorised, InputActionAuth, OutputActionAuth, scrReader, scrInput, scrOutput, scrMap, scrNetwork, scrController, scrInputGroup, scrCamera)) Then
                End
            End If

            'Init for pinging servers in case of WorkStation
            LastTimeConnectivityTested = System.DateTime.MinValue
            ' MinValue marks that no connectivity test or signal has happened yet.
            LastTimeConnectivitySignalSent = System.DateTime.MinValue

            objDB = New DDSDB
            objIni = New Ini

            uniqueConnection = objDB.OpenConnection(objIni.ConnectionString)
            uniqueConnectionParam = objDB.OpenConnection(objIni.ParamConnectionString)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Used in objComOper constructor to initialize this instance
            'field to user-supplied value to enable bilingual application
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            objLogFile = New LandeVelLogFile(objIni.localFolder, objComOper)

            LoadIcons()

            alarmConfirmationType = objIni.ConfirmNotOnAlarm

            objTranslation = New WELDAVIKTranslation
            TranslateMe()
            Dim objCollection As New WELDAVIKCollection
            'Will be used into in XML data files to update weldavik database symbol names
            dbSymbolNamesCollection = New Hashtable
            'Get all database symbol names into hashtable
            dbSymbolNamesCollection = objCollection.CreateDBSymbolNamesCollection()
            'Put version number for display
            With My.Application.Info.Version
                AppVersion = .Major.ToString + "." + .Minor.ToString + "." + .Build.ToString
            End With

            ' objTranslation must exist before this line, since the title uses its VERSION text.
            Me.Text = Me.Text + " " + objTranslation.VERSION + " " + AppVersion

            'Check for a possible file flag to update Form's Text with local machine name
            'At this point m_objIni has been instantiated
            'IO.File.Exists function needs a file path as argument (not a folder)

            If (Not objIni Is Nothing AndAlso IO.File.Exists(objIni.DbsFolder & "\PleaseDisplayMachineName.txt")) Then
                ' Only the presence of the flag file matters; its content is never read.
                Me.Text = Me.Text & "             MACHINE TYPE: " & CStr(IIf(objIni.isWS, "Work Station", "Server")) & " and MACHINE NAME: " & Environment.MachineName
            End If

            objArrList = WELDAVIKPublicConstants.GetZoomValuesCollection()
            ' The loop is inclusive, so Count - 1 is the last index; an empty list adds nothing. A
            ' value of 50 becomes "50%".
            NumberOfZoomRank = objArrList.Count - 1
            For Index = 0 To NumberOfZoomRank
                cboMagnification.ChoiceList.Add(objArrList(Index).ToString + "%")
            Next

            objCustomFont = New WELDAVIKCustomFont(prvObjComOper)
            objCustomFont.SetCustomFontForAllFormControls(Me)
            objCustomFont.SetCustomFontToSyncfusionMainFrameBarManager(Me.mainFrameBarManager1)

            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.DoorContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.InputContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.OutputContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.CameraContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.FreeContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.GridContextMenuStrip)
            objCustomFont.SetCustomFontForSyncfusionContextMenu(Me.MapContextMenuStrip)

            MyFont = New System.Drawing.Font _
               (objCustomFont.CustomFontName, 12, _
                System.Drawing.FontStyle.Bold, GraphicsUnit.Point, objCustomFont.CustomCharset)

            rtxtInstruction.Font = MyFont

            gridAlarms.ShowGroupDropArea = False

            gridAlarms.TopLevelGroupOptions.ShowCaption = True

            gridAlarms.TopLevelGroupOptions.CaptionText = objTranslation.GRID_HEADER_TEXT

            taskBarBoxSearch.ShowCollapseButton = False

            'Writes command line parameters if ANY into command.txt file, unfortunately the name is not relevant, appcmdline.txt would be better
            objLogFile.WriteLineToTextFile(Command)

            'Get from database all sitenames
            If Not objDB.GetUserSitesName(SitesArrList, IsMultiSite) Then
                ' Every later step depends on the site list, so after reporting the failure the
                ' application ends. The report goes through objComOper when it exists, otherwise
                ' through a message box.
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5("0", "GetSitesName() failure!", weldavikErrContext)
                Else
                    MsgBox("GetSitesName() failure!")
                End If
                End
            End If

            'Get from database all SOCs, Modes and Servers managed by the user
            If Not objDB.GetUserSocsAndModes(UserSocsArrList, UserModesArrList, UserServersArrList, SocsManagedByArrList, SitesArrList, IsMultiSite) Then
                ' These lists feed the WELDAVIKComOper constructor below, so the application ends
                ' when they cannot be read.
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5("0", "GetUserSocsAndModes() failure!", weldavikErrContext)
                Else
                    MsgBox("GetUserSocsAndModes() methods failure!")
                End If
                End
            End If

            'AA hyperlink tooltip text binding at form Load
            ShowLastAlarmSelectionTooltip()

            If Not diagram1.Model Is Nothing Then
            End If

            'Instanciate the comoper object after having loaded map Soc from db, the 2 arraylist and servers array
            prvObjComOper = New WELDAVIKComOper(IsMultiSite, UserSocsArrList, UserServersArrList, SocsManagedByArrList, SitesArrList, "Spread Connected and joined to gui group" & vbCrLf)

            'Check in db if this user has a profile, in the low level layers method the user profile object is loaded with appropriate layer property values
            objUserProfile = New WELDAVIKUsersProfile(AppUserID)
            ' The profile is loaded before the layer values and the attachments, which both take
            ' settings from it.
            objUserProfile.LoadUserProfile()

            'Do what has to be done before showing information
            'Depends on user preferences in userprofile.xml
            SetUserProfileLayersValue()
            'instanciate here the attachment collection class and give PBG reference
            'The object has to be instanciated AFTER having got the preferences as Colors may depend on it
            objAttachments = New WELDAVIKAttachments(PaletteGroupBar1)

            'Assigns each layer object (rectangle enclosing symbols) to the corresponding diagram layer
            'After having updated positions in objLayerDiagram and made Layers and Views visible
            If (Not HandleMapsDiagramAndLayers()) Then
                ' Leaving here skips the controller table, the search lists, both timers and the
                ' first poll, so the map shows without any live state; the Finally still restores
                ' the cursor.
                Exit Sub
            End If

            'Instanciate the communication data table object after having loaded map Soc from Map (LoadMap())
            objCTRLComm = New WELDAVIKControllersComm(objMapDiagram.MapSOC, IsMultiSite)

            LoadInputsInstruction()

            AddHandler Me.diagram1.MouseUp, AddressOf diagram1_ControllerMouseUp
            AddHandler Me.FreeContextMenuStrip.Click, AddressOf miExecuteOption_Click

            txtBarItemLastRefreshTime.TextBoxValue = Now.ToString

            ' The guard only checks for one item, but the four indexes below need at least four
            ' entries in the order doors, inputs, outputs, cameras.
            If lstvLayers.Items.Count > 0 Then
                lstvLayers.Items.Item(0).Text = objTranslation.DOORS_LAYER
                lstvLayers.Items.Item(1).Text = objTranslation.INPUTS_LAYER
                lstvLayers.Items.Item(2).Text = objTranslation.OUTPUTS_LAYER
                lstvLayers.Items.Item(3).Text = objTranslation.CAMERAS_LAYER
            End If

            'Here the search comboboxes after having loaded comoper
            objSearchSymbol = New WELDAVIKSearchSymbol(objComOper, objTranslation)
            'Insert search types into the combobox
            cboSearchType.DataSource = objSearchSymbol.GetSearchCategoriesCollection()

            'Refresh the diagram with a 2 loop refresh
            RefreshDiagram()

            ' The timers start only after the diagram has been built; an early exit or an
            ' exception before this line leaves them off.
            TimerSpread.Enabled = True
            TimerBlink.Enabled = True

            ' These dash lines bracket the first poll in the log.
            objLogFile.WriteDashLineToTextFile()

            'AskXMLSAndAnimateSymbols  calls every asynchrounous access and thus  animates all symbols, lastly opens a thread to make the newest symbols state change blinks
            'May be moved up in a thread but its not the case for now
            AskXMLSAndAnimateSymbols()

            objLogFile.WriteDashLineToTextFile()

        Catch objex
            ' Errors during load are reported and swallowed, so the form can still appear partly
            ' set up; without objComOper the error is shown in a message box.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
            Else
                MsgBox("Fatal Error:" & objex.Message)
            End If

            FormTextStatusBar = "Position: error " & weldavikErrContext & vbCrLf
            OutputDebugString(FormTextStatusBar)
        Finally
            Try
                Cursor = Cursors.Default
            Catch objex2
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(objex2).ToString, "Fatal Error:" & objex2.Message, weldavikErrContext)
            End Try
        End Try

    End Sub

#End Region

#Region "Pan and Zoom click button Events"

    Private Sub biPanAndZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biPanAndZoom.Click
        Try
            ' The overview is bound to the diagram on the first click only.
            If overviewControl1.Diagram Is Nothing Then
                overviewControl1.Diagram = diagram1
            End If

            ' The panel and the overview both follow the checked state, so the three stay in step.
            biPanAndZoom.Checked = Not biPanAndZoom.Checked
            gpnlOverview.Visible = biPanAndZoom.Checked
            overviewControl1.Visible = biPanAndZoom.Checked

        Catch objex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub XPTaskBarBoxlayers_ItemClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Tools.XPTaskBarItemClickArgs)

    End Sub

    Private Sub XPTaskBarBoxlayers_CollapsedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' This toggles instead of reading the collapsed state, so the list must start with a
            ' visibility that matches the box or it stays inverted.
            lstvLayers.Visible = Not lstvLayers.Visible
        Catch objex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region

#Region "ZoomBar ComboBox and Trackbar click Events"

    Private Sub cboBarItemMagnification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMagnification.Click
        Try
            ' The text passed on keeps its percent sign, for example "50%".
            SetMagnificationValue(cboMagnification.TextBoxValue)
        Catch objex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub trackBarExZoom_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trackBarExZoom.Click
        ' The trackbar value is used directly as the magnification, so 150 sets 150 and shows
        ' "150%".
        Try
            'This is as the same SF code for Xpmenu trackbaritem event click was. The code sets the View magnification
            diagram1.View.Magnification = trackBarExZoom.Value
            'Just shows percentage magnification text
            Me.cboMagnification.TextBoxValue = CStr(trackBarExZoom.Value) + "%"
        Catch objex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub ControlBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region

    'At form load and each spread refresh update symbols with information (XML data files)

#Region "RequestXMLs"

    ''' <summary>
    ''' Asks one server for its three data files in order: alarms, then I/O, then modes. Counters
    ''' and the alarm grid change only when SetAAXML returns True, while the I/O and mode requests
    ''' are always sent.
    ''' </summary>
    Private Sub RequestXMLs(ByVal SpreadServerName As String)

        Try
            'SetAAXML() will parse AANames.xml and access the database to get name of symbols which are into Alarm state
            'And then restarts NewAlarm blinks
            If prvObjComOper.SetAAXML(NbRed, NbGreen, SpreadServerName) Then
                'Update counters of Red Alarms and Green Alarms
                UpdateCounters()
                'Needs to update DataSource for AANames.xml
                SetGridAlarmsDataSource()
            End If

            'Sends a spread request for a file containing Inputs, Doors and Outputs state, iotypes.xml 
            prvObjComOper.SetIOXML(SpreadServerName)

            ''''''
            ' We need to update both modes and alarms at least each second
            ''''''

            'Sends a spread request for a file containing operation modes of invetoried symbols, actualmodes.xml 
            prvObjComOper.SetActualModeXML(SpreadServerName)

        Catch objex As Exception

            ' The exception is caught here, so a failure on one server stops only the remaining
            ' requests for that server and the caller's loop moves on to the next one.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)

        End Try

    End Sub

#End Region

#Region "InsertSymbolsIntoLayersAndAppendAttachments"

    Private Sub InsertSymbolsIntoLayersAndAppendAttachments()
        Dim ShouldUpdateWithIO As Boolean
        Dim ShouldUpdateWithActualMode As Boolean
        Dim ShouldUpdateNodeWithActualMode As Boolean
        Dim MaxNode As Integer
        Dim weldavikNode As WELDAVIKNode
        Dim ObjName As String
        Dim StrSummary As String
        Dim Lastoneupdated As Boolean
        Dim ShouldUpdateWithController As Boolean

        Dim IndiceSymbol As Integer
        Dim objex As Exception
        Dim weldavikNodeTemp As WELDAVIKNode

        Try

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Layer 0 is cleared only when it exists and holds nodes.
            If (diagram1.Model.Layers.Count > 0) AndAlso (diagram1.Model.Layers(0).Count > 0) Then
                diagram1.Model.Layers(0).RemoveAll()
            End If

            'Reinstanciate the list so that the component going from blinking to static state are bound
            'with name and blinking
            ObjName = Nothing
            StrSummary = Nothing

            'Clear each time at refresh
            arrListAlarmed = New Collections.ArrayList(weldavikModel.weldavikNodes.Count)

            'Clear selection list to avoid troubles
            objDiagram.ClearSelectionList(selectedWELDAVIKNode)

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'Asks for a parsing of the text file stored inio.xml
            'The result is stored in the array arrIO()
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ShouldUpdateWithIO = prvObjComOper.objIOXML.ParseIOXML()

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            'Asks for a parsing of the text file stored inio.xml
            'The result is stored in the array arrModes
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ShouldUpdateWithActualMode = prvObjComOper.objActualModeXML.ParseActualModeXML()

            ' The node count is taken once before the loop; with no nodes the loop is skipped and
            ' the layers are still appended.
            MaxNode = weldavikModel.weldavikNodes.Count

            For IndiceSymbol = 0 To MaxNode - 1

                weldavikNodeTemp = weldavikModel.weldavikNodes(IndiceSymbol)
                weldavikNode = weldavikNodeTemp

                'No need to draw anything for Galaxy, but the animation is done at each refresh by Galaxy update by the onnetwork state of what is connected to it
                If weldavikNode.IsGalaxy Then
                    'and even the blinking is taken care of (all vital symbols are taken in account)
                    'though the code will be refactored with m_objMapDiagram.MapName.StartsWith(NetworkDiagram = VitalSignsManager) 
                Else
                    'Sets a state in weldavikNode
                    'And stores un array (buffer) including the new state and the symbol ObjPath name
                    SetSymbolNewActiveAlarmState(weldavikNodeTemp)
                End If

                If weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input OrElse weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output Then

                    ' This flag holds whether the modes were parsed and the current node has a
                    ' positive DoorOutput1ID.
                    ShouldUpdateNodeWithActualMode = ShouldUpdateWithActualMode AndAlso weldavikNode.DoorOutput1ID > 0

                    UpdateOneSymbolWithIO(ShouldUpdateWithIO, ShouldUpdateNodeWithActualMode, weldavikNodeTemp)

                    ' Constant on/off state applies to doors and outputs only, which matches the
                    ' layers handled in UpdateSymbolsWithActualMode.
                    If ShouldUpdateNodeWithActualMode AndAlso (weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output) Then
                        SetSymbolConstantOnOffState(weldavikNodeTemp, Lastoneupdated)
                    End If

                End If

                ' objCTRLComm is created during load only after HandleMapsDiagramAndLayers
                ' succeeds, so this method must not run before that point.
                If objCTRLComm.ShouldUpdateControllersState AndAlso weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Controller Then
                    SetSymbolControllerCommState(weldavikNodeTemp, ShouldUpdateWithController)
                End If

                ' Attachments are prepared for every node, but nodes of type Attachments are not
                ' inserted into a layer themselves.
                PrepareAttachments(weldavikNodeTemp)

                If Not weldavikNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Attachments Then
                    'Used for information screen.
                    objLayerDiagram.InsertNodeIntoLayerAndAnimateSymbol(diagram1 _
                                                                        , weldavikNodeTemp _
                                                                        , biAutoSelectLastAlarm.Checked)
                    ' Visibility is applied after insertion so symbols follow the current zoom
                    ' value.
                    weldavikNodeTemp.ControlSymbolVisibilityByZoomValue(MagnificationValue)
                End If

                weldavikNode = Nothing
            Next

            ' The model layers are appended only after every node has been handled, so an
            ' exception part way through leaves them out of the diagram until the next rebuild.
            diagram1.Model.Layers.AddRange(weldavikModel.Layers)
        Catch objex

            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region

#Region "Update symbols with XML data files"

#Region "iotypes.xml"

    'It is called from InsertSymbolsAndNewAlarmAttachmentsIntoLayers method when the symbol visibility will take 2 blink periods 
    Private Sub UpdateOneSymbolWithIO(ByVal ShouldUpdateWithIO As Boolean, ByVal ShouldUpdateWithActualMode As Boolean, ByRef weldavikNode1 As WELDAVIKNode)

        Dim Lastoneupdated As Boolean
        Dim objex As Exception

        Try
            With weldavikNode1

                ' When the I/O file could not be parsed, the states are set to NotYetKnown rather
                ' than left at their last values.
                If ShouldUpdateWithIO Then
                    SetSymbolOpenCloseState(weldavikNode1, Lastoneupdated, ShouldUpdateWithActualMode)

                Else
                    .OpenCloseState = WELDAVIKAttachments.OpenCloseStates.NotYetKnown
                    .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.NotYetKnown
                End If

            End With

        Catch objex

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)

        End Try

    End Sub

    'Instead of simpling updating each symbol status, the animation routtine that updates status inside symbols
    'is called on SetXXXStatus methods used into the 3 following methods

    Private Sub UpdateSymbolsWithIO()
        Dim objex As Exception

        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            'Asks for a parsing of the text file stored inio.xml
            'The result is stored in the array arrIO()
            If (prvObjComOper.objIOXML.ParseIOXML()) Then
                ' The refresh time changes only on a successful parse, so it shows the last good
                ' I/O update.
                txtBarItemLastRefreshTime.TextBoxValue = Now.ToString

                ' The input group layer takes no I/O state here; it is only updated for alarms.
                UpdateComponentsWithIOInfo(ModelDoorsLayer)
                UpdateComponentsWithIOInfo(ModelInputsLayer)
                UpdateComponentsWithIOInfo(ModelOutputsLayer)
            Else
            End If

        Catch objex
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try

    End Sub

#End Region

#Region "AANames.xml"

    'Great change exists in the call to functions setting new lstAlarm content. 
    'Too new alarms which were alone blink now in pair (grouped) and all blinks
    'Are now 2 periods 

    'Into  UpdateSymbolsWithAA() - One of the 3 following methods called at each refresh

    Private Sub UpdateSymbolsWithAA()
        Dim objex As Exception
        Dim objex2 As Exception

        Try

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Blinking is stopped while layer 0 is emptied and refilled, and the Finally turns it
            ' back on even when an update throws.
            TimerBlink.Enabled = False

            ' This assumes the model has at least one layer; with none, the exception is reported
            ' and the Finally still restarts blinking.
            diagram1.Model.Layers(0).RemoveAll()

            If Not arrListAlarmed Is Nothing Then
                'Will contain all the unconfirmed alarms
                arrListAlarmed.Clear()
            End If

            ' Outputs are not updated for alarms, while input groups and maps are.
            UpdateComponentsWithActiveAlarmInfo(ModelDoorsLayer)
            UpdateComponentsWithActiveAlarmInfo(ModelInputsLayer)
            UpdateComponentsWithActiveAlarmInfo(ModelInputsGroupLayer)
            UpdateComponentsWithActiveAlarmInfo(ModelMapsLayer)
            'then opens the main thread that handles new alarm blinks
            objLayerDiagram.InsertAlarmedAttachArrListIntoLayer(arrListAlarmed, diagram1, biAutoSelectLastAlarm.Checked)

        Catch objex
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        Finally
            Try
                'Comming Update not deterministic
                TimerBlink.Enabled = True
            Catch objex2
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(objex2).ToString, "Fatal Error:" & objex2.Message, weldavikErrContext)
            End Try
        End Try

    End Sub

    Private Sub CheckExternalTableAndUpdateGalaxyActionSymbols()
        Dim objex As Exception
        Dim objex2 As Exception

        Try

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' The table values are read before animating, so the animation uses the current
            ' values.
            UpdateGalaxyActionSymbolsFromExternalTable(ModelActionsLayer)
            AnimateGalaxyActionSymbols(ModelActionsLayer)

        Catch objex
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        Finally
            Try
                'Comming Update not deterministic
                TimerBlink.Enabled = True
            Catch objex2
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(objex2).ToString, "Fatal Error:" & objex2.Message, weldavikErrContext)
            End Try
        End Try

    End Sub

#End Region

#Region "actualmodes.xml"

    Private Sub UpdateSymbolsWithActualMode()
        Dim objex As Exception

        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            'Asks for a parsing of the text file stored inio.xml
            'The result is stored in the array arrIO()

            If (prvObjComOper.objActualModeXML.ParseActualModeXML()) Then

                ' Modes are applied to doors and outputs only.
                UpdateComponentsWithActualModeInfo(ModelDoorsLayer)
                UpdateComponentsWithActualModeInfo(ModelOutputsLayer)
            Else
            End If

        Catch objex
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try

    End Sub

#End Region

    'This is The AnimateControllers procedure in demo1 5.18.1.88
    'And now includes communication loss and symbol blink animation

    Private Sub UpdateSymbolsWithCommunicationDataTable()
        Dim objex As Exception

        Try

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' With an empty table, controllers and the network diagram keep their last state.
            If Not WELDAVIKGenericDB.IsDataTableEmpty(objCTRLComm.LoadCTRLCommDtb(objMapDiagram.MapSOC, IsMultiSite)) Then
                UpdateControllersWithControllersDataTable(ModelControllersLayer)

                If objMapDiagram.MapName.StartsWith(NETWORK_DIAGRAM) Then
                    UpdateNetworkDiagram()
                End If
            Else
            End If

        Catch objex
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub UpdateNetworkDiagram()

    End Sub

#End Region

    'Used for instance at Form load

#Region "AskXMLSAndAnimateSymbols"

    Public Sub AskXMLSAndAnimateSymbols()
        Dim ListOfUniq_array As Collections.ArrayList
        Dim SpreadServerName_string As String
        Dim ObjectIndex As Integer
        Dim objex As Exception

        Try

            'This is called ONLY on form load
            'Requests for the 3 XML data files to the SOC managing the map and refresh infos
            If Not IsMultiSite() Then
                'One spread SOC's folder contains all doors, inputs and outputs
                RequestXMLs(objIni.SpreadServerName)
            ElseIf UserServersArrList Is Nothing OrElse UserServersArrList.Count = 0 Then
                ' Leaving here skips the symbol insertion and the search lists as well as the
                ' polling.
                objComOper.SendErrorToAm5("0", "User servers list is empty!", weldavikErrContext)
                Exit Sub
            Else

                'Insert symbols into layers 
                If objMapDiagram.MapName.StartsWith(NETWORK_DIAGRAM) Then
                    ' Network diagrams get an extra insertion before polling, and the insertion
                    ' after the polling loop runs again for every map type.
                    InsertSymbolsAndNewAlarmAttachmentsIntoLayers()
                End If

                ' Several sites can share one server, so each distinct server name is polled only
                ' once per call.
                ListOfUniq_array = New Collections.ArrayList

                ' UserServersArrList and SitesArrList are read at the same index, so both lists
                ' must be in the same order and SitesArrList at least as long. Example: entry
                ' "SRV1_3" with site 3 gives the server name "SRV1".
                For ObjectIndex = 0 To UserServersArrList.Count - 1
                    'an object contains (server name, site id) and the method replace the site_id string with a void one to get the spread name (or server name)
                    SpreadServerName_string = DDSUtils.RemoveSiteSuffix(CType(UserServersArrList(ObjectIndex), String), SitesArrList(ObjectIndex).ToString)
                    'If not polled yet, poll it
                    If Not ListOfUniq_array.Contains(SpreadServerName_string) Then
                        RequestXMLs(SpreadServerName_string)
                        'Register in the list that has already been contacted
                        ListOfUniq_array.Add(SpreadServerName_string)
                    End If
                Next

            End If

            'InsertSymbolsAndNewAlarmAttachmentsIntoLayers is moved here for all cases : after having gone through the 3 xml request
            InsertSymbolsAndNewAlarmAttachmentsIntoLayers()

            ' The name list is built after the symbols are inserted, so it holds the names of the
            ' symbols now on the map.
            If Not objSearchSymbol Is Nothing Then
                ''''''''''''''''''''''''''''''''''''''''''
                'Get the ComponentNames into an array list for the name combobox
                'Used by procedure LoadNameListForSearchText()
                ''''''''''''''''''''''''''''''''''''''''''''''
                componentNamesArrList = objSearchSymbol.GetcomponentNamesList(objTranslation.ALL_TYPES, objLayerDiagram)
                cboSearchName.AutoCompleteControl.DataSource = componentNamesArrList
                ''''''''''''''''''''''''''''''''''''''''''
                'Show all names at the beginning
                'Used by procedure LoadNameListForSearchText
                ''''''''''''''''''''''''''''''''''''''''''
                cboSearchName.Text = ""
                'Preselect All types
                cboSearchType.ListBox.Text = objTranslation.ALL_TYPES

            End If

            ' Only when no unconfirmed alarm was collected does the last received alarm get
            ' selected automatically.
            If Not arrListAlarmed Is Nothing AndAlso arrListAlarmed.Count = 0 AndAlso biAutoSelectLastAlarm.Checked = True Then
                'if no new alarm select last one received on spreading loop, otherwise Alarmed will be the default selection
                HandleUserRecordSelection(False, True, True)
            End If

        Catch objex

            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)

        End Try

    End Sub

#End Region

#Region "Blink NewAlarm Layer Thread"

    Private Sub BlinkNewAlarmLayerThread(ByVal IsReceivedAASucceed As Boolean, ByVal IsReceivedIOSucceed As Boolean)
        Try

            ' Nothing is done when there is no layer or layer 0 is empty.
            If diagram1.Model.Layers Is Nothing OrElse _
                diagram1.Model.Layers.Count = 0 OrElse _
                diagram1.Model.Layers(0).Count = 0 Then Exit Sub

            'Clear selection list to avoid troubles
            objDiagram.ClearSelectionList(selectedWELDAVIKNode)

        Catch objex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(objex).ToString, "Fatal Error:" & objex.Message, weldavikErrContext)
        End Try

    End Sub

#End Region

#Region "Context Menus"

    Private Sub ContextMenuStripEx1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub SetContextMenu()

    End Sub

#End Region

End Class
