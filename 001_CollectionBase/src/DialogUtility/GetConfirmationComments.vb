' Shows three passed-in values with a comments box and returns the trimmed comment text through a
' property. Each member catches its own exceptions and reports them through the shared error
' object taken from frmMain, tagged with the form's context prefix and the failing method's name.
Imports System.Windows.Forms

Namespace DialogUtility
Public Class GetConfirmationComments
    Inherits System.Windows.Forms.Form

    Private messageDDSErrContext As String
    Private ddsErrContext As String
    Private objComOper As DDSComOper
    Public Sub New(ByVal inInputName As String, _
                            ByVal inAlarmDate As String _
                          , ByVal inAlarmType As String)

        Try
            ' Prefix joins assembly name, version and the form's ToString, so each report names
            ' its source.
            messageDDSErrContext = My.Application.Info.AssemblyName + "_Version_" + _
                                   My.Application.Info.Version.ToString() + "_" + ToString() + "_"
            ' Fetched before InitializeComponent, so control-setup failures can still be reported.
            objComOper = frmMain.objComOper
            InitializeComponent()
            txtInputName.Text = inInputName
            txtAlarmDate.Text = inAlarmDate
            txtAlarmType.Text = inAlarmType
            rtxtComments.Text = ""
            rtxtComments.Focus()
        Catch ex As Exception

            ' The prefix may still be Nothing if building it threw, hence the fallback to an empty
            ' string.
            ddsErrContext = If(messageDDSErrContext, "") + System.Reflection.MethodInfo.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
                   "Fatal Error:" + ex.Message(), ddsErrContext)
            End If
        End Try
    End Sub

    Public ReadOnly Property Comments() As String

        Get
            Try
                ' Leading and trailing spaces are dropped, so "  ok " gives "ok".
                Return Trim(rtxtComments.Text)
            Catch ex As Exception

                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
                   "Fatal Error:" + ex.Message(), ddsErrContext)
                ' A failure yields Nothing, unlike the empty string from a blank box.
                Return Nothing
            End Try
        End Get
    End Property

    Private Sub RenameDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Focus is requested again once the form is on screen.
            rtxtComments.Focus()
        Catch ex As Exception

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
               "Fatal Error:" + ex.Message(), ddsErrContext)
        End Try
    End Sub

End Class
End Namespace
