Option Explicit On
Imports System.Data.OleDb

''' <summary>
''' Holds one operator's saved map view: layer visibility, magnification, overview rectangle and
''' last map. Values missing from the database fall back to the defaults below.
''' </summary>
Public Class DDSUsersProfile

    ''' <summary>
    ''' Default overview rectangle: left 0, top 75, width 250, height 150, so it spans x 0 to 250
    ''' and y 75 to 225.
    ''' </summary>
    Private DEFAULT_VIEW_PORT_LEFT As Integer = 0
    Private DEFAULT_VIEW_PORT_TOP As Integer = 75
    Private DEFAULT_VIEW_PORT_WIDTH As Integer = 250
    Private DEFAULT_VIEW_PORT_HEIGHT As Integer = 150

    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper

    Private prvUserID As Long
    Private prvIsNetworksLayerVisible As Boolean
    Private prvIsControllersLayerVisible As Boolean
    Private prvIsDoorsLayerVisible As Boolean
    Private prvIsInputsLayerVisible As Boolean
    Private prvIsOutputsLayerVisible As Boolean
    Private prvIsCamerasLayerVisible As Boolean
    Private prvDiagramMagnification As Long
    Private prvViewportLeft As Long
    Private prvViewportTop As Long
    Private prvViewportWidth As Long
    Private prvViewportHeight As Long
    Private prvLastRecentlyInusedMapID As Long


    ''' <summary>
    ''' Constructor. Set the local variables to their initial values.
    ''' </summary>
    Public Sub New(ByVal UserID As Long)
        Try
            Me.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"
            objComOper = frmMain.objComOper
            prvUserID = UserID
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Load the current user's profile from the database.
    ''' </summary>
    Public Function LoadUserProfile() As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim objDDSDB As New DDSDB
            Dim objDataTable As DataTable

            ' Defaults are set first. A missing profile row then leaves every layer visible,
            ' magnification 100 and the default overview rectangle.
            prvIsNetworksLayerVisible = True
            prvIsControllersLayerVisible = True
            prvIsDoorsLayerVisible = True
            prvIsInputsLayerVisible = True
            prvIsOutputsLayerVisible = True
            prvIsCamerasLayerVisible = True
            prvDiagramMagnification = 100
            prvViewportLeft = DEFAULT_VIEW_PORT_LEFT
            prvViewportTop = DEFAULT_VIEW_PORT_TOP
            prvViewportWidth = DEFAULT_VIEW_PORT_WIDTH
            prvViewportHeight = DEFAULT_VIEW_PORT_HEIGHT

            ' The key is passed as text, with the column type given separately as "Long".
            objDataTable = objDDSDB.GetByKey("USERS_PROFILE", "User_ID", "Long",
                                             prvUserID.ToString, 1)

            ' A missing profile is not treated as a failure. True is returned with the defaults
            ' already in place.
            If (objDataTable Is Nothing) OrElse (objDataTable.Rows Is Nothing) OrElse _
            (objDataTable.Rows.Count = 0) Then
                'Profile not found (error has already been logged by objDDSDB.GetByKey().
                Return True

            Else
                ' Only a stored 1 makes a layer visible; any other byte hides it. A DBNull in a
                ' flag column makes CByte throw. The Catch then logs it, and the fields not yet
                ' read keep their defaults.
                prvIsNetworksLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Networks_Layer_Visible")) = 1, True, False)
                prvIsControllersLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Controllers_Layer_Visible")) = 1, True, False)
                prvIsDoorsLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Doors_Layer_Visible")) = 1, True, False)
                prvIsInputsLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Inputs_Layer_Visible")) = 1, True, False)
                prvIsOutputsLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Outputs_Layer_Visible")) = 1, True, False)
                prvIsCamerasLayerVisible = IIf(CByte(objDataTable.Rows(0).Item("Is_Cameras_Layer_Visible")) = 1, True, False)
                prvDiagramMagnification = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Diagram_Magnification")), 100, objDataTable.Rows(0).Item("Diagram_Magnification")))
                ' A stored 0 is treated as unset and replaced by 100.
                If prvDiagramMagnification = 0 Then
                    prvDiagramMagnification = 100
                End If

                prvViewportLeft = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Left")), DEFAULT_VIEW_PORT_LEFT, objDataTable.Rows(0).Item("Overview_Left")))
                prvViewportTop = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Top")), DEFAULT_VIEW_PORT_TOP, objDataTable.Rows(0).Item("Overview_Top")))
                prvViewportWidth = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Width")), DEFAULT_VIEW_PORT_WIDTH, objDataTable.Rows(0).Item("Overview_Width")))
                prvViewportHeight = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Height")), DEFAULT_VIEW_PORT_HEIGHT, objDataTable.Rows(0).Item("Overview_Height")))
                ' If the column does not exist yet, it is added to the table in the database. The
                ' last map ID is then left unchanged, which is 0 for a new instance.
                If Not objDataTable.Columns.Contains("Last_Recently_Inused_Map_ID") Then
                    objDDSDB.AddColumnLastRecentlyInusedMapID()
                Else
                    ' CInt throws OverflowException for a stored value outside Integer range; the
                    ' Catch logs it.
                    prvLastRecentlyInusedMapID = CInt(IIf(IsDBNull(objDataTable.Rows(0).Item("Last_Recently_Inused_Map_ID")), 0, objDataTable.Rows(0).Item("Last_Recently_Inused_Map_ID")))
                End If
            End If

            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Fills the ByRef outputs from the Map row for MapID. Outputs are only meaningful when True is
    ''' returned. On an exception some outputs may already be set.
    ''' </summary>
    Public Function GetMapPropertiesFromMapTable(ByVal MapID As Long, _
                                                 ByRef DiagramMagnification As Long, _
                                                 ByRef MapViewportLeft As Long, _
                                                 ByRef MapViewportTop As Long, _
                                                 ByRef MapViewportWidth As Long, _
                                                 ByRef MapViewportHeight As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' A MapID of 0 is rejected before any database read, and the outputs are left
            ' untouched.
            If MapID = 0 Then
                Return False
            End If

            ' This empty table is replaced by the table read in AddOverviewColumnsToMapIfRequired.
            Dim objDataTable As New DataTable

            ' If the overview columns were just added, the row was read before they existed. That
            ' is why each column is checked below, with the defaults used when it is absent.
            If Not AddOverviewColumnsToMapIfRequired(objDataTable, MapID) Then
                Return False
            End If

            'Get Diagram Magnification, Viewport top/left/width and heigth for specific map.
            If Not objDataTable.Columns.Contains("Diagram_Magnification") Then
                DiagramMagnification = 100
            Else
                ' Unlike LoadUserProfile, a stored 0 is returned as is here. A table with no rows
                ' makes Rows(0) throw, and the Catch returns False.
                DiagramMagnification = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Diagram_Magnification")), 100, objDataTable.Rows(0).Item("Diagram_Magnification")))
            End If
            If objDataTable.Columns.Contains("Overview_Left") Then
                MapViewportLeft = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Left")), DEFAULT_VIEW_PORT_LEFT, objDataTable.Rows(0).Item("Overview_Left")))
            Else
                MapViewportLeft = DEFAULT_VIEW_PORT_LEFT
            End If
            If objDataTable.Columns.Contains("Overview_Top") Then
                MapViewportTop = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Top")), DEFAULT_VIEW_PORT_TOP, objDataTable.Rows(0).Item("Overview_Top")))
            Else
                MapViewportTop = DEFAULT_VIEW_PORT_TOP
            End If
            If objDataTable.Columns.Contains("Overview_Width") Then
                MapViewportWidth = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Width")), DEFAULT_VIEW_PORT_WIDTH, objDataTable.Rows(0).Item("Overview_Width")))
            Else
                MapViewportWidth = DEFAULT_VIEW_PORT_WIDTH
            End If
            If objDataTable.Columns.Contains("Overview_Height") Then
                MapViewportHeight = CLng(IIf(IsDBNull(objDataTable.Rows(0).Item("Overview_Height")), DEFAULT_VIEW_PORT_HEIGHT, objDataTable.Rows(0).Item("Overview_Height")))
            Else
                MapViewportHeight = DEFAULT_VIEW_PORT_HEIGHT
            End If

            'Everything went well.
            Return True

        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Reads the Map row for MapID into dtb through ByRef. If the overview columns are absent, it
    ''' adds them to the Map table in the database. Returns False when the row is not found or an
    ''' error occurs.
    ''' </summary>
    Public Function AddOverviewColumnsToMapIfRequired(ByRef dtb As DataTable, ByVal MapID As Long) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim objDDSDB As New DDSDB
            dtb = objDDSDB.GetByKey("Map", "ID", "Long", MapID.ToString, 1)

            If Not dtb Is Nothing Then
                ' The presence of Overview_Top alone is taken to mean that all overview columns
                ' exist.
                If Not dtb.Columns.Contains("Overview_Top") Then
                    ' The result of adding the columns becomes the result here. dtb still holds
                    ' the row as read before they were added.
                    Return objDDSDB.AddOverviewColumnsToMapTable
                End If
            Else
                ' GetByKey returning Nothing is logged with code "0" and the map ID.
                objComOper.SendErrorToAm5("0", "Map record for mapID = '" & MapID.ToString & "' not found!", ddsErrContext)
                Return False
            End If
            Return True

        Catch ex As Exception
            ' No Return in this Catch, so the function yields False.
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Function


    ''' <summary>
    ''' Property allowing read access to the last recently inused MapID.
    ''' </summary>
    ''' <returns>Last recently inused MapID.</returns>
    Public ReadOnly Property LastRecentlyInusedMapID() As Integer
        Get
            Try
                ' The value came from CInt in LoadUserProfile, so this conversion cannot overflow.
                ' On any exception the Catch logs it and the property returns 0.
                Return CInt(prvLastRecentlyInusedMapID)

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get
    End Property
  

    ''' <summary>
    ''' Property allowing read-only access to the viewport overview.
    ''' </summary>
    ''' <value>The left of the viewport overview.</value>
    ''' <returns>A viewport overview left value used for the current user belonged to usersProfile.</returns>
    Public ReadOnly Property ViewportLeft() As Integer
        Get
            ' CInt throws OverflowException if the stored Long is outside Integer range. There is
            ' no handler here, so it reaches the caller. The same holds for the other viewport
            ' properties.
            Return CInt(prvViewportLeft)
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the viewport overview.
    ''' </summary>
    ''' <value>The top of the viewport overview.</value>
    ''' <returns>A viewport overview top value used for the current user belonged to usersProfile.</returns>
    Public ReadOnly Property ViewportTop() As Integer
        Get
            Return CInt(prvViewportTop)
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the viewport overview.
    ''' </summary>
    ''' <value>The width of the viewport overview.</value>
    ''' <returns>A viewport overview width value used for the current user belonged to usersProfile.</returns>
    Public ReadOnly Property ViewportWidth() As Integer
        Get
            Return CInt(prvViewportWidth)
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the viewport overview.
    ''' </summary>
    ''' <value>The height of the viewport overview.</value>
    ''' <returns>A viewport overview height value used for the current user belonged to usersProfile.</returns>
    Public ReadOnly Property ViewportHeight() As Integer
        Get
            Return CInt(prvViewportHeight)
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the diagramMagnification value.
    ''' </summary>
    ''' <value>The diagramMagnification value.</value>
    ''' <returns>Diagram diagramMagnification value used for the current user belonged to usersProfile.</returns>
    Public ReadOnly Property DiagramMagnification() As Long
        Get
            Return prvDiagramMagnification


        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the IsNetworksLayerVisible flag.
    ''' </summary>
    ''' <value>The IsNetworksLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsNetworksLayerVisible() As Boolean
        Get
            Return prvIsNetworksLayerVisible
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the IsControllersLayerVisible flag.
    ''' </summary>
    ''' <value>The IsControllersLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsControllersLayerVisible() As Boolean
        Get
            Return prvIsControllersLayerVisible
        End Get
    End Property

    ''' <summary>
    ''' Property allowing read-only access to the IsDoorsLayerVisible flag.
    ''' </summary>
    ''' <value>The IsDoorsLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsDoorsLayerVisible() As Boolean
        Get
            Return prvIsDoorsLayerVisible
        End Get
    End Property
    ''' <summary>
    ''' Property allowing read-only access to the IsInputsLayerVisible flag.
    ''' </summary>
    ''' <value>The IsInputsLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsInputsLayerVisible() As Boolean
        Get
            Return prvIsInputsLayerVisible
        End Get
    End Property
    ''' <summary>
    ''' Property allowing read-only access to the IsOutputsLayerVisible flag.
    ''' </summary>
    ''' <value>The IsOutputsLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsOutputsLayerVisible() As Boolean
        Get
            Return prvIsOutputsLayerVisible
        End Get
    End Property
    ''' <summary>
    ''' Property allowing read-only access to the IsCamerasLayerVisible flag.
    ''' </summary>
    ''' <value>The IsCamerasLayerVisible flag.</value>
    ''' <returns>True if layer is visible, false otherwise.</returns>
    Public ReadOnly Property IsCamerasLayerVisible() As Boolean
        Get
            Return prvIsCamerasLayerVisible
        End Get
    End Property

End Class
