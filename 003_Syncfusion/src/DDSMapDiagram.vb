' Keeps track of the maps a user can open in a diagram tool and which map is currently selected,
' including its file, numeric ID, SOC and access mode. The constructor loads the map rows through
' DDSDB, keeps only maps whose files exist under MapFolderPath, and selects the row flagged as
' default. Map data sits in five parallel ArrayLists that share one index, and setting MapName
' looks a name up there and copies that row into the current-map fields. The user's SOCs, modes
' and server names are held in shared, index-aligned lists that every instance reads, and each new
' instance overwrites them. Failures are caught in each member and reported through the shared
' DDSComOper with a context string naming the failing method.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram


Public Class DDSMapDiagram

#Region "Class Level Constants Declaration"

    ''' <summary>
    ''' Access mode of a map; Byte2ModeTypes maps the stored bytes 0, 1 and 2 to these members in
    ''' order, and NoMode is the enum's zero value, so it is also what a ModeTypes function returns
    ''' when it ends without a Return.
    ''' </summary>
    Public Enum ModeTypes
        NoMode
        ReadWriteMode
        ReadOnlyMode
    End Enum

    Public Const NULL_STRING As String = ""
    ''' <summary>
    ''' Prefix of map names that, in multi-site mode, get the owning site's server name appended so
    ''' maps of the same name from different sites stay distinct in the list.
    ''' </summary>
    Public Const NETWORK_DIAGRAM As String = "NetworkDiagram"

#End Region

#Region "Class Level Variable Declaration"
    Private prvIsMultiSite As Boolean

    Private prvDefaultMapName As String
    Private prvDefaultMapFile As String
    Private prvDefaultMapID As Long
    Private prvDefaultMapSOC As Long
    Private prvDefaultMapMode As ModeTypes
    ''' <summary>
    ''' Position in the map lists of the row whose Default column is 1; if several rows are flagged,
    ''' the last one kept wins.
    ''' </summary>
    Private prvDefaultMapIndex As Integer
    Private objPublicConstants As DDSPublicConstants

#End Region

#Region "Class Level Variable Declaration"

    ''' <summary>
    ''' Shared and index-aligned with UserModesArrList and UserServersArrList: entry i of each
    ''' describes the same site, and every lookup by SOC or server name depends on that alignment.
    ''' </summary>
    Public Shared UserSocsArrList As ArrayList
    Public Shared UserModesArrList As ArrayList
    Public Shared UserServersArrList As ArrayList
    Private prvMapID As Long
    Private prvMapSOC As Long
    Private prvMapMode As ModeTypes
    Private prvMapFileName As String
    Private prvDiagramName As String
    Private prvMapName As String
    ''' <summary>
    ''' Display names of the loaded maps; entry i here matches entry i in the file, ID, SOC and mode
    ''' lists that follow, so they must always be added to together.
    ''' </summary>
    Private prvArrListMapNames As ArrayList
    Private prvArrListMapFiles As ArrayList
    Private prvArrListMapIDs As ArrayList
    Private prvArrListMapSOCs As ArrayList
    Private prvArrListMapModes As ArrayList
    ''' <summary>
    ''' Context text sent with error reports; being shared, it holds whatever the last method to set
    ''' it wrote, so a method that reports without setting it uses its caller's context.
    ''' </summary>
    Public Shared ddsErrContext As String
    Public Shared messageDDSErrContext As String
    Public Shared objComOper As DDSComOper
    Public MapFolderPath As String

#End Region

#Region "Constructor / Destructor procedures"
    '****************************************************
    '; Intent: Constructs an instance of CDDSMapDiagram.
    '; Return: N/A.
    '***************************************************
    Public Sub New(ByVal IsMultiSite As Boolean, _
            ByVal UserSocsArrList As ArrayList, _
            ByVal UserModesArrList As ArrayList, _
            ByVal UserServersArrList As ArrayList)
        Try
            ' MapFolderPath variable should be initialized before any call of any other method of this class.
            messageDDSErrContext = My.Application.Info.AssemblyName & _
                                     "_Version_" & My.Application.Info.Version.ToString & _
                                        "_" & ToString & "_"

            ' The communication object comes from the main form's shared field, so the main form
            ' must have created it before this class is built.
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            prvIsMultiSite = IsMultiSite
            DDSMapDiagram.UserSocsArrList = UserSocsArrList
            DDSMapDiagram.UserModesArrList = UserModesArrList
            DDSMapDiagram.UserServersArrList = UserServersArrList
            objPublicConstants = New DDSPublicConstants(objComOper)
            MapFolderPath = objPublicConstants.MapFolderPath

            ' The current map is filled from the default entry only when loading succeeded;
            ' otherwise the current-map fields stay at their defaults (Nothing or zero).
            If FillMapsArrayList() Then
                prvMapName = prvDefaultMapName
                prvMapFileName = GetDefaultMapFileName()
                prvMapID = GetDefaultMapID()
                prvMapSOC = GetDefaultMapSOC()
                prvMapMode = GetDefaultMapMode()
                If prvMapFileName IsNot Nothing Then
                    ' Diagram files are named after the map ID, so a default map with ID 17 gives
                    ' DiagramName "17.edd"; prvDefaultMapID equals prvMapID at this point.
                    prvDiagramName = prvDefaultMapID.ToString & ".edd"
                End If
            End If
        Catch ex As Exception
            ' messageDDSErrContext can still be Nothing if the failure came before it was
            ' assigned, hence the empty-string fallback.
            ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & _
                                        Reflection.MethodInfo.GetCurrentMethod.Name()
            ' The report is skipped if the failure came before objComOper was assigned.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                    "Fatal Error:" & ex.Message, _
                                     ddsErrContext)
            End If
        End Try
    End Sub

#End Region


#Region "Properties Procedures"

    Public ReadOnly Property GetDefaultMapName() As String
        Get
            Return prvDefaultMapName
        End Get
    End Property

    'Read only property from user perspective.
    Public ReadOnly Property MapsList() As ArrayList
        Get
            Return prvArrListMapNames
        End Get
    End Property


    Public ReadOnly Property MapFileName() As String
        Get
            Return prvMapFileName
        End Get
    End Property

    '*********************************************************
    ' ; Intent: There are two operation allowed from user perspective
    ' with respect to MapName. One is to assigned a valid Short
    ' Map Name to the diagram, and the second operation is to get the
    ' Map Name short name assigned to the desigm.
    ' ; Parameters: N/A
    ' ; Return: N/A.
    ' *******************************************************
    Public Property MapName() As String
        Get
            Return prvMapName
        End Get
        Set(ByVal Value As String)
            Try
                prvMapName = Value

                ' An empty name or a name not in the list clears every current-map field, so
                ' callers can test DiagramName or MapID for empty or zero to tell that no map is
                ' selected.
                If prvMapName <> NULL_STRING Then
                    ' The match is exact, so in multi-site mode a network diagram map must be
                    ' given with its "_" site suffix as stored in MapsList.
                    Dim intPos As Integer = prvArrListMapNames.IndexOf(prvMapName)
                    If intPos >= 0 Then
                        ' The stored file entry is relative and is joined to MapFolderPath to give
                        ' the full path; the diagram name comes from the ID, as in the
                        ' constructor.
                        prvMapFileName = MapFolderPath & prvArrListMapFiles.Item(intPos).ToString
                        prvDiagramName = prvArrListMapIDs.Item(intPos).ToString & ".edd"
                        prvMapID = CLng(prvArrListMapIDs.Item(intPos))
                        prvMapSOC = CLng(prvArrListMapSOCs.Item(intPos))
                        ' The stored mode came from the user's site modes when the lists were
                        ' filled, not from the map row itself.
                        prvMapMode = CType(prvArrListMapModes.Item(intPos), ModeTypes)

                    Else
                        ResetMapProperties()
                    End If
                Else
                    ResetMapProperties()
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & _
                                        Reflection.MethodInfo.GetCurrentMethod.Name()
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                            "Fatal Error:" & ex.Message, _
                                             ddsErrContext)
            End Try

        End Set

    End Property

    Public ReadOnly Property MapID() As Long
        Get
            Return prvMapID

        End Get
    End Property

    Public ReadOnly Property MapSOC() As Long
        Get
            Return prvMapSOC
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other map properties, the mode can be overridden directly without changing the
    ''' selected map.
    ''' </summary>
    Public Property MapMode() As ModeTypes
        Get
            Return prvMapMode
        End Get
        Set(ByVal Value As ModeTypes)
            prvMapMode = Value
        End Set
    End Property

    Public ReadOnly Property DiagramName() As String
        Get
            Return prvDiagramName

        End Get

    End Property

    Public ReadOnly Property ShortDiagramName() As String
        Get
            Return prvDiagramName

        End Get

    End Property

#End Region

#Region "Public Methods Procedures"
    ''' <summary>
    ''' Deletes every symbol-position row belonging to the current MapID; with no map selected MapID
    ''' is 0, so the rows keyed by 0 are the ones targeted.
    ''' </summary>
    Public Sub RemoveAllMapSymbolsFromPositionTable()
        Try
            Dim db As DDSDB = New DDSDB()
            ' A failed delete is reported with ddsErrContext as already set, which is the caller's
            ' context when called from RemoveMapSymbols.
            If Not db.DeleteByKey("SYMBOL_POSITION_PROPERTY", "Map_ID", "Long", MapID.ToString, 0) Then
                objComOper.SendErrorToAm5("0", _
                                     "Unallocating Symbol_Position_Property records failed!", _
                                                                        ddsErrContext)
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Frees one symbol position: deletes its position row, then through the ByRef parameters sets
    ''' the caller's PositionID to 0 and puts the symbol ID back into the node's Tag.
    ''' </summary>
    Public Sub UnallocateSymbol(ByRef PositionID As Long, ByVal SymbolID As Long, ByRef node1 As Node)
        Try

            Dim db As DDSDB = New DDSDB()
            If Not db.DeleteByKey("SYMBOL_POSITION_PROPERTY", "Symbol_Position_Tag_ID", "Long", PositionID.ToString, 0) Then
                objComOper.SendErrorToAm5("0", _
                                     "Unallocating Symbol_Position_Property record failed!", _
                                                                        ddsErrContext)
            End If

            ' The caller's PositionID is cleared even when the delete failed; only the error
            ' report tells the two cases apart.
            PositionID = 0

            node1.Tag = SymbolID
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                    "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Wipes the current map completely: database positions first, then the in-memory model, then
    ''' the diagram file on disk.
    ''' </summary>
    Public Sub RemoveMapSymbols(ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)
        Try
            ' Set before the calls below so that both their failure reports and this method's own
            ' carry this method's context.
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            RemoveAllMapSymbolsFromPositionTable()
            outDiagram.Model.Clear()
            ' File.Delete does not fail on a missing file, so the existence check afterwards is
            ' what shows whether the file is really gone.
            IO.File.Delete(MapFolderPath & prvDiagramName)
            If IO.File.Exists(MapFolderPath & prvDiagramName) Then
                objComOper.SendErrorToAm5("0", "Edd file = '" & prvDiagramName & _
                                "' cannot be deleted!", ddsErrContext)
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                 "Fatal Error:" & ex.Message, _
                                  ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the server name in the shared server list and returns the SOC at the same index; a
    ''' name not found gives -1, and an exception gives 0.
    ''' </summary>
    Public Function GetSOCBySiteName(ByVal ServerName As String) As Integer
        Try
            Dim i As Integer
            For i = 0 To UserServersArrList.Count - 1
                If CStr(UserServersArrList.Item(i)) = ServerName Then
                    Return CInt(UserSocsArrList.Item(i))
                End If
            Next
            Return -1

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Shared reverse of GetSOCBySiteName: returns the server name stored next to the first
    ''' matching SOC, or Nothing if none matches or the lookup fails.
    ''' </summary>
    Public Shared Function GetSiteNameBySOC(ByVal MapSOC As Long) As String
        Try
            Dim i As Integer
            For i = 0 To UserSocsArrList.Count - 1
                If CLng(UserSocsArrList.Item(i)) = MapSOC Then
                    Return CStr(UserServersArrList.Item(i))
                End If
            Next
            Return Nothing

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)
            Return Nothing
        End Try
    End Function

    '***************************************************
    ' ; Intent: This method optimize the size of the Map, such that the
    ' hosting controls like UC_Map_Diagram or OPAC will be utilized in
    ' maximum way. 
    ' ; Parameters:
    '           DiagramModel: Diagram model
    '           height: height of the control where the map will be hosted
    '           width: width of the control where the map will be hosted
    ' ; Return: N/A.
    ' ***************************************************
    Public Sub OptimizeMapSize(ByRef DiagramModel As Model, ByVal Height As Single, ByVal Width As Single)
        Try
            ' adjust the minimum size of the map to fit the host control
            Dim sizet As New SizeF()
            sizet.Height = Height
            sizet.Width = Width
            DiagramModel.MinimumSize = sizet


        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Strips the map folder from a full diagram path, for example MapFolderPath followed by
    ''' "17.edd" gives "17.edd"; Nothing or an empty string, or a path without the folder, gives
    ''' Nothing.
    ''' </summary>
    Public Function ConvertToShort(ByVal inDiagramName As String) As String
        Try
            If inDiagramName Is Nothing OrElse inDiagramName = NULL_STRING Then
                Return Nothing
            End If
            If inDiagramName.Contains(MapFolderPath) Then
                ' The first MapFolderPath.Length characters are dropped, which removes the folder
                ' only when the path starts with it.
                Return inDiagramName.Remove(0, MapFolderPath.Length)
            End If
            Return Nothing
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The GetDefault functions return the default entry found by FillMapsArrayList, or a null,
    ''' zero or NoMode value when no map files were loaded.
    ''' </summary>
    Public Function GetDefaultMapFileName() As String
        Try
            ' If the lists were never created because loading found no rows, Count throws, and the
            ' handler reports it and returns Nothing.
            If prvArrListMapFiles.Count > 0 Then
                Return MapFolderPath & prvDefaultMapFile
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
            Return Nothing
        End Try
    End Function

    Public Function GetDefaultMapSOC() As Long
        Try
            If prvArrListMapFiles.Count > 0 Then
                Return prvDefaultMapSOC
            Else
                Return 0
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try
    End Function


    Public Function GetDefaultMapMode() As ModeTypes
        Try

            If prvArrListMapFiles.Count > 0 Then
                Return prvDefaultMapMode
            Else
                Return ModeTypes.NoMode
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try
    End Function

    Public Function GetDefaultMapID() As Long
        Try
            If prvArrListMapFiles.Count > 0 Then
                Return prvDefaultMapID
            Else
                Return 0
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try
    End Function

    '********************************************************************
    ' ; Intent: To get per user Map File Name on the base of ShortMapName provided.
    ' This methode should be called from outside of class.
    ' ; Parameters: N/A
    ' ; Return: N/A.
    '**********************************************************************
    Public Function GetMapFileName(ByVal ShortMapName As String) As String
        Try

            Dim intPos As Integer
            intPos = prvArrListMapNames.IndexOf(ShortMapName)
            Return MapFolderPath & prvArrListMapFiles.Item(intPos).ToString

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' As with GetMapFileName, an unknown name makes Item(-1) throw; after the report the function
    ''' ends without a Return and so yields 0.
    ''' </summary>
    Public Function GetMapID(ByVal ShortMapName As String) As Long
        Try
            Dim intPos As Integer = prvArrListMapNames.IndexOf(ShortMapName)
            Return CLng(prvArrListMapIDs.Item(intPos))
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                   "Fatal Error:" & ex.Message, _
                                    ddsErrContext)
        End Try
    End Function

    '*********************************************************************
    ' ; Intent: To get the per user Map SOC on the base of ShortMapName provided.
    '*************************************************************************
    Public Function GetMapSOC(ByVal ShortMapName As String) As Long
        Try
            Dim intPos As Integer = prvArrListMapNames.IndexOf(ShortMapName)
            Return CLng(prvArrListMapSOCs.Item(intPos))

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' An unknown name yields ModeTypes.NoMode, the zero value, after the error is reported.
    ''' </summary>
    Public Function GetMapMode(ByVal ShortMapName As String) As ModeTypes

        Try
            Dim intPos As Integer = prvArrListMapNames.IndexOf(ShortMapName)
            Return CType(prvArrListMapModes.Item(intPos), ModeTypes)

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)
        End Try
    End Function

    '***************************************************************************
    ' ; Intent: This method builds the EDD file name from the Map File name, using
    ' the convension to assign Map File name with Map id. If the MapName (Map File)
    ' does not exists, then the Nothing value is returned.
    ' ; Parameters: 
    '               MapName:
    ' ; Return: String
    '****************************************************************************
    Public Function BuildEDDFileForMapName(ByVal MapName As String) As String
        Dim ErrDescription As String = ""
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            ' Built before any call that can fail so the catch block can include it; it names a
            ' missing file even when the exception has a different cause.
            ErrDescription = "Fatal Error: Map file '" & MapName & "' Not exists!"
            Dim fInfo As FileInfo = New FileInfo(MapName)
            If Not fInfo.Exists Then
                objComOper.SendErrorToAm5("0", ErrDescription, ddsErrContext)
                Return Nothing
            End If

            Dim shortMapName As String = IO.Path.GetFileNameWithoutExtension(MapName)
            Return MapFolderPath & shortMapName & ".edd"

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                    "Fatal Error:" & _
                                    ErrDescription & "_" & ex.Message, _
                                    ddsErrContext)
            Return Nothing
        End Try

    End Function

#End Region

#Region "Private Methods Procedures"
    ''' <summary>
    ''' Returns the mode byte stored next to the first matching SOC in the user's lists; an SOC the
    ''' user does not have reaches the end without a Return and gives NoMode.
    ''' </summary>
    Private Function GetModeBySOC(ByVal MapSOC As Long) As ModeTypes
        Try
            Dim i As Integer
            For i = 0 To UserSocsArrList.Count - 1
                If CLng(UserSocsArrList.Item(i)) = MapSOC Then
                    ' The list entry must convert to Byte; a value out of range throws and is
                    ' reported, and the function then gives NoMode.
                    Return Byte2ModeTypes(CType(UserModesArrList.Item(i), Byte))
                End If
            Next

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)

        End Try
    End Function

    ''' <summary>
    ''' Byte values outside 0 to 2 match no case and fall through to the default NoMode.
    ''' </summary>
    Private Function Byte2ModeTypes(ByVal ByteMode As Byte) As ModeTypes
        Try
            Select Case ByteMode
                Case 0 : Return ModeTypes.NoMode
                Case 1 : Return ModeTypes.ReadWriteMode
                Case 2 : Return ModeTypes.ReadOnlyMode
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                 "Fatal Error:" & ex.Message, _
                                  ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns the current-map fields to the "no map selected" state, with empty strings rather
    ''' than Nothing for the names.
    ''' </summary>
    Private Sub ResetMapProperties()
        Try
            prvMapFileName = NULL_STRING
            prvDiagramName = NULL_STRING
            prvMapID = 0
            prvMapSOC = 0
            prvMapMode = ModeTypes.NoMode
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, _
                                   ddsErrContext)
        End Try
    End Sub

    '***********************************************************
    ' ; Intent: This Method, return true if the Map File is accessible. 
    ' ; Parameters: N/A
    ' ; Return: N/A.
    ' ***********************************************************
    Private Function IsFileExists(ByVal FileName As String) As Boolean
        Try
            Dim fInfo As FileInfo = New FileInfo(FileName)
            IsFileExists = fInfo.Exists

        Catch objException As Exception
            ' This context is built from the exception's source and target method instead of
            ' messageDDSErrContext.
            ddsErrContext = objException.Source.ToString & _
                                                      "_Version_" & _
                                            My.Application.Info.Version.ToString & _
                                    "_" & objException.TargetSite.ReflectedType.Name & _
                                    "_" & objException.TargetSite.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, _
                                    "Fatal Error:", _
                                       ddsErrContext)
        End Try

    End Function


    ''' <summary>
    ''' Rebuilds all five map lists from the Map table (sorted by Name) and records the default
    ''' entry; returns False when there are no rows or anything fails.
    ''' </summary>
    Private Function FillMapsArrayList() As Boolean

        Try
            Dim db As DDSDB = New DDSDB()
            ' Multi-site mode and the user's SOC list are passed on so the query is limited to
            ' maps the user may see.
            Dim dt As DataTable = db.GetAllRecordsByUserID("Map", "Name", prvIsMultiSite, UserSocsArrList)
            If DDSDB.IsDataTableEmpty(dt) Then
                ' On an empty result the lists are not recreated and keep their previous value,
                ' which is Nothing on first load.
                Return False
            End If

            Dim strMapName As String
            Dim strMapFile As String
            Dim lngMapID As Long
            Dim intMapMode As ModeTypes
            Dim lngMapSOC As Long

            ' The lists are recreated only after the query returned rows, so each call replaces
            ' the earlier contents instead of adding to them.
            prvArrListMapNames = New ArrayList
            prvArrListMapFiles = New ArrayList
            prvArrListMapIDs = New ArrayList
            prvArrListMapSOCs = New ArrayList
            prvArrListMapModes = New ArrayList

            'Filling the arrays list.
            Dim i As Integer
            For i = 0 To dt.Rows.Count - 1

                strMapName = dt.Rows(i).Item("Name").ToString()
                strMapFile = dt.Rows(i).Item("File").ToString()
                lngMapID = CLng(dt.Rows(i).Item("ID"))
                lngMapSOC = CLng(dt.Rows(i).Item("SOC"))
                ' The mode comes from the user's rights on the map's site, so two maps on the same
                ' SOC always get the same mode.
                intMapMode = GetModeBySOC(lngMapSOC)
                If prvIsMultiSite AndAlso strMapName IsNot Nothing AndAlso strMapName.StartsWith(NETWORK_DIAGRAM) Then
                    ' For example a row named "NetworkDiagram" on a site whose server is SRV2 is
                    ' listed as "NetworkDiagram_SRV2"; an unknown SOC leaves only the trailing
                    ' "_".
                    strMapName = strMapName & "_" & GetSiteNameBySOC(lngMapSOC)
                End If

                'check the existency for file, otherwise messup in diagram list will happend. 
                'A good example: 
                'We put in DB Map the default map, new map and network map and their correspond values.
                ' As next response time we disconnected from DB, deleting file new map from map folder,
                'we connect with DB. We get only two map, the new one will be missing due to disconnection.
                'Another good reason also to be checked, when deploying DDS in the SPARE system, and at the
                'mean time running DDS on the both systems. The file path will be different and file name.
                If IsFileExists(MapFolderPath & strMapFile) Then
                    'Fill the array lists with the verified values
                    prvArrListMapNames.Add(strMapName)
                    ' Rows are added to all five lists in one block so that one index always
                    ' refers to the same map in each list.
                    prvArrListMapFiles.Add(strMapFile)
                    prvArrListMapIDs.Add(lngMapID)
                    prvArrListMapSOCs.Add(lngMapSOC)
                    prvArrListMapModes.Add(intMapMode)
                    ' The default index counts only kept rows, so it stays valid even when earlier
                    ' rows were skipped for a missing file.
                    If CByte(dt.Rows(i).Item("Default")) = 1 Then
                        prvDefaultMapIndex = prvArrListMapNames.Count - 1
                    End If
                End If

            Next

            ' If no row has Default set to 1, the index keeps its previous value, which is 0 on
            ' first load, so the first kept map becomes the default; if no file passed the check,
            ' Item throws and the method reports it and returns False.
            prvDefaultMapName = prvArrListMapNames.Item(prvDefaultMapIndex).ToString
            prvDefaultMapFile = prvArrListMapFiles.Item(prvDefaultMapIndex).ToString
            prvDefaultMapID = CLng(prvArrListMapIDs.Item(prvDefaultMapIndex))
            prvDefaultMapSOC = CLng(prvArrListMapSOCs.Item(prvDefaultMapIndex))
            prvDefaultMapMode = CType(prvArrListMapModes.Item(prvDefaultMapIndex), ModeTypes)
            Return True

        Catch ex As Exception
            ' Like IsFileExists, this context is taken from the exception itself, since the method
            ' may run before messageDDSErrContext is relevant.
            ddsErrContext = ex.Source.ToString & _
                                "_Version_" & _
                            My.Application.Info.Version.ToString & _
                            "_" & ex.TargetSite.ReflectedType.Name & _
                            "_" & ex.TargetSite.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:in Loading Map Files ..." & ex.Message, _
                    ddsErrContext)
            Return False
        End Try

    End Function

#End Region

End Class
