' Keeps the list of maps a user may open and tracks which one is current, along with its zoom and
' viewport. At construction, FillMapsArrayList reads Map rows from the database and keeps only
' those whose file exists under MapFolderPath. It stores them in five parallel ArrayLists and
' picks a default entry, which becomes the first current map. FullMapFileName,
' SetMapPropertiesByMapID and SetMapPropertiesByMapIndex change the current map by looking it up
' in those lists, and BackPreviousMapFields undoes the last index-based change. Shared fields hold
' the user's SOC, mode, server and site lists and the error-reporting objects, so each new
' instance overwrites what earlier ones set; most members catch their own exceptions and report
' them through objComOper.SendErrorToAm5 instead of throwing.
#Region " Imports "

Imports System.Runtime.InteropServices

#End Region

Public Class DDSMapDiagram

#Region " Constants and Enums "

    ''' <summary>
    ''' Compared against in the FullMapFileName setter, where it is handled the same as Nothing.
    ''' </summary>
    Public Const NULL_STRING As String = ""
    ''' <summary>
    ''' Name prefix that, on a multi-site setup, gets the owning site's name appended, e.g.
    ''' NetworkDiagram becomes NetworkDiagram_North when its SOC belongs to site North.
    ''' </summary>
    Public Const NETWORK_DIAGRAM As String = "NetworkDiagram"

    ''' <summary>
    ''' Values 0, 1 and 2 match the byte codes read from the user's mode list in Byte2ModeTypes;
    ''' NoMode is also what the mode lookups return when nothing matches or an error is caught.
    ''' </summary>
    Public Enum ModeTypes As Integer
        NoMode = 0
        ReadWriteMode = 1
        ReadOnlyMode = 2
    End Enum

#End Region


#Region " Members "

    ''' <summary>
    ''' Folder prefix taken from DDSPublicConstants in the constructor; full map paths are this
    ''' string plus a file name, and short names are made by cutting exactly its length off the
    ''' front.
    ''' </summary>
    Public Shared MapFolderPath As String

    ''' <summary>
    ''' Shared reporter used by the catch blocks; the constructor copies it from frmMain, so it is
    ''' Nothing until an instance has been built, and only the constructor's catch checks for that.
    ''' </summary>
    Public Shared objComOper As DDSComOper

    ''' <summary>
    ''' Error prefix plus the name of the failing method, rewritten by each catch just before the
    ''' report is sent.
    ''' </summary>
    Public Shared ddsErrContext As String
    ''' <summary>
    ''' Built on each construction from the assembly name, its version and Me.ToString, joined with
    ''' underscores.
    ''' </summary>
    Public Shared messageDDSErrContext As String

    ''' <summary>
    ''' Parallel shared lists: entry Idx of each belongs to the same SOC, so GetSiteNameBySOC and
    ''' GetServerNameBySOC find the SOC's position in UserSocsArrList and read the other lists at
    ''' that position. They are replaced whenever a new instance is constructed.
    ''' </summary>
    Public Shared UserSocsArrList As ArrayList
    Public Shared UserModesArrList As ArrayList
    Public Shared UserServersArrList As ArrayList
    Public Shared SitesNameArrList As ArrayList

    ''' <summary>
    ''' Turns on the site-name suffix for NETWORK_DIAGRAM maps in FillMapsArrayList and is passed to
    ''' the database query there.
    ''' </summary>
    Private isMultiSite As Boolean

    ''' <summary>
    ''' Zoom and viewport of the current map; the getters hide these, returning 100 or 0, whenever
    ''' no current map is set.
    ''' </summary>
    Private prvDiagramMagnification As Long
    Private prvViewportLeft As Long
    Private prvViewportTop As Long
    Private prvViewportWidth As Long
    Private prvViewportHeight As Long
    ''' <summary>
    ''' Used to choose the default map when no default is defined, if it is above 0 and its map
    ''' survives the file-existence filter.
    ''' </summary>
    Private prvLastRecentlyInusedMapID As Long
    Private prvIsDefaultMapDefined As Boolean

    '   Default map fields
    Private prvDefaultMapName As String
    ''' <summary>
    ''' Together with prvDefaultMapName above, these are copied from the chosen default entry at the
    ''' end of FillMapsArrayList.
    ''' </summary>
    Private prvDefaultMapFile As String
    ''' <summary>
    ''' Set from the constructor argument, then overwritten by FillMapsArrayList with the ID of the
    ''' entry actually chosen; the constructor builds the first short diagram name from that value.
    ''' </summary>
    Private prvDefaultMapID As Long
    Private prvDefaultMapSOC As Long
    Private prvDefaultMapMode As ModeTypes
    ''' <summary>
    ''' Position in the parallel map lists; -1 means no default entry was found.
    ''' </summary>
    Private prvDefaultMapIndex As Integer

    '   Current Map fields     
    Private objPublicConstants As DDSPublicConstants
    ''' <summary>
    ''' Current map: full path, display name and a short diagram name built as ID &amp; ".edd" (map
    ''' 42 gives 42.edd). Most setters update these three together from one list entry.
    ''' </summary>
    Private prvFullMapFileName As String
    Private prvMapName As String
    ''' <summary>
    ''' Only the constructor, SetMapPropertiesByMapIndex and ResetMapProperties change prvMapSOC and
    ''' prvMapMode; the other setters leave them as they were.
    ''' </summary>
    Private prvMapSOC As Long
    Private prvMapMode As ModeTypes
    Private prvShortDiagramName As String

    '   Map ArrayLists     
    Private prvArrListMapNames As ArrayList
    ''' <summary>
    ''' These five lists, starting with prvArrListMapNames above, are parallel: position i in each
    ''' describes the same map, so every Add and lookup must use one index across all of them. They
    ''' hold only maps whose file existed when FillMapsArrayList ran, and stay Nothing if the query
    ''' returned no rows on the first fill.
    ''' </summary>
    Private prvArrListMapFiles As ArrayList
    Private prvArrListMapIDs As ArrayList
    Private prvArrListMapSOCs As ArrayList
    Private prvArrListMapModes As ArrayList

    '   Save MapDiag Fields 
    Private previousFullMapFileName As String
    ''' <summary>
    ''' Snapshot written by SetMapPropertiesByMapIndex and consumed by BackPreviousMapFields; it
    ''' keeps one level only, so a second index change replaces the first snapshot.
    ''' </summary>
    Private previousShortDiagramName As String
    Private previousMapName As String

#End Region


#Region " Constructors " '==============================================================================

    ''' <summary>
    ''' Stores the shared lists, then creates DDSPublicConstants so MapFolderPath exists before
    ''' FillMapsArrayList checks files in it; the default getters run only after a successful fill
    ''' because they read the list counts.
    ''' </summary>
    Public Sub New(ByVal IsDefaultMapDefined As Boolean, _
                   ByVal DefaultMapID As Long, _
                   ByVal LastRecentlyInusedMapID As Long, _
                   ByVal IsMultiSite As Boolean, _
                   ByVal UserSocsArrList As ArrayList, _
                   ByVal UserModesArrList As ArrayList, _
                   ByVal UserServersArrList As ArrayList, _
                   ByVal SitesNameArrList As ArrayList)

        Try
            DDSMapDiagram.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper

            Me.isMultiSite = IsMultiSite
            DDSMapDiagram.UserSocsArrList = UserSocsArrList
            DDSMapDiagram.UserModesArrList = UserModesArrList
            DDSMapDiagram.UserServersArrList = UserServersArrList
            DDSMapDiagram.SitesNameArrList = SitesNameArrList

            Me.prvLastRecentlyInusedMapID = LastRecentlyInusedMapID
            Me.prvIsDefaultMapDefined = IsDefaultMapDefined

            '   Default map fields
            Me.prvDefaultMapID = DefaultMapID

            ' Must come before FillMapsArrayList, which builds every file path from MapFolderPath.
            Me.objPublicConstants = New DDSPublicConstants(objComOper)
            DDSMapDiagram.MapFolderPath = Me.objPublicConstants.MapFolderPath

            Dim RetBoolVal As Boolean = FillMapsArrayList()
            ' If the fill fails, the current map stays Nothing, so the zoom and viewport getters
            ' return their empty values.
            If RetBoolVal Then
                ' The argument is a literal, so the flag GetDefaultMapFileName writes back through
                ' ByRef is discarded.
                Me.prvFullMapFileName = Me.GetDefaultMapFileName(False)
                Me.prvMapSOC = GetDefaultMapSOC()
                Me.prvMapMode = GetDefaultMapMode()

                If Me.prvFullMapFileName IsNot Nothing Then
                    ' prvDefaultMapID is the ID FillMapsArrayList picked, not necessarily the
                    ' DefaultMapID argument: with no default defined and last-used ID 42 among the
                    ' kept maps, this gives 42.edd.
                    Me.prvShortDiagramName = Me.prvDefaultMapID.ToString & ".edd"
                    Me.prvMapName = Me.prvDefaultMapName
                End If
            End If

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Only this catch checks for a missing reporter; when none is set the exception is
            ' dropped without a report.
            If DDSMapDiagram.objComOper IsNot Nothing Then
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

#End Region


#Region " Properties "
    Public ReadOnly Property MapSOC() As Long
        Get
            Return Me.prvMapSOC
        End Get
    End Property

    Public ReadOnly Property MapMode() As ModeTypes
        Get
            Return Me.prvMapMode
        End Get
    End Property

    Public Property DiagramMagnification() As Long
        Get
            Try
                ' No current map: report the neutral zoom of 100 rather than a stored value.
                If Me.prvMapName Is Nothing Then Return 100
                Return Me.prvDiagramMagnification
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal value As Long)
            Try
                ' Zero or negative zoom becomes 100, so any value stored through this setter is
                ' positive.
                If value <= 0 Then
                    value = 100
                End If

                Me.prvDiagramMagnification = value
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Property ViewportLeft() As Long
        Get
            Try
                ' All four viewport getters return 0 while no current map is set, whatever value
                ' was stored.
                If Me.prvMapName Is Nothing Then Return 0
                Return Me.prvViewportLeft
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal value As Long)
            Try
                Me.prvViewportLeft = value
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Property ViewportTop() As Long
        Get
            Try
                If Me.prvMapName Is Nothing Then Return 0
                Return Me.prvViewportTop
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal value As Long)
            Try
                Me.prvViewportTop = value
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Property ViewportWidth() As Long
        Get
            Try
                If Me.prvMapName Is Nothing Then Return 0
                Return Me.prvViewportWidth
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal value As Long)
            Try
                Me.prvViewportWidth = value
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public Property ViewportHeight() As Long
        Get
            Try
                If Me.prvMapName Is Nothing Then Return 0
                Return Me.prvViewportHeight
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get

        Set(ByVal value As Long)
            Try
                Me.prvViewportHeight = value
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public ReadOnly Property GetDefaultMapName() As String
        Get
            Try
                Return Me.prvDefaultMapName
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property EmptyDiagram() As String
        Get
            Try
                ' Path of a fixed placeholder diagram inside MapFolderPath.
                Return DDSMapDiagram.MapFolderPath + "EmptyDiagram.edd"
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property MapID() As Long
        Get
            Try
                ' Recovers the ID from the short diagram name, 42.edd giving 42; after a reported
                ' conversion error the getter returns the default 0.
                Return CLng(System.IO.Path.GetFileNameWithoutExtension(Me.prvShortDiagramName))
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Get
    End Property

    Public ReadOnly Property MapsList() As ArrayList
        Get
            Try
                ' The returned list is the same object as prvArrListMapNames, so changes made by a
                ' caller break its alignment with the other four lists.
                Return Me.prvArrListMapNames
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public Property FullMapFileName() As String
        Get
            Try
                Return Me.prvFullMapFileName
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            Try
                Dim Idx As Integer

                ' Nothing or empty text clears the current map.
                If value = Nothing OrElse value = NULL_STRING Then
                    Me.prvFullMapFileName = Nothing
                    Me.prvShortDiagramName = Nothing
                    Me.prvMapName = Nothing
                Else
                    Me.prvFullMapFileName = value
                    ' Strips MapFolderPath to get the file name kept in the list: with
                    ' MapFolderPath C:\Maps\ the value C:\Maps\plant.xml gives plant.xml. A path
                    ' outside the folder gives Nothing, which matches no entry.
                    Idx = Me.prvArrListMapFiles.IndexOf(ConvertToShort2(Me.prvFullMapFileName))
                    ' An unlisted file also clears all three fields, so this setter cannot leave a
                    ' path that is not in the list.
                    If Idx < 0 Then
                        Me.prvFullMapFileName = Nothing
                        Me.prvShortDiagramName = Nothing
                        Me.prvMapName = Nothing
                    Else
                        ' SOC and mode are not updated here.
                        Me.prvShortDiagramName = Me.prvArrListMapIDs(Idx).ToString & ".edd"
                        Me.prvMapName = Me.prvArrListMapNames(Idx).ToString
                    End If
                End If
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    Public ReadOnly Property MapShortFileName() As String
        Get
            Try
                Return GetMapShortFileName()
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property MapFileNameWithoutExtension() As String
        Get
            Try
                ' Current file name minus its extension, e.g. plant.xml gives plant; Nothing when
                ' the current path is not under MapFolderPath.
                Return GetMapFileNameWithoutExt(Me.MapShortFileName)
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property DiagramFileName() As String
        Get
            Try
                Return Me.prvShortDiagramName
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property FullDiagramName() As String
        Get
            Try
                Return DDSMapDiagram.MapFolderPath + Me.prvShortDiagramName
            Catch ex As Exception
                DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public ReadOnly Property MapName() As String
        Get
            Return Me.prvMapName
        End Get
    End Property

#End Region


#Region " Functions and Subs "

    ''' <summary>
    ''' Returns the ID of the first Map row whose Default column equals 1, or 0 when there is no
    ''' such row, no table or an error. Unlike FillMapsArrayList it does not check whether the map's
    ''' file exists.
    ''' </summary>
    Public Shared Function GetDefaultMapID() As Long

        Try
            Dim objDdsDB As New DDSDB
            Dim MapData As DataTable = objDdsDB.GetAllRecords("Map", "Name")
            If (MapData Is Nothing) OrElse _
               (MapData.Rows Is Nothing) OrElse _
               (MapData.Rows.Count = 0) Then
                Return 0
            End If

            For Idx As Integer = 0 To MapData.Rows.Count - 1
                Dim MapID As Long = CLng(MapData.Rows(Idx)("ID"))
                ' Default is converted with CByte, so the column must hold a value convertible to
                ' a byte.
                If CByte(MapData.Rows(Idx)("Default")) = 1 Then Return MapID
            Next

            Return 0

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & " in Loading Map Files ..." + ex.Message, ddsErrContext)
            Return 0
        End Try
    End Function

    Public Shared Function GetSiteNameBySOC(ByVal MapSOC As Long) As String
        Try
            ' Linear search in the shared parallel lists; the first matching SOC wins, and Nothing
            ' means the SOC is not one of the user's.
            For Idx As Integer = 0 To DDSMapDiagram.UserSocsArrList.Count - 1
                If CLng(DDSMapDiagram.UserSocsArrList(Idx)) = MapSOC Then
                    Return CStr(DDSMapDiagram.SitesNameArrList(Idx))
                End If
            Next

            Return Nothing
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Searches the in-memory lists, so only maps kept by FillMapsArrayList are found; the result
    ''' is the display name, which may carry a site suffix.
    ''' </summary>
    Public Function GetMapWithoutExtension(ByVal MapID As Long) As String
        Try
            For Idx As Integer = 0 To Me.prvArrListMapIDs.Count - 1
                If CLng(Me.prvArrListMapIDs(Idx)) = MapID Then
                    Return Me.prvArrListMapNames(Idx).ToString
                End If
            Next

            Return Nothing
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the Name column from the database for the given ID, so it also finds maps whose file
    ''' is missing and returns the name without any site suffix.
    ''' </summary>
    Public Function GetMapFileWithoutExtensionFromDB(ByVal MapID As Long) As String
        Try
            Dim objDdsDB As New DDSDB
            Dim MapData As DataTable = objDdsDB.GetByKey("Map", "ID", "Long", MapID.ToString, _
                                                         1, True, Nothing, True)
            If (MapData Is Nothing) OrElse _
               (MapData.Rows.Count = 0) Then
                Return Nothing
            End If

            Return MapData.Rows(0)("Name").ToString

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks the .edd file named by FullDiagramName, i.e. MapFolderPath plus the short diagram
    ''' name, not the map file itself; errDesc is filled first so a report names the map.
    ''' </summary>
    Public Function IsDiagramFileExists() As Boolean

        Dim errDesc As String = ""
        Try
            Dim errCode As String = Nothing
            errDesc = "Fatal Error: Map file '" & Me.prvFullMapFileName & "' Not exists! - "
            Dim objFileInfo As New System.IO.FileInfo(Me.FullDiagramName)
            Return objFileInfo.Exists
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), errDesc + ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Restores the three current-map fields from the snapshot of the last
    ''' SetMapPropertiesByMapIndex and clears the snapshot, so a second call in a row sets them all
    ''' to Nothing. SOC and mode are not restored.
    ''' </summary>
    Public Sub BackPreviousMapFields()
        Try
            Me.prvFullMapFileName = Me.previousFullMapFileName
            Me.previousFullMapFileName = Nothing

            Me.prvShortDiagramName = Me.previousShortDiagramName
            Me.previousShortDiagramName = Nothing

            Me.prvMapName = Me.previousMapName
            Me.previousMapName = Nothing

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing for Nothing or empty input; otherwise the name without its last extension, e.g.
    ''' 42.edd gives 42.
    ''' </summary>
    Public Function GetMapFileNameWithoutExt(ByVal MapFileNameWithExt As String) As String
        Try
            If (MapFileNameWithExt Is Nothing) OrElse _
               (MapFileNameWithExt.Length = 0) Then
                Return Nothing
            End If
            Return System.IO.Path.GetFileNameWithoutExtension(MapFileNameWithExt)
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns an empty short name into Nothing, so callers need to test only one value.
    ''' </summary>
    Public Function GetDiagramFileShortName() As String
        Try
            If (Me.prvShortDiagramName Is Nothing) OrElse _
               (Me.prvShortDiagramName = "") Then
                Return Nothing
            End If

            Return Me.prvShortDiagramName
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same conversion as ConvertToShort2, applied to the current full path. The path must begin
    ''' with MapFolderPath: the test accepts the folder text anywhere, but Remove cuts the first
    ''' MapFolderPath.Length characters.
    ''' </summary>
    Public Function GetMapShortFileName() As String
        Try
            If (Me.prvFullMapFileName Is Nothing) OrElse _
               (Me.prvFullMapFileName = "") OrElse _
               (Not Me.prvFullMapFileName.Contains(DDSMapDiagram.MapFolderPath)) Then
                Return Nothing
            End If

            Return Me.prvFullMapFileName.Remove(0, DDSMapDiagram.MapFolderPath.Length)
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Looks up by display name, including any site suffix; with duplicate names the first entry
    ''' wins. An unknown name gives index -1, Item throws, and the function reports it and returns
    ''' the default 0.
    ''' </summary>
    Public Function GetMapSOC(ByVal ShortMapName As String) As Long
        Try
            Dim Idx As Integer = Me.prvArrListMapNames.IndexOf(ShortMapName)

            Return CLng(Me.prvArrListMapSOCs.Item(Idx))
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetMapSOC; an unknown name ends in the catch and returns NoMode, the enum's
    ''' zero value.
    ''' </summary>
    Public Function GetMapMode(ByVal ShortMapName As String) As ModeTypes
        Try
            Dim Idx As Integer = Me.prvArrListMapNames.IndexOf(ShortMapName)

            Return CType(CInt(Me.prvArrListMapModes.Item(Idx)), ModeTypes)
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' 0 when no maps were kept, otherwise the SOC of the default chosen by FillMapsArrayList; if
    ''' the lists were never created, the count throws and the catch returns 0.
    ''' </summary>
    Public Function GetDefaultMapSOC() As Long
        Try
            If Me.prvArrListMapFiles.Count > 0 Then
                Return Me.prvDefaultMapSOC
            End If

            Return 0
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' NoMode when no maps were kept, otherwise the mode of the chosen default; a missing list ends
    ''' in the catch, which also yields NoMode.
    ''' </summary>
    Public Function GetDefaultMapMode() As ModeTypes
        Try
            If Me.prvArrListMapFiles.Count > 0 Then
                Return Me.prvDefaultMapMode
            End If

            Return ModeTypes.NoMode
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The ByRef flag is set to the constructor's IsDefaultMapDefined before anything else, even
    ''' when Nothing is returned because no maps were kept.
    ''' </summary>
    Public Function GetDefaultMapFileName(ByRef IsDefaultMapDefined As Boolean) As String
        Try
            IsDefaultMapDefined = Me.prvIsDefaultMapDefined
            If Me.prvArrListMapFiles.Count > 0 Then
                Return DDSMapDiagram.MapFolderPath + Me.prvDefaultMapFile
            End If

            Return Nothing
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Boolean form of ConvertToShort2: on success the short name goes into outShortDiagramName and
    ''' True is returned; otherwise the output is left untouched and False comes back, also after a
    ''' caught error.
    ''' </summary>
    Public Function ConvertToShort(ByVal inDiagramName As String, ByRef outShortDiagramName As String) As Boolean
        Try
            If (inDiagramName Is Nothing) OrElse _
               (inDiagramName = "") OrElse _
               (Not inDiagramName.Contains(DDSMapDiagram.MapFolderPath)) Then
                Return False
            End If

            outShortDiagramName = inDiagramName.Remove(0, DDSMapDiagram.MapFolderPath.Length)
            Return True
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' E.g. C:\Maps\plant.xml with MapFolderPath C:\Maps\ gives plant.xml; Nothing when the folder
    ''' text is absent.
    ''' </summary>
    Public Function ConvertToShort2(ByVal inDiagramName As String) As String
        Try
            If (inDiagramName Is Nothing) OrElse _
               (inDiagramName = "") OrElse _
               (Not inDiagramName.Contains(DDSMapDiagram.MapFolderPath)) Then
                Return Nothing
            End If

            Return inDiagramName.Remove(0, DDSMapDiagram.MapFolderPath.Length)
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Full path for a display name; an unknown name makes Item throw, and the result is Nothing
    ''' after the report.
    ''' </summary>
    Public Function GetMapFileName(ByVal ShortMapName As String) As String
        Try
            Dim Idx As Integer = Me.prvArrListMapNames.IndexOf(ShortMapName)

            Return DDSMapDiagram.MapFolderPath + Me.prvArrListMapFiles.Item(Idx).ToString
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Given any existing file path, returns a path in MapFolderPath with the same base name and an
    ''' .edd extension: D:\Import\plant.xml gives MapFolderPath &amp; plant.edd. A missing file
    ''' shows a message box and returns Nothing.
    ''' </summary>
    Public Function BuildEDDFileForMap(ByVal MapName As String) As String
        Dim errDesc As String = ""

        Try
            errDesc = "Fatal Error: Map file '" + MapName + "' Not exists! "

            Dim objFileInfo As New System.IO.FileInfo(MapName)
            If Not objFileInfo.Exists Then
                MessageBox.Show(errDesc)
                Return Nothing
            End If

            ' Name minus the Extension length drops only the last extension: plant.v2.xml gives
            ' plant.v2.
            Dim MapNameWithoutExt As String = objFileInfo.Name.Substring(0, objFileInfo.Name.Length - objFileInfo.Extension.Length)
            Return DDSMapDiagram.MapFolderPath + MapNameWithoutExt + ".edd"

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), errDesc + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Goes through the property setters, so a zoom of 0 or less becomes 100 just as with a direct
    ''' set.
    ''' </summary>
    Public Sub UpdateMagnificationAndZoomProperties(ByVal DiagramMagnification As Long, _
                                                    ByVal ViewportLeft As Long, _
                                                    ByVal ViewportTop As Long, _
                                                    ByVal ViewportWidth As Long, _
                                                    ByVal ViewportHeight As Long)
        Try
            Me.DiagramMagnification = DiagramMagnification
            Me.ViewportHeight = ViewportHeight
            Me.ViewportLeft = ViewportLeft
            Me.ViewportTop = ViewportTop
            Me.ViewportWidth = ViewportWidth

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Uses one width and height for both the model's minimum size and its document size.
    ''' </summary>
    Public Sub OptimizeMapSize(ByRef DiagramModel As Syncfusion.Windows.Forms.Diagram.Model, _
                               ByVal Height As Single, ByVal Width As Single)
        Try
            Dim NewSize As New SizeF
            NewSize.Height = Height
            NewSize.Width = Width

            DiagramModel.MinimumSize = NewSize
            ' DocumentSize reads MinimumSize back, so the minimum must be assigned first.
            DiagramModel.DocumentSize = New Syncfusion.Windows.Forms.Diagram.PageSize(DiagramModel.MinimumSize.Width, DiagramModel.MinimumSize.Height)

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Selects a map by ID; 0 or an ID absent from the list clears the current map. Unlike the
    ''' index version it takes no snapshot and leaves SOC and mode unchanged.
    ''' </summary>
    Public Sub SetMapPropertiesByMapID(ByVal inMapID As Long)

        Try
            Dim Idx As Integer
            ' Contains compares boxed values with Equals, so the Long argument matches the Long
            ' entries added in FillMapsArrayList.
            If inMapID = 0 OrElse Not Me.prvArrListMapIDs.Contains(inMapID) Then
                Me.prvFullMapFileName = Nothing

            Else
                Idx = Me.prvArrListMapIDs.IndexOf(inMapID)
                If Idx < 0 Then
                    Me.prvFullMapFileName = Nothing
                Else
                    Me.prvFullMapFileName = DDSMapDiagram.MapFolderPath + Me.prvArrListMapFiles.Item(Idx).ToString
                    Me.prvShortDiagramName = inMapID.ToString & ".edd"
                    Me.prvMapName = Me.prvArrListMapNames(Idx).ToString
                End If
            End If

            ' Any branch that left the full path empty also clears the short name and display
            ' name.
            If Me.prvFullMapFileName Is Nothing Then
                Me.prvShortDiagramName = Nothing
                Me.prvMapName = Nothing
            End If

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Snapshots the three current fields before any change, so BackPreviousMapFields can undo this
    ''' call. An out-of-range index throws while the file entry is read, before any current field is
    ''' overwritten, so the current map stays as it was while the snapshot has already been
    ''' replaced.
    ''' </summary>
    Public Sub SetMapPropertiesByMapIndex(ByVal MapIndex As Integer)
        Try
            Me.previousFullMapFileName = Me.prvFullMapFileName
            Me.previousShortDiagramName = Me.prvShortDiagramName
            Me.previousMapName = Me.prvMapName
            Me.prvFullMapFileName = DDSMapDiagram.MapFolderPath + CStr(Me.prvArrListMapFiles.Item(MapIndex))
            If Me.prvFullMapFileName IsNot Nothing Then
                Me.prvShortDiagramName = Me.prvArrListMapIDs(MapIndex).ToString & ".edd"
                Me.prvMapName = Me.prvArrListMapNames(MapIndex).ToString
                ' Only this setter takes SOC and mode from the list along with the names.
                Me.prvMapSOC = CLng(Me.prvArrListMapSOCs(MapIndex))
                Me.prvMapMode = CType(CInt(Me.prvArrListMapModes(MapIndex)), ModeTypes)
            Else
                Me.ResetMapProperties()
            End If

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

#End Region


#Region " Helper Functions and Subs "

    ''' <summary>
    ''' Reads the user SOC and mode lists from frmMain, not the shared copies in this class; the
    ''' first matching SOC decides, and no match returns the default NoMode.
    ''' </summary>
    Private Function GetModeBySOC(ByVal MapSOC As Long) As ModeTypes
        Try
            For Idx As Integer = 0 To frmMain.UserSocsArrList.Count - 1
                If CLng(frmMain.UserSocsArrList(Idx)) = MapSOC Then
                    Return Me.Byte2ModeTypes(CByte(frmMain.UserModesArrList(Idx)))
                End If
            Next
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Byte codes 0, 1 and 2 map to the enum member of the same value; any other byte leaves the
    ''' Select, and the function returns NoMode, the enum's zero value.
    ''' </summary>
    Private Function Byte2ModeTypes(ByVal ByteMode As Byte) As ModeTypes
        Try
            Select Case ByteMode
                Case CByte(ModeTypes.NoMode)
                    Return ModeTypes.NoMode
                Case CByte(ModeTypes.ReadWriteMode)
                    Return ModeTypes.ReadWriteMode
                Case CByte(ModeTypes.ReadOnlyMode)
                    Return ModeTypes.ReadOnlyMode
            End Select
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Clears the current map's names, SOC and mode; the full path is left as it was.
    ''' </summary>
    Private Sub ResetMapProperties()
        Try
            prvShortDiagramName = Nothing
            prvMapName = Nothing
            prvMapSOC = 0
            prvMapMode = ModeTypes.NoMode

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the SOC's server entry and strips "_" plus that SOC's site name: SRV1_North with site
    ''' North gives SRV1. Replace removes every occurrence, not only a trailing one.
    ''' </summary>
    Private Function GetServerNameBySOC(ByVal MapSOC As Long) As String
        Try
            For Idx As Integer = 0 To DDSMapDiagram.UserSocsArrList.Count - 1
                If CLng(DDSMapDiagram.UserSocsArrList(Idx)) = MapSOC Then
                    Return CStr(DDSMapDiagram.UserServersArrList(Idx)).Replace("_" + DDSMapDiagram.SitesNameArrList(Idx).ToString, "")
                End If
            Next

            Return Nothing
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A missing file gives False; a path FileInfo rejects throws, is reported, and also ends as
    ''' False.
    ''' </summary>
    Private Function IsFileExists(ByVal FileName As String) As Boolean
        Try
            Dim objFileInfo As New System.IO.FileInfo(FileName)
            Return objFileInfo.Exists
        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the five parallel lists from the Map rows returned for this user and picks the
    ''' default entry. Returns True only when at least one map file exists so a default index could
    ''' be set; an empty query, no surviving files or any caught error give False.
    ''' </summary>
    Private Function FillMapsArrayList() As Boolean
        Dim arrListIndex As Integer
        Try
            Dim MapData As DataTable

            Dim objDdsDB As New DDSDB

            ' Reset so that a choice from an earlier call cannot carry over into this one.
            prvDefaultMapIndex = -1

            MapData = objDdsDB.GetAllRecordsByUserID("Map", "Name", Me.isMultiSite, UserSocsArrList)

            ' Returning here leaves the lists as they were, which is Nothing on the first call.
            If DDSGenericDB.IsDataTableEmpty(MapData) Then
                Return False
            End If

            Dim objDirectoryInfo As New System.IO.DirectoryInfo(DDSMapDiagram.MapFolderPath)

            ' New lists on every call, so nothing from an earlier fill survives.
            prvArrListMapNames = New ArrayList
            prvArrListMapFiles = New ArrayList
            prvArrListMapIDs = New ArrayList
            prvArrListMapSOCs = New ArrayList
            prvArrListMapModes = New ArrayList

            Dim MapName As String
            Dim MapFileName As String
            Dim MapID As Long
            Dim MapSOC As Long
            Dim MapMode As ModeTypes

            For Idx As Integer = 0 To MapData.Rows.Count - 1
                MapName = MapData.Rows(Idx)("Name").ToString
                MapFileName = MapData.Rows(Idx)("File").ToString
                MapID = CLng(MapData.Rows(Idx)("ID"))
                MapSOC = CLng(MapData.Rows(Idx)("SOC"))
                ' The mode comes from the user's SOC and mode lists, not from the row.
                MapMode = Me.GetModeBySOC(MapSOC)

                ' E.g. on a multi-site setup, NetworkDiagram with SOC 7 whose site is North
                ' becomes NetworkDiagram_North; if GetSiteNameBySOC returns Nothing the name
                ' becomes NetworkDiagram_.
                If isMultiSite AndAlso (MapName IsNot Nothing) AndAlso MapName.StartsWith(NETWORK_DIAGRAM) Then
                    MapName = MapName & "_" & DDSMapDiagram.GetSiteNameBySOC(MapSOC)
                End If

                ' Rows whose file is missing from MapFolderPath are skipped entirely, so list
                ' positions do not follow row positions.
                If Me.IsFileExists(DDSMapDiagram.MapFolderPath + MapFileName) Then

                    ' arrListIndex counts kept entries, so arrListIndex - 1 is the position just
                    ' added. E.g. rows A (file missing), B and C kept: after C, arrListIndex is 2
                    ' and C sits at index 1.
                    arrListIndex += 1
                    Me.prvArrListMapNames.Add(MapName)
                    Me.prvArrListMapFiles.Add(MapFileName)
                    Me.prvArrListMapIDs.Add(MapID)
                    Me.prvArrListMapSOCs.Add(MapSOC)
                    Me.prvArrListMapModes.Add(MapMode)

                    '   If Default Map is not defined, will get the last recently currently used map as Default 
                    If (Not Me.prvIsDefaultMapDefined) AndAlso (Me.prvLastRecentlyInusedMapID > 0) Then
                        ' With no default defined, only the entry whose ID equals the last-used ID
                        ' can become the default, and the Default column is ignored; if that map
                        ' was not kept, the fallback below picks index 0.
                        If MapID = Me.prvLastRecentlyInusedMapID Then
                            Me.prvDefaultMapIndex = arrListIndex - 1
                        End If
                    Else
                        ' Otherwise the Default column decides; if several kept rows have Default
                        ' = 1, the last one wins because each match overwrites the index.
                        If (CByte(MapData.Rows(Idx)("Default")) = 1) Then
                            Me.prvDefaultMapIndex = arrListIndex - 1
                        End If
                    End If
                End If
            Next

            ' Nothing matched, so fall back to the first kept entry.
            If (prvDefaultMapIndex = -1) AndAlso (prvArrListMapNames.Count > 0) Then
                prvDefaultMapIndex = 0
            End If

            ' -1 here can only mean no entry was kept.
            If (Me.prvDefaultMapIndex >= 0) Then
                Me.prvDefaultMapName = Me.prvArrListMapNames(Me.prvDefaultMapIndex).ToString
                Me.prvDefaultMapFile = Me.prvArrListMapFiles(Me.prvDefaultMapIndex).ToString
                Me.prvDefaultMapID = CLng(Me.prvArrListMapIDs(Me.prvDefaultMapIndex))
                Me.prvDefaultMapSOC = CLng(Me.prvArrListMapSOCs(Me.prvDefaultMapIndex))
                Me.prvDefaultMapMode = CType(CInt(Me.prvArrListMapModes(Me.prvDefaultMapIndex)), ModeTypes)
            Else
                Return False
            End If

        Catch ex As Exception
            DDSMapDiagram.ddsErrContext = DDSMapDiagram.messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            DDSMapDiagram.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & " in Loading Map Files ..." + ex.Message, ddsErrContext)
            Return False
        End Try

        ' Reached only after a default index was set and the default fields were copied.
        Return True
    End Function

#End Region

End Class
