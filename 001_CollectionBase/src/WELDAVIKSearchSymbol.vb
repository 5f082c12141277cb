''' <summary>
''' Builds search-category and component-name lists for a symbol search and filters a name list by
''' typed text. The constructor stores the reporter and translation object and also rewrites the
''' shared prefix and reporter in WELDAVIKPublicConstants. GetSearchCategoriesCollection produces
''' the translated category strings, and GetcomponentNamesList takes one of those same strings and
''' maps it to layer types of a WELDAVIKLayerDiagram. GetFilteredListForSearchText then narrows such
''' a list to items containing the text. Errors are reported through SendErrorToAm5, and list
''' functions return Nothing on failure.
''' </summary>
Public Class WELDAVIKSearchSymbol
    Public Const DUPLICATE_SIGN As String = "(#)"
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String

    Private objComOper As WELDAVIKComOper
    Private objTranslation As WELDAVIKTranslation
    Public Sub New(ByVal inObjComOper As WELDAVIKComOper, ByVal inObjTranslation As WELDAVIKTranslation)
        Try
            ' These write the shared fields of WELDAVIKPublicConstants, replacing whatever an
            ' earlier instance stored there.
            WELDAVIKPublicConstants.messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' The instance copy is taken straight after the shared write, so this object keeps its
            ' own prefix even if another constructor later replaces the shared one.
            messageWELDAVIKErrContext = WELDAVIKPublicConstants.messageWELDAVIKErrContext

            WELDAVIKPublicConstants.objComOper = inObjComOper
            objComOper = inObjComOper
            objTranslation = inObjTranslation
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then

                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The strings added here are the same objTranslation values that GetcomponentNamesList matches
    ''' on, so the returned items can be passed back to it unchanged.
    ''' </summary>
    Public Function GetSearchCategoriesCollection() As ArrayList
        Try
            'This function fill the collection of search categories options with new values instead of previous ones      
            Dim objArrayList As ArrayList = New ArrayList

            objArrayList.Add(objTranslation.ALL_TYPES)
            objArrayList.Add(objTranslation.DOORS_LAYER)
            objArrayList.Add(objTranslation.INPUTS_LAYER)
            objArrayList.Add(objTranslation.OUTPUTS_LAYER)
            objArrayList.Add(objTranslation.CAMERAS_LAYER)
            objArrayList.Add(objTranslation.INPUTS_GROUP_LAYER)
            objArrayList.Add(objTranslation.MAPS_LAYER)


            Return objArrayList

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing

        End Try
    End Function
    Public Function GetcomponentNamesList(ByVal SearchCategory As String, ByVal objLayerDiagram As WELDAVIKLayerDiagram) As ArrayList
        Try
            'This function get the correct components collection according to search category
            Dim componentNamesList = New ArrayList
            ' A category string matching none of the cases leaves the initial empty ArrayList, so
            ' the caller gets an empty list rather than Nothing.
            Select Case SearchCategory

                ' The combined list is the ArrayList returned for Doors with the other layers
                ' appended in order Inputs, Outputs, Cameras, InputsGroup, Maps; names that appear
                ' in several layers are not merged.
                Case objTranslation.ALL_TYPES

                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Doors)
                    componentNamesList.AddRange(objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Inputs))
                    componentNamesList.AddRange(objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Outputs))
                    componentNamesList.AddRange(objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Cameras))
                    componentNamesList.AddRange(objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.InputsGroup))
                    componentNamesList.AddRange(objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Maps))

                Case objTranslation.DOORS_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Doors)
                Case objTranslation.INPUTS_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Inputs)
                Case objTranslation.OUTPUTS_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Outputs)
                Case objTranslation.CAMERAS_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Cameras)
                Case objTranslation.INPUTS_GROUP_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.InputsGroup)
                Case objTranslation.MAPS_LAYER
                    componentNamesList = objLayerDiagram.GetLayerComponentNames(WELDAVIKLayer.LayerTypes.Maps)
            End Select

            Return componentNamesList


        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Items are upper-cased before comparison but text is not, so the caller must pass upper-case
    ''' text to get matches.
    ''' </summary>
    Public Function GetFilteredListForSearchText(ByVal text As String, ByVal OriginalList As ArrayList, ByRef IsStartsWithFound As Boolean, ByRef ContainedNameList As ArrayList, ByRef FirstFoundName As String) As Boolean
        Dim tempstr As String
        Try
            'Init
            ContainedNameList = New ArrayList
            FirstFoundName = ""
            ' Text that is Nothing or shorter than 3 characters gives an empty list and an empty
            ' FirstFoundName, returns False, and leaves IsStartsWithFound unchanged.
            If Not text Is Nothing AndAlso text.Length > 2 Then
                For i As Integer = 0 To OriginalList.Count - 1
                    tempstr = OriginalList(i).ToString.ToUpper
                    ' Any item containing the text passes; the StartsWith result only matters for
                    ' IsStartsWithFound.
                    If tempstr.StartsWith(text) OrElse tempstr.Contains(text) Then
                        ' Overwritten on every match, so it ends up describing the last matching
                        ' item; with items "Door1" and "Front Door" and text "DOOR", both match
                        ' and the flag ends False.
                        IsStartsWithFound = tempstr.StartsWith(text)
                        ' Only the first match sets FirstFoundName, in its original casing, and
                        ' the True return; later matches just go into ContainedNameList.
                        If FirstFoundName = "" Then
                            FirstFoundName = OriginalList(i).ToString
                            GetFilteredListForSearchText = True
                        End If
                        ContainedNameList.Add(OriginalList(i))
                    End If
                Next
            End If


        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' After an exception the result is whatever the function value held at that point, and
            ' the ByRef outputs keep what was set before the failure.
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)

        End Try
    End Function
End Class
