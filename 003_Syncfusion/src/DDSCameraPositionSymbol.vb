' Binds a diagram position symbol to a row of the Camera table, reusing the ID and name lookups of
' DDSConnectedPositionSymbol. Loading from a database row resolves the component name from the
' loaded ComponentID. The two Update methods translate between name and ID in either direction,
' with the table fixed to CAMERA_TABLE. Display strings come from objTranslation.
Imports System.Data
Public Class DDSCameraPositionSymbol
    Inherits DDSConnectedPositionSymbol

    ''' <summary>
    ''' Table name passed to every ID and name lookup in this class.
    ''' </summary>
    Public Const CAMERA_TABLE As String = "Camera"
    Private Const SYMBOL_COMPONENT As String = "Camera"

    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String, ByVal inSymbolPositionedName As String)
        ' Fixes the symbol type to Camera; the remaining arguments pass straight to the base
        ' constructor.
        MyBase.New(DDSSymbol.SymbolTypes.Camera, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
    End Sub

    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Try
                Return objTranslation.CAMERA_TITLE

            Catch objException As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public Overrides Function SetAttributesFromDBRecord(ByVal row As DataRow) As Boolean
        Try
            ' The name lookup runs only after the base has filled the fields from the row; if the
            ' base returns False or an exception is caught, the function ends without a Return and
            ' yields False.
            If MyBase.SetAttributesFromDBRecord(row) = True Then
                Return SetComponentNameFromID(CAMERA_TABLE, ComponentID)
            End If
        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Function
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            ' Fails when the ID is zero or no Camera row has that ID; on success ComponentName
            ' holds that row's Name.
            If SetComponentNameFromID(CAMERA_TABLE, inComponentID) <> True Then
                Return False
            End If
            Return True
        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            ' On success ComponentID is set from the matched row and ComponentName is then re-read
            ' by ID; when no row has the name, the existing values stay unchanged.
            If SetComponentIDFromName(CAMERA_TABLE, inComponentName) <> True Then
                Return False
            End If
            Return True

        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' For example, a base header of Position and a translated title of Camera give
            ' Position : Camera.
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.CAMERA_TITLE

        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function

End Class
