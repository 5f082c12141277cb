' Caches the Controller table at construction and maps each controller's Active and PollingOK
' flags to a communication animation state. In multi-site mode, only controllers of the given SOC
' are loaded; otherwise every record is loaded. Both are ordered by ID_NET then Address. Lookups
' read only the cached table, so newer values appear only after a new instance is created or
' LoadCTRLCommDtb is called again.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports DotNetTools
Imports DotNetTools.SharedFunctions
Imports DDSAttachments

Public Class WELDAVIKControllersComm
    ''' <summary>
    ''' Cached controller rows, keyed by ID once loaded, and searched by GetControllerCommState.
    ''' </summary>
    Private prvCTRLCommDtb As DataTable
    Private objComOper As WELDAVIKComOper
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String

    Public Sub New(ByVal MapSoc As Integer, ByVal IsMultiSite As Boolean)
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper

            Me.prvCTRLCommDtb = LoadCTRLCommDtb(MapSoc, IsMultiSite)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without consulting any state.
    ''' </summary>
    Public ReadOnly Property ShouldUpdateControllersState() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Assigns the field as well as returning it, so calling this directly also replaces the cache
    ''' that later lookups use.
    ''' </summary>
    Public Function LoadCTRLCommDtb(ByVal MapSoc As Integer, ByVal IsMultiSite As Boolean) As DataTable
        Dim objDatabase As DDSDB
        Dim ObjData(0) As DataColumn
        Dim alPositionStr As ArrayList

        Try
            'open the Controller database
            objDatabase = New DDSDB()
            If IsMultiSite Then
                ' Filter by Soc
                alPositionStr = New ArrayList(1)
                ' The SOC filter is passed as a single-element list.
                alPositionStr.Add(MapSoc)
                prvCTRLCommDtb = objDatabase.GetRecordsBySOC("Controller", alPositionStr, "ID_NET ASC, Address ASC", IsMultiSite)
            Else
                'Collect all available controllers info from Database
                prvCTRLCommDtb = objDatabase.GetAllRecords("Controller", "ID_NET ASC, Address ASC")
            End If

            ' Rows.Find below needs a primary key. The ID column is set as the key only when the
            ' table has rows.
            If Not WELDAVIKGenericDB.IsDataTableEmpty(prvCTRLCommDtb) Then
                'you need define table primary key for using dll.datatable.find method 
                ObjData(0) = prvCTRLCommDtb.Columns("ID")
                prvCTRLCommDtb.PrimaryKey = ObjData
            End If

            Return prvCTRLCommDtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function

    Public Function GetControllerCommState(ByVal ControllerID As Long) As CommunicationAnimationStates
        Dim objRow As DataRow
        Dim blnConfigActive As Boolean
        Dim blnCommStateOK As Boolean

        Try

            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name

            ' An empty or missing table yields OK, so no controller shows an error overlay in that
            ' case.
            If WELDAVIKGenericDB.IsDataTableEmpty(prvCTRLCommDtb) Then
                Return CommunicationAnimationStates.OK
            End If

            'get controller record from the configured controllers in the table
            objRow = prvCTRLCommDtb.Rows.Find(ControllerID)

            ' An ID that is not in the cached table also yields OK rather than an error.
            If objRow Is Nothing Then
                Return CommunicationAnimationStates.OK
            End If

            'from the controller record get configuration status and communication state
            blnConfigActive = (CByte(objRow.Item("Active")) = 1)
            blnCommStateOK = (blnConfigActive AndAlso CByte(objRow.Item("PollingOK")) = 1) 'communication state 

            ' Active 0 gives NotActive whatever PollingOK is. Active 1 with PollingOK 1 gives OK.
            ' Active 1 with any other PollingOK gives CommError.
            If CBool(blnConfigActive = False) Then
                Return CommunicationAnimationStates.NotActive
            ElseIf CBool(blnCommStateOK = True) Then
                Return CommunicationAnimationStates.OK
            Else
                Return CommunicationAnimationStates.CommError
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

End Class
