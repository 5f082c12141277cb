' Wraps a native Spread messaging library so the application can join a local Spread daemon and
' multicast text commands to a group. The constructor takes the shared `DDSComOper` from `frmMain`
' and immediately calls `JoinMailboxes`, which connects on port 4803 at localhost, joins the "gui"
' group and sets `SpreadInit`. `Spread_Send` wraps each command and parameter in a small XML
' envelope and multicasts it through `myHttpSend`, which refuses to send unless `SpreadInit` is
' set. `DesInit` leaves the group and disconnects. Every native return code goes through
' `ValidateSpreadReturnValue`, which reports failures via `SendErrorToAm5` and turns the code into
' `True` or `False`.
Imports VB = Microsoft.VisualBasic

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

    Public Class DDSSpread
#Region "Dll Calls"

        ''' <summary>
        ''' `SP_connect` writes the session handle into the `ByRef` `mbox` argument, and that handle
        ''' is what every later Spread call in this class passes back.
        ''' </summary>
        Public Declare Function SP_connect Lib "libtspd.dll" (ByVal spread_name As String, ByVal private_name As String, ByVal Priority As Int32, ByVal group_membership As Int32, ByRef mbox As Int32, ByRef private_group As Byte) As Int32
        Public Declare Function SP_poll Lib "libtspd.dll" (ByVal mbox As Int32) As Int32
        Public Declare Function SP_receive Lib "libtspd.dll" (ByVal mbox As Int32, _
                                          ByRef service_type As Int32, _
                                          ByRef sender As Byte, _
                                          ByVal max_groups As Int32, _
                                          ByRef num_groups As Int32, _
                                          ByRef Groups As Byte, _
                                          ByRef mess_type As Int16, _
                                          ByRef endian_mismatch As Int32, _
                                          ByVal max_mess_len As Int32, _
                                          ByRef mess As Byte) As Int32
        Public Declare Function SP_multicast Lib "libtspd.dll" (ByVal mbox As Int32, ByVal service_type As Int32, ByVal Group As String, ByVal mess_type As Int16, ByVal mess_len As Int32, ByVal mess As String) As Int32
        Public Declare Function SP_join Lib "libtspd.dll" (ByVal mbox As Int32, ByVal Group As String) As Int32
        Public Declare Function SP_disconnect Lib "libtspd.dll" (ByVal mbox As Int32) As Int32
        Public Declare Function SP_leave Lib "libtspd.dll" (ByVal mbox As Int32, ByVal Group As String) As Int32


        Public Declare Function GetComputerNameA Lib "Kernel32" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
        Public Declare Sub OutputDebugString Lib "Kernel32" Alias "OutputDebugStringA" (ByVal lpBuffer As String)
#End Region
#Region "Spread Client constants "

        ''' <summary>
        ''' Passed to `SP_connect` as the private name; the daemon rejects it with
        ''' `REJECT_NOT_UNIQUE` if another client on that daemon already uses it.
        ''' </summary>
        Const MY_ID As String = "Position"         'Client's unique identifier
        Const LOCAL_HOST As String = "localhost"   'send to all daemons connected to this host
        Const MY_JOIN_GROUP As String = "gui"        'default join group
#End Region
#Region "Spread Constants "
        Const DEFAULT_SPREAD_PORT As Integer = 4803

        Const MAX_PRIVATE_NAME As Integer = 10
        Const MAX_MESSAGE_LENGTH As Integer = 140000

        Const MAX_GROUP_NAME As Integer = 32

        'Spread version as tested in javadoc example tutorial
        Const SP_MAJOR_VERSION As Byte = 3
        Const SP_MINOR_VERSION As Byte = 16
        Const SP_PATCH_VERSION As Byte = 0

        Const ACCEPT_SESSION As Integer = 1
        Const MAX_AUTH_NAME As Integer = 30
        Const MAX_AUTH_METHODS As Integer = 3

        Const MyServiceType As Long = 1048576
#End Region
#Region "Spread Errors Constants "
        ''' <summary>
        ''' Native return codes; `ValidateSpreadReturnValue` matches these to pick a specific error
        ''' message for each call.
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
        Const ILLEGAL_SESSION As Integer = -11
        Const ILLEGAL_SERVICE As Integer = -12
        'Sending:
        Const ILLEGAL_MESSAGE As Integer = -13
        Const ILLEGAL_GROUP As Integer = -14
        'Receiving:
        Const BUFFER_TOO_SHORT As Integer = -15
        Const GROUPS_TOO_SHORT As Integer = -16
        Const MESSAGE_TOO_LONG As Integer = -17
#End Region

        Private ddsErrContext As String
        Private messageDDSErrContext As String
        Private objComOper As DDSComOper

        Private m_lTimerID As Long
        Private isLocalhost As Boolean
        ''' <summary>
        ''' Session handle filled by `SP_connect` and reused by `SP_join`, `SP_multicast`,
        ''' `SP_leave` and `SP_disconnect`.
        ''' </summary>
        Public mbox As Int32     'mailbox
        Private r As Integer

        Private RecvBuf As New Collection
        Private ColSubnet As New Collection

        ''' <summary>
        ''' When set, `JoinMailboxes` exits before trying to connect.
        ''' </summary>
        Private duringDesinit As Boolean
        Private myComputerName As String
        Private App_id As String
        ''' <summary>
        ''' Set only after `SP_connect` succeeds, and cleared first thing in `DesInit`; `myHttpSend`
        ''' will not send while it is `False`.
        ''' </summary>
        Public SpreadInit As Boolean
        Public objIni As DotNetTools.Ini

        Public Structure sbuf
            ''' <summary>
            ''' `Initialize` re-dimensions `txt` to `MAX_GROUP_NAME`, which gives 33 elements,
            ''' indices 0 to 32.
            ''' </summary>
            <VB.VBFixedArray(MAX_GROUP_NAME)> Dim txt() As String
            Sub Initialize()
                ReDim txt(MAX_GROUP_NAME)
            End Sub
        End Structure

        ''' <summary>
        ''' Connecting happens inside construction; `JoinMailboxes` catches its own errors, so this
        ''' message box only shows failures in the steps before it.
        ''' </summary>
        Public Sub New()
            Try
                objComOper = DiagramTool.frmMain.objComOper
                messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
                objIni = New DotNetTools.Ini
                JoinMailboxes()
            Catch ex As Exception
                MessageBox.Show("Spread connection failure!  - " & ex.Message)
            End Try

        End Sub
        Public Sub JoinMailboxes()

            ' 35-byte output buffer; its first element is passed `ByRef` as `SP_connect`'s private
            ' group argument.
            Dim private_group(34) As Byte
            Dim buf As sbuf

            Try
                buf = New sbuf
                If duringDesinit Then Exit Sub

                buf.Initialize()
                'Connect with Spread.
                r = SP_connect(CType(DEFAULT_SPREAD_PORT, String) & "@localhost", MY_ID, 0, 0, mbox, private_group(0))
                ' One retry after a 5 ms pause, using the same port and host; if the second
                ' attempt also fails, validation reports it and the method exits.
                If (r <> ACCEPT_SESSION) Then
                    System.Threading.Thread.Sleep(5)
                    r = SP_connect(CType(DEFAULT_SPREAD_PORT, String) & "@" & LOCAL_HOST, MY_ID, 0, 0, mbox, private_group(0))
                End If
                If ValidateSpreadReturnValue(r, "SP_connect") = False Then Exit Sub
                ' Set before the join, so a failed join still leaves `SpreadInit` `True`;
                ' `DesInit` will then still leave the group and disconnect.
                SpreadInit = True

                r = SP_join(mbox, MY_JOIN_GROUP)
                ' `SP_join` returns 0 on success, so any negative code triggers a single retry
                ' after 5 ms.
                If (r < 0) Then
                    System.Threading.Thread.Sleep(5)
                    r = SP_join(mbox, MY_JOIN_GROUP)
                End If
                If ValidateSpreadReturnValue(r, "SP_join") = False Then Exit Sub

            Catch ex As Exception
                MessageBox.Show("Fails in JoinMailboxes")
            End Try

        End Sub
        ''' <summary>
        ''' Safe to call repeatedly: `SpreadInit` is cleared before the native calls, so later calls
        ''' exit at the first check.
        ''' </summary>
        Public Sub DesInit()
            Try
                If SpreadInit = False Then Exit Sub

                SpreadInit = False

                ' The return codes of leave and disconnect are stored in `r` but never validated.
                r = SP_leave(mbox, MY_JOIN_GROUP)
                r = SP_disconnect(mbox)
            Catch ex As Exception

                If Not objComOper Is Nothing Then
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Returns `True` only when `myHttpSend` returns the sent string. A refused or failed send
        ''' gives `False`; an exception shows a message box and leaves the default `False`.
        ''' </summary>
        Public Function Spread_Send(ByVal myCmd As String, ByVal myParam As String, Optional ByVal IsGroupOP1 As Boolean = True, Optional ByVal async As Boolean = False) As Boolean
            Try
                Spread_Send = Not (myHttpSend("", "", "", myCmd, myParam, IsGroupOP1, async, 0) Is Nothing)
            Catch ex As Exception
                MessageBox.Show("Fails in Spread_Send")
            End Try

        End Function

        ''' <summary>
        ''' Returns the exact message string that was multicast, or `Nothing` if nothing was sent.
        ''' Of its parameters, only `myCmd`, `myParam` and `IsGroupOP1` affect the result.
        ''' </summary>
        Private Function myHttpSend(ByVal myIP As String, ByVal myport As String, ByVal myType As String, ByVal myCmd As String, ByVal myParam As String, _
                                    Optional ByVal IsGroupOP1 As Boolean = True, Optional ByVal async As Boolean = False, Optional ByVal PauseBetweenSends As Integer = 0) As String
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

                Dim MulticastGroupDestination As String
                ' The group destination is the server name from the INI object, or this machine's
                ' name when `IsGroupOP1` is `False`.
                If IsGroupOP1 Then
                    MulticastGroupDestination = objIni.SpreadServerName
                Else
                    MulticastGroupDestination = System.Environment.MachineName
                End If

                ' An empty destination is refused just like an uninitialized session: the error is
                ' reported and `Nothing` is returned without calling the library.
                If SpreadInit = False OrElse MulticastGroupDestination = "" Then
                    If Not objComOper Is Nothing Then
                        objComOper.SendErrorToAm5("0", "Spread not initialized or the group destination is empty!", ddsErrContext)
                    End If
                    Return Nothing
                End If

                ' An empty parameter is replaced by "Ah", so the `<param>` element is never empty.
                If myParam = "" Then myParam = "Ah"
                ' For example, `myCmd` "Zoom" with an empty `myParam` gives
                ' "<perform><cmd>Zoom</cmd><param>Ah</param></perform>", which is 51 characters
                ' long.
                Dim out_messageStr As String = "<perform>" & "<cmd>" & myCmd & "</cmd>" & "<param>" & myParam & "</param>" & "</perform>"
                ' The byte count, not the character count, is what gets passed as the message
                ' length; for the 51-character all-ASCII example above, both are 51.
                Dim len As Long = getLen(out_messageStr)

                ' The value passed as the service type is `MAX_GROUP_NAME` (32). On success, the
                ' native call returns a positive number.
                Dim ret As Long = SP_multicast(mbox, MAX_GROUP_NAME, MulticastGroupDestination, 0, CInt(len), out_messageStr)
                If ValidateSpreadReturnValue(CType(ret, Integer), "SP_multicast") = False Then Return Nothing
                Return out_messageStr

            Catch ex As Exception
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                End If
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the configured server name, or `Nothing` if reading it throws.
        ''' </summary>
        Private Function GetMulticastGroupDestination() As String
            Try
                GetMulticastGroupDestination = objIni.SpreadServerName
            Catch ex As Exception
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                End If
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Turns a native return code into `True` or `False` and reports each failure with a
        ''' message specific to the call. An unknown `SpreadFunction` name matches no `Case` and
        ''' returns the default `False`. If `objComOper` is `Nothing`, the report call throws and
        ''' the `Catch` block also returns `False`.
        ''' </summary>
        Private Function ValidateSpreadReturnValue(ByVal r As Integer, ByVal SpreadFunction As String) As Boolean
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

                Dim ErrorMessageAmp, strError As String

                Select Case SpreadFunction

                    Case "SP_multicast"
                        ErrorMessageAmp = "SP_multicast Error:"
                        ' The named error codes are listed before `Case Is < 0`, so they are
                        ' matched first; only other negative values reach the "Unrecognized"
                        ' branch.
                        Select Case (r)
                            'These return values are specific to the SP_multicast() call.
                            Case ILLEGAL_SESSION
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " The mbox given to multicast on was illegal!", ddsErrContext)
                                Return False
                            Case ILLEGAL_MESSAGE
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " The message had an illegal structure!", ddsErrContext)
                                Return False
                            Case CONNECTION_CLOSED
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " A message error occurred and the send could not be completed!", ddsErrContext)
                                Return False
                            Case 0
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " sending message of zero length!", ddsErrContext)
                                Return False
                            ' Any positive return counts as success, without checking that it
                            ' equals the requested length.
                            Case Is > 0
                                'this is the number of bytes that were actually sent, and should be equal to the length we specified.
                                Return True
                            Case Is < 0
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Unrecognized returned value!", ddsErrContext)
                                Return False

                        End Select

                    Case "SP_connect"
                        ErrorMessageAmp = "SP_connect Error:"
                        ' Only `ACCEPT_SESSION` (1) counts as success; any code not listed falls
                        ' to `Case Else` and fails.
                        Select Case (r)
                            'These return values are specific to the SP_connect call and are errors.
                            Case ACCEPT_SESSION
                                ' success!
                                Return True
                            Case ILLEGAL_SPREAD
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & "The spread_name given to connect to was illegal!", ddsErrContext)
                                Return False
                            Case COULD_NOT_CONNECT
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Lower level socket calls failed to allow a connection to the specified " & _
                                                                                                "spread daemon right now!", ddsErrContext)
                                Return False
                            Case CONNECTION_CLOSED
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " During communication to establish the connection errors occurred and the " & _
                                                                                                "setup could not be completed!", ddsErrContext)
                                Return False
                            Case REJECT_VERSION
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " The daemon or library has a version mismatchl!", ddsErrContext)
                                Return False
                            Case REJECT_NO_NAME
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " The daemon or library has a version mismatch!", ddsErrContext)
                                Return False
                            Case REJECT_ILLEGAL_NAME
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Name provided violated some requirement (length or used an illegal character" & _
                                                                                              ")!", ddsErrContext)
                                Return False
                            Case REJECT_NOT_UNIQUE
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Name provided is not unique on this daemon!", ddsErrContext)
                                Return False
                            Case Else
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Unrecognized returned value!", ddsErrContext)
                                Return False
                        End Select

                    Case "SP_join"
                        ErrorMessageAmp = "SP_join Error:"
                        ' 0 is the only success value for a join.
                        Select Case (r)
                            'These return values are specific to the SP_join call.
                            Case 0
                                ' success!
                                Return True
                            Case ILLEGAL_GROUP
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & "The group given to join was illegal!", ddsErrContext)
                                Return False
                            Case ILLEGAL_SESSION
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " The session specified by mbox is illegal!Usually because it is not active", ddsErrContext)
                                Return False
                            Case CONNECTION_CLOSED
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " During communication errors occurred and the join could not be initiated!", ddsErrContext)
                                Return False
                            Case Else
                                objComOper.SendErrorToAm5("0", ErrorMessageAmp & " Unrecognized returned value!", ddsErrContext)
                                Return False
                        End Select


                End Select

            Catch ex As Exception
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                End If
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Scans the 1-based `Collection` and returns `True` on the first `String` item equal to
        ''' `Subnet`. If no item matches, or an error is skipped by `On Error Resume Next`, it
        ''' returns the default `False`.
        ''' </summary>
        Private Function inSubnetCol(ByVal Subnet As String) As Boolean
            On Error Resume Next

            Dim i As Integer
            For i = 1 To ColSubnet.Count
                If TypeOf (ColSubnet.Item(i)) Is String Then
                    If ColSubnet.Item(i).ToString = Subnet Then Return True
                End If
            Next

        End Function
        ''' <summary>
        ''' Counts 1 byte for each character whose `Asc` code is between 0 and 255 and 2 bytes for
        ''' any other. For example, "ab" gives 2, while a two-character string with one character
        ''' outside that range gives 3.
        ''' </summary>
        Private Function getLen(ByVal strMsg As String) As Long 'returns no. of bytes
            Try
                Dim i As Integer
                Dim c As Long
                Dim Sum As Long
                Sum = 0
                For i = 1 To Len(strMsg)
                    c = Asc(Mid(strMsg, i, 1))
                    If c < 0 Or c > 255 Then 'if not ascii char
                        Sum = Sum + 2 'length of Unicode char on net is 2 bytes
                    Else
                        Sum = Sum + 1 'length of Ascii char on net is 1 bytes
                    End If
                Next i
                getLen = Sum

            Catch ex As Exception
                ' If an exception occurs, the error is reported and the function returns its
                ' default value 0.
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Function

    End Class
End Namespace
