' Represents a camera placed on a diagram as a connected position symbol whose component is kept
' in the Camera table. The constructor passes SymbolTypes.Camera and the node details to the base
' class. Each override reuses inherited helpers with the Camera table name for reading a record,
' converting between component names and IDs, and building the property header. Errors are
' reported through objComOper.SendErrorToAm5 with the method name appended to the context.
Option Strict On
Option Explicit On

Public Class DDSCameraPositionSymbol
    Inherits DDSConnectedPositionSymbol
    Private Const CAMERA_TITLE As String = "Camera"
    Public Const CAMERA_TABLE As String = "Camera"
    Private Const SYMBOL_COMPONENT As String = CAMERA_TABLE

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
            ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
            ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(SymbolTypes.Camera, inSelectedNode, inPaletteName, _
            inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
    End Sub
    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return CAMERA_TABLE
        End Get
    End Property
    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As System.Data.DataRow)
        Try
            ' The base call runs first, so the name lookup uses ComponentID as it stands after the
            ' base has read the row.
            MyBase.SetAttributesFromDBRecord(row)
            If Not SetComponentNameFromID(SYMBOL_COMPONENT, Me.ComponentID) Then Exit Sub
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    'in this change Camera Name is changing only - Component ID stays same
    'when ANY Detector component replaced
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        ' Returns the helper's result; on an exception the error is reported and the function runs
        ' off its end, returning the Boolean default False.
        Try
            If Not SetComponentNameFromID(SYMBOL_COMPONENT, inComponentID) Then Return False
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            ' Same pattern as UpdateComponentNameFromID in the other direction, with the same
            ' False result after an exception.
            If Not SetComponentIDFromName(SYMBOL_COMPONENT, inComponentName) Then Return False
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' The header is the table name, a space, then the base header text.
            Return SYMBOL_COMPONENT & " " & MyBase.GetSymbolPositionPropertyHeader
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
