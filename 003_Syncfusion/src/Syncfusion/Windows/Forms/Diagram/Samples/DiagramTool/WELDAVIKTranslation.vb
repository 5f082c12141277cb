' Loads the captions, menu labels and message texts that the diagram tool displays into public
' string fields when an instance is built. The constructor builds an error-context prefix and
' takes the communication object from frmMain. It then calls TranslateMe, which asks one
' DotNetTools.Translation object for every string by key and section name. TranslateMe also fills
' DashStyleChoiceList from the five dash-style captions. TranslateNodeDashStyle maps dash-style
' names onto those same captions, so it returns translated text only after TranslateMe has run.
' Failures are not thrown; they are reported through objComOper.SendErrorToAm5, tagged with the
' prefix plus the name of the failing method.
Imports Microsoft.VisualBasic

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Public Class WELDAVIKTranslation

    Dim messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Rebuilt in each catch block as the prefix plus the current method name, so it holds the
    ''' context of the most recent failure only.
    ''' </summary>
    Dim weldavikErrContext As String
    ''' <summary>
    ''' Copied from frmMain in the constructor; this class uses it only to send error reports.
    ''' </summary>
    Dim objComOper As WELDAVIKComOper

#Region "Popup Items Strings"

    ''' <summary>
    ''' Every public string in this region is written only by TranslateMe, in its order. If one
    ''' lookup throws, the fields assigned after it keep Nothing.
    ''' </summary>
    Public INITIALIZE_NETWORKS_DIAGRAM As String    ' For popup menu.

    ''' <summary>
    ''' Read from the same key name in the frmPosition section; it is loaded before the diagram menu
    ''' strings.
    ''' </summary>
    Public MULTI_SITE_READ_ONLY_EXPLANATION As String
    ' ***********
    Public BOLD_TEXT As String
    Public ITALIC_TEXT As String
    Public UNDER_LINE_TEXT As String
    Public ALIGN_TEXT_LEFT As String
    Public CENTER_TEXT As String
    Public ALIGN_TEXT_RIGHT As String
    Public FONT_FAMILY As String
    Public FONT_SIZE As String
    Public TEXT_COLOR As String
    Public SUPER_SCRIPT As String
    Public SUB_SCRIPT As String
    Public UPPER_TEXT As String
    Public LOWER_TEXT As String
    Public STRIKEOUT_TEXT As String
    Public SELECT_DRAW As String
    Public LINE_DRAW As String
    Public RECTANGLE_DRAW As String
    Public ELLIPSE_DRAW As String
    Public TEXT_DRAW As String
    Public POLYLINE_DRAW As String
    Public POLYGON_DRAW As String
    Public SPLINE_DRAW As String
    Public BEZIER_DRAW As String
    Public CURVE_DRAW As String
    Public CLOSED_CURVE As String
    Public IMAGE_DRAW As String
    Public RICH_TEXT As String
    Public ROUND_RECT As String
    Public ITEM_LINK As String
    Public ORTHOGONAL_LINK As String
    Public DIRECTED_LINK As String
    Public NUDGE_UP As String
    Public NUDGE_DOWN As String
    Public NUDGE_LEFT As String
    Public NUDGE_RIGHT As String
    Public PAN_VIEW As String
    Public SHOW_GRID As String
    Public SNAP_TO_GRID As String
    Public ZOOM_VIEW As String
    Public MAGNIFICATION_VIEW As String
    Public UNDO_EDIT As String
    Public REDO_EDIT As String
    ''' <summary>
    ''' Fields starting with PBI_ are read from "pbi" keys and head a group; the BI_ fields that
    ''' follow each one are read from "bi" keys.
    ''' </summary>
    Public PBI_GROUPING As String
    Public BI_GROUP As String
    Public BI_UNGROUP As String
    Public PBI_ORDER As String
    Public BI_BRING_TO_FRONT As String
    Public BI_BRING_FORWARD As String
    Public BI_SEND_BACKWARD As String
    Public BI_SEND_TO_BACK As String
    Public PBI_FLIP As String
    Public BI_FLIP_HORIZONTALLY As String
    ''' <summary>
    ''' Filled from the key biFlipVertically; the field name keeps its own spelling, so code that
    ''' reads it must use this exact name.
    ''' </summary>
    Public BI_FLIP_VERTIVALLY As String
    Public BI_FLIP_BOTH As String
    Public PBI_ALIGN As String
    Public BI_ALIGN_LEFT As String
    Public BI_ALIGN_CENTER As String
    Public BI_ALIGN_RIGHT As String
    Public BI_ALIGN_TOP As String
    Public BI_ALIGN_MIDDLE As String
    Public BI_ALIGN_BOTTOM As String
    Public PBI_ROTATE As String
    Public BI_ROTATE_90_CLOCK_WISE As String
    Public BI_ROTATE_90_COUNTER_CLOCK_WISE As String
    Public PBI_RESIZE As String
    Public BI_RESIZE_SAME_WIDTH As String
    Public BI_RESIZE_SAME_HEIGHT As String
    Public BI_RESIZE_SAME_SIZE As String
    Public BI_RESIZE_SPACE_ACROSS As String
    Public BI_RESIZE_SPACE_DOWN As String
    Public LAY_OUT_MODES As String
    Public BI_OPEN_SYMBOL_PROPERTY As String
    Public BI_FILL_COLOR As String
    Public BI_LINE_COLOR As String
    ' ******* Property menu
    Public CBO_BAR_DASH_STYLE As String
    Public SOLID_STYLE As String
    Public DASH_STYLE As String
    Public DOT_STYLE As String
    Public DASH_DOT_STYLE As String
    Public DASH_DOT_DOT_STYLE As String
    ''' <summary>
    ''' Holds the five dash-style captions in the fixed order Solid, Dash, Dot, DashDot, DashDotDot,
    ''' the same order as the cases in TranslateNodeDashStyle. Each TranslateMe run replaces it with
    ''' a new list. It stays Nothing if TranslateMe fails before creating it.
    ''' </summary>
    Public DashStyleChoiceList As ArrayList
    ''' <summary>
    ''' Caption for the line-width box, read from key txtBarLineWidth.
    ''' </summary>
    Public TXT_BAR_LINE_WIDTH As String
    ' **************************************************************************************************

    ' ** Symbol Property
    Public LBL_COMPONENT_NAME_TEXT As String
    Public LBL_SYMBOL_NAME_TEXT As String
    Public OPT_FREE_SYMBOL_TEXT As String
    Public OPT_INPUTS_GROUP_TEXT As String
    Public OPT_MAP_FREE_TEXT As String
    Public LBL_ANIMATION_TEXT As String
    Public GRP_SYMBOL_TYPE_TEXT As String
    Public TAB_PAGE_ADV_ZOOM_LEVEL_TEXT As String
    Public GRP_ZOOM_LEVEL_TEXT As String
    Public OPT_DISPLAY_ALWAYS_TEXT As String
    Public LBL_ZOOM_LEVEL_FROM_TEXT As String
    Public LBL_ZOOM_LEVEL_TO_TEXT As String
    Public TAB_PAGE_ADV_EXECUTE_TEXT As String
    Public OPT_PROPERTIES_SCREEN_TEXT As String
    Public OPT_NONE_TEXT As String
    Public OPT_ACTIVATE_ACTION_TEXT As String
    Public OPT_ACTIVATE_PROCESS_TEXT As String
    Public OPT_ACTIVATE_CAMERA_TEXT As String
    Public OPT_SELECT_MAP_TEXT As String
    ''' <summary>
    ''' The INIT_ strings are read from keys with the same names, and SYMBOL_PROPERTY_TITLE from
    ''' frmSymbolPositionPropertyTitle.
    ''' </summary>
    Public INIT_COMPONENTS_TEXT As String
    Public INIT_INPUTS_GROUP_TEXT As String
    Public INIT_MAP_FREE_TEXT As String
    Public INIT_SELECT_MAP_TEXT As String
    Public INIT_ANIMATION_TEXT As String
    Public INIT_ACTION_TEXT As String
    Public INIT_PROCESS_TEXT As String
    Public INIT_CAMERA_TEXT As String
    Public INIT_SYMBOL_NAME_TEXT As String
    Public INIT_FOR_GLOBAL_COMPONENT_TEXT As String
    Public SYMBOL_PROPERTY_TITLE As String
    Public LIBRARY As String
    Public EMPTY_LIBRARY As String

    ''' <summary>
    ''' Single-item and many-item removal prompts are kept as separate text and caption pairs, each
    ''' read from a key of the same name.
    ''' </summary>
    Public REMOVE_CONFIRMATION_TEXT As String
    Public REMOVE_MANY_CONFIRMATION_TEXT As String

    Public REMOVE_CONFIRMATION_CAPTION As String
    Public REMOVE_MANY_CONFIRMATION_CAPTION As String

    Public MAP_SAVE_CONFIRMATION_TEXT As String
    Public SAVE_CHANGES_CAPTION As String

    Public MSG_PROMPT_SAVE As String
    Public CAPTION_PROMPT_SAVE As String
    Public CONFIRM_TEXT As String
    Public IS_EMPTY As String
    Public CANNOT_BE_OPENED As String
    Public CLOSE_USER_LIBRARY As String
    Public TO_BE_SELECTED As String
    ''' <summary>
    ''' TO_BE_SELECTED and NO come from the frmSymbolProperty section; the two symbol strings after
    ''' them come from frmLOG.
    ''' </summary>
    Public NO As String
    Public UNALLOCATED_SYMBOL As String
    Public FREE_SYMBOL As String

    ''' <summary>
    ''' All ten titles here are read from the frmSymbolProperty section under keys of the same
    ''' names.
    ''' </summary>
    Public GENERAL_TITLE As String
    Public DOOR_TITLE As String
    Public INPUT_TITLE As String
    Public OUTPUT_TITLE As String
    Public CAMERA_TITLE As String
    Public FREE_TITLE As String
    Public CONTROLLER_TITLE As String
    Public INPUTS_GROUP_TITLE As String
    Public MAP_TITLE As String
    Public NETWORK_TITLE As String

    ''' <summary>
    ''' Confirmation texts (TEXT_) and their matching captions (CAPTURE_) for removing, unallocating
    ''' and recreating, each read from a key of the same name in frmPosition.
    ''' </summary>
    Public TEXT_REMOVE_CORRUPTED_SYMBOL As String
    Public CAPTURE_REMOVE_CORRUPTED_SYMBOL As String
    Public TEXT_RECREATE_NETWORKS_DIAGRAM_CONFIRMATION As String
    Public TEXT_UNALLOCATE_ALL_SYMBOLS_CONFIRMATION As String
    Public TEXT_UNALLOCATE_SELECTED_SYMBOLS_CONFIRMATION As String
    Public TEXT_REMOVE_SYMBOLS_CONFIRMATION As String

    Public CAPTURE_RECREATE_NETWORKS_DIAGRAM As String
    Public CAPTURE_REMOVING_SYMBOLS As String
    Public CAPTURE_UNALLOCATING_SYMBOLS As String


    ''' <summary>
    ''' Read from key lblVersion in the frmAbout section, not from frmPosition.
    ''' </summary>
    Public VERSION As String

    ''' <summary>
    ''' Not the same strings as BI_FILL_COLOR and BI_LINE_COLOR: these are read from keys FILL_COLOR
    ''' and LINE_COLOR, while the BI_ pair uses biFillColor and biLineColor.
    ''' </summary>
    Public FILL_COLOR As String
    Public LINE_COLOR As String

#End Region

    ' ***********
    Public Sub New()
        ' The order of steps matters: the prefix and objComOper must both exist before TranslateMe
        ' runs, because its catch block uses both.
        Try
            ' Built first so that any later failure in the constructor can append a method name to
            ' it.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Fetched before TranslateMe, because TranslateMe reports its own failures through
            ' this object.
            objComOper = DiagramTool.frmMain.objComOper
            ' Once this returns, every string field and DashStyleChoiceList holds whatever the
            ' lookups produced.
            TranslateMe()
        Catch ex As Exception
            ' GetCurrentMethod names the constructor here, so the context ends in the
            ' constructor's method name.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' The failure may have happened before objComOper was assigned; without an object the
            ' error is dropped and construction still completes.
            If objComOper IsNot Nothing Then
                ' The HRESULT that Marshal.GetHRForException maps from the exception is sent as
                ' text, along with the message prefixed by "Fatal Error:" and the context string.
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Maps a dash-style name to its translated caption. For example, "DashDot" returns
    ''' DASH_DOT_STYLE. A name with no case, such as "Custom", is returned unchanged, so callers
    ''' always get some displayable text.
    ''' </summary>
    Public Function TranslateNodeDashStyle(ByVal DashStyle As String) As String
        Try
            ' Nothing or an empty string is handed straight back without any lookup.
            If String.IsNullOrEmpty(DashStyle) Then Return DashStyle
            Select Case DashStyle

                ' Each case returns the field that TranslateMe filled. Before TranslateMe has run,
                ' that field is still Nothing, and Nothing is what is returned.
                Case "Solid"
                    Return SOLID_STYLE

                Case "Dash"
                    Return DASH_STYLE

                Case "Dot"
                    Return DOT_STYLE

                Case "DashDot"
                    Return DASH_DOT_STYLE

                Case "DashDotDot"
                    Return DASH_DOT_DOT_STYLE

                ' Any other name passes through untranslated.
                Case Else
                    Return DashStyle

            End Select

        Catch ex As Exception
            ' On failure the error is reported and the original input is returned, so the caller
            ' still gets a usable value.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return DashStyle
        End Try

    End Function

    ''' <summary>
    ''' Fills every public string field from one Translation object in a single pass. Calling it
    ''' again re-reads all strings and replaces DashStyleChoiceList.
    ''' </summary>
    Private Sub TranslateMe()
        Try

            ' The Ini object supplies the Language and appName values used to build the lookup.
            Dim WELDAVIKDotnetIni1 As New DotNetTools.Ini
            Dim oDotNetStrings As DotNetTools.Translation
            ' Every GetString call below goes through this one object, which is built from
            ' frmMain.uniqueConnectionParam together with the language and application name.
            oDotNetStrings = New DotNetTools.Translation(frmMain.uniqueConnectionParam, WELDAVIKDotnetIni1.Language, WELDAVIKDotnetIni1.appName)

            ' GetString takes a key, "Field", an empty string and a section name; most keys here
            ' are looked up in the frmPosition section.
            MULTI_SITE_READ_ONLY_EXPLANATION = oDotNetStrings.GetString("MULTI_SITE_READ_ONLY_EXPLANATION", "Field", "", "frmPosition")


            INITIALIZE_NETWORKS_DIAGRAM = oDotNetStrings.GetString("biInitializeNetworksDiagram", "Field", "", "frmPosition")

            ' Diagram menu
            ' -----------
            BOLD_TEXT = oDotNetStrings.GetString("biBoldText", "Field", "", "frmPosition")
            ITALIC_TEXT = oDotNetStrings.GetString("biItalicText", "Field", "", "frmPosition")
            UNDER_LINE_TEXT = oDotNetStrings.GetString("biUnderlineText", "Field", "", "frmPosition")
            ALIGN_TEXT_LEFT = oDotNetStrings.GetString("biAlignTextLeft", "Field", "", "frmPosition")
            CENTER_TEXT = oDotNetStrings.GetString("biCenterText", "Field", "", "frmPosition")
            ALIGN_TEXT_RIGHT = oDotNetStrings.GetString("biAlignTextRight", "Field", "", "frmPosition")
            FONT_FAMILY = oDotNetStrings.GetString("cbiFontFamily", "Field", "", "frmPosition")
            FONT_SIZE = oDotNetStrings.GetString("cbiFontSize", "Field", "", "frmPosition")
            TEXT_COLOR = oDotNetStrings.GetString("biTextColor", "Field", "", "frmPosition")
            SUPER_SCRIPT = oDotNetStrings.GetString("biSuperscript", "Field", "", "frmPosition")
            SUB_SCRIPT = oDotNetStrings.GetString("biSubscript", "Field", "", "frmPosition")
            UPPER_TEXT = oDotNetStrings.GetString("biUpper", "Field", "", "frmPosition")
            LOWER_TEXT = oDotNetStrings.GetString("biLower", "Field", "", "frmPosition")
            STRIKEOUT_TEXT = oDotNetStrings.GetString("biStrikeoutText", "Field", "", "frmPosition")

            SELECT_DRAW = oDotNetStrings.GetString("biSelect", "Field", "", "frmPosition")
            LINE_DRAW = oDotNetStrings.GetString("biLine", "Field", "", "frmPosition")
            RECTANGLE_DRAW = oDotNetStrings.GetString("biRectangle", "Field", "", "frmPosition")
            ELLIPSE_DRAW = oDotNetStrings.GetString("biEllipse", "Field", "", "frmPosition")
            TEXT_DRAW = oDotNetStrings.GetString("biText", "Field", "", "frmPosition")
            POLYLINE_DRAW = oDotNetStrings.GetString("biPolyline", "Field", "", "frmPosition")
            POLYGON_DRAW = oDotNetStrings.GetString("biPolygon", "Field", "", "frmPosition")
            SPLINE_DRAW = oDotNetStrings.GetString("biSpline", "Field", "", "frmPosition")
            BEZIER_DRAW = oDotNetStrings.GetString("biBezier", "Field", "", "frmPosition")
            CURVE_DRAW = oDotNetStrings.GetString("biCurve", "Field", "", "frmPosition")
            CLOSED_CURVE = oDotNetStrings.GetString("biClosedCurve", "Field", "", "frmPosition")
            IMAGE_DRAW = oDotNetStrings.GetString("biImage", "Field", "", "frmPosition")
            RICH_TEXT = oDotNetStrings.GetString("biRichText", "Field", "", "frmPosition")
            ROUND_RECT = oDotNetStrings.GetString("biRoundRect", "Field", "", "frmPosition")

            ITEM_LINK = oDotNetStrings.GetString("biItemLink", "Field", "", "frmPosition")
            ORTHOGONAL_LINK = oDotNetStrings.GetString("biOrthogonalLink", "Field", "", "frmPosition")
            DIRECTED_LINK = oDotNetStrings.GetString("biDirectedLink", "Field", "", "frmPosition")

            NUDGE_UP = oDotNetStrings.GetString("biNudgeUp", "Field", "", "frmPosition")
            NUDGE_DOWN = oDotNetStrings.GetString("biNudgeDown", "Field", "", "frmPosition")
            NUDGE_LEFT = oDotNetStrings.GetString("biNudgeLeft", "Field", "", "frmPosition")
            NUDGE_RIGHT = oDotNetStrings.GetString("biNudgeRight", "Field", "", "frmPosition")

            PAN_VIEW = oDotNetStrings.GetString("biPan", "Field", "", "frmPosition")
            SHOW_GRID = oDotNetStrings.GetString("biShowGrid", "Field", "", "frmPosition")
            SNAP_TO_GRID = oDotNetStrings.GetString("biSnapToGrid", "Field", "", "frmPosition")
            ZOOM_VIEW = oDotNetStrings.GetString("biZoom", "Field", "", "frmPosition")
            MAGNIFICATION_VIEW = oDotNetStrings.GetString("cbiMagnification", "Field", "", "frmPosition")

            UNDO_EDIT = oDotNetStrings.GetString("biUndo", "Field", "", "frmPosition")
            REDO_EDIT = oDotNetStrings.GetString("biRedo", "Field", "", "frmPosition")

            PBI_GROUPING = oDotNetStrings.GetString("pbiGrouping", "Field", "", "frmPosition")
            BI_GROUP = oDotNetStrings.GetString("biGroup", "Field", "", "frmPosition")
            BI_UNGROUP = oDotNetStrings.GetString("biUngroup", "Field", "", "frmPosition")

            PBI_ORDER = oDotNetStrings.GetString("pbiOrder", "Field", "", "frmPosition")
            BI_BRING_TO_FRONT = oDotNetStrings.GetString("biBringToFront", "Field", "", "frmPosition")
            BI_BRING_FORWARD = oDotNetStrings.GetString("biBringForward", "Field", "", "frmPosition")
            BI_SEND_BACKWARD = oDotNetStrings.GetString("biSendBackward", "Field", "", "frmPosition")
            BI_SEND_TO_BACK = oDotNetStrings.GetString("biSendToBack", "Field", "", "frmPosition")

            PBI_FLIP = oDotNetStrings.GetString("pbiFlip", "Field", "", "frmPosition")
            BI_FLIP_HORIZONTALLY = oDotNetStrings.GetString("biFlipHorizontally", "Field", "", "frmPosition")
            BI_FLIP_VERTIVALLY = oDotNetStrings.GetString("biFlipVertically", "Field", "", "frmPosition")
            BI_FLIP_BOTH = oDotNetStrings.GetString("biFlipBoth", "Field", "", "frmPosition")

            PBI_ALIGN = oDotNetStrings.GetString("pbiAlign", "Field", "", "frmPosition")
            BI_ALIGN_LEFT = oDotNetStrings.GetString("biAlignLeft", "Field", "", "frmPosition")
            BI_ALIGN_CENTER = oDotNetStrings.GetString("biAlignCenter", "Field", "", "frmPosition")
            BI_ALIGN_RIGHT = oDotNetStrings.GetString("biAlignRight", "Field", "", "frmPosition")
            BI_ALIGN_TOP = oDotNetStrings.GetString("biAlignTop", "Field", "", "frmPosition")
            BI_ALIGN_MIDDLE = oDotNetStrings.GetString("biAlignMiddle", "Field", "", "frmPosition")
            BI_ALIGN_BOTTOM = oDotNetStrings.GetString("biAlignBottom", "Field", "", "frmPosition")

            PBI_ROTATE = oDotNetStrings.GetString("pbiRotate", "Field", "", "frmPosition")
            BI_ROTATE_90_CLOCK_WISE = oDotNetStrings.GetString("biRotate90ClockWise", "Field", "", "frmPosition")
            BI_ROTATE_90_COUNTER_CLOCK_WISE = oDotNetStrings.GetString("biRotate90CounterClockWise", "Field", "", "frmPosition")

            PBI_RESIZE = oDotNetStrings.GetString("pbiResize", "Field", "", "frmPosition")
            BI_RESIZE_SAME_WIDTH = oDotNetStrings.GetString("biResizeSameWidth", "Field", "", "frmPosition")
            BI_RESIZE_SAME_HEIGHT = oDotNetStrings.GetString("biResizeSameHeight", "Field", "", "frmPosition")
            BI_RESIZE_SAME_SIZE = oDotNetStrings.GetString("biResizeSameSize", "Field", "", "frmPosition")
            BI_RESIZE_SPACE_ACROSS = oDotNetStrings.GetString("biResizeSpaceAcross", "Field", "", "frmPosition")
            BI_RESIZE_SPACE_DOWN = oDotNetStrings.GetString("biResizeSpaceDown", "Field", "", "frmPosition")

            LAY_OUT_MODES = oDotNetStrings.GetString("biLayOutModes", "Field", "", "frmPosition")
            BI_OPEN_SYMBOL_PROPERTY = oDotNetStrings.GetString("biOpenSymbolProperty", "Field", "", "frmPosition")
            BI_FILL_COLOR = oDotNetStrings.GetString("biFillColor", "Field", "", "frmPosition")
            BI_LINE_COLOR = oDotNetStrings.GetString("biLineColor", "Field", "", "frmPosition")

            CBO_BAR_DASH_STYLE = oDotNetStrings.GetString("cboBarDashStyle", "Field", "", "frmPosition")
            ' The list is created before the captions are read, and each caption is appended right
            ' after its lookup, which fixes the order Solid, Dash, Dot, DashDot, DashDotDot.
            DashStyleChoiceList = New ArrayList
            SOLID_STYLE = oDotNetStrings.GetString("SOLID_DASH_STYLE", "Field", "", "frmPosition")
            DashStyleChoiceList.Add(SOLID_STYLE)
            DASH_STYLE = oDotNetStrings.GetString("DASH_DASH_STYLE", "Field", "", "frmPosition")
            DashStyleChoiceList.Add(DASH_STYLE)
            DOT_STYLE = oDotNetStrings.GetString("DOT_DASH_STYLE", "Field", "", "frmPosition")
            DashStyleChoiceList.Add(DOT_STYLE)
            DASH_DOT_STYLE = oDotNetStrings.GetString("DASH_DOT_DASH_STYLE", "Field", "", "frmPosition")
            DashStyleChoiceList.Add(DASH_DOT_STYLE)
            DASH_DOT_DOT_STYLE = oDotNetStrings.GetString("DASH_DOT_DOT_DASH_STYLE", "Field", "", "frmPosition")

            ' Fifth and last entry, so the list holds five captions after a successful run.
            DashStyleChoiceList.Add(DASH_DOT_DOT_STYLE)


            TXT_BAR_LINE_WIDTH = oDotNetStrings.GetString("txtBarLineWidth", "Field", "", "frmPosition")

            INIT_COMPONENTS_TEXT = oDotNetStrings.GetString("INIT_COMPONENTS_TEXT", "Field", "", "frmPosition")
            INIT_INPUTS_GROUP_TEXT = oDotNetStrings.GetString("INIT_INPUTS_GROUP_TEXT", "Field", "", "frmPosition")
            INIT_MAP_FREE_TEXT = oDotNetStrings.GetString("INIT_MAP_FREE_TEXT", "Field", "", "frmPosition")
            INIT_SELECT_MAP_TEXT = oDotNetStrings.GetString("INIT_SELECT_MAP_TEXT", "Field", "", "frmPosition")
            INIT_ANIMATION_TEXT = oDotNetStrings.GetString("INIT_ANIMATION_TEXT", "Field", "", "frmPosition")
            INIT_ACTION_TEXT = oDotNetStrings.GetString("INIT_ACTION_TEXT", "Field", "", "frmPosition")
            INIT_PROCESS_TEXT = oDotNetStrings.GetString("INIT_PROCESS_TEXT", "Field", "", "frmPosition")
            INIT_CAMERA_TEXT = oDotNetStrings.GetString("INIT_CAMERA_TEXT", "Field", "", "frmPosition")
            INIT_SYMBOL_NAME_TEXT = oDotNetStrings.GetString("INIT_SYMBOL_NAME_TEXT", "Field", "", "frmPosition")
            INIT_FOR_GLOBAL_COMPONENT_TEXT = oDotNetStrings.GetString("INIT_FOR_GLOBAL_COMPONENT_TEXT", "Field", "", "frmPosition")
            SYMBOL_PROPERTY_TITLE = oDotNetStrings.GetString("frmSymbolPositionPropertyTitle", "Field", "", "frmPosition")

            ' ** Symbol properties
            LBL_COMPONENT_NAME_TEXT = oDotNetStrings.GetString("lblComponentName", "Field", "", "frmPosition")
            LBL_SYMBOL_NAME_TEXT = oDotNetStrings.GetString("lblSymbolName", "Field", "", "frmPosition")
            OPT_FREE_SYMBOL_TEXT = oDotNetStrings.GetString("optFreeSymbol", "Field", "", "frmPosition")
            OPT_INPUTS_GROUP_TEXT = oDotNetStrings.GetString("optInputsGroup", "Field", "", "frmPosition")
            OPT_MAP_FREE_TEXT = oDotNetStrings.GetString("optMapFree", "Field", "", "frmPosition")
            LBL_ANIMATION_TEXT = oDotNetStrings.GetString("lblAnimation", "Field", "", "frmPosition")
            GRP_SYMBOL_TYPE_TEXT = oDotNetStrings.GetString("grpSymbolType", "Field", "", "frmPosition")
            TAB_PAGE_ADV_ZOOM_LEVEL_TEXT = oDotNetStrings.GetString("tabPageAdvZoomLevel", "Field", "", "frmPosition")
            GRP_ZOOM_LEVEL_TEXT = oDotNetStrings.GetString("grpZoomLevel", "Field", "", "frmPosition")
            OPT_DISPLAY_ALWAYS_TEXT = oDotNetStrings.GetString("optDisplayAlways", "Field", "", "frmPosition")
            LBL_ZOOM_LEVEL_FROM_TEXT = oDotNetStrings.GetString("lblZoomLevelFrom", "Field", "", "frmPosition")
            LBL_ZOOM_LEVEL_TO_TEXT = oDotNetStrings.GetString("lblZoomLevelTo", "Field", "", "frmPosition")
            TAB_PAGE_ADV_EXECUTE_TEXT = oDotNetStrings.GetString("tabPageAdvExecute", "Field", "", "frmPosition")
            OPT_PROPERTIES_SCREEN_TEXT = oDotNetStrings.GetString("optPropertiesScreen", "Field", "", "frmPosition")
            ' The one symbol-property caption taken from the frmSymbolProperty section instead of
            ' frmPosition.
            OPT_NONE_TEXT = oDotNetStrings.GetString("optNone", "Field", "", "frmSymbolProperty")
            OPT_ACTIVATE_ACTION_TEXT = oDotNetStrings.GetString("optActivateAction", "Field", "", "frmPosition")
            OPT_ACTIVATE_PROCESS_TEXT = oDotNetStrings.GetString("optActivateProcess", "Field", "", "frmPosition")
            OPT_ACTIVATE_CAMERA_TEXT = oDotNetStrings.GetString("optActivateCamera", "Field", "", "frmPosition")
            OPT_SELECT_MAP_TEXT = oDotNetStrings.GetString("optSelectMap", "Field", "", "frmPosition")

            LIBRARY = oDotNetStrings.GetString("LIBRARY", "Field", "", "frmPosition")

            EMPTY_LIBRARY = oDotNetStrings.GetString("EMPTY_LIBRARY", "Field", "", "frmPosition")

            REMOVE_CONFIRMATION_TEXT = oDotNetStrings.GetString("REMOVE_CONFIRMATION_TEXT", "Field", "", "frmPosition")
            REMOVE_CONFIRMATION_CAPTION = oDotNetStrings.GetString("REMOVE_CONFIRMATION_CAPTION", "Field", "", "frmPosition")

            REMOVE_MANY_CONFIRMATION_TEXT = oDotNetStrings.GetString("REMOVE_MANY_CONFIRMATION_TEXT", "Field", "", "frmPosition")
            REMOVE_MANY_CONFIRMATION_CAPTION = oDotNetStrings.GetString("REMOVE_MANY_CONFIRMATION_CAPTION", "Field", "", "frmPosition")


            MAP_SAVE_CONFIRMATION_TEXT = oDotNetStrings.GetString("MAP_SAVE_CONFIRMATION_TEXT", "Field", "", "frmPosition")
            SAVE_CHANGES_CAPTION = oDotNetStrings.GetString("SAVE_CHANGES_CAPTION", "Field", "", "frmPosition")

            MSG_PROMPT_SAVE = oDotNetStrings.GetString("MSG_PROMPT_SAVE", "Field", "", "frmPosition")
            CAPTION_PROMPT_SAVE = oDotNetStrings.GetString("CAPTION_PROMPT_SAVE", "Field", "", "frmPosition")
            CONFIRM_TEXT = oDotNetStrings.GetString("CONFIRM_TEXT", "Field", "", "frmPosition")
            IS_EMPTY = oDotNetStrings.GetString("IS_EMPTY", "Field", "", "frmPosition")
            CANNOT_BE_OPENED = oDotNetStrings.GetString("CANNOT_BE_OPENED", "Field", "", "frmPosition")
            CLOSE_USER_LIBRARY = oDotNetStrings.GetString("CLOSE_USER_LIBRARY", "Field", "", "frmPosition")

            ' These two are read from frmSymbolProperty and the next two from frmLOG; a key
            ' missing from its section does not fall back to frmPosition in this code.
            TO_BE_SELECTED = oDotNetStrings.GetString("TO_BE_SELECTED", "Field", "", "frmSymbolProperty")
            NO = oDotNetStrings.GetString("NO", "Field", "", "frmSymbolProperty")
            UNALLOCATED_SYMBOL = oDotNetStrings.GetString("UNALLOCATED_SYMBOL", "Field", "", "frmLOG")
            FREE_SYMBOL = oDotNetStrings.GetString("FREE_SYMBOL", "Field", "", "frmLOG")

            GENERAL_TITLE = oDotNetStrings.GetString("GENERAL_TITLE", "Field", "", "frmSymbolProperty")
            DOOR_TITLE = oDotNetStrings.GetString("DOOR_TITLE", "Field", "", "frmSymbolProperty")
            INPUT_TITLE = oDotNetStrings.GetString("INPUT_TITLE", "Field", "", "frmSymbolProperty")
            OUTPUT_TITLE = oDotNetStrings.GetString("OUTPUT_TITLE", "Field", "", "frmSymbolProperty")
            CAMERA_TITLE = oDotNetStrings.GetString("CAMERA_TITLE", "Field", "", "frmSymbolProperty")
            FREE_TITLE = oDotNetStrings.GetString("FREE_TITLE", "Field", "", "frmSymbolProperty")
            CONTROLLER_TITLE = oDotNetStrings.GetString("CONTROLLER_TITLE", "Field", "", "frmSymbolProperty")
            INPUTS_GROUP_TITLE = oDotNetStrings.GetString("INPUTS_GROUP_TITLE", "Field", "", "frmSymbolProperty")
            MAP_TITLE = oDotNetStrings.GetString("MAP_TITLE", "Field", "", "frmSymbolProperty")
            NETWORK_TITLE = oDotNetStrings.GetString("NETWORK_TITLE", "Field", "", "frmSymbolProperty")

            TEXT_REMOVE_CORRUPTED_SYMBOL = oDotNetStrings.GetString("TEXT_REMOVE_CORRUPTED_SYMBOL", "Field", "", "frmPosition")
            CAPTURE_REMOVE_CORRUPTED_SYMBOL = oDotNetStrings.GetString("CAPTURE_REMOVE_CORRUPTED_SYMBOL", "Field", "", "frmPosition")
            TEXT_RECREATE_NETWORKS_DIAGRAM_CONFIRMATION = oDotNetStrings.GetString("TEXT_RECREATE_NETWORKS_DIAGRAM_CONFIRMATION", "Field", "", "frmPosition")
            TEXT_UNALLOCATE_ALL_SYMBOLS_CONFIRMATION = oDotNetStrings.GetString("TEXT_UNALLOCATE_ALL_SYMBOLS_CONFIRMATION", "Field", "", "frmPosition")
            TEXT_UNALLOCATE_SELECTED_SYMBOLS_CONFIRMATION = oDotNetStrings.GetString("TEXT_UNALLOCATE_SELECTED_SYMBOLS_CONFIRMATION", "Field", "", "frmPosition")
            TEXT_REMOVE_SYMBOLS_CONFIRMATION = oDotNetStrings.GetString("TEXT_REMOVE_SYMBOLS_CONFIRMATION", "Field", "", "frmPosition")

            CAPTURE_RECREATE_NETWORKS_DIAGRAM = oDotNetStrings.GetString("CAPTURE_RECREATE_NETWORKS_DIAGRAM", "Field", "", "frmPosition")
            CAPTURE_REMOVING_SYMBOLS = oDotNetStrings.GetString("CAPTURE_REMOVING_SYMBOLS", "Field", "", "frmPosition")
            CAPTURE_UNALLOCATING_SYMBOLS = oDotNetStrings.GetString("CAPTURE_UNALLOCATING_SYMBOLS", "Field", "", "frmPosition")

            ' The only lookup in the frmAbout section.
            VERSION = oDotNetStrings.GetString("lblVersion", "Field", "", "frmAbout")

            FILL_COLOR = oDotNetStrings.GetString("FILL_COLOR", "Field", "", "frmPosition")
            LINE_COLOR = oDotNetStrings.GetString("LINE_COLOR", "Field", "", "frmPosition")

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' The context names TranslateMe; assignments after the failing lookup are skipped, so
            ' their fields keep their earlier values.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
End Namespace
