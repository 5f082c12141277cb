' Classifies a text node on the diagram as unsaved, saved but not positioned, or positioned, by
' comparing its Tag with the tag found by its name among original texts and then derived ones.
' AnalyzeSelectedText calls AnalyzeText, which relies on GetTagTypeAndTextInfo; that method uses
' GetTextTagByName and GetTextTypeByTextTag. When the text is only saved, DDSText.GetTextByTag
' resolves it further. When classification or that lookup fails, the node's Tag is re-derived from
' the name and the diagram marked modified. Exceptions are reported through objComOper rather than
' rethrown.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Windows.Forms
Imports DotNetTools
Imports Position
Imports System.Runtime.InteropServices

Public Class DDSTextRowAnalyzer

    ''' <summary>
    ''' Its Model.Modified flag is set when a text's tag is re-derived after a failed lookup.
    ''' </summary>
    Private prvDiagram As Controls.Diagram  'the diagram on which analyzing will be done
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    ''' <summary>
    ''' Used only by GetTagTypeAndTextInfo to mark the model modified when a node adopts a tag found
    ''' by name.
    ''' </summary>
    Private objModel As DDSModel

    ''' <summary>
    ''' References are only stored; a failure is reported only if the shared reporter was already
    ''' obtained.
    ''' </summary>
    Public Sub New(ByRef outObjModel As DDSModel, ByRef outSymbolDiagram As Controls.Diagram)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = CType(Samples.DiagramTool.frmMain.objComOper, DDSComOper)
            objModel = outObjModel
            prvDiagram = outSymbolDiagram
        Catch ex As Exception
            ddsErrContext = If(messageDDSErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not (objComOper Is Nothing) Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the text classifies and, if the local position tag is still 0,
    ''' DDSText.GetTextByTag also succeeds. Both tags are filled by AnalyzeText's ByRef parameters,
    ''' bound by position. An exception yields False.
    ''' </summary>
    Public Function AnalyzeSelectedText(ByRef selectedTextNode As Node) As Boolean
        Try
            Dim textFromSelectedNode As String
            Dim textPositionTag As Long
            Dim textSymbolTag As Long
            Dim textType As DDSTextTypes

            textFromSelectedNode = selectedTextNode.Name

            If AnalyzeText(selectedTextNode, textPositionTag, textSymbolTag, textType) = False Then
                Return False
            End If

            If textPositionTag = 0 Then
                If DDSText.GetTextByTag(textSymbolTag, textPositionTag, textType, textFromSelectedNode) = False Then
                    ' On a failed lookup the Tag is re-derived from the name and the diagram
                    ' marked modified before returning False.
                    selectedTextNode.Tag = GetTextTagByName(textFromSelectedNode)
                    prvDiagram.Model.Modified = True
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Private Function AnalyzeText(ByRef SelectedDiagramText As Node, ByRef textTag As Long, ByRef positionTag As Long, ByRef textType As DDSTextTypes) As Boolean
        Dim SelectedDiagramTextName As String
        Dim tagType As TagType

        Try
            SelectedDiagramTextName = SelectedDiagramText.Name
            tagType = GetTagTypeAndTextInfo(SelectedDiagramText, textType)

            Select Case tagType
                ' 0 matches NotSavedAndNotPositioned because it is the first member of this
                ' class's enum; unsaved text is treated as Original.
                Case 0 'not saved and not positioned
                    textType = DDSTextTypes.Original
                    textTag = 0
                    positionTag = 0
                Case TagType.SavedAndNotPositioned
                    textTag = CLng(SelectedDiagramText.Tag)
                    positionTag = 0
                Case TagType.SavedAndPositioned
                    positionTag = CLng(SelectedDiagramText.Tag)
                    textTag = 0
                ' TagTypeError lands here, as does the default 0 never does, since 0 is caught
                ' above.
                Case Else
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                    objComOper.SendErrorToAm5("0", "Symbol name='" & SelectedDiagramText.Name & "' Not found for Tag='" & SelectedDiagramText.Tag.ToString & "', the symbol removed from the palette or table corrupted!", ddsErrContext) 'there is an error in mapping
                    ' A Tag of -99 triggers an additional report.
                    If CLng(SelectedDiagramText.Tag) = -99 Then objComOper.SendErrorToAm5("0", "Symbol name='" & SelectedDiagramText.Name & "' Not found, so its tag changed to -99. ", ddsErrContext)
                    SelectedDiagramText.Tag = GetTextTagByName(SelectedDiagramTextName)
                    prvDiagram.Model.Modified = True
                    Return False
            End Select

            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Same comparison as for symbols: equal positive tags are positioned when GetTextTypeByTextTag
    ''' returns 0, different positive tags count as positioned, and a Tag of zero or less adopts a
    ''' found tag and marks the model modified. For example, Tag 0 and name tag 12 set Tag to 12 and
    ''' give SavedAndNotPositioned. An exception yields 0, NotSavedAndNotPositioned.
    ''' </summary>
    Private Function GetTagTypeAndTextInfo(ByRef inNode As Node, ByRef TextType As DDSTextTypes) As TagType
        Dim textTag As Long

        Try
            textTag = GetTextTagByName(inNode.Name)
            If CLng(inNode.Tag) > 0 And textTag > 0 Then
                If textTag = CLng(inNode.Tag) Then
                    If GetTextTypeByTextTag(CLng(inNode.Tag)) = 0 Then
                        Return TagType.SavedAndPositioned
                    Else
                        Return TagType.SavedAndNotPositioned
                    End If
                Else
                    Return TagType.SavedAndPositioned
                End If

            ElseIf CLng(inNode.Tag) <= 0 And textTag = 0 Then
                Return TagType.NotSavedAndNotPositioned
            ElseIf CLng(inNode.Tag) <= 0 And textTag > 0 Then
                inNode.Tag = textTag
                objModel.Modified = True
                Return TagType.SavedAndNotPositioned
            Else
                Return TagType.TagTypeError
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Searches original texts first and derived texts only when that returns 0, so an original
    ''' text wins when both share the name. Returns 0 if neither is found or an exception occurs.
    ''' </summary>
    Private Function GetTextTagByName(ByVal textName As String) As Long
        Dim textTag As Long
        Try
            textTag = DDSText.GetTextTagByTextName(DDSText.TextType.Original, textName)
            If textTag = 0 Then
                textTag = DDSText.GetTextTagByTextName(DDSText.TextType.Derived, textName)
            End If

            Return textTag
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Only the text type returned by DDSText is used; the original and derived tags it fills are
    ''' not passed back.
    ''' </summary>
    Private Function GetTextTypeByTextTag(ByVal textTag As Long) As DDSText.TextType
        Dim originalTextTag As Long
        Dim derivedTextTag As Long

        Try
            Return DDSText.GetOriginalAndDerivedTagsByTextTag(originalTextTag, derivedTextTag, textTag)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Values are implicit, 0 to 3, so TagTypeError is 3 here, unlike -1 in the symbol analyzer;
    ''' AnalyzeText's Case 0 depends on NotSavedAndNotPositioned staying first.
    ''' </summary>
    Private Enum TagType
        NotSavedAndNotPositioned
        SavedAndNotPositioned
        SavedAndPositioned
        TagTypeError
    End Enum

End Class
