' Layer subclass whose constructor passes its arguments to DDSOutputLayer, then builds the
' error-context prefix from the assembly name, version and ToString, keeps the diagram and takes
' the shared error reporter from frmMain; a constructor failure is reported only if that reporter
' is already set.
Imports Syncfusion.Windows.Forms.Diagram.Controls, Syncfusion.Windows.Forms.Diagram
Imports System.Reflection

Public Class DDSInputLayer
   Inherits DDSOutputLayer
   Private prvDiagram As Diagram

   Public Sub New(ByVal owner As ILayerContainer, ByVal strLayerName As String, ByRef outDiagram As Diagram, ByVal LayerType1 As LayerTypes)
      MyBase.New(owner, strLayerName, outDiagram, LayerType1)
   Try
      messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"
      prvDiagram = outDiagram
      objComOper = frmMain.objComOper
   Catch ex As Exception
      ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & MethodBase.GetCurrentMethod.Name
      If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
   End Try
   End Sub

End Class
