''' <summary>
''' Builds small XML messages in memory. InitXml loads a document that holds one empty root element,
''' named after the command or "query" by default. AddChild then appends text-only children under
''' that root, so InitXml must run first. Callers read the result from XMLdoc. Each method reports a
''' failure through the shared error channel, tagged with its own name, instead of throwing.
''' </summary>
Public Class DDSXMLmodule
    Const CMD_NODE As String = "cmd"
    Const PARAM As String = "param"
    Public XMLdoc As Xml.XmlDocument
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper

    Sub New()
        Try
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            ' The context prefix is assembly name, "_Version_", version, then the type name,
            ' ending in "_". Each catch appends its method name to it, for example
            ' "...DDSXMLmodule_AddChild".
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            XMLdoc = New Xml.XmlDocument
        Catch ex As Exception
            'WELDAVIK pipe
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub


	Public Sub AddChild(ByVal Name As String, ByVal Value As Object)
		Try
			Dim root As Xml.XmlElement = XMLdoc.DocumentElement
			Dim elem As Xml.XmlNode = XMLdoc.CreateNode(Xml.XmlNodeType.Element, Name, "")

			' Value.ToString is stored as escaped text, so the Integer 5 becomes "5". A Nothing
			' value throws here and is reported by the catch.
			elem.InnerText = Value.ToString
			root.AppendChild(elem)

		Catch ex As Exception
			'WELDAVIK pipe
			weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
		End Try
	End Sub


	Public Sub InitXml(Optional ByVal Cmd As String = "", Optional ByVal WithoutSOC As Boolean = False)
		Try
			If Cmd = "" Then
				XMLdoc.LoadXml("<query></query>")
			Else
				' Cmd is inserted unchanged, so "getUsers" gives <getUsers></getUsers>. A Cmd that
				' is not a valid element name makes LoadXml throw.
				XMLdoc.LoadXml("<" & Cmd & "></" & Cmd & ">")
			End If

		Catch ex As Exception
			'WELDAVIK pipe
			weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
			objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)

		End Try
	End Sub

End Class
