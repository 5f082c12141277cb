' Holds the application's error reporting channel, which every other class here calls from its
' catch blocks. SendErrorToAm5 packs an error code, message and context into an XML document
' through DDSXMLmodule. It sends that document through DDSSpread as an AddError message. The
' constructor also records the user ID and name from frmMain and keeps the received message.
Imports Microsoft.VisualBasic

Public Class DDSComOper

    Private Const APP_USER_SOC As Integer = 1
    Private Const SYNC_ID As String = "SyncID"
    Private Const GUI As String = "gui"

    '''     ReceivedMsg                     : The message received from the client 
    '''     CmdGetResult                    : The Command GET result
    Public ReceivedMsg As String
    Public CmdGetResult As String
  
    Public objIni As DotNetTools.Ini
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objSpread As DDSSpread
    Private objXMLModule As DDSXMLmodule
    ''' <summary>
    ''' Copied once from frmMain when the instance is built; later changes there are not seen here.
    ''' </summary>
    Private UserID As Long
    Private UserName As String
    Private SyncID As Long
    Private SyncCol As Collection


    ''' <summary>
    ''' If building the helpers fails, the catch calls SendErrorToAm5 while objXMLModule may still
    ''' be Nothing; that call then fails itself and falls back to a message box.
    ''' </summary>
    Public Sub New(Optional ByVal inReceivedMsg As String = Nothing)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objSpread = New DDSSpread
            objXMLModule = New DDSXMLmodule
            objIni = New DotNetTools.Ini
            UserID = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.UserID
            UserName = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.UserName
            ReceivedMsg = inReceivedMsg
            CmdGetResult = Nothing
        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Sub

    '===============================================================================
    ' Description:
    '   Send error description back to AM5
    '
    ' Parameters:
    '   ErrNum:                         the error number in String format
    '   ErrDescription:                 the error description
    '==============================================================================
    Public Sub SendErrorToAm5(ByVal ErrNum As String, ByVal ErrDescription As String, ByVal DDSContext As String)

        Try
            objXMLModule.InitXml()

            objXMLModule.AddChild("ErrNum", ErrNum)
            objXMLModule.AddChild("ErrDescription", ErrDescription)
            objXMLModule.AddChild("DDSContext", DDSContext)

            ' A failure here is not routed back through SendErrorToAm5; the catch shows a message
            ' box instead, so a broken channel cannot recurse.
            objSpread.Spread_Send("AddError", objXMLModule.XMLdoc.InnerXml, True)

        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            MsgBox("Fatal Error: " & objException.Message & " " & ddsErrContext)
        End Try

    End Sub

End Class
