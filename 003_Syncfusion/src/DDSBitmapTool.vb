' Provides a diagram tool that asks the user for an image file and creates a bitmap node from it
' in the dragged rectangle. CreateNode runs a file dialog and hands the chosen path to
' LoadImageFromFile. It then passes the resulting image to the base class's CreateNode overload.
' Errors in any member are reported through the shared DDSComOper instance, which is taken from
' frmMain at construction.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing

Imports Syncfusion.Windows.Forms.Diagram

Friend Class DDSBitmapTool
    Inherits Syncfusion.Windows.Forms.Diagram.BitmapTool

    ''' <summary>
    ''' Prefix made of assembly name, version and type name; each catch appends the failing method's
    ''' name to it to form ddsErrContext.
    ''' </summary>
    Private messageDDSErrContext As String
    Private ddsErrContext As String

    Private objComOper As DDSComOper


    Public Sub New(ByVal controller As DiagramController)
        MyBase.New(controller)

        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            MyBase.Name = "DDSBitmapTool"
        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The check matters because an exception thrown before the assignment above leaves
            ' objComOper as Nothing.
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
            End If
        End Try

    End Sub

    Protected Overrides Function CreateNode(ByVal rectBounding As RectangleF) As Syncfusion.Windows.Forms.Diagram.Node

        Try
            Dim objNode As Syncfusion.Windows.Forms.Diagram.Node = Nothing

            ' Using disposes the dialog on every exit path, including cancel and exceptions.
            Using DDSOpenFileDialog As New OpenFileDialog()
            Dim objIni As New DotNetTools.Ini
            DDSOpenFileDialog.InitialDirectory = objIni.DbsFolder & "\media\Icons"
            DDSOpenFileDialog.Filter = "Windows Bitmaps (*.bmp)|*.bmp|JPEG files (*.jpg)|*.jpg|Graphics Interchange Format files (*.gif)|*.gif|Portable Network Graphics files (*.png)|*.png|Enhanced Metafiles (*.emf)|*.emf|All files (*.*)|*.*"
            DDSOpenFileDialog.DefaultExt = "*.bmp;*.jpg;*.gif;*.png;*.emf"
            DDSOpenFileDialog.Title = "Select an image file"
            ' Any result other than OK, such as Cancel, skips loading, and the method returns
            ' Nothing, so no node is added.
            If DDSOpenFileDialog.ShowDialog(MyBase.Controller.ParentControl) = DialogResult.OK Then
                Dim objBitmap As Image = LoadImageFromFile(DDSOpenFileDialog.FileName)
                If objBitmap IsNot Nothing Then
                    ' Calls the base overload that takes an Image, not this override, because the
                    ' argument types differ.
                    objNode = CreateNode(objBitmap, rectBounding)
                End If
            End If
            End Using

            Return objNode

        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function

    Private Function LoadImageFromFile(ByVal strImagePath As String) As Image

        Try
            Dim objBackImage As Image = Nothing
            ' A path that no longer exists yields Nothing instead of an exception; an unreadable
            ' or non-image file still throws and is reported below.
            If System.IO.File.Exists(strImagePath) Then
                objBackImage = Image.FromFile(strImagePath)
            End If
            Return objBackImage

        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
            Return Nothing
        End Try

    End Function

End Class
