' Wraps the error reporting channel. The constructor creates the spread sender, the XML builder
' and an Ini reader, and copies the user's identity from frmMain. SendErrorToAm5 packs an error
' number, description and context into XML and sends it through the spread object.
Imports DotNetTools
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class WELDAVIKComOper

    Const APP_USER_SOC As Integer = 1

    Const SYNC_ID As String = "SyncID"
    Const GUI As String = "gui"

    Dim objSpread As WELDAVIKSpread
    Dim objXMLModule As DDSXMLmodule
    Dim UserID As Long
    Dim UserName As String
    Dim SyncID As Long
    Dim SyncCol As Microsoft.VisualBasic.Collection

    Public ReceivedMsg As String
    Public CmdGetResult As String
    Public objIni As Ini
    Private weldavikErrContext As String
    Dim messageWELDAVIKErrContext As String

#Region " Constructor"

    Sub New(Optional ByVal inReceivedMsg As String = Nothing)
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + _
                                   "_Version_" + My.Application.Info.Version.ToString() + _
                                   "_" & Me.ToString & "_"

            objSpread = New WELDAVIKSpread

            objXMLModule = New DDSXMLmodule
            objIni = New Ini
            UserID = frmMain.UserID
            UserName = frmMain.UserName
            ReceivedMsg = inReceivedMsg
            CmdGetResult = Nothing
        Catch ex As Exception
            weldavikErrContext = (messageWELDAVIKErrContext) + Reflection.MethodBase.GetCurrentMethod.Name
            ' If the failure came before objXMLModule or objSpread existed, this call fails too,
            ' and its own Catch shows a message box instead.
            Me.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Sends one "AddError" message with the children ErrNum, ErrDescription and WELDAVIKContext.
    ''' </summary>
    Public Sub SendErrorToAm5(ByVal ErrNum As String, ByVal ErrDescription As String, ByVal WELDAVIKContext As String)
        Try
            objXMLModule.InitXml("", False)
            objXMLModule.AddChild("ErrNum", ErrNum)
            objXMLModule.AddChild("ErrDescription", ErrDescription)
            objXMLModule.AddChild("WELDAVIKContext", WELDAVIKContext)
            objSpread.Spread_Send("AddError", objXMLModule.XMLdoc.InnerXml, True, False)
        Catch ex As Exception
            weldavikErrContext = (messageWELDAVIKErrContext) + Reflection.MethodBase.GetCurrentMethod.Name
            ' Reporting cannot go back through the same channel when that channel has just failed,
            ' so the error is shown to the user along with this method's context.
            MsgBox("Fatal Error: " & ex.Message & " " & weldavikErrContext)
        Finally
        End Try
    End Sub

End Class
