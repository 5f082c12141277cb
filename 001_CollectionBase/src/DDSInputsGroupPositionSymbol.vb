' Diagram symbol for an inputs group. It registers with the InputsGroup symbol type and resolves
' component names and IDs through the base class. SymbolComponent returns the display key "Inputs
' Group", but the name and ID lookups pass INPUTS_GROUP_TABLE ("IGRP") instead.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSInputsGroupPositionSymbol
    Inherits DDSConnectedPositionSymbol

#Region "Constants"
    Private Const INPUTS_GROUP_TITLE As String = "Inputs Group"

    Public Const INPUTS_GROUP_TABLE As String = "IGRP"
    Private Const SYMBOL_COMPONENT As String = "Inputs Group" '"Inputs Group" represents the component name for diloag purpose

#End Region

#Region "Public Properties"
    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, ByVal inShortDiagramName As String, _
            ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        ' InputsGroup maps to ioInput in ConvertToIOComponentType, so its state is read from input
        ' bits.
        MyBase.New(SymbolTypes.InputsGroup, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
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
            ' The result is ignored, so the row loads even when no group name matches the ID.
            If Not (SetComponentNameFromID(INPUTS_GROUP_TABLE, ComponentID)) Then : End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when no name is found for the ID. After a reported exception the function
    ''' yields Boolean's default, False.
    ''' </summary>
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            If Not (SetComponentNameFromID(INPUTS_GROUP_TABLE, inComponentID)) Then : Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern in reverse, from group name to ID, with the same "IGRP" key.
    ''' </summary>
    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            If Not (SetComponentIDFromName(INPUTS_GROUP_TABLE, inComponentName)) Then : Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Prefixes "Inputs Group " to the base header, and returns Nothing after reporting an
    ''' exception.
    ''' </summary>
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return "Inputs Group " & MyBase.GetSymbolPositionPropertyHeader()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
End Class
