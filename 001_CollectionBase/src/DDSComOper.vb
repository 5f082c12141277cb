' Wraps the messaging connection used by the alarm client. It builds small XML requests, sends
' them through objSpread, and turns incoming messages into updates on the AA, IO and actual-mode
' XML objects. One-way requests fill the shared objXMLModule document and send it at once.
' Request/response calls go through SendAndReceiveRequest, which registers a sync id placeholder
' in SyncCol, sends, and then waits in SyncGiveResult while the UI message loop keeps running. The
' reply is stored when a received message, gathered by CollectSpreadReceivedMsgs, is handed to
' perform. Most methods catch exceptions and report them through SendErrorToAm5; PreviewVideo
' rethrows instead.
#Region " Imports "

Imports System.Collections.Generic
Imports System.Data.OleDb.OleDbDataReader
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


#End Region ' Imports

''' -----------------------------------------------------------------------------
''' Project	 : ActiveAlarms
''' Class	 : DDSComOper
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class responsible for all kind of connection with the spread
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class DDSComOper

#Region " Constantes, Declarations and Enumerations"

    ''' <summary>
    ''' Fixed value handed to objAAXML as its second argument by both perform and SetAAXML.
    ''' </summary>
    Private Const APP_USER_SOC As Int32 = 1
    ''' <summary>
    ''' Element name under which getSyncID writes the request id into the outgoing XML.
    ''' </summary>
    Private Const SYNC_ID As String = "SyncID"
    ''' <summary>
    ''' These three names are used twice: as substrings that CollectSpreadReceivedMsgs uses to
    ''' filter incoming traffic, and as the Select cases in perform. Renaming one changes both the
    ''' filtering and the dispatch.
    ''' </summary>
    Public Const REFRESH_AA_XML As String = "Refresh_aaXML"
    Public Const REFRESH_IO_XML As String = "Refresh_ioXML"
    Public Const REFRESH_ACTUAL_MODE_XML As String = "Refresh_ActualMode_XML"

    ''' <summary>
    ''' Each holds the name of the last command that perform dispatched for that kind. Each is set
    ''' to Nothing in the constructor and stays Nothing until a matching message is processed.
    ''' </summary>
    Public CmdAAXML As String
    Public CmdIOXML As String
    Public CmdActualModeXML As String
    Public CmdGetResult As String

    ''' <summary>
    ''' Shared by all methods: each catch block overwrites it with the base context plus its own
    ''' method name before reporting. It therefore describes only the most recent error path.
    ''' </summary>
    Private ddsErrContext As String
    Private messageDDSErrContext As String

    ''' <summary>
    ''' objXMLModule holds a single document that every request reuses, and each builder starts with
    ''' InitXml. Building and sending must therefore not be interleaved with another builder, and
    ''' that includes SendErrorToAm5, which also reinitialises it.
    ''' </summary>
    Private objSpread As DDSSpread
    Private objXMLModule As DDSXMLmodule
    Public objAAXML As DDSAAXML
    Public objIOXML As DDSIOXML
    Public objActualModeXML As DDSActualModeXML
    Public objIni As DotNetTools.Ini


    Private UserID As Int64
    Private UserName As String

    ''' <summary>
    ''' SyncID only increases, so each request/response exchange gets a fresh key. SyncCol maps that
    ''' key, as a string, to either the placeholder "@@" or the reply text that arrives later.
    ''' </summary>
    Private SyncID As Int64
    Private SyncCol As Microsoft.VisualBasic.Collection

    ''' <summary>
    ''' Optional message passed into the constructor and stored as given; no method in this class
    ''' reads it.
    ''' </summary>
    Public ReceivedMsg As String


    ''' <summary>
    ''' In multi-site mode, userServersArrList and SitesArrList are read as parallel lists by index,
    ''' so they must have matching order and the sites list must be at least as long.
    ''' </summary>
    Private isMultiSite As Boolean
    Private userServersArrList As ArrayList
    Private SitesArrList As ArrayList

#End Region

#Region " Public Enumértes"
    ''' <summary>
    ''' Numeric codes for output commands. OutputAction writes its Action argument into the XML
    ''' without checking it against these values.
    ''' </summary>
    Public Enum OutputActions
        ReturnToNormalMode = 1
        ConstantOff = 6
        ConstantOn = 7
        ActivateForXSeconds = 12
    End Enum


    ''' <summary>
    ''' The only codes ActivateDeactiveInput accepts, namely 9, 1 and 8. Any other value is refused
    ''' before anything is sent.
    ''' </summary>
    Public Enum InputActions
        ReturnToNormalMode = 9
        Deactivation = 1
        Activation = 8
    End Enum
#End Region

#Region " Events, Constructors and Dispose members"

    ''' <summary>
    ''' Win32 debug-output call, used by SendErrorToAm5 as a last resort when reporting itself
    ''' fails, so that error reporting never calls itself again.
    ''' </summary>
    Declare Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" _
    (ByVal lpBuffer As String)


    ''' <summary>
    ''' Builds the helper objects and captures the current user from frmMain. The server, SOC and
    ''' site lists are passed to the messaging and AA helpers; this class keeps only the server and
    ''' site lists for ConfirmAllAlarm.
    ''' </summary>
    Public Sub New(ByVal IsMultiSite As Boolean, _
                    ByVal UserSocsArrList As ArrayList, _
                    ByVal UserServersArrList As ArrayList, _
                    ByVal SocsManagedByArrList As ArrayList, _
                    ByVal SitesArrList As ArrayList, _
                    Optional ByVal inReceivedMsg As String = Nothing)

        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString _
                & "_" & Me.ToString & "_"

            SyncCol = New Microsoft.VisualBasic.Collection
            ' objSpread is created before objXMLModule. SendErrorToAm5 only checks objXMLModule,
            ' so whenever that check passes, objSpread already exists as well.
            objSpread = New DDSSpread(UserServersArrList, SocsManagedByArrList, SitesArrList, IsMultiSite)
            objXMLModule = New DDSXMLmodule
            ' The AA helper receives this instance, so it can call back into this class.
            objAAXML = New DDSAAXML(Me, IsMultiSite, UserSocsArrList, UserServersArrList, SitesArrList)
            objIOXML = New DDSIOXML
            objActualModeXML = New DDSActualModeXML
            objIni = New DotNetTools.Ini

            ' User identity comes from the frmMain form instance at construction time, so that
            ' form must already be loaded. OutputAction later sends this stored id.
            UserID = CType(frmMain, frmMain).UserID
            UserName = CType(frmMain, frmMain).UserName


            ReceivedMsg = inReceivedMsg
            CmdIOXML = Nothing
            CmdAAXML = Nothing
            CmdActualModeXML = Nothing
            CmdGetResult = Nothing

            Me.isMultiSite = IsMultiSite
            Me.userServersArrList = UserServersArrList
            Me.SitesArrList = SitesArrList

        Catch ex As Exception

            ' If construction failed before objXMLModule was assigned, SendErrorToAm5 returns
            ' without sending anything, so early failures go unreported.
            ddsErrContext = (messageDDSErrContext + "") _
                & System.Reflection.MethodBase.GetCurrentMethod.Name

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

#End Region

#Region " Other"

    ''' <summary>
    ''' Sends the given command name with an empty body to the named server. The log line is written
    ''' only when the send reports success.
    ''' </summary>
    Public Sub TestSpreadConnectivity(ByVal WhatToSend As String, ByVal SpreadServerName As String, ByVal IsAsync As Boolean)
        'Test spread connectivity by sending 'TestConnectivity' request to frmActiveAlarms

        Try
            If Not objSpread.Spread_Send(WhatToSend, "", True, SpreadServerName, IsAsync) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending '" & WhatToSend & "' ...")

        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the acknowledge XML from the ids and names given, then sends it to the specified
    ''' server. The user id and name come from the parameters, not from the values stored at
    ''' construction.
    ''' </summary>
    Public Sub AcknowledgeAlarm(ByVal InputID As Int64, _
    ByVal InputName As String, _
    ByVal UserID As Int64, _
    ByVal UserName As String, _
    ByRef allMsgs As String, _
    ByVal SpreadServerName As String)

        'Send AcknowledgeAlarm request to frmActiveAlarms with the given parameters

        Try
            objXMLModule.InitXml()
            objXMLModule.AddAcknowledgeChilds(InputID, InputName, UserID, UserName)

            ' On a failed send the method returns silently, with no log entry and no error report.
            If Not objSpread.Spread_Send("AckAlarm", objXMLModule.XMLdoc.xml, True, SpreadServerName) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user AckAlarm ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same payload as AcknowledgeAlarm plus a ConfirmText child. The same shared document is used,
    ''' so the three calls that build it must stay together and in this order.
    ''' </summary>
    Public Sub ConfirmAlarm(ByVal InputID As Int64, _
      ByVal InputName As String, _
      ByVal UserID As Int64, _
      ByVal UserName As String, _
      ByVal ConfirmText As String, _
      ByRef allMsgs As String, _
      ByVal SpreadServerName As String)

        'Send ConfirmAlarm request to frmActiveAlarms with the given parameters
        Try
            objXMLModule.InitXml()
            objXMLModule.AddAcknowledgeChilds(InputID, InputName, UserID, UserName)
            objXMLModule.AddChild("ConfirmText", ConfirmText)

            If Not objSpread.Spread_Send("ConfirmAlarm", objXMLModule.XMLdoc.xml, True, SpreadServerName) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ConfirmAlarm ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' In single-site mode one ConfirmAllAlarm request is sent with the default routing. In
    ''' multi-site mode the same document goes to each distinct server derived from the user server
    ''' list.
    ''' </summary>
    Public Sub ConfirmAllAlarm(ByVal UserID As Int64, ByRef allReceivedMsgs As String)

        'Send ConfirmAllAlarm request to frmActiveAlarms with the given parameters
        Try
            objXMLModule.InitXml()
            objXMLModule.AddChild("UserID", UserID)

            ' The document is built once, before the branch, and is not rebuilt inside the loop.
            ' The loop body must not call anything that reinitialises objXMLModule, or later
            ' servers would receive a different body.
            If Not isMultiSite Then
                If Not objSpread.Spread_Send("ConfirmAllAlarm", objXMLModule.XMLdoc.xml, True) Then
                    Exit Sub
                End If
                CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ConfirmAllAlarm ...")
            Else
                ' Multi-site mode with no servers reports an error and sends nothing.
                If userServersArrList Is Nothing OrElse userServersArrList.Count = 0 Then
                    Me.SendErrorToAm5("0", "User servers list is empty!", ddsErrContext)
                    Exit Sub
                End If

                Dim signleEntrenceArrList As New ArrayList()
                Dim pureServerName As String
                Dim index As Integer

                'Send to every server once:
                'the site suffix is stripped from each server name
                'and servers already sent to are skipped
                For index = 0 To userServersArrList.Count - 1
                    ' Server i is paired with site i to strip its site part. If two entries reduce
                    ' to the same name, only the first of them produces a send.
                    pureServerName = DDSUtils.RemoveSiteSuffix(CStr(userServersArrList.Item(index)), SitesArrList.Item(index).ToString)
                    If Not signleEntrenceArrList.Contains(pureServerName) Then
                        ' A failed send is logged and the loop moves on to the next server, so one
                        ' unreachable server does not stop the others.
                        If Not objSpread.Spread_Send("ConfirmAllAlarm", objXMLModule.XMLdoc.xml, False, pureServerName) Then
                            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ConfirmAllAlarm to server failed! pureServerName = '" & pureServerName & "' and xml = '" & objXMLModule.XMLdoc.xml & "'")
                        Else
                            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ConfirmAllAlarm to server succeed! pureServerName = '" & pureServerName & "' and xml = '" & objXMLModule.XMLdoc.xml & "'")
                        End If
                        signleEntrenceArrList.Add(pureServerName)
                    End If
                Next
            End If
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sends an output command using the user id captured in the constructor. Duration defaults to
    ''' 0 when the caller gives none.
    ''' </summary>
    Public Sub OutputAction(ByVal OutputID As Int64, _
      ByVal Action As Int64, _
      ByRef allMsgs As String, _
      Optional ByVal Duration As Int32 = 0)

        'Send OutputAction request to frmActiveAlarms with the given parameters
        Try
            objXMLModule.InitXml()
            objXMLModule.AddChild("OutputID", OutputID)
            objXMLModule.AddChild("Action", Action)
            objXMLModule.AddChild("UserID", UserID)
            objXMLModule.AddChild("Duration", Duration)

            If Not objSpread.Spread_Send("OutputAction", objXMLModule.XMLdoc.xml, True) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user OutputAction ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects unsupported action codes with a message box. For example, Action = 6 is refused
    ''' here, while 1, 8 and 9 are sent under the CodeAction element.
    ''' </summary>
    Public Sub ActivateDeactiveInput(ByVal InputID As Int64, _
             ByVal Action As Int32, _
             ByRef allReceivedMsgs As String)

        'Send ActivateDeactiveInput request to frmActiveAlarms with the given parameters
        Try
            If Action <> InputActions.ReturnToNormalMode And _
               Action <> InputActions.Deactivation And _
               Action <> InputActions.Activation Then
                MessageBox.Show("Action = " & Action & " Not Supoorted!")
                Exit Sub
            End If

            objXMLModule.InitXml()
            objXMLModule.AddChild("InputID", InputID)
            objXMLModule.AddChild("CodeAction", Action)
            If Not objSpread.Spread_Send("ActivateDeactiveInput", objXMLModule.XMLdoc.xml, True) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ActivateDeactiveInput ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' The body is built as a literal XML string rather than through objXMLModule, so this call
    ''' leaves the shared document untouched.
    ''' </summary>
    Public Sub OpenScreen(ByVal Screen As String, ByVal RecordId As Int64)

        'Send OpenScreen request to frmActiveAlarms with the given parameters
        Try
            If Not objSpread.Spread_Send("OpenScreen", "<tt><Param1>" & _
                   Screen & "</Param1><onRecordID>" & RecordId & "</onRecordID></tt>") Then Exit Sub
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user OpenScreen ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the id together with this machine's name, using the default send options.
    ''' </summary>
    Public Sub PreviewVideo(ByVal ID As Int64)

        'Send PreviewVideo request to frmActiveAlarms with the given parameters
        Try
            If Not objSpread.Spread_Send("PreviewVideo", "<tt><Param1>" & CLng(ID) & _
               "</Param1> <Param2>" & System.Environment.MachineName & "</Param2></tt>") Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user " & _
                                                                    "PreviewVideo ...")

        Catch ex As Exception

            ' Unlike the other request methods, this one passes exceptions on to the caller
            ' instead of reporting them.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Body is a literal string carrying only the id, so the shared XML document is left untouched.
    ''' </summary>
    Public Sub ExecuteAction(ByVal ID As Int64)

        'Send ExecuteAction request to frmActiveAlarms with the given parameters
        Try
            If Not objSpread.Spread_Send("ExecuteAction", _
            "<tt><pID>" & CLng(ID) & "</pID></tt>", True) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ExecuteAction ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same shape as ExecuteAction, sent under a different command name.
    ''' </summary>
    Public Sub ExecuteProcess(ByVal ID As Int64)

        'Send ExecuteProcess request to frmActiveAlarms with the given parameters
        Try
            If Not objSpread.Spread_Send("ExecuteProcess", _
            "<tt><pID>" & CLng(ID) & "</pID></tt>", True) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ExecuteProcess ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the relay delay with NormalMode and AlwaysMode fixed at 0.
    ''' </summary>
    Public Sub ActivateRelay(ByVal OutputID As Int64, _
                             ByVal Delay As Int32)

        'Send ActivateRelay request to frmActiveAlarms with the given parameters
        Try
            objXMLModule.InitXml()
            objXMLModule.AddChild("OutputID", OutputID)
            objXMLModule.AddChild("Delay", Delay)
            objXMLModule.AddChild("NormalMode", 0)
            objXMLModule.AddChild("AlwaysMode", 0)

            If Not objSpread.Spread_Send("ActivateRelay", objXMLModule.XMLdoc.xml, True) Then
                Exit Sub
            End If
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Sending user ActivateRelay ...")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Waits for the reply registered under mySyncID. It polls SyncCol every 10 ms and calls
    ''' DoEvents so that incoming messages can be handled meanwhile; the reply can only appear if
    ''' perform runs during those DoEvents calls. Returns the reply, "" on timeout, or Nothing if an
    ''' exception occurs.
    ''' </summary>
    Public Function SyncGiveResult(ByVal mySyncID As Int64, _
                    Optional ByVal BigTimeout As Boolean = False) As String

        Dim myAnswer As String
        Try
            myAnswer = ""

            ' Timeout base. DateDiff with "s" counts whole-second boundaries crossed, and the loop
            ' ends once that count exceeds 5, or 45 when BigTimeout is set. The normal wait is
            ' therefore between about 5 and 6 seconds.
            Dim dtDebut As Date = Now
            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Do
                Application.DoEvents()
                System.Threading.Thread.Sleep(10)
                ' A missing key throws here and the outer catch returns Nothing. This happens, for
                ' example, when AddMsgToCollection removed the placeholder for an empty answer and
                ' did not add anything back.
                myAnswer = SyncCol(CStr(mySyncID)).ToString
            Loop Until (myAnswer <> "@@") Or (Math.Abs(DateDiff("s", dtDebut, Now)) > CLng(IIf(BigTimeout, 45, 5)))

            ' The entry is removed whether or not an answer arrived, so a reply that comes after
            ' the timeout finds no key in AddMsgToCollection.
            Try
                SyncCol.Remove(CStr(mySyncID))
            Catch ex As Exception

                Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), _
                                  "Fatal Error:remove from collection fails! " & _
                                  ex.Message, ddsErrContext)
            End Try

            ' If the placeholder is still present, the request timed out; the result is "" and
            ' SendAndReceiveRequest treats that as failure.
            If myAnswer = "@@" Then myAnswer = ""
            SyncGiveResult = myAnswer
        Catch ex As Exception
            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            SyncGiveResult = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts a request/response exchange. It increments the counter, registers "@@" under the new
    ''' key, and resets the shared document so that it holds only the sync id and the reply address
    ''' built from this machine's name. The caller must send objXMLModule.XMLdoc.xml straight
    ''' afterwards, before anything else reinitialises it.
    ''' </summary>
    Public Function getSyncID() As Int64

        Try
            SyncID += 1
            ' Collection.Add throws on a duplicate key. The counter only grows, so each key is new
            ' unless the same id was left behind by an earlier call.
            SyncCol.Add("@@", CStr(SyncID))
            objXMLModule.InitXml()
            objXMLModule.AddChild(SYNC_ID, SyncID)
            objXMLModule.AddAnswerID("aa_" & System.Environment.MachineName)
            ' If anything above throws, the function returns the default 0. AddMsgToCollection
            ' ignores id 0.
            getSyncID = SyncID
        Catch ex As Exception
            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Drains all pending messages and keeps only the refresh, sync-result, Bye and
    ''' DoSyncFromExternal kinds. Each kept message becomes an ArrayList of function name, payload
    ''' and log text. Returns False if messaging is not initialised, if a read comes back empty, or
    ''' if deserialisation fails; in the last two cases the entries collected so far stay in the out
    ''' list.
    ''' </summary>
    Public Function CollectSpreadReceivedMsgs(ByRef outReceivedMsgsCollection As SortedList) As Boolean
        'This function will checks if spread data receive exists then get these data an insert one by one 
        'into SortedList parameter called 'outReceivedMsgsCollection where
        'the message key = function name (+ "##" + message counter in multi-site mode) and the value = message itself
        Try
            Dim SpreadArrList As ArrayList
            Dim myReceivedMsg As String
            Dim myFunctionName As String
            Dim mySupposedReceveidMsg As String
            Dim myServerName As String
            Dim LogString As String
            Dim nbCmd As Integer
            ddsErrContext = (messageDDSErrContext & _
                             System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' The out list is created only after this check, so on this False return the caller's
            ' variable is left unchanged.
            If Not objSpread.SpreadInit Then Return False
            outReceivedMsgsCollection = New SortedList
            nbCmd = 0
            ' SP_poll returns the count of pending messages, so the loop ends as soon as the queue
            ' is empty.
            While DDSSpread.SP_poll(objSpread.mbox) > 0 '0 => NO messages, < 0 => error, > 0 => messages pending.
                myReceivedMsg = objSpread.p_receive 'get spread data
                If myReceivedMsg = "" Then Return False
                ' Messages that match none of these substrings have already been taken off the
                ' queue by p_receive and are dropped.
                If myReceivedMsg.Contains(REFRESH_AA_XML) OrElse _
                   myReceivedMsg.Contains(REFRESH_IO_XML) OrElse _
                   myReceivedMsg.Contains(REFRESH_ACTUAL_MODE_XML) OrElse _
                   myReceivedMsg.Contains("syncGetResult") OrElse myReceivedMsg.Contains("Bye") OrElse _
                   myReceivedMsg.Contains("DoSyncFromExternal") Then

                    LogString = vbCrLf & "<Received>:" & myReceivedMsg

                    mySupposedReceveidMsg = ""
                    myFunctionName = ""
                    'Deserialize spread messages
                    If objXMLModule.SpreadMessageDeserialization(myReceivedMsg, myFunctionName, mySupposedReceveidMsg) Then
                        SpreadArrList = New ArrayList
                        SpreadArrList.Add(myFunctionName)
                        SpreadArrList.Add(mySupposedReceveidMsg)
                        SpreadArrList.Add(LogString)

                        If myReceivedMsg.Contains(REFRESH_AA_XML) Then
                            CType(frmMain, frmMain).objLogFile.WriteDashLineToTextFile()
                            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & _
                                                                                   "Received Msg in " & _
                                                                                   "CollectSpreadReceivedMsgs():")
                            CType(frmMain, frmMain).objLogFile.WriteDashLineToTextFile()
                        End If

                        ' A Bye message counts as proof that the connection is alive: the lost
                        ' flag is cleared and the last test time is reset.
                        If myReceivedMsg.Contains("Bye") Then
                            frmMain.LostConnection = False
                            frmMain.LastTimeConnectivityTested = Now
                            frmMain.LastTimeConnectivitySignalSent = Nothing
                            CType(frmMain, frmMain).objLogFile.WriteDashLineToTextFile()
                            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & _
                                                                                   ":Received ******* Bye *******" & _
                                                                                   " Msg")
                            CType(frmMain, frmMain).objLogFile.WriteDashLineToTextFile()
                        End If
                        ' In single-site mode each function name keeps only its latest message;
                        ' for example, two Refresh_aaXML messages leave one entry holding the
                        ' second payload. Multi-site mode and actual-mode refreshes keep every
                        ' message under name##n instead.
                        If Not (isMultiSite Or myFunctionName.StartsWith(REFRESH_ACTUAL_MODE_XML)) Then
                            If outReceivedMsgsCollection.ContainsKey(myFunctionName) Then
                                outReceivedMsgsCollection.Remove(myFunctionName) 'to replace ConnectionCheck by its last occurrence in the SortedList
                            End If
                            outReceivedMsgsCollection.Add(myFunctionName, SpreadArrList)
                            If myReceivedMsg.Contains(REFRESH_AA_XML) Then
                                CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(myFunctionName)
                            End If
                        Else
                            ' The counter runs across all message kinds in this call. SortedList
                            ' orders the keys as strings, so "Refresh_aaXML##10" sorts before
                            ' "Refresh_aaXML##2".
                            nbCmd += 1
                            outReceivedMsgsCollection.Add(myFunctionName & "##" & nbCmd, SpreadArrList)
                            If myReceivedMsg.Contains(REFRESH_AA_XML) Then
                                CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(myFunctionName & "##" & nbCmd)
                            End If
                        End If

                        If myReceivedMsg.Contains(REFRESH_AA_XML) Then
                            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(LogString)
                            CType(frmMain, frmMain).objLogFile.WriteDashLineToTextFile()
                        End If
                    Else
                        Me.SendErrorToAm5("0", "SpreadMessageDeserialization faild! msg = " & _
                                          myReceivedMsg & " and cmd = " & myFunctionName, ddsErrContext)
                        ' The loop stops at the first message that cannot be deserialised; any
                        ' later messages stay in the queue for the next call.
                        Return False
                    End If
                End If
            End While
            Return True
        Catch ex As Exception
            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads sXML into the shared document, stores any sync reply it carries into SyncCol, and then
    ''' dispatches on Cmd to the matching refresh handler, recording the command name. When no sync
    ''' reply can be extracted, nothing is dispatched.
    ''' </summary>
    Public Sub perform(ByVal Cmd As String, ByVal sXML As String, ByRef outNbRed As Integer, _
                              ByRef outNbGreen As Integer)

        'This function determines the method of the calling message.
        'Then it calls the proper method that is suppose to do the serialization to the XML
        Try
            ' Every later step reads from this loaded document, so it has to be loaded first.
            objXMLModule.LoadXML(sXML) 'Adding to the xml DOM document

            ' This runs for every command, not only syncGetResult, so a refresh message that
            ' carries a sync id also fills the waiting entry.
            If Not SyncGetResultAndAddToCollection() Then Exit Sub
            'determine the calling message whether it's a Set, Get, or SyncGetAnswer Function
            Select Case Cmd
                Case DDSComOper.REFRESH_AA_XML
                    objAAXML.Refresh_aaXML(sXML, APP_USER_SOC, outNbRed, outNbGreen)
                    CmdAAXML = Cmd
                Case DDSComOper.REFRESH_IO_XML
                    objIOXML.Refresh_ioXML(sXML)
                    CmdIOXML = Cmd
                Case DDSComOper.REFRESH_ACTUAL_MODE_XML
                    objActualModeXML.Refresh_ActualModeXML(sXML)
                    CmdActualModeXML = Cmd
                ' This case runs the extraction a second time on the same loaded document and
                ' records the command only if that succeeds too.
                Case "syncGetResult"
                    If Not SyncGetResultAndAddToCollection() Then Exit Sub
                    CmdGetResult = Cmd
                Case Else

            End Select
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the AA XML synchronously from the given server and passes it to objAAXML. The result
    ''' is False on timeout, on an empty reply or on error; otherwise it is whatever
    ''' objAAXML.SetAAXML returns.
    ''' </summary>
    Public Function SetAAXML(ByRef outNbRed As Integer, ByRef outNbGreen As Integer, ByVal SpreadServerName As String) As Boolean

        'This function triggers the Serialization of the AA XML document.

        Dim myMsg As String
        Try
            myMsg = ""
            If Not SendAndReceiveRequest("Get_aaXML", myMsg, SpreadServerName) Then Return False
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":SendRequest Get_aaXML ...")
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Received aaXML ..." & vbCrLf & myMsg)

            Return objAAXML.SetAAXML(myMsg, APP_USER_SOC, outNbRed, outNbGreen)
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same request/wait pattern for the IO document. It returns True once a reply arrived,
    ''' whatever SetIOXML does with it.
    ''' </summary>
    Public Function SetIOXML(ByVal SpreadServerName As String) As Boolean

        'This function triggers the Serialization of the IO XML document.
        Dim myMsg As String
        Try
            myMsg = ""
            If Not SendAndReceiveRequest("Get_ioXML", myMsg, SpreadServerName) Then Return False
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":SendRequest Get_ioXML ...")
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Received ioXML ..." & vbCrLf & myMsg)
            objIOXML.SetIOXML(myMsg)
            Return True
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same request/wait pattern for the actual-mode document, using the 5-second wait.
    ''' </summary>
    Public Function SetActualModeXML(ByVal SpreadServerName As String) As Boolean

        'This function triggers the Serialization of the ActualMode XML document.
        Dim myMsg As String
        Try
            myMsg = ""
            If Not SendAndReceiveRequest("Get_ActualMode_XML", myMsg, SpreadServerName) Then Return False
            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & _
                                                                   ":SendRequest Get_ActualMode_XML ...")


            CType(frmMain, frmMain).objLogFile.WriteLineToTextFile(Now.ToString & ":Received amXML ..." & vbCrLf & myMsg)
            objActualModeXML.SetActualModeXML(myMsg)
            Return True
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext & _
                             System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends an error record to the default destination by reusing the shared document. Because it
    ''' calls InitXml, any partly built request in objXMLModule is lost when this is called.
    ''' </summary>
    Public Sub SendErrorToAm5(ByVal ErrNum As String, _
                        ByVal ErrDescription As String, _
                        ByVal DDSContext As String)
        'sending the error to Am5 via ActiveAlarms app
        Try
            ' Guards against being called from a constructor that failed before the helpers
            ' existed.
            If objXMLModule Is Nothing Then Exit Sub
            objXMLModule.InitXml()
            objXMLModule.AddChild("ErrNum", ErrNum)
            objXMLModule.AddChild("ErrDescription", ErrDescription)
            objXMLModule.AddChild("DDSContext", DDSContext)

            ' The send result is ignored; a failed error report is not retried.
            objSpread.Spread_Send("AddError", objXMLModule.XMLdoc.xml, True)
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            ' Failures here go to the debugger output, not back through this method, to avoid a
            ' loop of error reports.
            OutputDebugString(ddsErrContext & " " & Marshal.GetHRForException(ex).ToString() & " Fatal Error:" & ex.Message)
        End Try
    End Sub

#End Region

#Region " Private Members "

    ''' <summary>
    ''' Sends request with the document prepared by getSyncID and blocks in SyncGiveResult for the
    ''' reply. The Boolean returned by the send is not checked, so a failed send appears as an empty
    ''' result after the timeout. On success msg is unwrapped in place by ExtractMsg.
    ''' </summary>
    Private Function SendAndReceiveRequest(ByVal request As String, ByRef msg As String, ByVal SpreadServerName As String) As Boolean
        'Generic sub that sends a spread request and waits for the 
        'received synchronous msg and gets the result
        Dim mySyncID As Int64

        Try
            ' Must come right before the send, because getSyncID builds the document that is sent
            ' next.
            mySyncID = getSyncID()
            objSpread.Spread_Send(request, objXMLModule.XMLdoc.xml, True, SpreadServerName)
            msg = SyncGiveResult(mySyncID)

            ' Covers both the timeout case ("") and the error case (Nothing).
            If msg Is Nothing OrElse msg.Length = 0 Then
                Return False
            End If

            ExtractMsg(msg)
            Return True
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes the first 8 and the last 9 characters, then turns &amp;lt; and &amp;gt; back into
    ''' angle brackets. For a 30-character reply, Mid keeps characters 9 through 21 (13 characters).
    ''' A reply shorter than 17 characters makes the length negative, so Mid throws and msg is left
    ''' unchanged.
    ''' </summary>
    Private Sub ExtractMsg(ByRef msg As String)
        Try
            'removes <tt> and </tt> of the message
            msg = Mid(msg, 9, Len(msg) - 17)
            'replace encoded special entities by original signs
            msg = Replace(msg, "&lt;", "<")
            msg = Replace(msg, "&gt;", ">")
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the placeholder for mySyncID with the answer. Id 0 is ignored. An empty answer
    ''' removes the entry without adding anything back, so the waiting SyncGiveResult then fails its
    ''' lookup and returns Nothing.
    ''' </summary>
    Private Sub AddMsgToCollection(ByVal mySyncID As Int32, ByVal Answer As String)
        Try
            If mySyncID = 0 Then
                Exit Sub
            End If
            ' Throws when SyncGiveResult has already timed out and removed the key. The catch
            ' reports that as a late reply and the answer is discarded.
            SyncCol.Remove(CStr(mySyncID))
            If Answer <> "" Then
                SyncCol.Add(Answer, CStr(mySyncID))
            End If
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), _
                              "Fatal Error:msg received after timeout! " & _
                              ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Asks objXMLModule for a sync id and reply in the loaded document and stores them. It returns
    ''' False when none are found and also when an exception occurs, since the catch does not set a
    ''' return value.
    ''' </summary>
    Private Function SyncGetResultAndAddToCollection() As Boolean
        Dim SyncID As Int64
        Dim myMsg As String = ""
        Try
            If objXMLModule.syncGetResult(SyncID, myMsg) Then
                ' The id is narrowed to Int32, so an id above Int32.MaxValue throws
                ' OverflowException here and the function returns False.
                AddMsgToCollection(CInt(SyncID), myMsg)
            Else
                Return False
            End If
            Return True
        Catch ex As Exception

            ddsErrContext = (messageDDSErrContext _
                & System.Reflection.MethodBase.GetCurrentMethod.Name)

            Me.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

#End Region

End Class
