' Adds a diagram tool that lets the user pick an image file in a dialog and turns it into a
' diagram node through the two-argument CreateNode overload. The constructor takes the shared
' error reporter from frmMain and builds a prefix from the assembly name, version and type name.
' Each method appends its own name to that prefix and reports exceptions through SendErrorToAm5
' instead of letting them propagate. Where a node or image was expected, it returns Nothing.
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports System.Runtime.InteropServices

Friend Class WELDAVIKBitmapTool
    Inherits BitmapTool

    Private messageWELDAVIKErrContext As String
    Private weldavikErrContext As String
    Private objComOper As WELDAVIKComOper

#Region "Constructor"

    Sub New(ByVal controller As DiagramController)
        MyBase.New(controller)
        Try

            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + _
                                    "_Version_" + My.Application.Info.Version.ToString() + _
                                    "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper

            Me.Name = "DDSBitmapTool"
        Catch ex As Exception
            weldavikErrContext = (messageWELDAVIKErrContext) + Reflection.MethodBase.GetCurrentMethod.Name
            ' Checked because the exception may come before objComOper is assigned, and reporting
            ' would then fail inside the Catch.
            If Not objComOper Is Nothing Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        Finally

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Returns Nothing when the dialog is cancelled, the file cannot be read as an image, or any
    ''' step throws; the dialog is disposed in Finally on every path.
    ''' </summary>
    Protected Overrides Function CreateNode(ByVal rectBounding As RectangleF) As Node
        Dim open As New OpenFileDialog()
        Try
            Dim selectedImage As Image
            Dim newNode As Node = Nothing
            Dim objIni As New DotNetTools.Ini
            open.InitialDirectory = objIni.DbsFolder & "\media\Icons"

            ' Six filter pairs; with the default filter index the JPEG entry is selected first,
            ' and the last entry shows all files.
            open.Filter = "JPEG files (*.jpg)|*.jpg|Windows Bitmaps (*.bmp)|*.bmp|Graphics Interchange Format files (*.gif)|*.gif|Portable Network Graphics files (*.png)|*.png|Enhanced Metafiles (*.emf)|*.emf|All files (*.*)|*.*"

            open.DefaultExt = "*.jpg;*.bmp;*.gif;*.png;*.emf"

            open.Title = "Select an image file"
            If open.ShowDialog(Me.Controller.ParentControl) = Windows.Forms.DialogResult.OK Then

                selectedImage = LoadImageFromFile(open.FileName)

                If Not selectedImage Is Nothing Then
                    newNode = Me.CreateNode(selectedImage, rectBounding)
                End If
            End If
            Return newNode
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        Finally
            open.Dispose()
        End Try
    End Function 'CreateNode

    ''' <summary>
    ''' Gives Nothing for a path that no longer exists; a file that is not a valid image makes
    ''' Image.FromFile throw, which is reported and also gives Nothing.
    ''' </summary>
    Private Function LoadImageFromFile(ByVal strImagePath As String) As Image

        Try
            Dim loadedImage As Image = Nothing

            If System.IO.File.Exists(strImagePath) Then
                loadedImage = Image.FromFile(strImagePath)
            End If

            Return loadedImage
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return Nothing
        Finally

        End Try
    End Function 'LoadImageFromFile

End Class 'WELDAVIKBitmapTool
