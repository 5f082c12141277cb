' Loads, when built, the controller rows for one site (or for all sites in multisite mode) and a
' table of network names, each keyed for lookup, and holds shared settings for drawing network
' names. The constructor first takes the communication object from the main form, so that failures
' in the two loaders can be sent to SendErrorToAm5 with the exception's HRESULT; when that object
' is Nothing, errors are dropped. Each loader catches its own exceptions and returns Nothing on
' failure, and with no names table GetNetworkName returns Nothing for every ID.
Imports System.Runtime.InteropServices

Public Class WELDAVIKControllersComm
    Public Const NetworkNameFontSize As Single = 10
    ''' <summary>
    ''' These are Shared, so each constructor call resets them for every instance; before the first
    ''' instance is built they hold the default empty Color and SizeF values.
    ''' </summary>
    Public Shared NetworkNameFontColor As System.Drawing.Color
    Public Shared NetworkNameLineColor As System.Drawing.Color
    Public Const IsNetworkNameFontStyleBold As Boolean = True
    Public Shared NetworkNameSizeToText As System.Drawing.SizeF

    Public Const NETWORK_MAP_CONTROLLER_TAG As Long = 251
    Public Const CONTROLLER_NAME As String = "GreenController"
    Public CTRLCommDtb As System.Data.DataTable
    Private prvNetworksNameDtb As System.Data.DataTable
    Private objComOper As WELDAVIKComOper
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String 'General error prefix message that must be concat to a particular error message  

    ''' <summary>
    ''' MapSoc and IsMultiSite go straight to LoadCTRLCommDtb; both loaders catch their own errors,
    ''' so the drawing settings below are still assigned when a load fails.
    ''' </summary>
    Public Sub New(ByVal MapSoc As Integer, ByVal IsMultiSite As Boolean)

        Try
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            CTRLCommDtb = LoadCTRLCommDtb(MapSoc, IsMultiSite)
            prvNetworksNameDtb = LoadNetworksNames()

            NetworkNameFontColor = Drawing.Color.Brown
            NetworkNameLineColor = Drawing.Color.Transparent
            NetworkNameSizeToText = System.Drawing.SizeF.Empty
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Has no condition: it returns True for every instance.
    ''' </summary>
    Public ReadOnly Property ShouldUpdateControllersState() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Function GetNetworkName(ByVal NetID As Long) As String
        Try
            If prvNetworksNameDtb Is Nothing Then
                Return Nothing
            End If
            ' Contains and Find rely on the ID_NET primary key set by LoadNetworksNames; for
            ' example, with NetID 5 present, that row's Name is returned as text, while an unknown
            ' ID falls through to the final Return Nothing.
            If prvNetworksNameDtb.Rows.Contains(NetID) Then
                Return prvNetworksNameDtb.Rows.Find(NetID)("Name").ToString
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
        ' Reached both for an ID with no row and after a reported exception, so a caller cannot
        ' tell these apart.
        Return Nothing
    End Function


    ''' <summary>
    ''' Besides returning the table, it also stores it in the public CTRLCommDtb field, so any later
    ''' call replaces the table this instance holds.
    ''' </summary>
    Public Function LoadCTRLCommDtb(ByVal MapSoc As Integer, ByVal IsMultiSite As Boolean) As System.Data.DataTable
        Dim objDDSDB As DDSDB
        Dim arr As ArrayList
        Dim PrimaryKeys(0) As System.Data.DataColumn

        Try
            objDDSDB = New DDSDB
            arr = New ArrayList(1)
            arr.Add(MapSoc)

            'NOTE: In multiSite this table is not per site.
            '      This table contains all sites.
            CTRLCommDtb = objDDSDB.GetRecordsBySOC("Controller", arr, "ID_NET ASC, Address ASC", IsMultiSite)
            ' The ID primary key is set only when DDSDB.IsDataTableEmpty reports rows, so an empty
            ' result is returned without a primary key.
            If Not DDSDB.IsDataTableEmpty(CTRLCommDtb) Then
                PrimaryKeys(0) = CTRLCommDtb.Columns("ID")
                CTRLCommDtb.PrimaryKey = PrimaryKeys
            End If
            Return CTRLCommDtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            Return Nothing
        End Try

    End Function
    Private Function LoadNetworksNames() As System.Data.DataTable
        Dim objDDSDB As DDSDB
        Dim PrimaryKeys(0) As System.Data.DataColumn
        Try
            objDDSDB = New DDSDB
            prvNetworksNameDtb = objDDSDB.GetNetworksName()
            ' Unlike the controller table, this key is set whenever a table comes back, even one
            ' with no rows, which lets GetNetworkName call Rows.Contains on it.
            If prvNetworksNameDtb IsNot Nothing Then
                PrimaryKeys(0) = prvNetworksNameDtb.Columns("ID_NET")
                prvNetworksNameDtb.PrimaryKey = PrimaryKeys
            End If
            Return prvNetworksNameDtb
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            Return Nothing
        End Try
    End Function

End Class
