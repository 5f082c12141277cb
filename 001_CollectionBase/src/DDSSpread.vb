' Wraps the Spread messaging library (libtspd.dll) so the GUI can send commands and receive
' updates. The constructor stores its settings and calls JoinMailboxes, which connects to the
' daemon named in the ini settings and joins fixed groups plus one "io_" group per managed id.
' Spread_Send wraps a command in a <perform> envelope and multicasts it through myHttpSend; if the
' multicast fails, that method reconnects and sends once more. p_receive reads one message, and
' fragments starting with "@@" are collected in RecvBuf by AddToCollection until the last part
' arrives. The mbox handle, the shared return code r and the SpreadInit flag link these calls, and
' DesInit ends the session.
Imports System.Collections.ArrayList
Imports System.Text
Imports System.Collections
Imports System.Runtime.InteropServices
Imports System.Threading

Imports System.Reflection

Public Class DDSSpread
    ''' <summary>
    ''' Appended to the machine name to form the private name given to SP_connect. For example, a
    ''' machine "PC7" connects as "PC7_" followed by this value.
    ''' </summary>
    Const MY_ID As String = "DANA_VB_DOTNET"
    Const LOCAL_HOST As String = "localhost"
    ''' <summary>
    ''' First group joined after connecting; DesInit leaves only this group before disconnecting.
    ''' </summary>
    Const MY_JOIN_GROUP As String = "gui"
    ''' <summary>
    ''' Joined with a numeric id to name per-id groups, for example 12 gives "io_12".
    ''' </summary>
    Const IO_PREFIX As String = "io_"
    ''' <summary>
    ''' Joined with the machine name, for example "PC7" gives "aa_PC7".
    ''' </summary>
    Const AA_PREFIX As String = "aa_"
    Const LANDEVEL_GROUP As String = "landevel"
    ''' <summary>
    ''' Placed before "@" in the daemon address, so the host "host1" gives "4803@host1".
    ''' </summary>
    Const DEFAULT_SPREAD_PORT As Integer = 4803
    Const MAX_PRIVATE_NAME As Integer = 10
    ''' <summary>
    ''' p_receive allocates MAX_MESSAGE_LENGTH + 1 bytes, because VB array bounds are inclusive, and
    ''' tells SP_receive that the maximum is this value.
    ''' </summary>
    Const MAX_MESSAGE_LENGTH As Integer = 140000
    Const MAX_GROUP_NAME As Integer = 32
    Const SP_MAJOR_VERSION As Byte = 3
    Const SP_MINOR_VERSION As Byte = 16
    Const SP_PATCH_VERSION As Byte = 0
    ''' <summary>
    ''' SP_connect success code; any other value makes JoinMailboxes retry once.
    ''' </summary>
    Const ACCEPT_SESSION As Integer = &H1

    Const MAX_AUTH_NAME As Integer = 30   ' maximum length of authentication scheme name
    Const MAX_AUTH_METHODS As Integer = 3 ' maximum number of authentication methods

    ''' <summary>
    ''' Passed as service_type to SP_receive.
    ''' </summary>
    Const MyServiceType As Long = &H100000

    ''' <summary>
    ''' Connect error codes, mapped to report texts by ValidateSpreadReturnValue. myHttpSend also
    ''' uses CONNECTION_CLOSED to decide whether to call SP_disconnect before rejoining.
    ''' </summary>
    Const ILLEGAL_SPREAD As Integer = -1
    Const COULD_NOT_CONNECT As Integer = -2
    Const REJECT_QUOTA As Integer = -3
    Const REJECT_NO_NAME As Integer = -4
    Const REJECT_ILLEGAL_NAME As Integer = -5
    Const REJECT_NOT_UNIQUE As Integer = -6
    Const REJECT_VERSION As Integer = -7
    Const CONNECTION_CLOSED As Integer = -8
    Const REJECT_AUTH As Integer = -9


    ' These constants can be returned by SP_join() or SP_leave()
    Const ILLEGAL_SESSION As Integer = -11
    Const ILLEGAL_SERVICE As Integer = -12
    Const ILLEGAL_MESSAGE As Integer = -13
    Const ILLEGAL_GROUP As Integer = -14


    ' This constants can be returned by SP_receive() or SP_multicast()
    Const BUFFER_TOO_SHORT As Integer = -15
    Const GROUPS_TOO_SHORT As Integer = -16
    Const MESSAGE_TOO_LONG As Integer = -17

    ''' <summary>
    ''' The four constructor arguments are kept so that myHttpSend can rerun JoinMailboxes with the
    ''' same input after a failed multicast.
    ''' </summary>
    Dim m_userServersArrList As ArrayList
    Dim m_socsManagedByArrList As ArrayList
    Dim m_sitesArrList As ArrayList
    Dim m_isMultiSite As Boolean
    Dim objTranslation As DDSTranslation

    ''' <summary>
    ''' Shared report context, overwritten with the prefix plus the method name by most methods.
    ''' TryAgainSPJoinIfFailed and GetMulticastGroupDestination do not set it, so they report with
    ''' the context left by the previous caller.
    ''' </summary>
    Dim ddsErrContext As String
    ''' <summary>
    ''' Fixed prefix of assembly name, version and class name, built once in the constructor.
    ''' </summary>
    Dim messageDDSErrContext As String
    Dim objComOper As DDSComOper
    Dim objOptions As DDSOptions
    Dim m_lTimerID As Long
    Dim isLocalhost As Boolean
    ''' <summary>
    ''' Last Spread return code, shared by all methods. p_receive stores the received byte count
    ''' here and AddToCollection reads it as the message length, so no other Spread call may run
    ''' between those two.
    ''' </summary>
    Dim r As Integer


    ''' <summary>
    ''' mbox is ByRef, so SP_connect writes the new session handle into the field that every later
    ''' Spread call uses.
    ''' </summary>
    Public Declare Function SP_connect Lib "libtspd.dll" (ByVal spread_name As String, ByVal private_name As String, ByVal Priority As Integer, ByVal group_membership As Integer, ByRef mbox As Integer, ByRef private_group As Byte) As Integer

    Public Declare Function SP_poll Lib "libtspd.dll" (ByVal mbox As Integer) As Integer

    Public Declare Function SP_receive Lib "libtspd.dll" (ByVal mbox As Integer, ByRef service_type As Integer, ByRef sender As Byte, ByVal max_groups As Integer, ByRef num_groups As Integer, ByRef Groups As Byte, ByRef mess_type As Short, ByRef endian_mismatch As Integer, ByVal max_mess_len As Integer, ByRef mess As Byte) As Integer

    Public Declare Function SP_multicast Lib "libtspd.dll" (ByVal mbox As Integer, ByVal service_type As Integer, ByVal Group As String, ByVal mess_type As Short, ByVal mess_len As Integer, ByVal mess As String) As Integer

    Public Declare Function SP_join Lib "libtspd.dll" (ByVal mbox As Integer, ByVal Group As String) As Integer


    Public Declare Function SP_disconnect Lib "libtspd.dll" (ByVal mbox As Integer) As Integer

    Public Declare Function SP_leave Lib "libtspd.dll" (ByVal mbox As Integer, ByVal Group As String) As Integer


    ''' <summary>
    ''' nSize goes in as the buffer size and comes back as the length of the name.
    ''' </summary>
    Public Declare Function GetComputerNameA Lib "Kernel32" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Declare Sub OutputDebugString Lib "Kernel32" Alias "OutputDebugStringA" (ByVal lpBuffer As String)


    ''' <summary>
    ''' Read only by inSubnetCol.
    ''' </summary>
    Dim ColSubnet As New Collection
    Public mbox As Integer

    ''' <summary>
    ''' Initialize gives txt the indexes 0 to MAX_GROUP_NAME, that is 33 entries.
    ''' </summary>
    Structure sbuf
        'Stores the multicast buffer.
        <VBFixedArray(MAX_GROUP_NAME)>
        Public txt() As String

        Public Sub Initialize()
            ReDim txt(MAX_GROUP_NAME)
        End Sub
    End Structure

    ''' <summary>
    ''' Holds unfinished fragmented messages, keyed by the split key from the "@@" header. Each
    ''' value is the payload text gathered so far.
    ''' </summary>
    Dim RecvBuf As New Collection
    ''' <summary>
    ''' When True, JoinMailboxes returns at once without connecting.
    ''' </summary>
    Dim duringDesinit As Boolean
    Dim myComputerName As String
    Dim App_id As String

    ''' <summary>
    ''' Set True at the end of the constructor. JoinMailboxes handles its own errors, so True does
    ''' not prove that a connection exists. myHttpSend and DesInit refuse to work while it is False.
    ''' </summary>
    Public SpreadInit As Boolean
    Public objIni As DotNetTools.Ini

    ''' <summary>
    ''' objIni must be created before JoinMailboxes, because that method reads the daemon address
    ''' from it. objComOper comes from frmMain and is used for all error reports. If any step
    ''' throws, a message box is shown and SpreadInit stays False.
    ''' </summary>
    Public Sub New(ByVal UserServersArrList As ArrayList, ByVal SocsManagedByArrList As ArrayList, ByVal SitesArrList As ArrayList, ByVal IsMultiSite As Boolean)
        Dim ex As Exception

        Try
            objTranslation = New DDSTranslation
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper
            m_userServersArrList = UserServersArrList
            m_socsManagedByArrList = SocsManagedByArrList
            m_sitesArrList = SitesArrList
            m_isMultiSite = IsMultiSite
            objOptions = New DDSOptions

            objIni = New DotNetTools.Ini
            JoinMailboxes(SocsManagedByArrList, SitesArrList, IsMultiSite)

            SpreadInit = True
        Catch ex
            MessageBox.Show(objTranslation.SPREAD_FAILURE_MSG)
        End Try
    End Sub

    ''' <summary>
    ''' Left-pads the value with "0" until it reaches Length characters, and a Length of 0 means 2.
    ''' Zero(7) gives "07" and Zero("5", 4) gives "0005", while "123" is returned unchanged. A
    ''' Nothing input fails on ToString inside the loop and is reported, and the function then
    ''' returns Nothing.
    ''' </summary>
    Public Function Zero(ByVal s As Object, Optional ByVal Length As Integer = 0) As String
        Dim ret
        Try
            If Length = 0 Then Length = 2
            ret = s
            Do While Len(ret) < Length
                ret = "0" & ret.ToString
            Loop
            Return IIf(ret Is Nothing, Nothing, ret.ToString).ToString
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Receives one message on mbox and returns its text. Fragmented messages return "" until their
    ''' last part arrives, and then return the joined text. Any exception is reported and "" is
    ''' returned.
    ''' </summary>
    Public Function p_receive() As String
        Dim endian_mismatch As Long ' indicates whether the message had to be converted
        Dim arrByte(MAX_MESSAGE_LENGTH) As Byte ' buffer for the incoming message
        Dim mess_type As Integer ' the message type of the incoming message
        Dim num_groups As Long ' number of groups the message was sent to

        ' Group buffers for incoming messages
        Dim groups(2 * MAX_GROUP_NAME) As Byte, sender(MAX_GROUP_NAME) As Byte ' groups holds the 2 names passed as max_groups
        Dim retStr As String = ""

        Dim msgStrToReturn As String
        Try
            ' SP_receive returns the message length in bytes into r. The groups buffer is sized
            ' for the two group names allowed by max_groups.
            r = SP_receive(mbox, MyServiceType,
                        sender(0),
                        2,
                        CInt(num_groups),
                        groups(0), CShort(mess_type),
                        CInt(endian_mismatch),
                        MAX_MESSAGE_LENGTH,
                        arrByte(0))

            'If you get warning BC42016 [64-bit] then Change compiler setting to 32-bit versus 64 - bit. (Project/Properties/compile)
            msgStrToReturn = ""
            ' Turns the received bytes into text, stopping at the first zero byte.
            Byte2Str(arrByte, msgStrToReturn)

            ' A leading "@@" marks a fragment, which is handed to AddToCollection. Other text is
            ' cut to the r bytes actually received. Text shorter than two characters makes
            ' Substring throw, so the method reports the error and returns "".
            If msgStrToReturn.Substring(0, 2) = "@@" Then
                retStr = AddToCollection(msgStrToReturn)
            Else
                retStr = msgStrToReturn.Substring(0, r)
            End If
        Catch ex As Exception
            If Not objComOper Is Nothing Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' Connects to the daemon and joins the groups in a fixed order: gui, landevel,
    ''' aa_&lt;machine&gt;, then the io_ groups. Every join gets one retry. Only a failed connect
    ''' stops the sequence; join failures are reported and the sequence continues.
    ''' </summary>
    Private Sub JoinMailboxes(ByVal SocsManagedByArrList As ArrayList, ByVal SitesArrList As ArrayList, ByVal IsMultiSite As Boolean)
        Dim mySocID As Integer
        Dim al As ArrayList
        Dim db As DDSDB
        Dim private_group(34) As Byte
        Dim mySBuf As sbuf, spJoinGroup As String
        Dim i As Integer
        Dim strSeq, spreadDeamonIP, MachineName As String

        ' The structure is set up here but is not read again in this method.
        mySBuf = New sbuf

        Try
            If duringDesinit Then
                Exit Sub
            End If

            mySBuf.Initialize()

            spreadDeamonIP = objIni.SpreadDeamon
            ' Takes the text after the first "@" as the host, so "4803@host1" gives "host1". A
            ' value without "@" gives IndexOf -1, and the whole value is used.
            strSeq = spreadDeamonIP.Substring(spreadDeamonIP.IndexOf("@") + 1)
            MachineName = System.Environment.MachineName & "_" & MY_ID
            r = SP_connect(CStr(DEFAULT_SPREAD_PORT) & "@" & strSeq, MachineName, 0, 0, mbox, private_group(0))

            ' For multi-group messaging one should *always* check the returned integer
            If Not r = ACCEPT_SESSION Then
                System.Threading.Thread.Sleep(5)   'This is the first call to the Spread deamon. We gonna try again. 
                r = SP_connect(CStr(DEFAULT_SPREAD_PORT) & "@" & strSeq, MachineName, 0, 0, mbox, private_group(0))
            End If

            ' After the retry, a connect result other than ACCEPT_SESSION is reported, and no
            ' group is joined.
            If Not ValidateSpreadReturnValue(r, "SP_connect") Then  'The dameon may be not activated.
                Exit Sub
            End If

            spJoinGroup = MY_JOIN_GROUP 'Group that keeps the GUI clients updated.
            r = SP_join(mbox, spJoinGroup)

            TryAgainSPJoinIfFailed(r, spJoinGroup) 'One more try.

            ValidateSpreadReturnValue(r, "SP_join")

            spJoinGroup = LANDEVEL_GROUP
            r = SP_join(mbox, spJoinGroup)

            TryAgainSPJoinIfFailed(r, spJoinGroup) 'One more try.
            ValidateSpreadReturnValue(r, "SP_join")

            spJoinGroup = AA_PREFIX & System.Environment.MachineName
            r = SP_join(mbox, spJoinGroup)

            TryAgainSPJoinIfFailed(r, spJoinGroup) 'One more try.
            ValidateSpreadReturnValue(r, "SP_join")

            ' al records the ids already joined, so each io_ group is joined once. For example,
            ' "12_North", "12_South" and "7_East" join only io_12 and io_7.
            al = New ArrayList
            If IsMultiSite Then
                For i = 0 To SocsManagedByArrList.Count - 1
                    ' Entries look like "<id>_<site>", so the text before the first "_" is the id.
                    ' Example: "12_North" gives 12 and the group "io_12". A non-numeric id throws,
                    ' and the remaining groups are not joined.
                    mySocID = CInt(SocsManagedByArrList.Item(i).ToString.Split("_"c)(0))
                    If Not al.Contains(mySocID) Then
                        spJoinGroup = IO_PREFIX & mySocID.ToString
                        r = SP_join(mbox, spJoinGroup)

                        TryAgainSPJoinIfFailed(r, spJoinGroup) 'One more try.
                        al.Add(mySocID)
                    End If
                Next
            Else
                ' In single-site mode, the id comes from the database, and an id of 0 or less
                ' joins no io_ group.
                db = New DDSDB
                mySocID = db.GetPCServerManagedByID
                If mySocID > 0 Then
                    spJoinGroup = IO_PREFIX & mySocID.ToString
                    r = SP_join(mbox, spJoinGroup)

                    TryAgainSPJoinIfFailed(r, spJoinGroup) 'One more try.
                End If
            End If

            'The ValidateSpreadReturnValue routine will check the last r value returned.
            ValidateSpreadReturnValue(r, "SP_join")
        Catch Ex As Exception
            ' Any exception ends the join sequence at that point and shows a message box. The
            ' session opened by SP_connect stays open.
            MessageBox.Show("Fails in JoinMailboxes")
        End Try
    End Sub


    ''' <summary>
    ''' SpreadInit is cleared first, so myHttpSend refuses sends from then on, and a second call
    ''' returns at once. Only the gui group is left explicitly before SP_disconnect ends the
    ''' session. Errors are reported through objComOper.
    ''' </summary>
    Public Sub DesInit()
        Dim ex As Exception
        Dim spJoinGroup As String

        Try
            If Not SpreadInit Then
                Exit Sub
            End If
            SpreadInit = False 'Do it ASAP

            spJoinGroup = MY_JOIN_GROUP
            r = SP_leave(mbox, spJoinGroup)
            r = SP_disconnect(mbox)
        Catch ex
            If Not objComOper Is Nothing Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    'The procedure is called in order to get the computer name in use.
    Public Function GetComputerName() As String
        Dim strBuff As String
        Dim lngLen As Integer

        Try
            'Ask the computer for its name only if it is not known yet.
            If (myComputerName Is Nothing) OrElse (myComputerName = "") Then

                ' GetComputerNameA replaces lngLen with the name length, so Left drops the zero
                ' padding. For example, "PC7" sets lngLen to 3.
                lngLen = 255
                strBuff = New String(Chr(0), lngLen)
                If GetComputerNameA(strBuff, lngLen) <> 0 Then
                    myComputerName = Left(strBuff, lngLen)
                End If
            End If
        Catch ex As Exception
            If Not objComOper Is Nothing Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

        Return myComputerName
    End Function


    ''' <summary>
    ''' Picks the destination group: a given SpreadServerName wins; otherwise the ini group is used
    ''' when IsGroupOP1 is True, or this machine's name when it is False. Returns True when
    ''' myHttpSend returns the envelope. An exception shows a message box and returns the Boolean
    ''' default, False.
    ''' </summary>
    Public Function Spread_Send(ByVal myCmd As String, ByVal myParam As String, Optional ByVal IsGroupOP1 As Boolean = True, Optional ByVal SpreadServerName As String = Nothing, Optional ByVal async As Boolean = False) As Boolean
        Try
            If SpreadServerName Is Nothing Then
                If IsGroupOP1 Then
                    SpreadServerName = objIni.SpreadServerName
                Else
                    SpreadServerName = System.Environment.MachineName
                End If
            End If

            Return Not myHttpSend("", "", "", myCmd, myParam, SpreadServerName, async, 0) Is Nothing

        Catch ex As Exception
            MessageBox.Show("Fails in Spread_Send")
        End Try
    End Function

    ''' <summary>
    ''' r is ByRef, so the caller's r holds the retry result, which the caller then validates.
    ''' </summary>
    Private Sub TryAgainSPJoinIfFailed(ByRef r As Integer, ByVal spJoinGroup As String)
        Dim ex As Exception

        Try
            If r < 0 Then
                System.Threading.Thread.Sleep(5)   'This is the first call to the Spread deamon. We gonna try again. 
                r = SP_join(mbox, spJoinGroup)
            End If
        Catch ex
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Builds the &lt;perform&gt; envelope and multicasts it to SpreadServerName. Returns the
    ''' envelope on success, or Nothing on refusal, failure or exception. If the first multicast
    ''' fails, it disconnects unless the connection is already closed, reruns JoinMailboxes to get a
    ''' new mbox, and sends once more. A successful resend asks frmMain to reload its XML data.
    ''' </summary>
    Private Function myHttpSend(ByVal myIP As String, ByVal myport As String, ByVal myType As String, ByVal myCmd As String, ByVal myParam As String, ByVal SpreadServerName As String, Optional ByVal async As Boolean = False, Optional ByVal PauseBetweenSends As Integer = 0) As String
        Dim uMsgLen As Long
        Dim ex As Exception
        Dim ss As String
        Dim myRet As Long
        Dim ret2 As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Sends are refused before a successful constructor or after DesInit, and also when
            ' the destination is empty.
            If Not SpreadInit OrElse (SpreadServerName = "") Then
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5("0", "Spread not initialized or the group destination is empty!", ddsErrContext)
                End If
                Return Nothing
            End If

            ' An empty parameter becomes "Ah", so myCmd "Refresh" with myParam "" is sent as
            ' "<perform><cmd>Refresh</cmd><param>Ah</param></perform>".
            If myParam = "" Then myParam = "Ah"
            ss = "<perform>" & "<cmd>" & myCmd & "</cmd>" & "<param>" & myParam & "</param>" & "</perform>"
            ' The length passed to SP_multicast comes from getLen, which counts characters outside
            ' the 0 to 255 range as two bytes.
            uMsgLen = getLen(ss)

            myRet = SP_multicast(mbox, CInt(MAX_GROUP_NAME), SpreadServerName, 0, CInt(uMsgLen), ss)
            ret2 = ValidateSpreadReturnValue(CInt(myRet), "SP_multicast")


            If Not ret2 Then
                'In case of failure it seems as required to rejoin and send again.
                If myRet <> CONNECTION_CLOSED Then
                    SP_disconnect(mbox)
                End If
                JoinMailboxes(m_socsManagedByArrList, m_sitesArrList, m_isMultiSite)
                myRet = SP_multicast(mbox, CInt(MAX_GROUP_NAME), SpreadServerName, 0, CInt(uMsgLen), ss)
                ret2 = ValidateSpreadReturnValue(CInt(myRet), "SP_multicast")
                If ret2 Then
                    frmMain.AskXMLSAndAnimateSymbols()
                End If
            End If
            If Not ret2 Then
                Return Nothing
            End If

            Return ss
        Catch ex
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the ini group name; on an exception it reports the error and returns Nothing.
    ''' </summary>
    Private Function GetMulticastGroupDestination() As String
        Try
            Return CStr(objIni.SpreadServerName)
        Catch ex As Exception
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps a Spread return code to success or failure and reports failures through objComOper.
    ''' Success is a positive byte count for SP_multicast, 0 for SP_join, and ACCEPT_SESSION for
    ''' SP_connect. An unknown function name leaves every Select without a Return, so the result is
    ''' False. If objComOper is Nothing, the report call throws, and the handler returns False
    ''' without reporting.
    ''' </summary>
    Private Function ValidateSpreadReturnValue(ByVal r As Integer, ByVal SpreadFunction As String) As Boolean
        Dim k As String
        Dim ex As Exception
        Dim fff As String

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            fff = SpreadFunction
            Select Case fff
                Case "SP_multicast"
                    k = "SP_multicast Error:"
                    Select Case r
                        Case 0
                            'Nothing sent. Message is 0 length.
                            objComOper.SendErrorToAm5("0", k & " sending message of zero length!", ddsErrContext)
                            Return False
                        Case Is > 0
                            Return True
                        Case Is < 0
                            Select Case r
                                Case ILLEGAL_MESSAGE
                                    objComOper.SendErrorToAm5("0", k & " The message had an illegal structure!", ddsErrContext)
                                    Return False
                                Case ILLEGAL_SESSION
                                    objComOper.SendErrorToAm5("0", k & " The mbox given to multicast on was illegal!", ddsErrContext)
                                    Return False
                                ' No report is sent here, because myHttpSend handles
                                ' CONNECTION_CLOSED by rejoining.
                                Case CONNECTION_CLOSED
                                    Return False
                                Case Else
                                    objComOper.SendErrorToAm5("0", k & " Unrecognized returned value!", ddsErrContext)
                                    Return False
                            End Select
                    End Select

                Case "SP_connect"
                    k = "SP_connect Error:"
                    Select Case r
                        Case ACCEPT_SESSION
                            Return True
                        Case ILLEGAL_SPREAD
                            objComOper.SendErrorToAm5("0", k & "The spread_name given to connect to was illegal!", ddsErrContext)
                            Return False
                        Case COULD_NOT_CONNECT
                            objComOper.SendErrorToAm5("0", k & " Lower level socket calls failed to allow a connection to the specified spread daemon right now!", ddsErrContext)
                            Return False
                        Case CONNECTION_CLOSED
                            objComOper.SendErrorToAm5("0", k & " During communication to establish the connection errors occurred and the setup could not be completed!", ddsErrContext)
                            Return False
                        Case REJECT_VERSION
                            objComOper.SendErrorToAm5("0", k & " The daemon or library has a version mismatchl!", ddsErrContext)
                            Return False
                        Case REJECT_NO_NAME
                            objComOper.SendErrorToAm5("0", k & " The daemon or library has a version mismatch!", ddsErrContext)
                            Return False
                        Case REJECT_ILLEGAL_NAME
                            objComOper.SendErrorToAm5("0", k & " Name provided violated some requirement (length or used an illegal character)!", ddsErrContext)
                            Return False
                        Case REJECT_NOT_UNIQUE
                            objComOper.SendErrorToAm5("0", k & " Name provided is not unique on this daemon!", ddsErrContext)
                            Return False
                        Case Else
                            objComOper.SendErrorToAm5("0", k & " Unrecognized returned value!", ddsErrContext)
                            Return False
                    End Select

                Case "SP_join"
                    k = "SP_join Error:"
                    Select Case r
                        Case 0
                            Return True
                        Case ILLEGAL_GROUP
                            objComOper.SendErrorToAm5("0", k & "The group given to join was illegal!", ddsErrContext)
                            Return False
                        Case ILLEGAL_SESSION
                            objComOper.SendErrorToAm5("0", k & " The session specified by mbox is illegal!Usually because it is not active", ddsErrContext)
                            Return False
                        Case CONNECTION_CLOSED
                            objComOper.SendErrorToAm5("0", k & " During communication errors occurred and the join could not be initiated!", ddsErrContext)
                            Return False
                        Case Else
                            objComOper.SendErrorToAm5("0", k & " Unrecognized returned value!", ddsErrContext)
                            Return False
                    End Select

            End Select
        Catch ex
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Searches the 1-based Collection for a String item equal to Subnet, skipping items of other
    ''' types. On Error Resume Next lets the loop continue after errors. The function returns False
    ''' when nothing matches.
    ''' </summary>
    Private Function inSubnetCol(ByVal Subnet As String) As Boolean
        On Error Resume Next
        Dim i As Integer

        For i = 1 To ColSubnet.Count
            If TypeOf ColSubnet(i) Is String Then
                If ColSubnet(i).ToString = Subnet Then Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Builds text by converting each byte with Chr until the first zero byte, and j records where
    ''' that zero byte sits. When the text contains "Refresh_aaXML" and the zero byte comes before
    ''' the last array index, the whole array is decoded again with the system default code page.
    ''' That second result includes bytes after the zero byte.
    ''' </summary>
    Private Sub Byte2Str(ByVal arrByte As Byte(), ByRef convertedString As String)
        ' variable to hold the index to the last data in the byte array
        Dim j As Integer
        Dim ex As Exception

        ' we start building the return string from the beginning of the array
        ' we continue until we get to the end of the array or until we hit
        ' null, so we can stop when we get to a null

        Dim encodeUnicode As System.Text.Encoding
        Dim encodeDefault As System.Text.Encoding
        Dim i As Integer

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            convertedString = ""

            For i = 0 To arrByte.Length
                If arrByte(i) = 0 Then    'we've found the end when we find a null
                    j = i
                    Exit For
                End If

                convertedString = convertedString & Chr(arrByte(i))
            Next

            If convertedString.Contains("Refresh_aaXML") AndAlso j < (arrByte.Length - 1) Then
                'set source and destination encoding
                encodeUnicode = System.Text.Encoding.Unicode
                encodeDefault = System.Text.Encoding.Default

                convertedString = encodeDefault.GetString(arrByte)
            End If

        Catch ex
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    Private Function AddToCollection(ByVal mess As String) As String
        Dim seqPos As Integer
        Dim currentPackNum As Integer, totalPacksNum As Integer
        Dim totalMsgLen As Integer
        Dim splitKey As String = ""
        Dim msgPart As String = ""
        Dim strTask As String = ""

        seqPos = InStr(3, mess, "@@")
        totalMsgLen = InStr(seqPos + 2, mess, "$$")
        If totalMsgLen > 0 Then
            Dim slashPos As Integer
            slashPos = InStr(seqPos + 2, mess, "/")
            totalPacksNum = CInt(Mid(mess, slashPos + 1, (totalMsgLen - slashPos - 1)))
            currentPackNum = CInt(Mid(mess, seqPos + 2, (slashPos - seqPos - 2)))
            splitKey = Mid(mess, 3, (seqPos - 3))
            ' A missing key makes Item raise an error, which jumps to NoPrevPart, so the first
            ' fragment starts from "".
            On Error GoTo NoPrevPart
            msgPart = RecvBuf.Item(splitKey).ToString
            GoTo AppendPart
NoPrevPart:
            msgPart = ""
AppendPart:
            ' The payload length comes from r, the byte count set by p_receive, less the header up
            ' to and including "$$".
            msgPart = msgPart & Mid(mess, totalMsgLen + 2, (r - (totalMsgLen + 1)))
        End If

        If currentPackNum = totalPacksNum Then
            strTask = msgPart
            RecvBuf.Remove(splitKey)
        Else
            ' Collection items cannot be replaced, so a later part removes the stored text before
            ' the longer text is added back under the same key.
            If currentPackNum > 1 Then
                RecvBuf.Remove(splitKey)
            End If
            RecvBuf.Add(msgPart, splitKey)
            strTask = ""
        End If

        Return strTask
    End Function


    ''' <summary>
    ''' Counts bytes for SP_multicast: 1 for each character whose Asc value lies in 0 to 255, and 2
    ''' for any other value. "abc" gives 3. On an exception the error is reported and the Long
    ''' default, 0, is returned.
    ''' </summary>
    Private Function getLen(ByVal strMsg As String) As Long
        Dim uMsgLen As Long, N As Integer, charCode As Long
        Dim ex As Exception

        Try
            uMsgLen = 0
            For N = 1 To Len(strMsg)
                charCode = Asc(Mid(strMsg, N, 1))
                If ((charCode < 0) Or (charCode > 255)) Then
                    uMsgLen = uMsgLen + 2
                Else
                    uMsgLen = uMsgLen + 1
                End If
            Next N
            Return uMsgLen
        Catch ex
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function



End Class
