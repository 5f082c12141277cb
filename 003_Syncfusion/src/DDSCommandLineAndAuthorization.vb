''' <summary>
''' Interprets the comma-separated launch arguments into language, user and access level, and checks
''' access rights against the database. ParseCommandLine returns its results through ByRef
''' parameters. It starts from read-only access and falls back to it on any parse failure.
''' IsUserAuthorizedForMapSymbols and IsExistReadWriteScreenModeInAuthLevel query DDSDB. Errors go
''' to the DDSComOper taken from frmMain when the instance is created.
''' </summary>
Public Class DDSCommandLineAndAuthorization

    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper

    Public Enum UserAuthorizationTypes
        NotAuthorized
        ReadWriteAuthorization
        ReadOnlyAuthorization
    End Enum

    ''' <summary>
    ''' Returns True only when every SOC attached to the map appears in the user's list, checked by
    ''' a nested linear search. A map list of Nothing or an empty list gives True. For example, map
    ''' SOCs 3 and 7 against user SOCs 5, 3 and 9 return False at 7. An exception ends the function
    ''' without a Return, giving False.
    ''' </summary>
    Public Function IsUserAuthorizedForMapSymbols(ByVal UserSOCsArrList As ArrayList, ByVal MapID As Long) As Boolean

        Dim bIsFoundSOC As Boolean
        Try
            Dim objDDSDB As New DDSDB
            Dim MapSymbolsArrList As ArrayList = objDDSDB.GetSymbolMapsSOCsArrList(MapID)
            If MapSymbolsArrList Is Nothing Then
                Return True
            End If

            For Each MapSymbolSoc As Long In MapSymbolsArrList
                bIsFoundSOC = False
                For Each UserSoc As Long In UserSOCsArrList
                    If MapSymbolSoc = UserSoc Then
                        bIsFoundSOC = True
                        Exit For
                    End If
                Next
                If bIsFoundSOC = False Then
                    Return False
                End If
            Next
            Return True


        Catch objException As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Function

    Public Function ParseCommandLine(ByVal CommandLineText As String, ByRef UserAuthorization As UserAuthorizationTypes, ByRef AppLang As String, ByRef AppUserID As Long, ByRef AppUserName As String) As Boolean

        Dim DBApplication As String
        Dim DBLanguage As String
        Dim DBUserSOC As String
        Dim DBUserID As String

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name

            ' Set before any parsing, so every early return leaves the caller with read-only
            ' access.
            UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
            If CommandLineText = "" Then
                objComOper.SendErrorToAm5("0", "No arguments accepted!", ddsErrContext)
                Return False
            End If

            Dim strTemp As String = CommandLineText
            ' Expects four fields: application, language, user SOC and user ID. For 1,EN,42,admin
            ' the commas fall at 1, 4 and 7, giving application 1, language EN, SOC 42 and user
            ' admin. A missing comma makes IndexOf return -1, so Substring throws and the catch
            ' returns False.
            Dim FirstComma As Integer = strTemp.IndexOf(",")
            DBApplication = strTemp.Substring(0, FirstComma).Trim
            Dim SecondComma As Integer = strTemp.IndexOf(",", FirstComma + 1)
            DBLanguage = strTemp.Substring(FirstComma + 1, SecondComma - FirstComma - 1).Trim
            Dim ThirdComma As Integer = strTemp.IndexOf(",", SecondComma + 1)
            DBUserSOC = strTemp.Substring(SecondComma + 1, ThirdComma - SecondComma - 1).Trim
            DBUserID = strTemp.Substring(ThirdComma + 1).Trim
            strTemp = Nothing

            ' Longer values use only their first character as the application code; for example, a
            ' 13-character value starting with 2 means read-only. A non-numeric code makes CByte
            ' throw.
            If Len(DBApplication) > 12 Then
                Dim bApplication As Byte = CByte(Mid(DBApplication, 1, 1))
                If bApplication = 2 Then
                    UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
                Else
                    UserAuthorization = UserAuthorizationTypes.ReadWriteAuthorization
                End If
            Else
                Dim bApplication As Byte = CByte(DBApplication)
                If bApplication = 2 Then
                    UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
                Else
                    UserAuthorization = UserAuthorizationTypes.ReadWriteAuthorization
                End If

            End If


            AppLang = DBLanguage
            ' The SOC field becomes AppUserID and the user ID field becomes AppUserName.
            AppUserID = CLng(DBUserSOC)
            AppUserName = DBUserID

        Catch objException As Exception
            UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
            Return False
        End Try
        Return True
    End Function

    Public Function IsExistReadWriteScreenModeInAuthLevel(ByVal ScreenID As Long, ByVal SOCMode As DDSMapDiagram.ModeTypes) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Read-only mode answers False without a database query.
            If SOCMode = DDSMapDiagram.ModeTypes.ReadOnlyMode Then
                Return False
            End If
            Dim objDDSDB As New DDSDB
            Return objDDSDB.IsExistReadWriteScreenModeInAuthLevel(ScreenID)

        Catch objException As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(objException).ToString, "Fatal Error:" & objException.Message, ddsErrContext)
        End Try
    End Function


End Class
