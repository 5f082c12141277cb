Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports Syncfusion.Windows.Forms.Diagram
Imports GDIDraw = System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
#If CompactFramework Then
#Else
Partial Public Class frmMain

    Inherits System.Windows.Forms.Form
    'Private objTranslation As WELDAVIKTranslation


    'Private weldavikErrContext As String
    'Private messageWELDAVIKErrContext As String

#Region "C.R 13-20  DIB_LostConnection"
    ''' <summary>
    ''' Undoes the lost-connection state by clearing the shared flag, stripping the failure notice
    ''' from the title and re-enabling the form.
    ''' </summary>
    Private Sub BackToValidAm5Connectivity()
        Try
            LostConnection = False
            If Me.Text.Contains(objTranslation.AM5_CONNECTION_FAILURE_MSG) Then

                ' The leading space goes with the notice so the title returns to its earlier text.
                Me.Text = Me.Text.Replace(" " & objTranslation.AM5_CONNECTION_FAILURE_MSG, "")
            End If

            Me.Enabled = True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
#End Region

#Region "Alarm Blinking - Business layer variables"
    'Private Delegate Sub ChangeSymbolSize2Delegate(ByRef Symbol As Node, ByVal NewSize As Size)
    Private Delegate Sub BlinkNewAlarmLayerThreadDelegate()
#End Region
#Region "Communication must be public"
    ''' <summary>
    ''' Shared, so one flag serves every form instance and other classes.
    ''' </summary>
    'Public Shared LostConnection As Boolean
#End Region
End Class
#End If
