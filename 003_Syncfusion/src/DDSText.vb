''' <summary>
''' Texts placed on a map, looked up the way symbols are: an original text is a SYMBOL_PROPERTY row
''' (its tag is Symbol_Tag_ID, its text the Name) and a derived text is its placed copy, a
''' SYMBOL_POSITION_PROPERTY row (tag Symbol_Position_Tag_ID, text Symbol_Positioned_Name).
''' Called by DDSTextRowAnalyzer.
''' </summary>
Public Enum DDSTextTypes
    Original
    Derived
End Enum

Public Class DDSText

    ''' <summary>Derived comes first: DDSTextRowAnalyzer reads the value 0 as "positioned".</summary>
    Public Enum TextType
        Derived
        Original
    End Enum

    ''' <summary>
    ''' Fills the text and its type from the position tag, or, when that is 0, from the symbol tag.
    ''' False when no row has the tag.
    ''' </summary>
    Public Shared Function GetTextByTag(ByRef symbolTag As Long, ByRef positionTag As Long, ByRef textType As DDSTextTypes, ByRef text As String) As Boolean
        Dim dtb As DataTable
        If positionTag > 0 Then
            dtb = New DDSDB().GetByKey(DDSDB.SYMBOL_POSITION_PROPERTY_TABLE, "Symbol_Position_Tag_ID", "Long", positionTag.ToString, 1)
            If dtb Is Nothing Then Return False
            symbolTag = CLng(dtb.Rows(0)("Symbol_Tag_ID"))
            text = dtb.Rows(0)("Symbol_Positioned_Name").ToString
            textType = DDSTextTypes.Derived
        Else
            dtb = New DDSDB().GetByKey(DDSDB.SYMBOL_PROPERTY_TABLE, "Symbol_Tag_ID", "Long", symbolTag.ToString, 1)
            If dtb Is Nothing Then Return False
            text = dtb.Rows(0)("Name").ToString
            textType = DDSTextTypes.Original
        End If
        Return True
    End Function

    ''' <summary>The tag of the text of that type and name; 0 when there is none.</summary>
    Public Shared Function GetTextTagByTextName(ByVal type As TextType, ByVal textName As String) As Long
        Dim dtb As DataTable
        If type = TextType.Original Then
            dtb = New DDSDB().GetByKey(DDSDB.SYMBOL_PROPERTY_TABLE, "Name", "String", textName, 1)
            If dtb IsNot Nothing Then Return CLng(dtb.Rows(0)("Symbol_Tag_ID"))
        Else
            dtb = New DDSDB().GetByKey(DDSDB.SYMBOL_POSITION_PROPERTY_TABLE, "Symbol_Positioned_Name", "String", textName, 1)
            If dtb IsNot Nothing Then Return CLng(dtb.Rows(0)("Symbol_Position_Tag_ID"))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' A tag of a placed text is Derived (and gives its original's tag too); any other tag is Original.
    ''' </summary>
    Public Shared Function GetOriginalAndDerivedTagsByTextTag(ByRef originalTag As Long, ByRef derivedTag As Long, ByVal textTag As Long) As TextType
        Dim dtb As DataTable = New DDSDB().GetByKey(DDSDB.SYMBOL_POSITION_PROPERTY_TABLE, "Symbol_Position_Tag_ID", "Long", textTag.ToString, 1)
        If dtb Is Nothing Then
            originalTag = textTag
            Return TextType.Original
        End If
        derivedTag = textTag
        originalTag = CLng(dtb.Rows(0)("Symbol_Tag_ID"))
        Return TextType.Derived
    End Function

End Class
