' Input-type position symbol whose component lives in the "Input" table. It chains to
' DDSConnectedPositionSymbol with SymbolTypes.Input and leaves the connection setting as the base
' constructor chose it. Record loading and both update directions, name from ID and ID from name,
' resolve against INPUT_TABLE through the inherited helpers. Display texts come from
' objTranslation.INPUT_TITLE. Unlike the door symbol, each catch here returns an explicit False or
' Nothing.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSInputPositionSymbol
    Inherits DDSConnectedPositionSymbol

    Private Const INPUT_TITLE As String = "Input"
    ''' Constant of table id name for the position.
    Public Const INPUT_TABLE As String = "Input"
    ''' Constant of the symbol posisition.
    Private Const SYMBOL_COMPONENT As String = "Input"

    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                    ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, _
                        ByVal inName As String, ByVal inSymbolPositionedName As String)
        MyBase.New(DDSSymbol.SymbolTypes.Input, inSelectedNode, inPaletteName, inIndexOf, _
                    inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
    End Sub
    ''' <summary>
    ''' Translated input title used as the component kind; Nothing if reading it throws.
    ''' </summary>
    Public ReadOnly Overrides Property SymbolComponent() As String
        Get
            Try
                Return objTranslation.INPUT_TITLE
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                        "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The name lookup runs only after the base load succeeds. When the base returns False,
    ''' execution leaves the If with no Return, so the default False is returned.
    ''' </summary>
    Public Overrides Function SetAttributesFromDBRecord(ByVal row As System.Data.DataRow) As Boolean
        Try
            If MyBase.SetAttributesFromDBRecord(row) Then
                Return SetComponentNameFromID(INPUT_TABLE, ComponentID)
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Passes the helper's True/False straight through; an exception is reported and turned into
    ''' False.
    ''' </summary>
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            Return SetComponentNameFromID(INPUT_TABLE, inComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            ' Nothing is passed as the helper's third argument, as in the other position symbols.
            Return SetComponentIDFromName(INPUT_TABLE, inComponentName, Nothing)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return False
        End Try
    End Function

    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            ' Produces "<base header> : <input title>"; Nothing after a caught exception.
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.INPUT_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
