' Builds the attachment symbols that animate a selected diagram node: it takes a symbol from the
' attachment palette, clones it, and sizes and positions the clone relative to the selected node.
' The clone is renamed with the node's Tag, given its visibility, and appended to the diagram
' model. Later calls find it again by that same name to show or hide it. Every method reports
' failures through objComOper.SendErrorToAm5 instead of rethrowing, and sets ddsErrContext to its
' own method name so the report says where the error happened. The animation hooks are
' Overridable, and their bodies here do little or nothing.
Option Strict Off
Option Explicit On

Imports System
Imports DotNetTools




Imports Syncfusion.Windows.Forms.Diagram
Imports System.Runtime.InteropServices

Imports System.Drawing
Imports System.Reflection


Imports MSXML2
Imports System.Timers


Public Class DDSAppendSymbol
    Inherits DDSAnimation

    ''' <summary>
    ''' The base constructor runs first, so the selected node, diagram and attachments are already
    ''' stored when the preparation hook is called.
    ''' </summary>
    Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal SelectedNode As Node, ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal objAttachments As DDSAttachments, ByVal PaletteName As String, Optional ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates = DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, objAttachments, PaletteName, GalaxyGroupArmAnimationState, GalaxyGroupAlarmAnimationState)
        Try

            Call PrepareAttachSymboslForAnimation(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Together with the lookup in ControlAttachSymbolVisibility, this fixes the naming rule: the
    ''' symbol name plus the selected node's Tag. That rule lets one symbol type be appended once
    ''' for each node without name clashes.
    ''' </summary>
    Friend Overridable Sub UnvisibleAndAppendAttachment(ByRef AdaptedAttach As Node, ByVal IsVisible As Boolean)


        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            AdaptedAttach.Name = AdaptedAttach.Name & frnSelectedNode.Tag.ToString
            AdaptedAttach.Visible = IsVisible
            ' AppendChild returning -1 means the node was not added, so the method stops before
            ' SendToBack and the failure is only reported.
            If objDiagram.Model.AppendChild(AdaptedAttach) = -1 Then
                Call objComOper.SendErrorToAm5("0", "Adapted Attachment = '" & AdaptedAttach.Name & "' cannot be appended!", ddsErrContext)
                Exit Sub
            End If
            Call objDiagram.Controller.SendToBack()
        Catch exc As System.Exception
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the node by rebuilding the name that UnvisibleAndAppendAttachment gave it. It matches
    ''' only if ConvertAttachSymbolTypeToAttachName returns the same AttachName that was used when
    ''' the node was appended.
    ''' </summary>
    Friend Sub ControlAttachSymbolVisibility(ByVal AttachType As DDSAttachments.AttachSymbolTypes, ByVal IsVisible As Boolean)



        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            Dim attachSymbolName As String = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachType) & frnSelectedNode.Tag.ToString
            Dim attachInDiagram As Node = objDiagram.Model.Nodes(attachSymbolName)
            ' A missing node, for example one never appended for this Tag, is reported and leaves
            ' the diagram unchanged.
            If attachInDiagram Is Nothing Then
                Call objComOper.SendErrorToAm5("0", "Attachment symbol name = '" & attachSymbolName & "' is nothing/not found!", ddsErrContext)
                Exit Sub
            End If

            attachInDiagram.Visible = IsVisible

        Catch exc As System.Exception
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub


    ''' <summary>
    ''' outAttachSymbol is overwritten with the palette lookup, so a caller that passes a
    ''' placeholder gets back either a sized clone or Nothing when the name is unknown.
    ''' </summary>
    Friend Overridable Sub SetAttachSizeAndPosition(ByVal AttachName As String, ByRef outAttachSymbol As Node)

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            Dim oPoint As PointF = frnSelectedNode.PinPoint
            outAttachSymbol = objAttachments.GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, AttachName)
            ' The method works on a clone of the stored palette symbol, so resizing and placing it
            ' does not act on the palette entry itself.
            If outAttachSymbol IsNot Nothing Then outAttachSymbol = outAttachSymbol.Clone
            If outAttachSymbol Is Nothing Then
                Call objComOper.SendErrorToAm5("0", "Attachment symbol = '" & AttachName & "' is nothing!", ddsErrContext)
                Exit Sub
            End If

            Dim attachSize As New Size

            ' Height factor 0.6 makes the attachment 60% of the node's height; see GetSizeOfAttach
            ' for how the width is worked out.
            attachSize = Me.GetSizeOfAttach(outAttachSymbol, 0.6)

            Call SetAttachSize(AttachName, outAttachSymbol, attachSize.Height, attachSize.Width, oPoint)

        Catch exc As System.Exception
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Variant that skips scaling: the clone takes exactly the selected node's size and pin point,
    ''' so it covers the node.
    ''' </summary>
    Friend Overridable Sub SetAttachTheSameSizeAndPosition(ByVal AttachName As String, ByRef outAttachSymbol As Node)

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            outAttachSymbol = objAttachments.GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, AttachName)
            If outAttachSymbol IsNot Nothing Then outAttachSymbol = outAttachSymbol.Clone
            If outAttachSymbol Is Nothing Then
                Call objComOper.SendErrorToAm5("0", "Attachment symbol = '" & AttachName & "' is nothing!", ddsErrContext)
                Exit Sub
            End If
            outAttachSymbol.Size = frnSelectedNode.Size
            outAttachSymbol.PinPoint = frnSelectedNode.PinPoint

        Catch exc As System.Exception
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Size is the integer System.Drawing.Size, so the Single arguments are rounded when assigned
    ''' under Option Strict Off. VB rounds halves to even, so 37.5 becomes 38 and 36.5 becomes 36.
    ''' </summary>
    Friend Overridable Sub SetAttachSize(ByVal AttachName As String, ByRef outAttachSymbol As Node, ByVal HeightAttach As Single, ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If outAttachSymbol Is Nothing Then
                Call objComOper.SendErrorToAm5("0", "frame attachment symbol is not defined or not found!", ddsErrContext)
                Exit Sub
            End If

            Dim sizeAttach As New Size


            sizeAttach.Height = HeightAttach
            sizeAttach.Width = WidthAttach
            outAttachSymbol.Size = sizeAttach

            Dim measureUnits As Syncfusion.Windows.Forms.Diagram.MeasureUnits = Syncfusion.Windows.Forms.Diagram.MeasureUnits.Pixel
            ' The pin point is given in pixels through IUnitIndependent, so PinPointAttach must be
            ' in pixel coordinates.
            CType(outAttachSymbol, Syncfusion.Windows.Forms.Diagram.IUnitIndependent).SetPinPoint(PinPointAttach, measureUnits)

            outAttachSymbol.EnableCentralPort = True

        Catch exc As System.NullReferenceException
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the scaled path: clone and size the symbol, then name, set visibility and append it.
    ''' </summary>
    Friend Overridable Sub SetAttachSizePositionUnvisibleAndAppend(ByVal AttachName As String, ByRef AdaptedAttach As Node, ByVal IsVisible As Boolean)


        Try

            ' This Group is replaced inside SetAttachSizeAndPosition by the palette lookup result,
            ' and that result is Nothing if the name is not found.
            AdaptedAttach = New Group
            Call SetAttachSizeAndPosition(AttachName, AdaptedAttach)
            ' The check works because AdaptedAttach is passed ByRef and the callee sets it to
            ' Nothing for an unknown symbol name.
            If AdaptedAttach Is Nothing Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                Call objComOper.SendErrorToAm5("0", AttachName & " AdaptedAttach not found!", ddsErrContext)
                Exit Sub
            End If

            UnvisibleAndAppendAttachment(AdaptedAttach, IsVisible)

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as SetAttachSizePositionUnvisibleAndAppend, but the attachment gets the node's
    ''' exact size and pin point instead of a scaled size.
    ''' </summary>
    Friend Overridable Sub SetAttachTheSameSizeUnvisibleAndAppend(ByVal AttachName As String, ByRef AdaptedAttach As Node, ByVal IsVisible As Boolean)


        Try

            AdaptedAttach = New Group

            Call SetAttachTheSameSizeAndPosition(AttachName, AdaptedAttach)
            If AdaptedAttach Is Nothing Then
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                Call objComOper.SendErrorToAm5("0", AttachName & " AdaptedAttach not found!", ddsErrContext)
                Exit Sub
            End If

            UnvisibleAndAppendAttachment(AdaptedAttach, IsVisible)

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            Call objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Overridable hook called from the constructor; its body here is empty, so any preparation
    ''' comes from an overriding class.
    ''' </summary>
    Friend Overridable Sub PrepareAttachSymboslForAnimation(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates)

    End Sub


    ''' <summary>
    ''' Here it only clears the selection and refreshes. No return value is assigned, so this
    ''' version returns the Boolean default, False.
    ''' </summary>
    Public Overridable Function AnimateByAppending(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal PreviousOpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal PreviousArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal PreviousRelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal PreviousAlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal PreviousCommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal AutoSelectLastAlarm As Boolean) As Boolean

        Try
            Call ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try


    End Function

    ''' <summary>
    ''' Overridable hooks with empty bodies in this class.
    ''' </summary>
    Public Overridable Sub AnimateByVisibleUnvisible(ByVal Tag As Long)
    End Sub

    Public Overridable Sub AnimateBySizeChanging(ByVal Tag As Long)
    End Sub


    ''' <summary>
    ''' The pin point offset is set to half the symbol's size, so the pin point becomes its centre;
    ''' for 40 x 20 the offset is (20, 10).
    ''' </summary>
    Friend Sub SetPinPointOffsetOfAttach(ByRef AttachSymbol As Node)
        Try

            Dim heightAttch As Single = AttachSymbol.Size.Height / 2
            Dim widthAttch As Single = AttachSymbol.Size.Width / 2

            Dim sizeAttach As New SizeF

            sizeAttach.Height = heightAttch
            sizeAttach.Width = widthAttch
            AttachSymbol.PinPointOffset = sizeAttach

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try


    End Sub

    ''' <summary>
    ''' The offset is set before SetPinPoint so that the given point places the symbol's centre and
    ''' not its corner.
    ''' </summary>
    Friend Sub SetPinPointOfAttach(ByRef AttachSymbol As Node, ByVal PinPointAttach As PointF)

        Try
            Call SetPinPointOffsetOfAttach(AttachSymbol)
            ' If AttachSymbol is Nothing, SetPinPointOffsetOfAttach has already reported the
            ' failure, and this check skips the pin point step.
            If Not AttachSymbol Is Nothing Then
                Dim measureUnits As Syncfusion.Windows.Forms.Diagram.MeasureUnits = Syncfusion.Windows.Forms.Diagram.MeasureUnits.Pixel
                CType(AttachSymbol, Syncfusion.Windows.Forms.Diagram.IUnitIndependent).SetPinPoint(PinPointAttach, measureUnits)
                AttachSymbol.EnableCentralPort = True
            End If

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Height is node height times HeightFactor, and width is node width times HeightFactor times
    ''' the relation. For a 50 x 40 node, factor 0.6 and relation 1.5, the result is 45 x 24.
    ''' </summary>
    Friend Function GetSizeOfAttach(ByRef AttachSymbol As Node, ByVal HeightFactor As Single) As Size

        Dim attachSize As New Size
        Try


            Dim sizeAttachHeight As Single

            Dim sizeAttachWidth As Single

            Dim heightToWidthAttachRelation As Single


            heightToWidthAttachRelation = GetHeightToWidthAttachRelation(AttachSymbol)
            sizeAttachHeight = frnSelectedNode.Size.Height * HeightFactor

            ' A zero relation is replaced by 0.001 so the width is never exactly zero before
            ' rounding, though small widths can still round to 0 in the integer Size.
            If heightToWidthAttachRelation = 0 Then heightToWidthAttachRelation = 0.001
            sizeAttachWidth = (frnSelectedNode.Size.Width * HeightFactor) * heightToWidthAttachRelation

            attachSize = New Size
            attachSize.Height = sizeAttachHeight
            attachSize.Width = sizeAttachWidth

        Catch exc As System.Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(exc).ToString, "Fatal Error:" & exc.Message, ddsErrContext)
        End Try

        ' If an exception occurs, the Size returned may still be the empty 0 x 0 one created at
        ' the start.
        Return attachSize

    End Function

End Class
