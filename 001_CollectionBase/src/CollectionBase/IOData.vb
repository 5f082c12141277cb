' Holds the I/O state strings of one controller, keyed by ControllerID, in the values named
' IO16Inputs, IO64Relays and IO8Inputs. Three constructors build it: empty, fully populated, or
' from the controller ID alone. The properties let callers fill in or change each value later.
' Every constructor takes the error reporter from the main form's objComOper and reports its own
' failures through SendErrorToAm5.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Namespace CollectionBase
Public Class IOData

    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComoper As WELDAVIKComOper   'ComOper Module
    Private prvControllerID As String
    Private prvIO16Inputs As String
    Private prvIO64Relays As String
    Private prvIO8Inputs As String

    Public Sub New()
        ' All four values become empty strings, unlike the ID-only constructor, which leaves the
        ' three I/O values as Nothing.
        Me.New("", "", "", "")
    End Sub

    Public Sub New(ByVal ControllerID As String, ByVal IO16Inputs As String, ByVal IO64Relays As String, ByVal IO8Inputs As String)

        Try

            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
                & "_Version_" & My.Application.Info.Version.ToString() & "_" _
                & Me.ToString & "_"

            Me.objComoper = My.Forms.frmMain.objComOper
            Me.prvControllerID = ControllerID
            Me.prvIO16Inputs = IO16Inputs
            Me.prvIO64Relays = IO64Relays
            Me.prvIO8Inputs = IO8Inputs

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComoper Is Nothing Then
                objComoper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets only the controller ID; IO16Inputs, IO64Relays and IO8Inputs stay Nothing until their
    ''' properties are assigned.
    ''' </summary>
    Public Sub New(ByVal ControllerID As String)

        Try

            ' Repeats the setup of the four-argument constructor instead of delegating, so a
            ' change to the error-context format or the reporter source must be made in both.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
                & "_Version_" & My.Application.Info.Version.ToString() & "_" _
                & Me.ToString & "_"

            Me.objComoper = My.Forms.frmMain.objComOper
            Me.prvControllerID = ControllerID
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComoper Is Nothing Then
                objComoper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try

    End Sub

    Public Property ControllerID() As String
        Get
            Return Me.prvControllerID
        End Get
        Set(ByVal Value As String)
            Me.prvControllerID = Value
        End Set
    End Property

    Public Property IO16Inputs() As String
        Get
            Return Me.prvIO16Inputs
        End Get
        Set(ByVal Value As String)
            Me.prvIO16Inputs = Value
        End Set
    End Property

    Public Property IO64Relays() As String
        Get
            Return Me.prvIO64Relays
        End Get
        Set(ByVal Value As String)
            Me.prvIO64Relays = Value
        End Set
    End Property

    Public Property IO8Inputs() As String
        Get
            Return Me.prvIO8Inputs
        End Get
        Set(ByVal Value As String)
            Me.prvIO8Inputs = Value
        End Set
    End Property

End Class
End Namespace
