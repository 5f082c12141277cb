' Builds the application's folder paths and a fixed list of zoom steps, and holds the shared
' error-reporting state used when something fails. The constructor must run before
' `GetZoomValuesCollection` can report an error, because it fills the shared `objComOper` and
' `messageDDSErrContext` fields that the function's `Catch` block uses. Any exception in either
' member is passed to `objComOper.SendErrorToAm5` with its HRESULT, a "Fatal Error:" message and a
' context string.
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

#Region "public constants"

    Public Class DDSPublicConstants
        Private stam As Object
        ''' <summary>
        ''' These fields are `Shared`, so every instance overwrites the same values and the last
        ''' constructor to run decides the error prefix and the `DDSComOper` used for reporting.
        ''' </summary>
        Public Shared ddsErrContext, messageDDSErrContext As String
        Public Shared objComOper As DDSComOper
        ''' <summary>
        ''' These path fields are per instance and stay `Nothing` if the constructor fails before
        ''' they are assigned.
        ''' </summary>
        Public MapFolderPath, AppPath, PaletteFolderPath As String
        Public Sub New(ByVal inObjComOper As DDSComOper)
            Try
                messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
                objComOper = inObjComOper
                Dim objIni As New DotNetTools.Ini
                AppPath = objIni.DbsFolder

                ' Both paths keep a trailing backslash, so callers can append a file name
                ' directly.
                PaletteFolderPath = AppPath & "\Media\Palettes\"
                MapFolderPath = AppPath & "\Media\Maps\"

                ' Only the palettes folder is created when missing; the maps path is computed but
                ' not checked or created here.
                If Not My.Computer.FileSystem.DirectoryExists(AppPath & "\Media\Palettes") Then
                    My.Computer.FileSystem.CreateDirectory(AppPath & "\Media\Palettes")
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                ' The `Nothing` check is needed because an exception can occur before `objComOper`
                ' is assigned on the next line.
                If Not objComOper Is Nothing Then
                    objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Returns an `ArrayList` of 25 boxed `Integer`s in ascending order: 25 to 200 in steps of
        ''' 25, 250 to 500 in steps of 50, 600 to 1500 in steps of 100, then 2000.
        ''' </summary>
        Public Shared Function GetZoomValuesCollection() As ArrayList
            Try
                Dim l_oArrayList As New System.Collections.ArrayList
                l_oArrayList.Add(25)
                l_oArrayList.Add(50)
                l_oArrayList.Add(75)
                l_oArrayList.Add(100)
                l_oArrayList.Add(125)
                l_oArrayList.Add(150)
                l_oArrayList.Add(175)
                l_oArrayList.Add(200)
                l_oArrayList.Add(250)
                l_oArrayList.Add(300)
                l_oArrayList.Add(350)
                l_oArrayList.Add(400)
                l_oArrayList.Add(450)
                l_oArrayList.Add(500)
                l_oArrayList.Add(600)
                l_oArrayList.Add(700)
                l_oArrayList.Add(800)
                l_oArrayList.Add(900)
                l_oArrayList.Add(1000)
                l_oArrayList.Add(1100)
                l_oArrayList.Add(1200)
                l_oArrayList.Add(1300)
                l_oArrayList.Add(1400)
                l_oArrayList.Add(1500)
                l_oArrayList.Add(2000)

                Return l_oArrayList

            Catch ex As Exception
                ' Unlike the constructor, this does not check `objComOper` for `Nothing`; it
                ' relies on an instance having been constructed first.
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(CType(System.Runtime.InteropServices.Marshal.GetHRForException(ex), String), "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Function


    End Class
#End Region

End Namespace
