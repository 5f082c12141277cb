' Holds a relay ID and its constant on/off state as a pair of strings, exposed through read-write
' properties. The parameterless constructor delegates to the two-argument one with empty strings.
' Any constructor failure is reported through the main form's objComOper.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Namespace CollectionBase
Public Class ActualModeData
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComoper As WELDAVIKComOper   'ComOper Module
    Private prvStrRelayID As String
    Private prvStrConstantOnOffState As String

    Public Sub New()
        ' Fields start as empty strings rather than Nothing.
        Me.New("", "")
    End Sub

    Public Sub New(ByVal strRelayID As String, ByVal strConstantOnOffState As String)

        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
                & "_Version_" & My.Application.Info.Version.ToString() & "_" _
                & Me.ToString & "_"

            Me.objComoper = My.Forms.frmMain.objComOper
            Me.prvStrRelayID = strRelayID
            Me.prvStrConstantOnOffState = strConstantOnOffState

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Reports only when the reporter was obtained; if reading it from the main form
            ' failed, the exception is swallowed.
            If Not objComoper Is Nothing Then
                objComoper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try

    End Sub

    Public Property StrRelayID() As String
        Get
            Return Me.prvStrRelayID
        End Get
        Set(ByVal Value As String)
            Me.prvStrRelayID = Value
        End Set
    End Property

    Public Property StrConstantOnOffState() As String
        Get
            Return Me.prvStrConstantOnOffState
        End Get
        Set(ByVal Value As String)
            Me.prvStrConstantOnOffState = Value
        End Set
    End Property

End Class
End Namespace
