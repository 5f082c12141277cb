' Position symbol of type FreeOnTheFly that may take more than one connection and is pinned to a
' "no palette" marker. The constructor runs the base constructor, then clears
' prvIsUniqueConnection and replaces a null palette name with "NOTHING" and index -1. The header
' override appends the translated free title to the base header.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSFreeOnTheFlyPositionSymbol
    Inherits DDSPositionSymbol
    Private Const FREE_TITLE As String = "Free"
    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                    ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, _
                        ByVal inName As String, ByVal inSymbolPositionedName As String)
        MyBase.New(DDSSymbol.SymbolTypes.FreeOnTheFly, inSelectedNode, inPaletteName, inIndexOf, _
                    inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
        Try
            ' Set after MyBase.New, so it overrides any value the base constructor chose.
            prvIsUniqueConnection = False
            'Force to no palette assigned for free symbols (some REAL old 
            ' code set to FreeOnTheFly to mean any free symbol)...siigh!
            If ObjSymbol.PaletteName Is Nothing Then
                ObjSymbol.PaletteName = "NOTHING"
                ObjSymbol.IndexOf = -1
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try

            ' Produces "<base header> : <free title>"; Nothing after a caught exception.
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.FREE_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
