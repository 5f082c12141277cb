' Diagram symbol for a single input. It registers itself with the Input symbol type and resolves
' the linked component's name and ID through the base class, using "Input" as the component key.
' SetAttributesFromDBRecord lets the base load the row first and then fills in the component name
' from the ComponentID that the load set.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSInputPositionSymbol
    Inherits DDSConnectedPositionSymbol

#Region "Constants"
    Private Const INPUT_TITLE As String = "Input"

    Public Const INPUT_TABLE As String = "Input"
    Private Const SYMBOL_COMPONENT As String = "Input" '"Input" represents the component name for dialog purpose

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Passes SymbolTypes.Input, which ConvertToIOComponentType maps to reading input bits.
    ''' </summary>
    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, _
            ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        MyBase.New(SymbolTypes.Input, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
    End Sub

    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return SYMBOL_COMPONENT
        End Get
    End Property

#End Region

    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As System.Data.DataRow)
        Try
            MyBase.SetAttributesFromDBRecord(row)
            ' The lookup result is ignored, so a missing component name does not stop the record
            ' from loading.
            If Not (SetComponentNameFromID(SYMBOL_COMPONENT, ComponentID)) Then : End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when no name is found for the ID. After a reported exception the function
    ''' falls through and yields Boolean's default, False.
    ''' </summary>
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            If Not (SetComponentNameFromID(SYMBOL_COMPONENT, inComponentID)) Then : Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Reverse lookup from name to ID, using the same component key.
    ''' </summary>
    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            If Not (SetComponentIDFromName(SYMBOL_COMPONENT, inComponentName)) Then : Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Prefixes "Input " to the base header, and returns Nothing after reporting an exception.
    ''' </summary>
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return "Input " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
End Class
