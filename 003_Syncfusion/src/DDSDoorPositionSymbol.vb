' Door-type position symbol whose component is looked up in the "Reader" table. It chains to
' DDSConnectedPositionSymbol with SymbolTypes.Door, and every override resolves names and IDs
' against READER_TABLE through the inherited helpers SetComponentNameFromID and
' SetComponentIDFromName. Labels come from objTranslation.DOOR_TITLE. Each member catches its own
' exceptions, reports them via objComOper.SendErrorToAm5, and then returns Nothing or the default
' False.
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSDoorPositionSymbol
    Inherits DDSConnectedPositionSymbol

    ''' <summary>
    ''' A door's ComponentID and name are resolved in the "Reader" table, not in a table named after
    ''' doors.
    ''' </summary>
    Public Const READER_TABLE As String = "Reader"

    Public Sub New(ByVal inSelectedNode As Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                    ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, _
                        ByVal inName As String, ByVal inSymbolPositionedName As String)
        MyBase.New(DDSSymbol.SymbolTypes.Door, inSelectedNode, inPaletteName, inIndexOf, _
                    inShortDiagramName, inSymbolTag, inPositionTag, inName, inSymbolPositionedName)
    End Sub
    ''' <summary>
    ''' Translated door title, used as the symbol's component kind; Nothing if reading it throws.
    ''' </summary>
    Public ReadOnly Overrides Property SymbolComponent() As String
        Get
            Try
                Return objTranslation.DOOR_TITLE
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                        "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The base record load runs first, and only when it succeeds is ComponentID, as it stands
    ''' after that call, turned into a name from the Reader table. If the base returns False, or an
    ''' exception is caught, the function ends without a Return and yields False.
    ''' </summary>
    Public Overrides Function SetAttributesFromDBRecord(ByVal row As System.Data.DataRow) As Boolean
        Try
            If MyBase.SetAttributesFromDBRecord(row) Then
                Return SetComponentNameFromID(READER_TABLE, ComponentID)
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Gives the same result as returning the helper directly: False when the Reader lookup fails,
    ''' and also False by default after a caught exception.
    ''' </summary>
    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean
        Try
            If Not SetComponentNameFromID(READER_TABLE, inComponentID) Then Return False
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Nothing is passed as the helper's third argument, so no extra value is supplied to the
    ''' name-to-ID lookup.
    ''' </summary>
    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean
        Try
            If Not SetComponentIDFromName(READER_TABLE, inComponentName, Nothing) Then Return False
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Appends the door title to the base header, for example "&lt;base header&gt; : &lt;door
    ''' title&gt;".
    ''' </summary>
    Public Overrides Function GetSymbolPositionPropertyHeader() As String
        Try
            Return MyBase.GetSymbolPositionPropertyHeader & " : " & objTranslation.DOOR_TITLE
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                    "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function

End Class
