Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports System.Data
Imports DotNetTools
Imports DotNetTools.SharedFunctions

''' <summary>
''' Base for position symbols bound to one component record; each subclass gives the table name and
''' implements the ID and name conversions below.
''' </summary>
Public MustInherit Class WELDAVIKConnectedPositionSymbol
    Inherits WELDAVIKPositionSymbol

    Public Sub New(ByVal inSymbolType As SymbolTypes, ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String,
                   ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(inSymbolType, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)

        Try
            ' Prefix for error reports: assembly name, version and Me.ToString; each method
            ' appends its own name before sending.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            'Set the symbol type attributes.
            Call SetType(inSymbolType)

            ' Taken after SetType, so if SetType throws, objComOper can still be Nothing here;
            ' that is why the catch checks it before reporting.
            objComOper = frmMain.objComOper

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public MustOverride Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
    Public MustOverride Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
    Public MustOverride ReadOnly Property SymbolComponent() As String

#Region " Protected Methods "

    ''' <summary>
    ''' Given a copmonent ID stored by the symbol, retrieve the name
    ''' of the component.  Use this method when the symbol is loaded
    ''' from the Diagram to set for the first time the copmonent
    ''' name to be shown on the diagram.
    ''' </summary>
    Protected Function SetComponentNameFromID(ByVal TableName As String, ByVal inComponentID As Long) As Boolean
        Dim objDtbCommon As DataTable
        Dim objDBCommon As DDSDB

        Try
            'Read component record based on the stored component ID.
            objDBCommon = New DDSDB()
            objDtbCommon = objDBCommon.GetByKey(TableName, "ID", "Long", inComponentID.ToString, 1, True, Nothing, True)

            ' A Nothing table and a table with no rows are both treated as not found;
            ' ComponentName is left unchanged and False is returned.
            If objDtbCommon Is Nothing OrElse objDtbCommon.Rows.Count = 0 Then
                weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "'" & CStr(inComponentID) & "' not found in table = '" & TableName & "'", weldavikErrContext)
                Return False
            Else
                ' Only the first row is read, and only its Name column.
                ComponentName = objDtbCommon.Rows(0).Item("Name").ToString
                Return True
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            ' No Return follows, so after an exception the function yields the Boolean default,
            ' False.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Given a copmonent name stored by the symbol, retrieve the ID
    ''' of the component and also set the component name based on this 
    ''' ID. If the name is not set, then set the ID to nothing and the name
    ''' to nothing. Use this method to set the component ID for a symbol for
    '''  which the component name is given and known.
    ''' </summary>
    Protected Function SetComponentIDFromName(ByVal TableName As String, ByVal inComponentName As String) As Boolean
        Dim objDtbCommon As DataTable
        Dim objDBCommon As DDSDB

        Try
            'Read component record based on the stored component name.
            objDBCommon = New DDSDB()

            ' Only the first matching row is used if several records share the name.
            objDtbCommon = objDBCommon.GetByKey(TableName, "Name", "String", inComponentName, 1, True, Nothing, True)

            If objDtbCommon Is Nothing OrElse objDtbCommon.Rows.Count = 0 Then
                weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5("0", "'" & inComponentName & "' not found in table = '" & TableName & "'", weldavikErrContext)
                Return False
            Else
                ' ComponentID is assigned before any check, so it keeps this value even when the
                ' name reload below fails or the ID is not positive.
                ComponentID = objDtbCommon.Rows(0).Item("ID")

                ' A positive ID triggers a second lookup by ID, so ComponentName is taken from the
                ' record rather than from the caller's text. An ID of zero or less clears the name
                ' but still returns True.
                If ComponentID > 0 Then
                    If SetComponentNameFromID(TableName, ComponentID) = False Then
                        Return False
                    End If
                Else
                    ComponentName = Nothing
                End If
                Return True
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

#End Region

End Class
