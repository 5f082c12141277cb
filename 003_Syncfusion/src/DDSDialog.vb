' Shows a Yes/No question box whose text and caption are picked from objTranslation by a MsgTypes
' value, and returns the user's answer. The constructor copies objComOper and objTranslation from
' frmMain, so frmMain must have set both before a DDSDialog is created, or ShowDialog fails on a
' null objTranslation. Failures in either member are reported through objComOper.SendErrorToAm5
' with a context string built from the assembly name, version, type name and method name.
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSDialog
    Private objTranslation As DDSTranslation
    Private messageDDSErrContext As String
    Private ddsErrContext As String 'will hold context of a specific task
    Private objComOper As DDSComOper
    Public Sub New()
        Try
            ' Prefix built once per instance; each catch appends the current method's name, giving
            ' for example "<assembly>_Version_<version>_<type>_ShowDialog".
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & _
                    My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper
            objTranslation = frmMain.ObjTranslation
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' objComOper is still Nothing if the failure came before it was assigned, so the
            ' report is skipped in that case.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Values start at 1; nothing here gives 0 a meaning.
    ''' </summary>
    Public Enum MsgTypes
        RemoveSymbol = 1
        RecreateNetworksDiagram = 2
        UnallocateAllSymbols = 3
        UnallocateSelectedSymbols = 4
        RemoveAllSymbols = 5
    End Enum
    Public Function ShowDialog(ByVal MsgType As MsgTypes) As DialogResult
        Dim msg As String
        Dim caption As String
        Try
            ' A MsgTypes value matched by no Case leaves both strings empty, so the box is still
            ' shown, with blank text and caption.
            msg = "" : caption = ""
            Select Case MsgType
                Case MsgTypes.RemoveSymbol
                    msg = objTranslation.TEXT_REMOVE_CORRUPTED_SYMBOL
                    caption = objTranslation.CAPTURE_REMOVE_CORRUPTED_SYMBOL
                Case MsgTypes.RecreateNetworksDiagram
                    msg = objTranslation.TEXT_RECREATE_NETWORKS_DIAGRAM_CONFIRMATION
                    caption = objTranslation.CAPTURE_RECREATE_NETWORKS_DIAGRAM
                Case MsgTypes.UnallocateAllSymbols
                    msg = objTranslation.TEXT_UNALLOCATE_ALL_SYMBOLS_CONFIRMATION
                    caption = objTranslation.CAPTURE_UNALLOCATING_SYMBOLS
                Case MsgTypes.UnallocateSelectedSymbols
                    msg = objTranslation.TEXT_UNALLOCATE_SELECTED_SYMBOLS_CONFIRMATION
                    caption = objTranslation.CAPTURE_UNALLOCATING_SYMBOLS
                Case MsgTypes.RemoveAllSymbols
                    msg = objTranslation.TEXT_REMOVE_SYMBOLS_CONFIRMATION
                    caption = objTranslation.CAPTURE_REMOVING_SYMBOLS
            End Select
            Return MessageBox.Show(msg, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
End Class
