' Binds a diagram position symbol to a row of the Controller table, following the same pattern as
' the camera symbol. The database row fills the base fields, then the name is looked up from
' ComponentID. The Update methods convert between name and ID against CONTROLLER_TABLE. The
' displayed component title comes from objTranslation.
Imports System.Data

Public Class DDSControllerPositionSymbol
	Inherits DDSConnectedPositionSymbol

	Private Const CONTROLLER_TITLE As String = "Controller"
	Public Const CONTROLLER_TABLE As String = "Controller"
	Private Const SYMBOL_COMPONENT As String = "Controller"

	Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String, ByVal inSymbolPositionedName As String)
		' Fixes the symbol type to Controller; the other arguments pass through unchanged.
		MyBase.New(DDSSymbol.SymbolTypes.Controller, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
	End Sub

	Public Overrides ReadOnly Property SymbolComponent() As String
		Get
			Try
				' An exception here is reported and the getter ends without a Return, so the
				' property yields Nothing.
				Return MyBase.objTranslation.CONTROLLER_TITLE
			Catch objException As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
			End Try
		End Get
	End Property

	Public Overrides Function SetAttributesFromDBRecord(ByVal row As System.Data.DataRow) As Boolean
		Try
			' Name resolution depends on the ComponentID the base read from the row; a failed base
			' load skips it and the function yields False.
			If MyBase.SetAttributesFromDBRecord(row) = True Then
				Return SetComponentNameFromID(CONTROLLER_TABLE, ComponentID)
			End If
		Catch objException As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
			objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
		End Try
	End Function

	Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
		Try
			' False when the ID is zero or absent from the Controller table; otherwise
			' ComponentName is updated.
			If SetComponentNameFromID(CONTROLLER_TABLE, inComponentID) <> True Then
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
			' Called without key2, so the single-key GetByKey call is used; on success both
			' ComponentID and ComponentName are set.
			If SetComponentIDFromName(CONTROLLER_TABLE, inComponentName) <> True Then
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
			' Appends the translated controller title after a colon separator to the base header;
			' on exception the result is Nothing.
			Return MyBase.GetSymbolPositionPropertyHeader & " : " & MyBase.objTranslation.CONTROLLER_TITLE
		Catch objException As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
			objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
		End Try
	End Function

End Class
