''' <summary>
''' Represents a door position symbol: the constructor passes SymbolTypes.Door to the connected
''' position base. The component name and ID are resolved against the table named by READER_TABLE,
''' the same text that SymbolComponent returns. SetAttributesFromDBRecord lets the base load the row
''' first, so ComponentID is read afterwards to look up the name. The two Update functions return
''' True when the lookup helper succeeds and False when it fails. After an exception is reported
''' through objComOper.SendErrorToAm5, they return the Boolean default, False. The property header
''' is the base header with the door title and a space in front.
''' </summary>
Public Class WELDAVIKDoorPositionSymbol
    Inherits WELDAVIKConnectedPositionSymbol

    Private Const DOOR_TITLE As String = "Door"
    Public Const READER_TABLE As String = "Reader"
    Private Const SYMBOL_COMPONENT As String = "Reader"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
                                ByVal inPaletteName As String, _
                                ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, _
                                ByVal inSymbolTag As Long, _
                                ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(WELDAVIKPositionSymbol.SymbolTypes.Door, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
    End Sub
#Region "******************************** Properties *************************************"
    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return SYMBOL_COMPONENT
        End Get
    End Property
#End Region
#Region "************************************* Methods ***********************************"
    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As System.Data.DataRow)
        Try
            MyBase.SetAttributesFromDBRecord(row)
            If Not SetComponentNameFromID(READER_TABLE, ComponentID) Then Exit Sub
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            If Not SetComponentNameFromID(READER_TABLE, inComponentID) Then Return False
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            If Not SetComponentIDFromName(READER_TABLE, inComponentName) Then Return False
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return DOOR_TITLE & " " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        End Try
    End Function
#End Region
End Class
