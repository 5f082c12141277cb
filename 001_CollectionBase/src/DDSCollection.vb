Imports DialogResult = System.Windows.Forms.DialogResult
Imports Syncfusion.Windows.Forms.Diagram
Imports DotNetTools.RectangleF
Imports Syncfusion.Windows.Forms.Grid
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Diagram

Public Class DDSCollection

    ''' <summary>
    ''' Filled in by the constructor and used as the prefix of every error context; the method name
    ''' is appended when an error is reported.
    ''' </summary>
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper

    Public Sub New()
        Try

            ' ToString is not overridden here, so it gives the type name, which makes the prefix
            ' read as assembly, version, then class.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"

            ' Shares the error-reporting object held by the main form, so errors from this class
            ' go through the same channel.
            objComOper = frmMain.objComOper

        Catch ex As Exception

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            ' The check matters because an exception here may happen before objComOper has been
            ' assigned.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try
    End Sub

    ''' <summary> CreateDBSymbolNamesCollection </summary>
    ''' <returns>
    ''' The Hastable of DB Symbol Names Collection
    ''' </returns>
    Public Function CreateDBSymbolNamesCollection() As Hashtable
        ' Builds a table keyed by direction, address and map, where each value is an ArrayList of
        ' symbol names that share that key; IO symbols are loaded first, then door symbols are
        ' merged into the same table.
        Try
            Dim objhslISymbolsNames As Hashtable = New Hashtable
            Dim strKey As String = ""

            Dim objDBsrcData As New DDSDB
            Dim objDBData As DataTable

            'Add IO symbols

            objDBData = objDBsrcData.GetAllMapsIOSymbols()
            ' A missing IO result makes the whole method return Nothing instead of an empty table.
            If objDBData Is Nothing OrElse objDBData.Rows Is Nothing Then
                Return Nothing
            End If

            For Each objDBRow As DataRow In objDBData.Rows

                ' Type 4 gives an input key and type 5 an output key, for example Component_ID 12
                ' on Map_ID 3 gives "I_12_M_3" or "O_12_M_3".
                Select Case objDBRow("Symbol_Type_ID").ToString
                    Case "4"
                        strKey = "I_" & objDBRow("Component_ID").ToString & "_M_" & objDBRow("Map_ID").ToString
                    Case "5"
                        strKey = "O_" & objDBRow("Component_ID").ToString & "_M_" & objDBRow("Map_ID").ToString
                End Select

                AddToprvCollection(strKey, objDBRow("Symbol_Positioned_Name").ToString, objhslISymbolsNames)

            Next

            'Add Door symbols

            objDBData = objDBsrcData.GetAllMapsDoorSymbols()
            ' Missing door data also returns Nothing, which drops the IO entries already
            ' collected.
            If objDBData Is Nothing OrElse objDBData.Rows Is Nothing Then
                Return Nothing
            End If

            For Each objDBRow As DataRow In objDBData.Rows

                'Add the DOORs as Inputs to same collection only
                'if valid Input address

                If CType(objDBRow("DOOR_Contact"), Long) > 0 Then
                    ' The door contact address takes the place of the component ID, so a door on
                    ' the same address and map lands in the same list as the IO symbol.
                    strKey = "I_" & objDBRow("DOOR_Contact").ToString & "_M_" & objDBRow("Map_ID").ToString
                    AddToprvCollection(strKey, objDBRow("Symbol_Positioned_Name").ToString, objhslISymbolsNames)
                End If

                'Add the DOORs as Outputs to same collection only
                'if valid Output address

                If CType(objDBRow("Adr_Relay1"), Long) > 0 Then
                    ' The relay address goes under the output key in the same way, so a door can
                    ' appear in both the input and the output lists.
                    strKey = "O_" & objDBRow("Adr_Relay1").ToString & "_M_" & objDBRow("Map_ID").ToString
                    AddToprvCollection(strKey, objDBRow("Symbol_Positioned_Name").ToString, objhslISymbolsNames)
                End If

            Next

            Return objhslISymbolsNames


        Catch ex As Exception

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            ' On any failure the caller gets Nothing rather than a partly built table.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Appends a name to the list stored under Key, creating that list on first use; the same name
    ''' can be added more than once.
    ''' </summary>
    Private Sub AddToprvCollection(ByVal Key As String, ByVal SymbolPositionedName As String, _
    ByVal prvCollection As Hashtable)

        Dim prvIO As ArrayList

        Try

            'Colect all Name symbols, removing the _CLOSE suffix

            Dim IsContained As Boolean = prvCollection.Contains(Key)

            If IsContained Then
                ' The stored ArrayList is a reference, so the Add below updates the table entry
                ' without adding it again.
                prvIO = prvCollection.Item(Key)
            Else
                prvIO = New ArrayList
            End If
            ' Every "_CLOSE" anywhere in the name is removed, for example "Door1_CLOSE" becomes
            ' "Door1".
            prvIO.Add(SymbolPositionedName.Replace("_CLOSE", ""))
            If Not IsContained Then
                prvCollection.Add(Key, prvIO)
            End If

        Catch ex As Exception

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            ' The error is reported and swallowed, so the calling loop goes on with the next row.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Sub
End Class
