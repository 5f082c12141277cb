' Inputs-group position symbol whose component is looked up in the "IGRP" table. Like the free
' on-the-fly symbol, it clears prvIsUniqueConnection after the base constructor, so it may take
' more than one connection. It maps names and IDs through INPUTS_GROUP_TABLE with the inherited
' helpers, and its labels come from objTranslation.INPUTS_GROUP_TITLE. Each member reports
' exceptions via objComOper and returns False or Nothing explicitly.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSInputsGroupPositionSymbol
    Inherits DDSConnectedPositionSymbol

    Private Const INPUTS_GROUP_TITLE As String = "Inputs Group"
    ''' Constant indicating the table that Lists the inputs group
    Public Const INPUTS_GROUP_TABLE As String = "IGRP"

    'Constant of the component position
    Private Const SYMBOL_COMPONENT As String = "Inputs Group"

    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                   ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, _
                      ByVal inName As String, ByVal inSymbolPositionedName As String)
        MyBase.New(DDSSymbol.SymbolTypes.InputsGroup, inSelectedNode, inPaletteName, inIndexOf, _
                   inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
        Try
            ' Runs after MyBase.New, overriding the base's connection setting for this symbol
            ' type.
            prvIsUniqueConnection = False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' objComOper is checked for Nothing before reporting, in the same way as the other
            ' constructors.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Try
                ' Translated inputs-group title used as the component kind; Nothing if reading it
                ' throws.
                Return objTranslation.INPUTS_GROUP_TITLE

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                        "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Public Overrides Function SetAttributesFromDBRecord(ByVal row As System.Data.DataRow) As Boolean
        Try
            ' The IGRP lookup runs only when the base load succeeded.
            If MyBase.SetAttributesFromDBRecord(row) Then
                Return SetComponentNameFromID(INPUTS_GROUP_TABLE, ComponentID)
            End If
            ' An explicit False when the base load fails, so ComponentID is never looked up in
            ' IGRP for a row the base rejected.
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            ' Returns the helper's result unchanged; a caught exception gives False.
            Return SetComponentNameFromID(INPUTS_GROUP_TABLE, inComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            ' Resolves the ID for inComponentName in IGRP, passing Nothing as the third argument.
            Return SetComponentIDFromName(INPUTS_GROUP_TABLE, inComponentName, Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' Produces "<base header> : <inputs group title>"; Nothing after a caught exception.
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.INPUTS_GROUP_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
End Class
