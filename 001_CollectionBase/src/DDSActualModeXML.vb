Imports System
Imports System.Xml
Imports MSXML2
Imports System.Collections
Imports Microsoft.VisualBasic

''' <summary>
''' Holds the status XML in an MSXML document and a Hashtable keyed by child element name (for
''' example "out3") with the mode read from that element.
''' </summary>
Public Class DDSActualModeXML
    Inherits DDSXMLmodule

    Private ddsErrContext As String

    Private messageDDSErrContext As String

    'reference to Comm operation object
    Private objComOper As DDSComOper

    'XML objects
    Public WS_ActualModeXML As MSXML2.DOMDocument40
    ''' <summary>
    ''' An empty Hashtable after an empty document, and Nothing when no document was loaded or an
    ''' XmlException occurred.
    ''' </summary>
    Public ActualModeCollection As Hashtable

    '-----------------------------------------------------------------------------
    ' Name     : New
    ' Purpose  : Constructor 
    ' Parameters: none
    ' Returns  : none
    ' Date     : 14/9/2005
    '-----------------------------------------------------------------------------
    Public Sub New()
        Dim ex As Exception
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Later methods report errors through this reference without checking it for Nothing.
            objComOper = frmMain.objComOper

            'Hashtable with relay Name and state
            ActualModeCollection = New Hashtable
        Catch ex
            'Error occured
            ddsErrContext = CStr(IIf(TypeOf messageDDSErrContext Is String, messageDDSErrContext, "")) & Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper Is Nothing Then
            Else
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                  "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try

    End Sub

    '-----------------------------------------------------------------------------
    ' Name     : GetConstantOnOffState
    ' Purpose  : For a given output, this function returns the state:
    '          :  1. Normal
    '          :  2. Relay closed
    '          :  3. Relay opened
    '           For better readability.
    ' Parameters: 
    '  [in]    OutputID : output number
    ' Returns  : RelayConstantOnOffStates
    ' Date     : 327/9/2005
    '-----------------------------------------------------------------------------
    Public Function GetConstantOnOffState(ByVal OutputID As Long) As DDSAttachments.RelayConstantOnOffStates
        ' OutputID of zero or less is reported and treated as Normal. An unknown output is treated
        ' as Normal without a report. If ActualModeCollection is Nothing, ContainsKey throws, the
        ' error is reported, and the enumeration's zero value is returned.
        Dim actualModeData As CollectionBase.ActualModeData
        Dim strOutputID As String

        Try
            ' Set first so the shared Catch at the end has the method name.
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name

            'Is Output ID set to Zero
            If OutputID <= 0 Then
                objComOper.SendErrorToAm5("0", "OutputID = 0!", ddsErrContext)
                Return DDSAttachments.RelayConstantOnOffStates.Normal

            Else
                ' For example, OutputID 12 gives the key "out12", which must match the element
                ' name in the status XML.
                strOutputID = "out" & OutputID.ToString

                If ActualModeCollection.ContainsKey(strOutputID) Then
                    'Read the Relay State from the Relay index
                    actualModeData = CType(ActualModeCollection.Item(strOutputID), CollectionBase.ActualModeData)
                    If Not actualModeData Is Nothing Then
                        Return ConvertToConstantOnOffState(actualModeData.StrConstantOnOffState)
                    Else
                        objComOper.SendErrorToAm5("0", "OutputID not found in ActualModeCollection!", ddsErrContext)
                        Return DDSAttachments.RelayConstantOnOffStates.Normal
                    End If
                Else
                    'Output not found in state collection. Set it to be normal
                    Return DDSAttachments.RelayConstantOnOffStates.Normal
                End If 'ActualModeCollection.ContainsKey(strOutputID) Then
            End If 'OutputID <= 0 Then

        Catch ex As Exception
            'Error occured
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
             "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    '-----------------------------------------------------------------------------
    ' Name     : Refresh_ActualModeXML
    ' Purpose  : set the ActualModeXML object
    ' Parameters: 
    '  [in]    sXML : , string of xml
    ' Returns  : none
    ' Date     : 11/06/2006
    '-----------------------------------------------------------------------------
    Public Sub Refresh_ActualModeXML(ByVal sXML As String)
        ' Loads the document without parsing it, so ActualModeCollection keeps its previous
        ' entries until ParseActualModeXML runs.
        Try
            'load ws of am status into dom
            WS_ActualModeXML = New MSXML2.DOMDocument40Class()
            ' External DTDs and entities are not fetched while loading.
            WS_ActualModeXML.resolveExternals = False
            ' MSXML loadXML reports malformed input through its Boolean result rather than an
            ' exception. That result is ignored here, so bad input leaves an empty document.
            WS_ActualModeXML.loadXML(sXML)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    ' Name     : SetActualModeXML
    ' Purpose  : set the ActualModeXML and parse it
    ' Parameters: 
    '  [in]    sXML : , string of xml
    ' Returns  : none
    ' Date     : 17/5/2006
    '-----------------------------------------------------------------------------
    Public Sub SetActualModeXML(ByVal sXML As String)
        Try
            'load ws of am status into dom
            WS_ActualModeXML = New MSXML2.DOMDocument40Class()
            WS_ActualModeXML.resolveExternals = False
            WS_ActualModeXML.loadXML(sXML)

            ' The Boolean result of the parse is ignored.
            ParseActualModeXML()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    '-----------------------------------------------------------------------------
    ' Name     : ParseActualModeXML
    ' Purpose  : parse the ActualModeXML
    ' Parameters: 
    ' Returns  : boolean true if successful 
    ' Date     : 17/5/2006
    '-----------------------------------------------------------------------------
    Public Function ParseActualModeXML() As Boolean

        Try
            Dim vchildnode As System.Xml.XmlNode
            Dim StrState, StrName As String

            'Hashtable with relay Name and state
            ActualModeCollection = New Hashtable

            Dim doc As New Xml.XmlDocument
            ' No external resources are resolved when the text is parsed again with System.Xml.
            doc.XmlResolver = Nothing

            'need to use load for xml dom parser
            '(except for id/idref, all other parser returns empty list of attributes for elements without attributes .....)
            If WS_ActualModeXML Is Nothing Then
                ActualModeCollection = Nothing
                Return False
            End If
            If WS_ActualModeXML.xml = "" Then
                Return False
            End If
            ' The MSXML document is serialised and parsed again with System.Xml.
            doc.LoadXml(WS_ActualModeXML.xml)

            ' Iterate thru document and parse InputData structure
            For Each vchildnode In doc.SelectNodes("am").Item(0).ChildNodes
                StrName = vchildnode.Name
                ' Every child must carry a "mode" attribute. A missing attribute or a non-element
                ' child throws, and the collection keeps only the entries added so far.
                StrState = vchildnode.Attributes.GetNamedItem("mode").Value.ToString

                'Add values to relay collection
                ActualModeCollection.Add(StrName, New CollectionBase.ActualModeData(StrName, StrState))
            Next

            Return True

        Catch ex As Xml.XmlException
            'reset collection
            ActualModeCollection = Nothing
            'Error occured
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
            ' After this, GetConstantOnOffState fails on the Nothing collection and reports
            ' through its own Catch.
            Return False
        End Try
    End Function

    '-----------------------------------------------------------------------------
    ' Name     : ConvertToConstantOnOffState
    ' Purpose  : Convert a given value to constant on/off state as in
    '          : RelayConstantOnOffStates enumeration
    ' Parameters: 
    '  [in]    ActualModeXMLValue :  Value which should be converted
    ' Returns  : RelayConstantOnOffStates
    ' Date     : 11/06/2006
    '-----------------------------------------------------------------------------
    Private Function ConvertToConstantOnOffState(ByVal ActualModeXMLValue As String) As DDSAttachments.RelayConstantOnOffStates
        Try

            ' Values are matched as text: "1" is Normal, "6" is always open, "7" is always closed.
            ' Anything else, such as "06" or an empty string, is treated as Normal.
            Select Case ActualModeXMLValue
                Case "1"
                    Return DDSAttachments.RelayConstantOnOffStates.Normal
                Case "6"
                    Return DDSAttachments.RelayConstantOnOffStates.RelayAlwaysOpen
                Case "7"
                    Return DDSAttachments.RelayConstantOnOffStates.RelayAlwaysClosed
                Case Else
                    'Nothing is found 
                    Return DDSAttachments.RelayConstantOnOffStates.Normal
            End Select

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

End Class
