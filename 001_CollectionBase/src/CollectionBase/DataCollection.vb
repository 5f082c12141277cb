' Holds ActiveAlarmData objects in a typed list built on CollectionBase. Adding, removing and
' indexed reading are each wrapped so that a failure is reported through the shared DDSComOper
' error channel instead of reaching the caller.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Namespace CollectionBase
Public Class DataCollection
    Inherits System.Collections.CollectionBase
    Private messageDDSErrContext As String
    Private ddsErrContext As String
    Private objComOper As DDSComOper

    Public Sub New()
        MyBase.New
        Try
            ' Prefix for error contexts; each catch appends the failing method's name to it.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Borrows the operator object held by the main form. If this fails it stays Nothing,
            ' hence the guard in the catch below.
            objComOper = frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    Public Sub Add(ByVal info As ActiveAlarmData)
        Try
            ' CollectionBase rejects Nothing, so adding Nothing reports an error and leaves the
            ' list unchanged.
            List.Add(info)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Sub Remove(ByVal info As ActiveAlarmData)
        Try
            ' An item that is not in the list makes CollectionBase throw, so the miss is reported
            ' rather than ignored.
            List.Remove(info)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ActiveAlarmData
        Get
            Try
                Return CType(List.Item(index), ActiveAlarmData)
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                ' An out-of-range index, such as 5 in a three-item list, lands here and yields
                ' Nothing.
                Return Nothing
            End Try
        End Get
    End Property
End Class
End Namespace
