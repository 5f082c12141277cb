' Keeps the latest active-alarm XML document, counts its alarms for red and green buttons, and
' parses it into ActiveAlarmData objects. Refresh_aaXML and SetAAXML load a document and then call
' GetAlarmCounters; ParseAAXML reads that same stored document later, so a load must come first or
' it returns Nothing. In multi-site mode each document comes from one server, named by the root's
' server attribute, and per-server hashtables keep that server's counts, alarms and documents so
' totals and lists merge all the user's servers. Errors are reported through DDSComOper and become
' False or Nothing.
Option Strict On
Imports System.Windows.Forms
Imports System
Imports System.Xml
Imports System.Collections
Imports CollectionBase
Imports System.Math
Imports DispUtilities
Imports System.IO.Ports

''' <summary>
'''     Parse and handle both aaxml and update aaxml
''' </summary>
''' <remarks>This module inherit from DDSXMLmodule.
''' It implements DDSXML methods for Active Alarms and Active Updates</remarks>
Public Class DDSAAXML
    Inherits DDSXMLmodule

    ''' <summary>
    ''' Red counts keyed by server name, one entry per server counted in multi-site mode; summed by
    ''' PrepareMultiSiteNbRedAndGreen.
    ''' </summary>
    Private NbRedServersNameCollection As Hashtable
    ''' <summary>
    ''' Green counts, kept the same way as the red table above.
    ''' </summary>
    Private NbGreenServersNameCollection As Hashtable
    Private isMultiSiteMode As Boolean
    ''' <summary>
    ''' Socs the user may see. Lookups box the soc as Long, so entries must be stored as Long to
    ''' match.
    ''' </summary>
    Private UserSocsArrList As ArrayList
    ''' <summary>
    ''' Server names with site suffixes. Item i pairs with SitesArrList item i, so SitesArrList must
    ''' be at least as long as this list.
    ''' </summary>
    Private UserServersArrList As ArrayList
    Private SitesArrList As ArrayList

    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    Private objUtils As DDSUtils
    ''' <summary>
    ''' Most recently loaded alarm document; replaced only by a successful load in Refresh_aaXML or
    ''' SetAAXML.
    ''' </summary>
    Public WS_aaXMLDotNet As XmlDocument
    ''' <summary>
    ''' Alarms from the last parse keyed by id; in multi-site mode it is replaced by the merge
    ''' across the user's servers.
    ''' </summary>
    Public AALastCollection As Hashtable
    ''' <summary>
    ''' Per-server tables of alarms keyed by id, each stored under its server name.
    ''' </summary>
    Public MultiSiteAALastCollection As Hashtable
    ''' <summary>
    ''' Per-server ArrayLists of parsed alarms, merged by PrepareMultiSiteAAXMLList.
    ''' </summary>
    Public AALastServerNamesCollection As Hashtable
    ''' <summary>
    ''' Per-server alarm documents; an entry stays only while that server's last parsed document had
    ''' alarm nodes.
    ''' </summary>
    Public MultiSiteWS_aaXMLDotNetCollection As Hashtable
    ''' <summary>
    ''' Server named by the current document's root; it is the key for every per-server table.
    ''' </summary>
    Public lastSpreadServerName As String

    Public Sub New(ByVal inObjComOper As DDSComOper, ByVal IsMultiSite As Boolean, _
                    ByVal UserSocsArrList As ArrayList, ByVal UserServersArrList As ArrayList, _
                    ByVal SitesArrList As ArrayList)
        MyBase.New()
        Try
            ' Prefix for error contexts; each catch appends the failing method's name.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            AALastServerNamesCollection = New Hashtable
            MultiSiteWS_aaXMLDotNetCollection = New Hashtable
            lastSpreadServerName = Nothing
            AALastCollection = New Hashtable
            MultiSiteAALastCollection = New Hashtable
            objComOper = inObjComOper
            objUtils = New DDSUtils(objComOper)
            NbGreenServersNameCollection = New Hashtable
            NbRedServersNameCollection = New Hashtable
            isMultiSiteMode = IsMultiSite
            Me.UserSocsArrList = UserSocsArrList
            Me.UserServersArrList = UserServersArrList
            Me.SitesArrList = SitesArrList
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' objComOper may still be Nothing when the failure came before its assignment.
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    '''     Convert AlarmValue (Acknowlegded = 1, Left Open Too Long = 0, Forced = 0) into AlarmAnimationStates object
    ''' </summary>
    ''' <param name="AlarmValue">String, can be "0" or a "1"</param>
    ''' <param name="AlarmType">Type of alarm : START of alarm or END of alarm</param>
    ''' <returns>Forced (Start + 0), LeftOpenTooLong (End + 0) or Acknowledged (Start or End + 1) 
    '''     in AlarmAnimationStates format
    ''' </returns>
    Public Function ConvertToAlarmStatusTypes(ByVal AlarmValue As String, _
                        ByVal AlarmType As ActiveAlarmData.AlarmTypes) As DDSAttachments.AlarmAnimationStates
        Try
            ' Worked cases: "0" with StartofAlarm gives Forced, "0" with any other type gives
            ' LeftOpenTooLong, "1" gives Acknowledged whatever the type, and any other text, such
            ' as "2" or " 1", gives aaErrorValue.
            Select Case AlarmValue
                Case "0"
                    If AlarmType = ActiveAlarmData.AlarmTypes.StartofAlarm Then
                        Return DDSAttachments.AlarmAnimationStates.Forced
                    Else
                        Return DDSAttachments.AlarmAnimationStates.LeftOpenTooLong
                    End If
                Case "1"
                    Return DDSAttachments.AlarmAnimationStates.Acknowledged
                Case Else
                    Return DDSAttachments.AlarmAnimationStates.aaErrorValue
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    '''     Get alarm numbers to display in buttons (green and red)
    ''' </summary>
    Public Function GetAlarmCounters(ByVal App_userSOC As Integer, _
                                    ByRef outNbRed As Integer, ByRef outNbGreen As Integer) As Boolean
        Dim AANode As XmlNode, TreeViewNode As XmlNode
        Try
            ' Counters start at zero. A failure further on leaves whatever was counted so far, and
            ' False is returned.
            outNbRed = 0
            outNbGreen = 0
            lastSpreadServerName = GetLastSpreadServerName()
            ' This server's previous counts are dropped first and fresh ones are stored only after
            ' counting, so a failed count leaves no stale values in the totals.
            objUtils.RemoveFromCollection(NbRedServersNameCollection, lastSpreadServerName)
            objUtils.RemoveFromCollection(NbGreenServersNameCollection, lastSpreadServerName)
            If Not WS_aaXMLDotNet Is Nothing Then
                TreeViewNode = WS_aaXMLDotNet.DocumentElement
                If Not TreeViewNode Is Nothing Then
                    For Each AANode In TreeViewNode.ChildNodes
                        With AANode
                            ' Single-site mode compares the soc attribute as text with the user's
                            ' soc; multi-site mode accepts any soc in UserSocsArrList. A node
                            ' lacking soc or aa throws and ends the count with False.
                            If (isMultiSiteMode = False AndAlso .Attributes("soc").Value = Trim(App_userSOC.ToString)) OrElse _
                            (isMultiSiteMode = True AndAlso UserSocsArrList.Contains(CLng(.Attributes("soc").Value))) Then
                                ' An aa value of 1 counts green; any other number counts red. For
                                ' example, values 1, 0, 1 give green 2 and red 1.
                                If CLng(.Attributes("aa").Value) = 1 Then
                                    outNbGreen += 1
                                Else
                                    outNbRed += 1
                                End If
                            End If
                        End With
                    Next
                    If isMultiSiteMode Then
                        ' Swaps this server's own counts for the totals over all of the user's
                        ' servers.
                        PrepareMultiSiteNbRedAndGreen(outNbRed, outNbGreen)
                    End If
                End If
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    '''     Parse Acive Alarm XML file
    ''' </summary>
    ''' <returns>ArrayList of ActiveAlarmData</returns>
    ''' <remarks>Calls the class ActiveAlarmData to create ActiveAlarmData objects and insert them into the ArrayList</remarks>
    Public Function ParseAAXML(ByVal objTranslation As DDSTranslation) As ArrayList
        Dim alarmDate As String, alarmText As String, atype As String, aaValue As String, soc As String, id As String
        Dim prio As String, alm As ActiveAlarmData
        Dim aa As XmlNode, xmNodeList As XmlNodeList
        Dim ActiveAlarmArrayList As ArrayList
        Dim tmpDate1 As DateTime
        Dim tmpDate As Date
        Dim AANodeAttsCollection As XmlAttributeCollection
        Dim i As Integer
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' Only multi-site mode sets the name again below, so a single-site parse tags each
            ' alarm with Nothing as its server.
            lastSpreadServerName = Nothing
            ActiveAlarmArrayList = New ArrayList
            ' Cleared before the early returns, so those returns leave the id table empty.
            AALastCollection.Clear()
            Dim xmlD As New XmlDocument
            ' Nothing means no document was ever loaded. An empty document gives an empty list
            ' instead.
            If WS_aaXMLDotNet Is Nothing Then
                Return Nothing
            End If
            If WS_aaXMLDotNet.InnerXml = "" Then
                Return ActiveAlarmArrayList
            End If
            ' Parses a copy of the stored document with no resolver, so external references are
            ' not fetched and the stored document is untouched.
            xmlD.XmlResolver = Nothing
            xmlD.LoadXml(WS_aaXMLDotNet.InnerXml)
            ' Selects every child element of an aa root. A root with another name yields no nodes.
            xmNodeList = xmlD.SelectNodes("/aa/*")
            If isMultiSiteMode Then
                lastSpreadServerName = GetLastSpreadServerName()
                ' A server whose document has no alarms loses its stored document and its alarm
                ' table, so it drops out of the merged results.
                If xmNodeList.Count > 0 Then
                    objUtils.AddToCollection(MultiSiteWS_aaXMLDotNetCollection, lastSpreadServerName, WS_aaXMLDotNet)
                Else
                    objUtils.RemoveFromCollection(MultiSiteWS_aaXMLDotNetCollection, lastSpreadServerName)
                    objUtils.RemoveFromCollection(MultiSiteAALastCollection, lastSpreadServerName)
                End If
            End If
            ' Walks the nodes from last to first, so the list comes out in reverse document order:
            ' nodes A, B, C give C, B, A.
            For i = xmNodeList.Count - 1 To 0 Step -1
                aa = xmNodeList(i)
                AANodeAttsCollection = aa.Attributes
                soc = AANodeAttsCollection.GetNamedItem("soc").Value
                ' This soc filter applies in both modes, unlike the count in GetAlarmCounters.
                If Not UserSocsArrList.Contains(CLng(soc)) Then
                    Continue For
                End If
                ' GetNamedItem returns Nothing for an absent attribute, so a node lacking any of
                ' these attributes ends the whole parse with Nothing.
                id = AANodeAttsCollection.GetNamedItem("id").Value
                alarmText = AANodeAttsCollection.GetNamedItem("name").Value
                aaValue = AANodeAttsCollection.GetNamedItem("aa").Value
                alarmDate = AANodeAttsCollection.GetNamedItem("date").Value
                Try
                    tmpDate = Nothing
                    ' The invariant culture keeps "/" as the separator. Text that does not match this
                    ' pattern is treated as an OLE Automation day number.
                    tmpDate = Date.ParseExact(alarmDate, "dd/MM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                    ' The parsed date is stored as text in the current culture's default format.
                    alarmDate = tmpDate.ToString
                Catch ex As ArgumentException
                    ' Reached only for an ArgumentException; commas become points before the text
                    ' is converted as a day number.
                    alarmDate = alarmDate.ToString.Replace(",", ".")
                    tmpDate1 = DateTime.FromOADate(CDbl(alarmDate))
                    alarmDate = tmpDate1.ToString
                Catch ex As Exception
                    ' A format mismatch lands here. The decimal point is turned into the current
                    ' culture's separator before conversion, e.g. "45000.5" becomes "45000,5" where
                    ' the separator is a comma. If conversion still fails, the error leaves the
                    ' loop and the whole call returns Nothing.
                    alarmDate = alarmDate.ToString.Replace(".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                    tmpDate1 = DateTime.FromOADate(CDbl(alarmDate))
                    alarmDate = tmpDate1.ToString
                End Try
                ' Priority and alarm type are read only after the date has been converted.
                prio = AANodeAttsCollection.GetNamedItem("prio").Value
                atype = AANodeAttsCollection.GetNamedItem("atype").Value
                ' Each alarm is tagged with the current server name, which is Nothing outside
                ' multi-site mode.
                alm = New ActiveAlarmData(objTranslation, objComOper, id, alarmText, aaValue, alarmDate, prio, atype, lastSpreadServerName)
                ' The id table gives lookups by id; the list below keeps the alarms in loop order.
                objUtils.AddToCollection(AALastCollection, id, alm)
                ActiveAlarmArrayList.Add(alm)
            Next
            If Not isMultiSiteMode Then
                Return ActiveAlarmArrayList
            End If
            ' In multi-site mode the id table and the returned list are both merged across the
            ' user's servers.
            AALastCollection = PrepareMultiSiteAALastCollection()
            Return PrepareMultiSiteAAXMLList(ActiveAlarmArrayList, UserServersArrList)
        Catch ex As Xml.XmlException
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Parsing Error:" & ex.Message, ddsErrContext)
            Return Nothing
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    '''     Creates a XML Dot Net Document of Active Alarms from an xml string 
    '''     Then calls GetAlarmCounters to have the alarm counter
    ''' </summary>
    ''' <param name="sXML">XML string to convert to XmlDocument</param>
    ''' <returns>boolean</returns>
    Public Function Refresh_aaXML(ByVal sXML As String, ByVal appUserSoc As Integer, _
                                      ByRef outNbRed As Integer, ByRef outNbGreen As Integer) As Boolean
        Try
            ' The new document is assigned only after LoadXml succeeds. On malformed XML the
            ' previous alarms are kept.
            Dim newAADoc As New XmlDocument
            ' No resolver is set, so DTDs or external entities named in the text are not fetched.
            newAADoc.XmlResolver = Nothing
            newAADoc.LoadXml(sXML)
            WS_aaXMLDotNet = newAADoc
            ' The counters come from the newly stored document, and a False from GetAlarmCounters
            ' is passed on.
            If Not GetAlarmCounters(appUserSoc, outNbRed, outNbGreen) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function
    ''' <summary>
    '''     Creates a XML Dot Net Document of Active Alarms from an xml string 
    '''     Then calls GetAlarmCounters to have the alarm counter
    ''' </summary>
    ''' <param name="sXML">XML string to convert to XmlDocument</param>
    ''' <returns>boolean</returns>
    Public Function SetAAXML(ByVal sXML As String, ByVal appUserSoc As Integer, _
                                      ByRef outNbRed As Integer, ByRef outNbGreen As Integer) As Boolean
        Try
            ' Same steps as Refresh_aaXML.
            Dim newAADoc As New XmlDocument
            newAADoc.XmlResolver = Nothing
            newAADoc.LoadXml(sXML)
            WS_aaXMLDotNet = newAADoc
            ' The counters are read from the document just stored; failure there gives False
            ' without undoing the load.
            If Not GetAlarmCounters(appUserSoc, outNbRed, outNbGreen) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    Private Function PrepareMultiSiteAALastCollection() As Hashtable
        Dim CheckedServernames As ArrayList, ServerAALastCollection As Hashtable
        Dim ServerAALastCollection2 As Hashtable, ServerName As String
        Dim i As Integer
        Try
            ' Only a non-empty table is stored for this server. An empty one removes its entry.
            If Not (AALastCollection Is Nothing OrElse AALastCollection.Count <= 0) Then
                objUtils.AddToCollection(MultiSiteAALastCollection, lastSpreadServerName, AALastCollection)
            Else
                objUtils.RemoveFromCollection(MultiSiteAALastCollection, lastSpreadServerName)
            End If
            ' A fresh merged table is built each call rather than editing any stored table.
            ServerAALastCollection2 = New Hashtable
            CheckedServernames = New ArrayList
            For i = 0 To UserServersArrList.Count - 1
                ' Strips the site suffix using the paired site entry, so the key matches how
                ' server names are stored.
                ServerName = DDSUtils.RemoveSiteSuffix(CStr(UserServersArrList.Item(i)), SitesArrList.Item(i).ToString)
                ' Entries that reduce to the same server name are merged only once.
                If Not CheckedServernames.Contains(ServerName) Then
                    If (MultiSiteAALastCollection.Contains(ServerName) AndAlso _
                            Not (MultiSiteAALastCollection.Item(ServerName) Is Nothing)) Then
                        ' Every alarm of each distinct user server that has a stored table is
                        ' copied into the merged table by id.
                        ServerAALastCollection = CType(MultiSiteAALastCollection.Item(ServerName), Hashtable)
                        For Each AAId As String In ServerAALastCollection.Keys
                            objUtils.AddToCollection(ServerAALastCollection2, AAId, CType(ServerAALastCollection.Item(AAId), ActiveAlarmData))
                        Next
                    End If
                    CheckedServernames.Add(ServerName)
                End If
            Next
            ' Servers absent from UserServersArrList contribute nothing even if a table is stored
            ' for them.
            Return ServerAALastCollection2
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    Private Sub PrepareMultiSiteNbRedAndGreen(ByRef outNbRed As Integer, ByRef outNbGreen As Integer)
        Dim ServerName As String, CheckedServernames As ArrayList, i As Integer
        Try
            ' This server's counts are stored under its name before the outputs are reused as
            ' running totals.
            objUtils.AddToCollection(NbRedServersNameCollection, lastSpreadServerName, outNbRed)
            objUtils.AddToCollection(NbGreenServersNameCollection, lastSpreadServerName, outNbGreen)
            outNbGreen = 0
            outNbRed = 0
            CheckedServernames = New ArrayList
            For i = 0 To UserServersArrList.Count - 1
                ServerName = DDSUtils.RemoveSiteSuffix(CStr(UserServersArrList.Item(i)), SitesArrList.Item(i).ToString)
                ' Both forms of each server name go to the main form's log file on every count.
                frmMain.objLogFile.WriteLineToTextFile(Now.ToString & ":Server with suffix = '" & UserServersArrList.Item(i).ToString & "'")
                frmMain.objLogFile.WriteLineToTextFile(Now.ToString & ":Server without suffix = '" & ServerName & "'")
                If Not CheckedServernames.Contains(ServerName) Then
                    If (NbRedServersNameCollection.Contains(ServerName)) Then
                        ' Example: stored red counts A=2 and B=1 with user servers A and B give
                        ' outNbRed 3; a server with no stored entry adds nothing.
                        outNbRed = outNbRed + CInt(NbRedServersNameCollection.Item(ServerName))
                    End If
                    If (NbGreenServersNameCollection.Contains(ServerName)) Then
                        outNbGreen = outNbGreen + CInt(NbGreenServersNameCollection.Item(ServerName))
                    End If
                    CheckedServernames.Add(ServerName)
                End If
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Function PrepareMultiSiteAAXMLList(ByVal AAXMLList As ArrayList, ByVal UserServersArrList As ArrayList) As ArrayList
        Dim ServerName As String, CheckedServernames As ArrayList
        Dim i, j As Integer, alm As ActiveAlarmData
        Dim alm1, alm2 As DateTime
        Dim MultiSiteAAXMLList As ArrayList
        Try
            ' The server's previous list is always dropped and only a non-empty new list is
            ' stored, so a server with no visible alarms drops out.
            If Not (lastSpreadServerName Is Nothing) Then
                objUtils.RemoveFromCollection(AALastServerNamesCollection, lastSpreadServerName)
                If (AAXMLList.Count > 0) Then
                    objUtils.AddToCollection(AALastServerNamesCollection, lastSpreadServerName, AAXMLList)
                End If
            End If
            MultiSiteAAXMLList = New ArrayList
            CheckedServernames = New ArrayList
            ' Stored lists are joined in the order of UserServersArrList, each distinct server
            ' once.
            For i = 0 To UserServersArrList.Count - 1
                ServerName = DDSUtils.RemoveSiteSuffix(CStr(UserServersArrList.Item(i)), SitesArrList.Item(i).ToString)
                If Not CheckedServernames.Contains(ServerName) Then
                    If (AALastServerNamesCollection.Contains(ServerName)) Then
                        MultiSiteAAXMLList.AddRange(CType(AALastServerNamesCollection.Item(ServerName), ArrayList))
                    End If
                    CheckedServernames.Add(ServerName)
                End If
            Next
            ' trier par date 
            For i = 0 To MultiSiteAAXMLList.Count - 1
                ' Exchange sort into newest-first order: each pass leaves the latest remaining
                ' date at position i, and alm1 follows the item swapped in. Dates 1, 3, 2 become
                ' 3, 1, 2 after the first pass and 3, 2, 1 after the second. AlarmDate must
                ' convert to DateTime, or the whole merge returns Nothing.
                alm1 = CType(CType(MultiSiteAAXMLList.Item(i), ActiveAlarmData).AlarmDate, DateTime)
                For j = i + 1 To MultiSiteAAXMLList.Count - 1
                    alm2 = CType(CType(MultiSiteAAXMLList.Item(j), ActiveAlarmData).AlarmDate, DateTime)
                    ' Only a strictly earlier date at i causes a swap, so equal dates keep their
                    ' relative positions within a pass.
                    If Date.Compare(alm1, alm2) < 0 Then
                        alm = CType(MultiSiteAAXMLList.Item(i), ActiveAlarmData)
                        MultiSiteAAXMLList.Item(i) = MultiSiteAAXMLList.Item(j)
                        MultiSiteAAXMLList.Item(j) = alm
                        alm1 = alm2
                    End If
                Next
            Next
            Return MultiSiteAAXMLList
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the "server" attribute of the document's root element. Any failure gives Nothing,
    ''' and the field is cleared as a side effect.
    ''' </summary>
    Private Function GetLastSpreadServerName() As String
        Try
            lastSpreadServerName = Nothing
            If WS_aaXMLDotNet Is Nothing OrElse WS_aaXMLDotNet.ChildNodes.Count = 0 Then
                ' The modal message box blocks the calling thread until it is closed.
                MsgBox("server name is empty!")
                Return Nothing
            End If
            ' A root without a server attribute throws here and ends in the catch below.
            Return WS_aaXMLDotNet.DocumentElement.Attributes("server").Value
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
End Class
