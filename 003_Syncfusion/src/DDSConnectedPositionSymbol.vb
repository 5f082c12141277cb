' Adds to DDSPositionSymbol the link between a diagram symbol and a component row in a database
' table, keyed by ID and by name. Derived classes supply the table name and call
' SetComponentNameFromID or SetComponentIDFromName. The second resolves the ID and then calls the
' first, so both paths finish by filling ComponentName from the row found by ID. Failures are
' reported through DDSComOper and return False.
Imports System.Data

Public MustInherit Class DDSConnectedPositionSymbol
	Inherits DDSPositionSymbol

	''' <summary>
	''' Read in SetComponentNameFromID, where Nothing turns off the multi-site name suffix.
	''' </summary>
	Protected objIni As DotNetTools.Ini
	Protected objMapDiagram As DDSMapDiagram
	Public Sub New(ByVal inSymbolType As DDSSymbol.SymbolTypes, ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String, ByVal inSymbolPositionedName As String)
		MyBase.New(inSymbolType, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
		Try
			objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
			messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
			Me.SetType(inSymbolType)
		Catch objException As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
			If objComOper IsNot Nothing Then
				objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
			End If
		End Try
	End Sub

	Protected Function SetComponentNameFromID(ByVal TableName As String, ByVal inComponentID As Long) As Boolean
		Try
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
			' Zero is treated as no component and rejected before any database access.
			If inComponentID = 0 Then
				objComOper.SendErrorToAm5("0", "ComponentID is zero! Table Name = " & TableName, ddsErrContext)
				Return False
			End If

			Dim objDDSDB As New DDSDB
			Dim ComponentTable As DataTable = objDDSDB.GetByKey(TableName, "ID", "Long", inComponentID.ToString, 1, True)
			If ComponentTable Is Nothing OrElse ComponentTable.Rows.Count = 0 Then
				objComOper.SendErrorToAm5("0", "'" & inComponentID & "' not found in table = " & TableName, ddsErrContext)
				Return False
			End If

			ComponentName = ComponentTable.Rows(0).Item("Name").ToString
			' With a multi-site Ini, names starting with NetworkDiagram get the site appended; for
			' example, NetworkDiagram1 at site North becomes NetworkDiagram1_North.
			If (Not objIni Is Nothing) AndAlso objIni.MultiSite AndAlso ComponentName.StartsWith("NetworkDiagram") Then
				ComponentName = ComponentName & "_" & SiteName
			End If
			Return True

		Catch objException As Exception
			If objComOper IsNot Nothing Then
				objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
			End If
		End Try
	End Function

	Protected Function SetComponentIDFromName(ByVal TableName As String, ByVal inComponentName As String, Optional ByVal key2 As String = Nothing) As Boolean
		Try
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

			Dim objDDSDB As New DDSDB
			Dim ComponentTable As DataTable
			' Supplying key2 switches to the other GetByKey call, whose rows are then matched by
			' SOC below.
			If key2 IsNot Nothing Then
				ComponentTable = objDDSDB.GetByKey(TableName, "Name", "String", inComponentName, 0, False)
			Else
				ComponentTable = objDDSDB.GetByKey(TableName, "Name", "String", inComponentName, 1, True)
			End If
			If ComponentTable Is Nothing OrElse ComponentTable.Rows.Count = 0 Then
				objComOper.SendErrorToAm5("0", "'" & inComponentName & "' not found in table = '" & TableName & "'", ddsErrContext)
				Return False
			End If

			Dim index As Integer = 0
			' With several rows carrying the name, the first whose SOC text equals key2 is taken;
			' a single row is used whatever its SOC.
			If ComponentTable.Rows.Count > 1 Then
				While ComponentTable.Rows(index).Item("SOC").ToString <> key2
					index = index + 1
				End While
				ComponentID = CLng(ComponentTable.Rows(index).Item("ID"))
			Else
				ComponentID = CLng(ComponentTable.Rows(0).Item("ID"))
			End If
			' A positive ID re-reads the name by ID, so ComponentName follows the database and the
			' multi-site rule; a zero or negative ID clears the name and still returns True.
			If ComponentID > 0 Then
				If SetComponentNameFromID(TableName, ComponentID) <> True Then
					Return False
				End If
			Else
				ComponentName = Nothing
			End If

			Return True

		Catch objException As Exception
			objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
		End Try
	End Function

	Public MustOverride Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
	Public MustOverride Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean

	Public MustOverride ReadOnly Property SymbolComponent() As String

End Class
