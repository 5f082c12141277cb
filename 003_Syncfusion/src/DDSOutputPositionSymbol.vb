' Specializes the connected position symbol for outputs. The constructor fixes the symbol type to
' Output. Component lookups pass the OUTPUT_TITLE constant to the base helpers
' SetComponentNameFromID and SetComponentIDFromName, while user-visible titles come from
' objTranslation.OUTPUT_TITLE instead. As elsewhere, exceptions are reported through objComOper
' and turned into Nothing or False results.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples
Imports Syncfusion.Windows.Forms.Tools

Public Class DDSOutputPositionSymbol
    Inherits DDSConnectedPositionSymbol


#Region "Constants"
    Private Const OUTPUT_TITLE As String = "Output"
    Public Const OUTPUT_TABLE As String = "Output"
    Private Const SYMBOL_COMPONENT As String = "Output"
#End Region


#Region "Class level attributes"

#End Region


#Region "Constructions"
    ''' <summary>
    ''' Every argument is passed straight to the base constructor, with DDSSymbol.SymbolTypes.Output
    ''' inserted as the fixed symbol type.
    ''' </summary>
    Public Sub New(ByVal inSelectedNode As Node, _
                    ByVal inPaletteName As String, _
                    ByVal inIndexOf As Integer, _
                    ByVal inShortDiagramName As String, _
                    ByVal inSymbolTag As Long, _
                    ByVal inPositionTag As Long, _
                    ByVal inName As String, _
                    ByVal inSymbolPositionedName As String)

        MyBase.New(DDSSymbol.SymbolTypes.Output, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
    End Sub
#End Region


#Region "Properties"

    ''' <summary>
    ''' The component label is the translated title, unlike the untranslated OUTPUT_TITLE constant
    ''' used for database lookups.
    ''' </summary>
    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Try
                Return objTranslation.OUTPUT_TITLE
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property
#End Region


#Region "Public Methods"

    ''' <summary>
    ''' The component name is resolved only after the base class accepts the row. If the base
    ''' returns False, the function ends without a Return and yields False, as it does on an
    ''' exception.
    ''' </summary>
    Public Overrides Function SetAttributesFromDBRecord(ByVal row As DataRow) As Boolean
        Try
            If MyBase.SetAttributesFromDBRecord(row) Then
                Return SetComponentNameFromID(OUTPUT_TITLE, ComponentID)
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            Return SetComponentNameFromID(OUTPUT_TITLE, inComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The third argument is passed as Nothing, and the result is whatever the base helper reports.
    ''' </summary>
    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            Return SetComponentIDFromName(OUTPUT_TITLE, inComponentName, Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' The header is the base header followed by " : " and the translated output title.
    ''' </summary>
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.OUTPUT_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
#End Region


#Region "Public CallBack Methods"

#End Region


#Region "Private Methods"

#End Region



End Class
