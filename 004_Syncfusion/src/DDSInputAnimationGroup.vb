' Drives the input-symbol animation options shown in a tree view. It names the inputs palette and
' maps fetched tree nodes to the open, close, armed and alarm option nodes by fetch count. It also
' sets the default choices and repairs selections that have no alarm chosen. SetNode has to fill
' the nodes before SetDefaultStates or ValidateOptions read them; otherwise those calls fail and
' report an error. Every error is reported through the main form's reporter and is not rethrown.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSInputAnimationGroup
    Inherits DDSDoorAnimationGroup

    Public Sub New(ByVal trvaAnimations As TreeViewAdv, ByVal objPalette As DDSPalette, ByVal inObjTranslation As DDSTranslation, ByVal IsSymbolOpen As Boolean, ByVal inObjTrans As DotNetTools.Translation)
        MyBase.New(trvaAnimations, objPalette, inObjTranslation, IsSymbolOpen, inObjTrans)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try

    End Sub

    Friend Overrides Function AnimationPaletteName() As String
        Try
            ' The translated name picks the palette that supplies the animations; after a reported
            ' failure the method returns Nothing.
            Return objTranslation.INPUTS_ANIMATION
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

            Return Nothing
        End Try
    End Function


    Friend Overrides Sub SetDefaultStates()
        Try
            ' Armed and alarm defaults are applied only when the open/close defaults report
            ' success.
            If SetOpenCloseDefaultStates(isSymbolOpen) Then
                SetArmedDefaultStates()
                SetAlarmDefaultStates()
            End If
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try
    End Sub


    Friend Overrides Sub SetAlarmDefaultStates()
        Try
            With Me
                ' Confirmed becomes the default alarm choice. The left-open-too-long node is not
                ' touched here, so it keeps its current state.
                .AlarmForcedNode.Optioned = False
                .AlarmAcknowledgedNode.Optioned = False
                .AlarmConfirmedNode.Optioned = True
            End With

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the caller's fetch count to a node: 1 and 2 are open and close, 3 and 4 are armed and
    ''' not armed, and 9 to 12 are the four alarms. Counts 5 to 8 and any other value assign
    ''' nothing; for example, count 7 leaves every node as it was.
    ''' </summary>
    Friend Overrides Sub SetNode(ByVal trvaSubNode As TreeNodeAdv, ByVal NumOfFetchedStates As Integer)

        Try
            With Me
                Select Case NumOfFetchedStates
                    Case 1
                        .OpenNode = trvaSubNode
                    Case 2
                        .CloseNode = trvaSubNode
                    Case 3
                        .ArmedNode = trvaSubNode
                    Case 4
                        .NotArmedNode = trvaSubNode
                    Case 9
                        .AlarmForcedNode = trvaSubNode
                    Case 10
                        .AlarmLeftOpenTooLongNode = trvaSubNode
                    Case 11
                        .AlarmAcknowledgedNode = trvaSubNode
                    Case 12
                        .AlarmConfirmedNode = trvaSubNode
                    Case Else

                End Select
            End With

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

        End Try

    End Sub


    ''' <summary>
    ''' The open/close and armed checks always run before the alarm fallback.
    ''' </summary>
    Public Overrides Sub ValidateOptions()
        Try
            With Me
                '  Door open/close uncheck both checkboxes

                ValidateOpenCloseCheckBoxes()

                ' Alarm armed & non armed childs
                ValidateArmedOptions()

                ' Alarm validation --  when no alarm option is checked, check the confirmed one
                If .AlarmForcedNode Is Nothing OrElse .AlarmLeftOpenTooLongNode Is Nothing OrElse .AlarmAcknowledgedNode Is Nothing OrElse .AlarmConfirmedNode Is Nothing Then Exit Sub

                ' Alarm validation stops if any of the four alarm nodes is missing. Otherwise,
                ' with all four unchecked, Confirmed is checked; any existing choice is left as it
                ' is.
                If Not .AlarmForcedNode.Optioned AndAlso Not .AlarmLeftOpenTooLongNode.Optioned AndAlso Not .AlarmAcknowledgedNode.Optioned AndAlso Not .AlarmConfirmedNode.Optioned Then
                    .AlarmConfirmedNode.Optioned = True
                End If

            End With

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

        End Try
    End Sub

End Class
