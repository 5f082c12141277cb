''' <summary>
''' Holds the user-interface captions for the drawing and symbol-builder screens in the configured
''' language, as public fields that other code reads directly. The constructor first sets the
''' error-context prefix and the shared error channel, then calls TranslateMe. TranslateMe fills
''' every field from a DotNetTools.Translation built from the main form's connection parameter and
''' the Ini language and application name. DashStyleChoiceList gathers the five dash-style captions
''' in a fixed order, and TranslateNodeDashStyle maps a stored style name to the matching caption.
''' Errors are reported rather than thrown, so one failed lookup leaves every later field as
''' Nothing.
''' </summary>
Public Class WELDAVIKTranslation
    ''' <summary>
    ''' Holds assembly name, version and type name, ending in "_". It is set before anything else so
    ''' that every catch can append its method name to it.
    ''' </summary>
    Private messageWELDAVIKErrContext As String
    ''' <summary>
    ''' Holds the context of the latest reported failure: the prefix plus the failing method's name,
    ''' for example prefix &amp; "TranslateMe".
    ''' </summary>
    Private weldavikErrContext As String
    ''' <summary>
    ''' Copied from frmMain.objComOper once, in the constructor, so a later reassignment of that
    ''' shared field is not seen here.
    ''' </summary>
    Private objComOper As WELDAVIKComOper

    '********************************************************
    'FONT component values
    '********************************************************
    Public BOLD_TEXT As String
    ''' <summary>
    ''' These font-toolbar captions, from BOLD_TEXT to STRIKEOUT_TEXT, come from frmPosition keys
    ''' and stay Nothing until TranslateMe reaches them.
    ''' </summary>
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

    'Draw Component
    Public SELECT_DRAW As String
    ''' <summary>
    ''' Drawing-tool captions, from SELECT_DRAW to DIRECTED_LINK, are each read from a frmPosition
    ''' key named after the tool.
    ''' </summary>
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

    '********************************************************
    'VIEW component values
    '********************************************************
    Public NUDGE_UP As String
    ''' <summary>
    ''' View captions cover the four nudge directions, pan, grid display, snap, zoom and
    ''' magnification.
    ''' </summary>
    Public NUDGE_DOWN As String
    Public NUDGE_LEFT As String
    Public NUDGE_RIGHT As String
    Public PAN_VIEW As String
    Public SHOW_GRID As String
    Public SNAP_TO_GRID As String
    Public ZOOM_VIEW As String
    Public MAGNIFICATION_VIEW As String

    '********************************************************
    'EDIT component values
    '********************************************************
    Public UNDO_EDIT As String
    ''' <summary>
    ''' Undo and redo captions; REDO_EDIT is read right after UNDO_EDIT.
    ''' </summary>
    Public REDO_EDIT As String

    '********************************************************
    'Bottom Index
    '********************************************************
    Public PBI_GROUPING As String
    ''' <summary>
    ''' In the grouped commands, each PBI_ field holds a group's caption and the BI_ fields after it
    ''' hold that group's items. For example, PBI_ORDER is followed by its four ordering items.
    ''' </summary>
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
    ''' The field name differs in spelling from its key, "biFlipVertically", so search by key when
    ''' tracing this caption.
    ''' </summary>
    Public BI_FLIP_VERTIVALLY As String
    Public BI_FLIP_BOTH As String

    '*************************************
    Public PBI_ALIGN As String
    Public BI_ALIGN_LEFT As String
    Public BI_ALIGN_CENTER As String
    Public BI_ALIGN_RIGHT As String
    Public BI_ALIGN_TOP As String
    Public BI_ALIGN_MIDDLE As String
    Public BI_ALIGN_BOTTOM As String
    '*************************************
    Public PBI_ROTATE As String
    Public BI_ROTATE_90_CLOCK_WISE As String
    Public BI_ROTATE_90_COUNTER_CLOCK_WISE As String
    '*************************************
    Public PBI_RESIZE As String
    Public BI_RESIZE_SAME_WIDTH As String
    Public BI_RESIZE_SAME_HEIGHT As String
    Public BI_RESIZE_SAME_SIZE As String
    Public BI_RESIZE_SPACE_ACROSS As String
    Public BI_RESIZE_SPACE_DOWN As String

    ''' <summary>
    ''' Caption for layout modes, read from key "biLayOutModes".
    ''' </summary>
    Public LAY_OUT_MODES As String

    ''' <summary>
    ''' Captions for the symbol-property, fill-color, line-color, line-width and dash-style
    ''' controls.
    ''' </summary>
    Public BI_OPEN_SYMBOL_PROPERTY As String
    Public BI_FILL_COLOR As String
    Public BI_LINE_COLOR As String
    Public TXT_BAR_LINE_WIDTH As String
    Public CBO_BAR_DASH_STYLE As String

    ''' <summary>
    ''' The same five values are also added to DashStyleChoiceList, and TranslateNodeDashStyle
    ''' returns one of them for a matching stored name.
    ''' </summary>
    Public SOLID_STYLE As String
    Public DASH_STYLE As String
    Public DOT_DASH_STYLE As String
    Public DASH_DOT_DASH_STYLE As String
    Public DASH_DOT_DOT_DASH_STYLE As String

    ''' <summary>
    ''' Holds five captions in the fixed order Solid, Dash, Dot, DashDot, DashDotDot. Position i
    ''' holds what TranslateNodeDashStyle returns for the i-th name; for example, index 3 holds the
    ''' caption for "DashDot". It stays Nothing if TranslateMe fails before reaching it.
    ''' </summary>
    Public DashStyleChoiceList As ArrayList

    ''' <summary>
    ''' These symbol-builder messages are read from frmSymbolBuilder using keys identical to the
    ''' field names.
    ''' </summary>
    Public NEW_LIBRARY_NAME As String
    Public RENAME_SYMBOL_TITLE As String
    Public INSERT_ANOTHER_NAME As String
    Public EDIT_SYMBOL_CONFIRMATION As String
    Public SAVING_SYMBOL_SHAPE As String
    ''' <summary>
    ''' The version label is the only caption read from frmAbout, and it is the first field
    ''' TranslateMe fills.
    ''' </summary>
    Public VERSION As String
    '********************************************************
    'Animation component values
    '********************************************************
    Public ANIMATION As String
    '********************************************************
    'Color direction in Animation tab in symbol builder
    '********************************************************
    Public PHYSICAL_STATUS As String
    ''' <summary>
    ''' Animation status captions, from PHYSICAL_STATUS to ALARM_STATUS, use frmSymbolBuilder keys
    ''' equal to their field names.
    ''' </summary>
    Public ARMED_STATUS As String
    Public RELAY_STATUS As String
    Public ALARM_STATUS As String

    '********************************************************
    'Type direction in Animation tab in symbol builder
    '********************************************************
    Public OPEN As String
    ''' <summary>
    ''' Animation state captions, from OPEN to CONFIRMED, are each read from a frmSymbolBuilder key
    ''' of the same name.
    ''' </summary>
    Public CLOSE As String
    Public ARMED As String
    Public NOT_ARMED As String
    Public RELAY_ON As String
    Public RELAY_OFF As String
    Public RELAY_ALWAYS_OPEN As String
    Public RELAY_ALWAYS_CLOSED As String
    Public NEW_ALARM_FORCED As String
    Public NEW_ALARM_LEFT_OPEN_TOO_LONG As String
    Public NEW_ALARM_IMMEDIATE As String
    Public NEW_ALARM_DELAYED As String
    Public ACKNOWLEDGE As String
    Public CONFIRMED As String

    ''' <summary>
    ''' Captions for the door, input and output animation kinds.
    ''' </summary>
    Public DOORS_ANIMATION As String
    Public INPUTS_ANIMATION As String
    Public OUTPUTS_ANIMATION As String

    ''' <summary>
    ''' Order matters here. The prefix and objComOper are set before TranslateMe so that its catch
    ''' can build a context and report. The Nothing check in this catch covers a failure before
    ''' objComOper was assigned.
    ''' </summary>
    Sub New()
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper

            'call to translate method
            TranslateMe()
        Catch ex As Exception
            'WELDAVIK pipe
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This function gets the Value of the XMAL value and 
    ''' return the translation of the value to be represented 
    ''' in the combobox
    ''' </summary>
    ''' <param name="DashStyle">the translation of Dash Style</param>
    ''' <returns></returns>
    Function TranslateNodeDashStyle(ByVal DashStyle As String) As String
        Try
            ' Nothing and "" are returned as they are, so an unset style stays empty.
            If String.IsNullOrEmpty(DashStyle) Then Return DashStyle
            ' Matching uses the exact stored names. For example, "DashDot" returns
            ' DASH_DOT_DASH_STYLE and "Dot" returns DOT_DASH_STYLE. If TranslateMe never reached
            ' these fields, a matching name yields Nothing.
            Select Case DashStyle
                Case "Solid"
                    Return (SOLID_STYLE)
                Case "Dash"
                    Return (DASH_STYLE)
                Case "Dot"
                    Return (DOT_DASH_STYLE)
                Case "DashDot"
                    Return (DASH_DOT_DASH_STYLE)
                Case "DashDotDot"
                    Return (DASH_DOT_DOT_DASH_STYLE)
            End Select
            ' Any other name, such as "Custom", is returned untranslated.
            Return (DashStyle)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            ' After a reported failure, the caller still gets its input back.
            Return (DashStyle)
        End Try

    End Function

    ''' <summary>
    ''' Runs once, from the constructor. Each GetString call passes a key, the literal "Field", an
    ''' omitted optional argument and the form whose entries hold the text. All assignments run in
    ''' order inside one Try, so if one lookup throws, the fields after it keep Nothing and the
    ''' error goes through objComOper.
    ''' </summary>
    Private Sub TranslateMe()
        Try
            ' objIni supplies the language and application name that select the text set below.
            Dim objIni As New DotNetTools.Ini
            ' My.Forms.frmMain refers to the default frmMain instance, and VB creates that
            ' instance on first access if none exists.
            Dim objTrans As New DotNetTools.Translation(My.Forms.frmMain.uniqueConnectionParam, objIni.Language, objIni.appName)

            VERSION = objTrans.GetString("lblVersion", "Field", , "frmAbout")

            '********************************************************
            'Font component values
            '********************************************************
            BOLD_TEXT = objTrans.GetString("biBoldText", "Field", , "frmPosition")
            ITALIC_TEXT = objTrans.GetString("biItalicText", "Field", , "frmPosition")
            UNDER_LINE_TEXT = objTrans.GetString("biUnderlineText", "Field", , "frmPosition")
            ALIGN_TEXT_LEFT = objTrans.GetString("biAlignTextLeft", "Field", , "frmPosition")
            CENTER_TEXT = objTrans.GetString("biCenterText", "Field", , "frmPosition")
            ALIGN_TEXT_RIGHT = objTrans.GetString("biAlignTextRight", "Field", , "frmPosition")
            FONT_FAMILY = objTrans.GetString("cbiFontFamily", "Field", , "frmPosition")
            FONT_SIZE = objTrans.GetString("cbiFontSize", "Field", , "frmPosition")
            TEXT_COLOR = objTrans.GetString("biTextColor", "Field", , "frmPosition")
            SUPER_SCRIPT = objTrans.GetString("biSuperscript", "Field", , "frmPosition")
            SUB_SCRIPT = objTrans.GetString("biSubscript", "Field", , "frmPosition")
            UPPER_TEXT = objTrans.GetString("biUpper", "Field", , "frmPosition")
            LOWER_TEXT = objTrans.GetString("biLower", "Field", , "frmPosition")
            STRIKEOUT_TEXT = objTrans.GetString("biStrikeoutText", "Field", , "frmPosition")

            '********************************************************
            'Draw Component
            '********************************************************
            SELECT_DRAW = objTrans.GetString("biSelect", "Field", , "frmPosition")
            LINE_DRAW = objTrans.GetString("biLine", "Field", , "frmPosition")
            RECTANGLE_DRAW = objTrans.GetString("biRectangle", "Field", , "frmPosition")

            ELLIPSE_DRAW = objTrans.GetString("biEllipse", "Field", , "frmPosition")
            TEXT_DRAW = objTrans.GetString("biText", "Field", , "frmPosition")
            POLYLINE_DRAW = objTrans.GetString("biPolyline", "Field", , "frmPosition")
            POLYGON_DRAW = objTrans.GetString("biPolygon", "Field", , "frmPosition")
            SPLINE_DRAW = objTrans.GetString("biSpline", "Field", , "frmPosition")
            BEZIER_DRAW = objTrans.GetString("biBezier", "Field", , "frmPosition")
            CURVE_DRAW = objTrans.GetString("biCurve", "Field", , "frmPosition")
            CLOSED_CURVE = objTrans.GetString("biClosedCurve", "Field", , "frmPosition")
            IMAGE_DRAW = objTrans.GetString("biImage", "Field", , "frmPosition")
            RICH_TEXT = objTrans.GetString("biRichText", "Field", , "frmPosition")
            ROUND_RECT = objTrans.GetString("biRoundRect", "Field", , "frmPosition")
            ITEM_LINK = objTrans.GetString("biItemLink", "Field", , "frmPosition")
            ORTHOGONAL_LINK = objTrans.GetString("biOrthogonalLink", "Field", , "frmPosition")
            DIRECTED_LINK = objTrans.GetString("biDirectedLink", "Field", , "frmPosition")

            '********************************************************
            'Edit Component
            '********************************************************
            UNDO_EDIT = objTrans.GetString("biUndo", "Field", , "frmPosition")
            REDO_EDIT = objTrans.GetString("biRedo", "Field", , "frmPosition")

            '********************************************************
            'View Component
            '********************************************************
            NUDGE_UP = objTrans.GetString("biNudgeUp", "Field", , "frmPosition")
            NUDGE_DOWN = objTrans.GetString("biNudgeDown", "Field", , "frmPosition")
            NUDGE_LEFT = objTrans.GetString("biNudgeLeft", "Field", , "frmPosition")
            NUDGE_RIGHT = objTrans.GetString("biNudgeRight", "Field", , "frmPosition")
            PAN_VIEW = objTrans.GetString("biPan", "Field", , "frmPosition")
            SHOW_GRID = objTrans.GetString("biShowGrid", "Field", , "frmPosition")
            SNAP_TO_GRID = objTrans.GetString("biSnapToGrid", "Field", , "frmPosition")
            ZOOM_VIEW = objTrans.GetString("biZoom", "Field", , "frmPosition")
            ' Keys starting with "cbi", like this one and the font family and size keys, use the
            ' same call as "bi" keys; only the key text differs.
            MAGNIFICATION_VIEW = objTrans.GetString("cbiMagnification", "Field", , "frmPosition")

            '********************************************************
            'Bottom Index
            '********************************************************
            PBI_GROUPING = objTrans.GetString("pbiGrouping", "Field", , "frmPosition")
            BI_GROUP = objTrans.GetString("biGroup", "Field", , "frmPosition")
            BI_UNGROUP = objTrans.GetString("biUngroup", "Field", , "frmPosition")

            PBI_ORDER = objTrans.GetString("pbiOrder", "Field", , "frmPosition")
            BI_BRING_TO_FRONT = objTrans.GetString("biBringToFront", "Field", , "frmPosition")
            BI_BRING_FORWARD = objTrans.GetString("biBringForward", "Field", , "frmPosition")
            BI_SEND_BACKWARD = objTrans.GetString("biSendBackward", "Field", , "frmPosition")
            BI_SEND_TO_BACK = objTrans.GetString("biSendToBack", "Field", , "frmPosition")

            PBI_FLIP = objTrans.GetString("pbiFlip", "Field", , "frmPosition")
            BI_FLIP_HORIZONTALLY = objTrans.GetString("biFlipHorizontally", "Field", , "frmPosition")
            ' The key "biFlipVertically" fills BI_FLIP_VERTIVALLY.
            BI_FLIP_VERTIVALLY = objTrans.GetString("biFlipVertically", "Field", , "frmPosition")
            BI_FLIP_BOTH = objTrans.GetString("biFlipBoth", "Field", , "frmPosition")

            PBI_ALIGN = objTrans.GetString("pbiAlign", "Field", , "frmPosition")
            BI_ALIGN_LEFT = objTrans.GetString("biAlignLeft", "Field", , "frmPosition")
            BI_ALIGN_CENTER = objTrans.GetString("biAlignCenter", "Field", , "frmPosition")
            BI_ALIGN_RIGHT = objTrans.GetString("biAlignRight", "Field", , "frmPosition")
            BI_ALIGN_TOP = objTrans.GetString("biAlignTop", "Field", , "frmPosition")
            BI_ALIGN_MIDDLE = objTrans.GetString("biAlignMiddle", "Field", , "frmPosition")
            BI_ALIGN_BOTTOM = objTrans.GetString("biAlignBottom", "Field", , "frmPosition")

            PBI_ROTATE = objTrans.GetString("pbiRotate", "Field", , "frmPosition")
            BI_ROTATE_90_CLOCK_WISE = objTrans.GetString("biRotate90ClockWise", "Field", , "frmPosition")
            BI_ROTATE_90_COUNTER_CLOCK_WISE = objTrans.GetString("biRotate90CounterClockWise", "Field", , "frmPosition")

            PBI_RESIZE = objTrans.GetString("pbiResize", "Field", , "frmPosition")
            BI_RESIZE_SAME_WIDTH = objTrans.GetString("biResizeSameWidth", "Field", , "frmPosition")
            BI_RESIZE_SAME_HEIGHT = objTrans.GetString("biResizeSameHeight", "Field", , "frmPosition")
            BI_RESIZE_SAME_SIZE = objTrans.GetString("biResizeSameSize", "Field", , "frmPosition")
            BI_RESIZE_SPACE_ACROSS = objTrans.GetString("biResizeSpaceAcross", "Field", , "frmPosition")
            BI_RESIZE_SPACE_DOWN = objTrans.GetString("biResizeSpaceDown", "Field", , "frmPosition")

            LAY_OUT_MODES = objTrans.GetString("biLayOutModes", "Field", , "frmPosition")

            ' The dash-style control's own caption is not added to DashStyleChoiceList.
            CBO_BAR_DASH_STYLE = objTrans.GetString("cboBarDashStyle", "Field", , "frmPosition")
            ' A fresh list is built on each run, so the five Adds below give exactly five entries
            ' in Case order. If a lookup below throws, only the entries added so far remain.
            DashStyleChoiceList = New ArrayList
            SOLID_STYLE = objTrans.GetString("SOLID_DASH_STYLE", "Field", , "frmPosition")
            ' Each caption is added right after it is read, which keeps the list order tied to the
            ' order of these pairs.
            DashStyleChoiceList.Add(SOLID_STYLE)
            DASH_STYLE = objTrans.GetString("DASH_DASH_STYLE", "Field", , "frmPosition")
            DashStyleChoiceList.Add(DASH_STYLE)
            DOT_DASH_STYLE = objTrans.GetString("DOT_DASH_STYLE", "Field", , "frmPosition")
            DashStyleChoiceList.Add(DOT_DASH_STYLE)
            DASH_DOT_DASH_STYLE = objTrans.GetString("DASH_DOT_DASH_STYLE", "Field", , "frmPosition")
            DashStyleChoiceList.Add(DASH_DOT_DASH_STYLE)
            DASH_DOT_DOT_DASH_STYLE = objTrans.GetString("DASH_DOT_DOT_DASH_STYLE", "Field", , "frmPosition")
            DashStyleChoiceList.Add(DASH_DOT_DOT_DASH_STYLE)

            ' Symbol-property and colour captions come last among the frmPosition keys.
            BI_OPEN_SYMBOL_PROPERTY = objTrans.GetString("biOpenSymbolProperty", "Field", , "frmPosition")
            BI_FILL_COLOR = objTrans.GetString("biFillColor", "Field", , "frmPosition")
            BI_LINE_COLOR = objTrans.GetString("biLineColor", "Field", , "frmPosition")
            TXT_BAR_LINE_WIDTH = objTrans.GetString("txtBarLineWidth", "Field", , "frmPosition")

            ' From here on, keys come from frmSymbolBuilder and equal the field names.
            NEW_LIBRARY_NAME = objTrans.GetString("NEW_LIBRARY_NAME", "Field", , "frmSymbolBuilder")
            RENAME_SYMBOL_TITLE = objTrans.GetString("RENAME_SYMBOL_TITLE", "Field", , "frmSymbolBuilder")
            INSERT_ANOTHER_NAME = objTrans.GetString("INSERT_ANOTHER_NAME", "Field", , "frmSymbolBuilder")
            EDIT_SYMBOL_CONFIRMATION = objTrans.GetString("EDIT_SYMBOL_CONFIRMATION", "Field", , "frmSymbolBuilder")
            SAVING_SYMBOL_SHAPE = objTrans.GetString("SAVING_SYMBOL_SHAPE", "Field", , "frmSymbolBuilder")

            '********************************************************
            'Animation component values
            '********************************************************
            ANIMATION = objTrans.GetString("ANIMATION", "Field", , "frmSymbolBuilder")
            '********************************************************
            'Color direction in Animation tab in symbol builder
            '********************************************************
            PHYSICAL_STATUS = objTrans.GetString("PHYSICAL_STATUS", "Field", , "frmSymbolBuilder")
            ARMED_STATUS = objTrans.GetString("ARMED_STATUS", "Field", , "frmSymbolBuilder")
            RELAY_STATUS = objTrans.GetString("RELAY_STATUS", "Field", , "frmSymbolBuilder")
            ALARM_STATUS = objTrans.GetString("ALARM_STATUS", "Field", , "frmSymbolBuilder")

            '********************************************************
            'Type direction in Animation tab in symbol builder
            '********************************************************
            OPEN = objTrans.GetString("OPEN", "Field", , "frmSymbolBuilder")
            CLOSE = objTrans.GetString("CLOSE", "Field", , "frmSymbolBuilder")
            ARMED = objTrans.GetString("ARMED", "Field", , "frmSymbolBuilder")
            NOT_ARMED = objTrans.GetString("NOT_ARMED", "Field", , "frmSymbolBuilder")
            RELAY_ON = objTrans.GetString("RELAY_ON", "Field", , "frmSymbolBuilder")
            RELAY_OFF = objTrans.GetString("RELAY_OFF", "Field", , "frmSymbolBuilder")
            RELAY_ALWAYS_OPEN = objTrans.GetString("RELAY_ALWAYS_OPEN", "Field", , "frmSymbolBuilder")
            RELAY_ALWAYS_CLOSED = objTrans.GetString("RELAY_ALWAYS_CLOSED", "Field", , "frmSymbolBuilder")
            NEW_ALARM_FORCED = objTrans.GetString("NEW_ALARM_FORCED", "Field", , "frmSymbolBuilder")
            NEW_ALARM_LEFT_OPEN_TOO_LONG = objTrans.GetString("NEW_ALARM_LEFT_OPEN_TOO_LONG", "Field", , "frmSymbolBuilder")
            NEW_ALARM_IMMEDIATE = objTrans.GetString("NEW_ALARM_IMMEDIATE", "Field", , "frmSymbolBuilder")
            NEW_ALARM_DELAYED = objTrans.GetString("NEW_ALARM_DELAYED", "Field", , "frmSymbolBuilder")
            ACKNOWLEDGE = objTrans.GetString("ACKNOWLEDGE", "Field", , "frmSymbolBuilder")
            CONFIRMED = objTrans.GetString("CONFIRMED", "Field", , "frmSymbolBuilder")

            ' The three animation-kind captions are the last fields filled, so they are the first
            ' left as Nothing after any earlier failure.
            DOORS_ANIMATION = objTrans.GetString("DOORS_ANIMATION", "Field", , "frmSymbolBuilder")
            INPUTS_ANIMATION = objTrans.GetString("INPUTS_ANIMATION", "Field", , "frmSymbolBuilder")
            OUTPUTS_ANIMATION = objTrans.GetString("OUTPUTS_ANIMATION", "Field", , "frmSymbolBuilder")

        Catch ex As Exception
            'WELDAVIK pipe
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub
End Class
