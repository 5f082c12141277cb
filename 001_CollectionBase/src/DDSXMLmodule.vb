' Builds and reads small XML messages through MSXML 4 DOM documents. Outgoing messages are built
' in the public XMLdoc: InitXml or LoadXML must run first to create a root element, and then
' AddChild, AddAcknowledgeChilds and AddAnswerID append elements under that root. Incoming replies
' are handled in one of two ways. SpreadMessageDeserialization parses them into a separate
' document to extract cmd and param. Alternatively, LoadXML loads them into XMLdoc for
' syncGetResult to read. Every method catches its own exceptions, drops those whose Err.Number is
' -2147467259, and reports the rest through the main form's objComOper.
Option Strict On
Option Explicit On 

Imports System.Xml
Imports System.Runtime.InteropServices


Public Class DDSXMLmodule

    ''' <summary>
    ''' Local element names matched by SpreadMessageDeserialization; the match is case-sensitive and
    ''' ignores any namespace prefix.
    ''' </summary>
    Private Const CMD As String = "cmd"
    Private Const PARAM As String = "param"
    '----------------------------------
    '   internal variables
    '----------------------------------
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper
    Private objIOXML As DDSIOXML
    Private objAAXML As DDSAAXML

    '----------------------------------
    '   public variables
    '----------------------------------
    Public XMLdoc As MSXML2.DOMDocument40


    Public Sub New()
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
                & "_Version_" & My.Application.Info.Version.ToString() & "_" _
                & Me.ToString & "_"

            objComOper = My.Forms.frmMain.objComOper
            ' Created without a root element, so the builder methods fail until InitXml or LoadXML
            ' has loaded one.
            XMLdoc = New MSXML2.DOMDocument40Class
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub


    Public Sub AddAcknowledgeChilds(ByVal InputID As Long, ByVal InputName As String, ByVal UserID As Long, ByVal us As String)
        Try
            ' Children are appended in the order InputID, InputName, UserID, Us. Each AddChild
            ' call handles its own errors, so one failed child does not stop the rest.
            AddChild("InputID", InputID)
            AddChild("InputName", InputName)
            AddChild("UserID", UserID)
            AddChild("Us", us)
        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    Public Sub AddChild(ByVal Name As String, ByVal Value As Object)
        Try
            Dim NodeScript As MSXML2.IXMLDOMNode
            Dim Root As MSXML2.IXMLDOMElement

            ' This is Nothing when no document has been loaded; appendChild below then throws and
            ' the error is reported.
            Root = XMLdoc.documentElement

            NodeScript = XMLdoc.createNode(XmlNodeType.Element, Name, "")

            ' A Nothing Value throws here. Numbers are written with ToString, so
            ' AddChild("UserID", 42) produces <UserID>42</UserID>.
            NodeScript.text = Value.ToString
            Root.appendChild(NodeScript)

        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    Public Sub AddAnswerID(ByVal myID As String)
        Try
            Dim RootNode As MSXML2.IXMLDOMElement
            Dim MessageNode As MSXML2.IXMLDOMElement

            RootNode = XMLdoc.documentElement

            MessageNode = XMLdoc.createElement("AnswerID")
            ' The three address attributes are always written empty and only myID carries data,
            ' giving <AnswerID myIP="" myPort="" myType="" myID="..."/>.
            MessageNode.setAttribute("myIP", "")
            MessageNode.setAttribute("myPort", "")
            MessageNode.setAttribute("myType", "")

            MessageNode.setAttribute("myID", myID)
            RootNode.appendChild(MessageNode)

        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    Public Function SpreadMessageDeserialization(ByVal msg As String, ByRef outCmd As String, ByRef outParam As String) As Boolean

        Try
            ' Outputs are cleared first, so a tag missing from the message comes back as an empty
            ' string.
            outCmd = ""
            outParam = ""

            'init input XML message
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name

            'init the XML serialization 
            Dim MyXMLdoc As New MSXML2.DOMDocument40Class
            ' Parses into its own document and leaves XMLdoc untouched, so this can be called
            ' while an outgoing message is being built.
            Dim Node As MSXML2.IXMLDOMNode
            MyXMLdoc.resolveExternals = False
            ' External resources are not resolved. A parse error leaves documentElement Nothing,
            ' and the function returns False.
            MyXMLdoc.loadXML(msg)

            Dim Root As MSXML2.IXMLDOMNode
            Root = MyXMLdoc.documentElement

            'read the XML message
            If Not Root Is Nothing Then
                For Each Node In Root.childNodes
                    With Node

                        If .baseName = CMD Then
                            ' firstChild.xml keeps markup: <param><a x="1"/></param> yields <a
                            ' x="1"/>, while a text child yields its XML-escaped text. When a tag
                            ' repeats, the last one wins. An empty tag has no firstChild, so it
                            ' ends in the Catch with False.
                            outCmd = .firstChild.xml
                        ElseIf .baseName = PARAM Then
                            outParam = .firstChild.xml
                        End If
                    End With
                Next
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            Return False
        End Try
    End Function
    
    Public Sub LoadXML(ByVal sXML As String)
        Try
            ' Synchronous loading makes the document usable as soon as loadXML returns.
            XMLdoc.async = False
            XMLdoc.resolveExternals = False
            XMLdoc.loadXML(sXML)

        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub
   
    '----------------------------------------------------------------------------------------------------------------
    '----------------------------------------------- SYNCHRONOUS MODULE CALL ----------------------------------------
    '----------------------------------------------------------------------------------------------------------------
    'Read From currently deserialized XML message
    'read action AnswerNeeded field and SyncID field
    Public Function syncGetResult(ByRef outMySyncID As Long, ByRef outAnswer As String) As Boolean

        Try
            Dim Answer As MSXML2.IXMLDOMNode
            Dim Root As MSXML2.IXMLDOMNode
            ' Reads whatever XMLdoc currently holds, normally a reply loaded with LoadXML. The
            ' outputs are not reset, so tags missing from the message leave the caller's values
            ' unchanged.
            Root = XMLdoc.documentElement

            'read the XML message
            If Not Root Is Nothing Then
                For Each Answer In Root.childNodes
                    With Answer
                        If .baseName = "SyncID" Then
                            ' CLng throws on non-numeric text. The Catch then returns False,
                            ' possibly after an earlier Answer element has already set outAnswer.
                            outMySyncID = CLng(.text)
                        ElseIf .baseName = "Answer" Then
                            ' A text-only Answer such as <Answer>OK</Answer> still has a child,
                            ' its text node, so the whole element with its tags is returned. Only
                            ' an empty Answer yields .text, which is empty.
                            outAnswer = IIf(.hasChildNodes(), .xml, .text).ToString()
                        End If
                    End With
                Next
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            Return False
        End Try
    End Function


    'Load the XML with a given command
    Public Sub InitXml(Optional ByVal Cmd As String = "", Optional ByVal WithoutSOC As Boolean = False)
        Try
            XMLdoc.async = False

            ' The new document replaces all earlier content of XMLdoc, so children added before
            ' this call are discarded. Cmd becomes the root name; for example, InitXml("Ack")
            ' loads <Ack></Ack>.
            If Cmd = "" Then
                XMLdoc.loadXML("<query></query>")
            Else
                XMLdoc.loadXML("<" & Cmd & "></" & Cmd & ">")
            End If
        Catch ex As Exception
            If Err.Number <> -2147467259 Then
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub


End Class
