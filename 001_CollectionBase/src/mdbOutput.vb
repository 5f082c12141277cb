' Defines a diagram symbol of type Output and the layer that holds output nodes. The symbol fixes
' its type and the component key "Output", and otherwise relies on the base class for record
' loading and for looking up names from IDs and IDs from names. The layer saves the error-context
' prefix and the communications object when it is built. It hides a node's open/close indicator
' while the layer is invisible, unless the node is in one of three alarm states. Every method
' reports exceptions through objComOper and does not rethrow them.
Option Strict Off
Option Explicit On
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Windows.Forms

Public Class DDSOutputPositionSymbol
	Inherits DDSConnectedPositionSymbol
    'Constant for table definition

    Private Const OUTPUT_TITLE As String = "Output"
    Public Const OUTPUT_TABLE As String = "Output"
	Private Const SYMBOL_COMPONENT As String = "Output"

	Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
		' The symbol type is always SymbolTypes.Output, so callers supply only placement, naming
		' and tag data.
		MyBase.New(SymbolTypes.Output, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
	End Sub

	Public Overloads Overrides ReadOnly Property SymbolComponent() As String
		Get
			SymbolComponent = SYMBOL_COMPONENT
		End Get
	End Property

    Public Overloads Overrides Sub SetAttributesFromDBRecord(ByVal row As DataRow)
		Try
			MyBase.SetAttributesFromDBRecord(row)
			' The base call runs first because it sets ComponentID, which this lookup then reads;
			' nothing follows the check, so Exit Sub only ends the method early.
			If Not SetComponentNameFromID(SYMBOL_COMPONENT, ComponentID) Then Exit Sub
		Catch excep As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
		End Try
	End Sub

    Public Overloads Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
		Try
			' Returns False when the lookup fails; if an exception is caught, the function ends
			' without a Return and so yields the default False.
			If SetComponentNameFromID(SYMBOL_COMPONENT, inComponentID) = False Then Return False
			Return True
		Catch excep As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
		End Try

	End Function

    Public Overloads Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
		Try
			' Same pattern as the name lookup, working the other way: it resolves the ID from a
			' name under the "Output" component key.
			If SetComponentIDFromName(SYMBOL_COMPONENT, inComponentName) = False Then Return False
			Return True
		Catch excep As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
		End Try
	End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
		Try
			' The result is the base header with "Output " in front, so a base header of
			' "Position" becomes "Output Position".
			GetSymbolPositionPropertyHeader = OUTPUT_TITLE & " " & MyBase.GetSymbolPositionPropertyHeader()
		Catch excep As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
			' On failure the header is Nothing, so callers must allow for a null string.
			GetSymbolPositionPropertyHeader = Nothing
		End Try
	End Function
End Class

Public Class DDSOutputLayer
    Inherits DDSLayer

    Private prvDiagram As Diagram

	Public Sub New(ByVal owner As ILayerContainer, ByVal strLayerName As String, ByRef outDiagram As Diagram, ByVal LayerType1 As LayerTypes)
		MyBase.New(owner, strLayerName, outDiagram, LayerType1)
		Try
			' Each catch block appends its method name to this prefix to form ddsErrContext.
			messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

			'set the communications interface
			objComOper = frmMain.objComOper
			prvDiagram = outDiagram

		Catch excep As Exception
			ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
			' The error can happen before objComOper is assigned, so the report is sent only if
			' the object exists.
			If (Not objComOper Is Nothing) Then
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
			End If
		End Try
    End Sub

    Friend Sub HideOpenOrCloseLayerOffSymbol(ByRef ddsNode1 As DDSNode)
        Try
            If Not Me.Visible Then
                With ddsNode1
                    ' Nodes that are forced, left open too long or acknowledged stay visible even
                    ' on a hidden layer. The plain And evaluates all three state tests.
                    If (Not .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Forced And Not .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.LeftOpenTooLong And Not .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Acknowledged) Then Me.SetOpenOrCloseSymbolVisibility(ddsNode1, False)
                End With
            End If
        Catch excep As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
        End Try
    End Sub

    Friend Overrides Sub SetOpenOrCloseSymbolVisibility(ByRef ddsNode1 As DDSNode, ByVal value As Boolean)
        Try
            ' The node itself applies the visibility change; this override only adds error
            ' reporting around the call.
            ddsNode1.SetOpenOrCloseSymbolVisibility(value)
        Catch excep As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excep).ToString, "Fatal Error:" & excep.Message, ddsErrContext)
        End Try
    End Sub

End Class
