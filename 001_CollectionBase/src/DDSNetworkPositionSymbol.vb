' Represents a network position symbol by fixing the base symbol type to Network and pointing
' every component name and ID lookup at the "Network" table. Loading from a data row and the two
' update methods call base helpers that take that table name and return a Boolean, and they pass
' that result back on. Each override catches exceptions and reports them through
' objComOper.SendErrorToAm5 instead of rethrowing, so callers see a default return value rather
' than an error.
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices

Public Class DDSNetworkPositionSymbol
    Inherits DDSConnectedPositionSymbol

#Region " Constants "

    Private Const NETWORK_TITLE As String = "Network"
    ''' <summary>
    ''' Public, unlike the other two constants, and used as the lookup table name by all three
    ''' lookup calls below.
    ''' </summary>
    Public Const NETWORK_TABLE As String = "Network"
    Private Const SYMBOL_COMPONENT As String = "Network"

#End Region

#Region " Symbol Contructor "
    'Parameter inPositionTag ( Alarms positions / pallete )
    'facilitates insert_position_symbol_attributes, avoiding addition of a new symbol type in the array
    Public Sub New(ByVal inSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inPaletteName As String, ByVal inIndexOf As Integer, _
                         ByVal inShortDiagramName As String, ByVal inSymbolTag As Long, ByVal inPositionTag As Long, ByVal inName As String)
        ' Only the symbol type is chosen here; every constructor argument is passed to the base
        ' unchanged.
        MyBase.New(DDSPositionSymbol.SymbolTypes.Network, inSelectedNode, inPaletteName, inIndexOf, inShortDiagramName, inSymbolTag, inPositionTag, inName)
    End Sub
#End Region

#Region " Symbol Properties "

    Public Overrides ReadOnly Property SymbolComponent() As String
        Get
            Return SYMBOL_COMPONENT
        End Get
    End Property
#End Region

    Public Overrides Sub SetAttributesFromDBRecord(ByVal row As System.Data.DataRow)

        Try
            MyBase.SetAttributesFromDBRecord(row)
            ' This runs after the base call, so the name lookup uses ComponentID as that call left
            ' it.
            If Not SetComponentNameFromID(DDSNetworkPositionSymbol.NETWORK_TABLE, ComponentID) Then Exit Sub

        Catch ex As Exception
            ' The current method name is appended so the reported context shows which override
            ' failed.
            ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, _
                                      ddsErrContext)
        End Try
    End Sub

    Public Overrides Function UpdateComponentNameFromID(ByVal inComponentID As Long) As Boolean

        Try
            If Not SetComponentNameFromID(DDSNetworkPositionSymbol.NETWORK_TABLE, inComponentID) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, _
                                      ddsErrContext)
        End Try

    End Function

    Public Overrides Function UpdateComponentIDFromName(ByVal inComponentName As String) As Boolean

        Try
            If Not SetComponentIDFromName(DDSNetworkPositionSymbol.NETWORK_TABLE, inComponentName) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, _
                                      ddsErrContext)
        End Try

    End Function

#Region " Position Symbol Properties (PDS, AM), Property Sheet "

    Public Overrides Function GetSymbolPositionPropertyHeader() As String

        Try
            ' If the base header is "Position", the result is "Network Position".
            Return NETWORK_TITLE & " " & MyBase.GetSymbolPositionPropertyHeader
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, _
                                      ddsErrContext)
            ' Callers get Nothing rather than a partial header when building it fails.
            Return Nothing
        End Try
    End Function
#End Region


End Class
