' Builds a small XML message: InitXml replaces the document with one empty root element, then
' AddChild appends text elements under that root. The constructor takes the shared objComOper from
' frmMain and builds an error-context prefix. Each method catches exceptions and reports them
' through SendErrorToAm5 rather than throwing. InitXml must run before AddChild, because a new
' XmlDocument has no root.
Imports System.Xml
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool


Public Class DDSXMLmodule
    Private Const CMD As String = "cmd"
    Private Const PARAM As String = "param"
    Public XMLdoc As XmlDocument
    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Sub New()
        Try
            objComOper = frmMain.objComOper 'this object binds to AM5
            ' Each catch block appends the current method name to this prefix to form
            ' ddsErrContext.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString() & "_" & Me.ToString & "_"
            XMLdoc = New XmlDocument
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The failure may happen before objComOper is assigned, so the report is skipped when
            ' it is Nothing.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub
    Public Sub AddChild(ByVal Name As String, ByVal Value As Object)
        Try
            Dim nouvel_element As XmlNode
            ' DocumentElement is Nothing until InitXml has loaded a root, so AppendChild would
            ' then throw and be reported.
            Dim racine As XmlElement = XMLdoc.DocumentElement 'récupération de la racine
            nouvel_element = XMLdoc.CreateNode(XmlNodeType.Element, Name, "") 'creation du nouvel element
            nouvel_element.InnerText = Value.ToString 'insertion du texte
            racine.AppendChild(nouvel_element) 'ajout du nouvel element a la racine

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
    Public Sub InitXml(Optional ByVal Cmd As String = "", Optional ByVal WithoutSOC As Boolean = False)
        Try
            ' An empty Cmd gives "<query></query>", and Cmd "open" gives "<open></open>". A Cmd
            ' that is not a valid XML name makes LoadXml throw, and that error is reported.
            If Cmd = "" Then
                XMLdoc.LoadXml("<query></query>")
            Else
                XMLdoc.LoadXml("<" & Cmd & "></" & Cmd & ">")
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
End Class
