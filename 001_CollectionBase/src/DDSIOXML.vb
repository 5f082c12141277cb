' Keeps a per-controller snapshot of input and relay states parsed from XML and answers
' open/closed queries against it. At construction it loads a map from controller-plus-point keys
' to database IDs for the rows of the Input and Output tables. SetIOXML loads XML into WS_ioXML
' and calls ParseIOXML, which splits each controller's io attribute into 16 inputs, 64 relays and
' 8 extra inputs. PrepareChangedIOCollection then diffs that against the previous snapshot to fill
' changedIOCollection with the database IDs of changed points, after which the current snapshot
' becomes the previous one. GetOpenCloseState reads single characters from the current snapshot.
Imports System.Reflection

Public Class DDSIOXML
    Inherits DDSXMLmodule
#Region "Variables"
    ''' <summary>
    ''' Method-specific error context, rebuilt from messageDDSErrContext plus the current method
    ''' name before each report.
    ''' </summary>
    Private ddsErrContext As String
    ''' <summary>
    ''' Prefix of assembly name, version and type name, set once in the constructor and reused by
    ''' every error report.
    ''' </summary>
    Private messageDDSErrContext As String

    Private objComOper As DDSComOper

    Public Enum IOComponentTypes
        notIOComponent
        ioInput
        ioOutput
    End Enum

    ''' <summary>
    ''' Maps keys such as "C3I5" (controller 3, input 5) or "C3O5" (controller 3, output 5) to
    ''' database IDs prefixed "I_" or "O_"; filled once by CreateprvDBIOIDCollection.
    ''' </summary>
    Private prvDBIOIDCollection As Collections.Hashtable
    ''' <summary>
    ''' Controller key to IOData for the latest parsed XML; keys are element names with their first
    ''' three characters removed.
    ''' </summary>
    Private prvCurrentIOCollection As Collections.Hashtable
    ''' <summary>
    ''' Snapshot from the previous successful parse, which PrepareChangedIOCollection compares
    ''' against.
    ''' </summary>
    Private prvPreviousIOCollection As Collections.Hashtable
#End Region

#Region "Properties"
    ''' <summary>
    ''' Raw XML held in an MSXML DOM; ParseIOXML re-reads its xml text into System.Xml.
    ''' </summary>
    Public WS_ioXML As MSXML2.DOMDocument40
    ''' <summary>
    ''' Database IDs of points whose state changed in the last successful parse, each stored as both
    ''' key and value.
    ''' </summary>
    Public changedIOCollection As Collections.Hashtable
#End Region
    ''' <summary>
    ''' Both snapshots start empty, so the first parse treats every controller as new. A failure
    ''' here is reported only if the main form's com operator was already obtained.
    ''' </summary>
    Public Sub New()
        Me.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

        Try
            objComOper = My.Forms.frmMain.objComOper
            prvCurrentIOCollection = New Collections.Hashtable
            prvPreviousIOCollection = New Collections.Hashtable

            CreateprvDBIOIDCollection()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            If Not Me.objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The Output symbol type maps to ioOutput, so DoorOutput1SeqNum indexes the relay string of
    ''' the door's controller.
    ''' </summary>
    Public Function GetDoorOutput1OpenCloseState(ByVal DoorDDSNode As DDSNode) As DDSAttachments.OpenCloseStates
        With DoorDDSNode
            GetDoorOutput1OpenCloseState = GetOpenCloseState(ConvertToIOComponentType(DDSPositionSymbol.SymbolTypes.Output), .ControllerID, .DoorOutput1SeqNum)
        End With
    End Function

    ''' <summary>
    ''' Inputs 1–16 read IO16Inputs at index n-1, inputs 17–24 read IO8Inputs at index n-17, and
    ''' outputs 1–64 read IO64Relays at index n-1. For example, input 18 reads index 1, the second
    ''' character, of IO8Inputs. The character becomes Close for "0", Open for "1" and ioErrorValue
    ''' otherwise.
    ''' </summary>
    Public Function GetOpenCloseState(ByVal IOComponentType As IOComponentTypes, ByVal ControllerID As Long, ByVal ComponentSequenceNum As Integer) As DDSAttachments.OpenCloseStates
        Dim sglIOData As CollectionBase.IOData
        Dim ioState As DDSAttachments.OpenCloseStates

        Try
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name

            If IOComponentType = IOComponentTypes.notIOComponent Then
                Return DDSAttachments.OpenCloseStates.ioErrorValue
            End If

            ' The lookup uses ControllerID's decimal text, so it matches only element-name
            ' suffixes written the same way. An unknown controller gives Nothing and an error
            ' state.
            sglIOData = CType(prvCurrentIOCollection.Item(ControllerID.ToString), CollectionBase.IOData)

            If sglIOData IsNot Nothing Then
                Select Case IOComponentType
                    Case IOComponentTypes.ioInput
                        If (ComponentSequenceNum <= 16) Then
                            ioState = ConvertToOpenCloseState(sglIOData.IO16Inputs.Substring(ComponentSequenceNum - 1, 1))
                        Else
                            ioState = ConvertToOpenCloseState(sglIOData.IO8Inputs.Substring(ComponentSequenceNum - 16 - 1, 1))
                        End If

                    Case IOComponentTypes.ioOutput
                        ioState = ConvertToOpenCloseState(sglIOData.IO64Relays.Substring(ComponentSequenceNum - 1, 1))

                    Case Else
                        ioState = DDSAttachments.OpenCloseStates.ioErrorValue
                End Select
            Else
                ioState = DDSAttachments.OpenCloseStates.ioErrorValue
            End If

            ' Every ioErrorValue is reported with code "0" before being returned, whether it came
            ' from a missing controller, an unhandled type or an unexpected character.
            If (ioState = DDSAttachments.OpenCloseStates.ioErrorValue) Then
                If objComOper IsNot Nothing Then
                    objComOper.SendErrorToAm5("0", "Unknown OpenCloseStatetype = " & ioState.ToString & " IOComponentType=" & IOComponentType.ToString & " ControllerID=" & ControllerID.ToString, ddsErrContext)
                End If
            End If
            Return ioState
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Replaces the DOM without parsing, so the snapshots and changedIOCollection stay as they were
    ''' until ParseIOXML runs.
    ''' </summary>
    Public Sub Refresh_ioXML(ByVal sXML As String)
        WS_ioXML = New MSXML2.DOMDocument40Class
        Try
            ' Disabling external resolution keeps loadXML from fetching DTDs or external entities.
            WS_ioXML.resolveExternals = False
            WS_ioXML.loadXML(sXML)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same load as Refresh_ioXML, followed by ParseIOXML, which works from whatever WS_ioXML now
    ''' contains.
    ''' </summary>
    Public Sub SetIOXML(ByVal sXML As String)
        WS_ioXML = New MSXML2.DOMDocument40Class
        Try
            WS_ioXML.resolveExternals = False
            WS_ioXML.loadXML(sXML)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
        ParseIOXML()
    End Sub

    ''' <summary>
    ''' Returns True only when every child of the root io element parsed and the change set was
    ''' rebuilt.
    ''' </summary>
    Public Function ParseIOXML() As Boolean
        Dim sIO16Inputs As String
        Dim sIO64Relays As String
        Dim sIO8Inputs As String
        Dim ioXMLdoc As New Xml.XmlDocument
        Dim ioNode As Xml.XmlNode
        Dim ioNodeList As Xml.XmlNodeList
        Dim ioAttributes As Xml.XmlNamedNodeMap
        Dim sControllerOffset As String

        ' The current snapshot is discarded first, so a False return leaves it empty, partial or
        ' Nothing, while prvPreviousIOCollection stays untouched.
        prvCurrentIOCollection = New Collections.Hashtable

        If WS_ioXML Is Nothing Then
            prvCurrentIOCollection = Nothing
            Return False
        End If

        If WS_ioXML.xml = "" Then
            Return False
        End If
        Try
            ' Setting XmlResolver to Nothing stops System.Xml from resolving external resources.
            ioXMLdoc.XmlResolver = Nothing
            ioXMLdoc.LoadXml(WS_ioXML.xml)
            ' Each child of the root io element describes one controller.
            ioNodeList = ioXMLdoc.SelectNodes("/io/*")
            For Each ioNode In ioNodeList
                ' The controller key is the element name without its first three characters, so an
                ' element named "xyz7" gives "7".
                sControllerOffset = ioNode.Name.Remove(0, 3)
                ioAttributes = ioNode.Attributes
                ' The io attribute needs at least 88 characters: 0–15 hold the 16 inputs, 16–79
                ' the 64 relays and 80–87 the 8 extra inputs. An empty attribute aborts the whole
                ' parse with False.
                If Len(ioAttributes.GetNamedItem("io").Value) > 0 Then
                    sIO16Inputs = ioAttributes.GetNamedItem("io").Value.Substring(0, 16)
                    sIO64Relays = ioAttributes.GetNamedItem("io").Value.Substring(16, 64)
                    sIO8Inputs = ioAttributes.GetNamedItem("io").Value.Substring(80, 8)
                Else
                    Return False
                End If

                ' Hashtable.Add needs each controller key to appear only once per document.
                prvCurrentIOCollection.Add(sControllerOffset, New CollectionBase.IOData(sControllerOffset, sIO16Inputs, sIO64Relays, sIO8Inputs))
                ioAttributes = Nothing

            Next ioNode

        Catch ex As Xml.XmlException
            prvCurrentIOCollection = Nothing
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try

        ' The diff must run before the previous snapshot is overwritten below.
        Call PrepareChangedIOCollection()

        prvPreviousIOCollection = New Collections.Hashtable
        ' Clone is shallow, so both tables share the same IOData objects.
        prvPreviousIOCollection = CType(prvCurrentIOCollection.Clone, Collections.Hashtable)

        Return True

    End Function

    ''' <summary>
    ''' Returns the database ID for input InputNumber of controller CtrID, or an empty string when
    ''' that point has no database row.
    ''' </summary>
    Private Function getInputKey(ByVal CtrID As String, ByVal InputNumber As Integer) As String

        If prvDBIOIDCollection.ContainsKey("C" & CtrID & "I" & InputNumber) Then
            Return prvDBIOIDCollection.Item("C" & CtrID & "I" & InputNumber).ToString
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Output counterpart of getInputKey, using the "O" key form.
    ''' </summary>
    Private Function getOutputKey(ByVal CtrID As String, ByVal OutputNumber As Integer) As String

        If prvDBIOIDCollection.ContainsKey("C" & CtrID & "O" & OutputNumber) Then
            Return prvDBIOIDCollection.Item("C" & CtrID & "O" & OutputNumber).ToString
        Else
            Return ""

        End If

    End Function

    ''' <summary>
    ''' Builds the key-to-ID map from every row of the Input and Output tables. A Controller/Num
    ''' pair repeated within one table makes Hashtable.Add throw, and the constructor reports that
    ''' exception.
    ''' </summary>
    Private Sub CreateprvDBIOIDCollection()
        Dim dtIO As DataTable
        Dim drIO As DataRow

        prvDBIOIDCollection = New Collections.Hashtable
        Dim db As DDSDB = New DDSDB
        dtIO = db.GetAllRecords("Input", "")
        For Each drIO In dtIO.Rows
            Me.prvDBIOIDCollection.Add("C" + drIO.Item("Controller").ToString + "I" + drIO.Item("Num").ToString, "I_" + drIO.Item("ID").ToString)
        Next drIO
        dtIO = db.GetAllRecords("Output", "")
        For Each drIO In dtIO.Rows
            Me.prvDBIOIDCollection.Add("C" + drIO.Item("Controller").ToString + "O" + drIO.Item("Num").ToString, "O_" + drIO.Item("ID").ToString)
        Next drIO


    End Sub

    ''' <summary>
    ''' Input, InputsGroup and Door symbols all read input bits, only Output reads relays, and any
    ''' other symbol type is not I/O.
    ''' </summary>
    Public Function ConvertToIOComponentType(ByVal SymbolType As DDSPositionSymbol.SymbolTypes) As IOComponentTypes

        Try
            Select Case SymbolType
                Case DDSPositionSymbol.SymbolTypes.Input, DDSPositionSymbol.SymbolTypes.InputsGroup, DDSPositionSymbol.SymbolTypes.Door
                    Return IOComponentTypes.ioInput
                Case DDSPositionSymbol.SymbolTypes.Output
                    Return IOComponentTypes.ioOutput
                Case Else
                    Return IOComponentTypes.notIOComponent
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' For each controller, compares the current and previous strings character by character. It
    ''' records the database ID of every differing point that has a database row.
    ''' </summary>
    Private Sub PrepareChangedIOCollection()
        Dim CtrIndex As Integer
        Dim InputKey As String
        Dim CurrentIO As CollectionBase.IOData
        Dim PreviousIO As CollectionBase.IOData
        Dim ControllerAsString As String

        Try
            ' first create a collection of changed inputs
            changedIOCollection = New Collections.Hashtable
            For Each ioEntry As DictionaryEntry In prvCurrentIOCollection
                CurrentIO = CType(ioEntry.Value, CollectionBase.IOData)
                ControllerAsString = CurrentIO.ControllerID
                ' A controller missing from the previous snapshot is compared with strings of "9",
                ' so every position whose character is not "9" counts as changed.
                If (Not prvPreviousIOCollection.ContainsKey(ControllerAsString)) Then
                    PreviousIO = New CollectionBase.IOData
                    PreviousIO.IO16Inputs = "9999999999999999"
                    PreviousIO.IO64Relays = "9999999999999999999999999999999999999999999999999999999999999999"
                    PreviousIO.IO8Inputs = "99999999"
                Else
                    PreviousIO = CType(prvPreviousIOCollection.Item(ControllerAsString), CollectionBase.IOData)
                End If
                ' Mid$ is 1-based, so CtrIndex is also the point number used in the database key.
                For CtrIndex = 1 To 16
                    ' on Inputs
                    If Not Mid$(CurrentIO.IO16Inputs, CtrIndex, 1) = Mid$(PreviousIO.IO16Inputs, CtrIndex, 1) Then
                        InputKey = getInputKey(ControllerAsString, CtrIndex)
                        If Not InputKey = "" Then
                            changedIOCollection.Add(InputKey, InputKey)
                        End If
                    End If
                Next CtrIndex
                For CtrIndex = 1 To 64
                    ' on outputs
                    If Not Mid$(CurrentIO.IO64Relays, CtrIndex, 1) = Mid$(PreviousIO.IO64Relays, CtrIndex, 1) Then
                        InputKey = getOutputKey(ControllerAsString, CtrIndex)
                        If Not InputKey = "" Then
                            changedIOCollection.Add(InputKey, InputKey)
                        End If
                    End If
                Next CtrIndex
                For CtrIndex = 1 To 8
                    ' on X input ( equivalent to 8 inputs )
                    If Not Mid$(CurrentIO.IO8Inputs, CtrIndex, 1) = Mid$(PreviousIO.IO8Inputs, CtrIndex, 1) Then
                        ' The 8 extra inputs continue the input numbering at 17–24, which matches
                        ' the indexing in GetOpenCloseState.
                        InputKey = getInputKey(ControllerAsString, CtrIndex + 16)
                        If Not InputKey = "" Then
                            changedIOCollection.Add(InputKey, InputKey)
                        End If
                    End If
                Next CtrIndex

            Next ioEntry

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Maps one state character: "0" gives Close, "1" gives Open, and anything else, including an
    ''' empty string, gives ioErrorValue.
    ''' </summary>
    Private Function ConvertToOpenCloseState(ByVal IOXMLValue As String) As DDSAttachments.OpenCloseStates
        Dim inIOXMLValue As String

        Try
            inIOXMLValue = IOXMLValue

            Select Case inIOXMLValue
                Case "0"
                    Return DDSAttachments.OpenCloseStates.Close
                Case "1"
                    Return DDSAttachments.OpenCloseStates.Open
                Case Else
                    Return DDSAttachments.OpenCloseStates.ioErrorValue
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
End Class
