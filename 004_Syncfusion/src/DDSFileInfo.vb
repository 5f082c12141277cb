' Wraps a file path in a FileInfo and returns the file name without its extension, reporting any
' failure through the main form's error reporter instead of throwing.
Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.Reflection
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSFileInfo

    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper
    Private prvFullFileName As String

    ''' <summary>
    ''' Stays Nothing when the constructor fails; GetFileWithoutExtension then reports an error and
    ''' returns Nothing.
    ''' </summary>
    Public objFile As System.IO.FileInfo

    Public Sub New(ByVal FullFileName As String)
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            objComOper = frmMain.objComOper

            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod().Name

            Dim message As String = "DDSFileInfo Error: "

            prvFullFileName = FullFileName

            ' A null or empty path raises an argument exception, not an IOException, so it is
            ' caught by the general handler below.
            objFile = New System.IO.FileInfo(FullFileName)

        Catch ioexcp As System.IO.IOException
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ioexcp).ToString, "Fatal Error:" & ioexcp.Message, ddsErrContext)

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:_" & excp.Message, ddsErrContext)
        End Try

    End Sub

    Public Function GetFileWithoutExtension() As String
        Try
            ' Cuts the extension's length off the end of the name. For plan.dds the name has 8
            ' characters and the extension .dds has 4, which gives plan; a name with no extension
            ' comes back whole.
            Return objFile.Name.Substring(0, objFile.Name.Length - objFile.Extension.Length)
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

            Return Nothing
        End Try
    End Function

End Class
