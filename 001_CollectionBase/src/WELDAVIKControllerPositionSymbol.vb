' Controller flavour of the connected position symbol. It passes SymbolTypes.Controller to the
' base and uses the text "Controller" as the table name for every component lookup done through
' the base helpers. After the base loads a database row, the component name is resolved from the
' stored ComponentID. The property header is prefixed with the controller title.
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

Public Class WELDAVIKControllerPositionSymbol
    Inherits WELDAVIKConnectedPositionSymbol
    ''' <summary>
    ''' These three constants hold the same text but play different roles: the header title, the
    ''' public table name, and the table passed to the lookups below.
    ''' </summary>
    Private Const CONTROLLER_TITLE As String = "Controller"
    Public Const CONTROLLER_TABLE As String = "Controller"
    Private Const SYMBOL_COMPONENT = "Controller"

    Public Sub New(ByVal inSelectedNode As Node,
                   ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String,
                   ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(SymbolTypes.Controller, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)

    End Sub

    Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return SYMBOL_COMPONENT
        End Get
    End Property

    ''' <summary>
    ''' The base reads the row first, which provides the ComponentID used by the lookup. If the
    ''' lookup fails, it has already reported the error itself, so the early exit only stops further
    ''' work.
    ''' </summary>
    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As DataRow)
        Try
            MyBase.SetAttributesFromDBRecord(row)

            If SetComponentNameFromID(SYMBOL_COMPONENT, ComponentID) = False Then
                Exit Sub
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            ' Returns True only when a Controller row with this ID was found and ComponentName was
            ' set from it.
            If SetComponentNameFromID(SYMBOL_COMPONENT, inComponentID) = False Then
                Return False
            End If
            Return True

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            ' On success, the helper sets ComponentID from the row whose Name matches. When that
            ' ID is positive, it also re-reads ComponentName by ID.
            If SetComponentIDFromName(SYMBOL_COMPONENT, inComponentName) = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' For example, a base header of "Position 5" becomes "Controller Position 5". Nothing
            ' is returned if building it throws.
            Return CONTROLLER_TITLE & " " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function


End Class
