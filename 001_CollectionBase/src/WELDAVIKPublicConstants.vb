''' <summary>
''' Builds an error-context prefix from the assembly name, version and type name, and keeps it with
''' the given WELDAVIKComOper in shared fields that any later constructor (such as
''' WELDAVIKSearchSymbol's) overwrites. It then takes DbsFolder from a DotNetTools.Ini as AppPath,
''' derives the palette and map folder paths from it, and creates the palette folder if it is
''' missing. GetZoomValuesCollection returns a fixed ascending list of 25 boxed Integer zoom values,
''' 25 through 2000. Failures are reported through SendErrorToAm5 with the HRESULT, the message and
''' the prefix plus the method name.
''' </summary>
Public Class WELDAVIKPublicConstants
    Private stam As Object
    Public Shared weldavikErrContext As String
    Public Shared messageWELDAVIKErrContext As String

    Public Shared objComOper As WELDAVIKComOper

    Public MapFolderPath As String
    Public AppPath As String
    Public PaletteFolderPath As String
    Public Sub New(ByVal inObjComOper As WELDAVIKComOper)
        Try
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            objComOper = inObjComOper

            'set constant map folder path
            Dim objIni As New DotNetTools.Ini
            ' Every path below is built from this folder, so a relative or empty DbsFolder yields
            ' relative paths such as "\Media\Maps\".
            AppPath = objIni.DbsFolder
            ' Both folder paths end with a backslash, so callers can append a file name directly.
            PaletteFolderPath = AppPath & "\Media\Palettes\"
            MapFolderPath = AppPath & "\Media\Maps\"
            ' Only the palettes folder is created here; MapFolderPath is assigned without any
            ' directory check.
            If My.Computer.FileSystem.DirectoryExists(AppPath & "\Media\Palettes") = False Then
                My.Computer.FileSystem.CreateDirectory(AppPath & "\Media\Palettes")
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' A failure can come before objComOper is assigned, so the report is skipped when no
            ' reporter is available yet.
            If objComOper IsNot Nothing Then

                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Steps are 25 up to 200, 50 up to 500, 100 up to 1500, then a single jump to 2000.
    ''' </summary>
    Public Shared Function GetZoomValuesCollection() As ArrayList
        Try
            'This function fill the possible zoom values in collection and "return" them as arraylist 
            Dim objArrayList As ArrayList = New ArrayList
            objArrayList.Add(25)
            objArrayList.Add(50)
            objArrayList.Add(75)
            objArrayList.Add(100)
            objArrayList.Add(125)
            objArrayList.Add(150)
            objArrayList.Add(175)
            objArrayList.Add(200)
            objArrayList.Add(250)
            objArrayList.Add(300)
            objArrayList.Add(350)
            objArrayList.Add(400)
            objArrayList.Add(450)
            objArrayList.Add(500)
            objArrayList.Add(600)
            objArrayList.Add(700)
            objArrayList.Add(800)
            objArrayList.Add(900)
            objArrayList.Add(1000)
            objArrayList.Add(1100)
            objArrayList.Add(1200)
            objArrayList.Add(1300)
            objArrayList.Add(1400)
            objArrayList.Add(1500)
            objArrayList.Add(2000)

            Return objArrayList

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            ' Callers get Nothing instead of a list when the error path runs.
            Return Nothing

        End Try
    End Function
End Class
