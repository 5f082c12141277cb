Imports DialogResult = System.Windows.Forms.DialogResult
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Grid
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices

Public Class DDSCommandLineAndAuthorization

    ''' <summary>
    ''' The values run 0, 1, 2 in declaration order.
    ''' </summary>
    Public Enum UserAuthorizationTypes
        NotAuthorized = 0
        ReadWriteAuthorization
        ReadOnlyAuthorization
    End Enum

    Private ddsErrContext As String
    Private messageDDSErrContext As String
    Private objComOper As DDSComOper

    ''' <summary>
    ''' Reads "auth,lang,userid,username" into the ByRef outputs, for example
    ''' "1111,el,123,UserName", and returns True only when every step succeeds.
    ''' </summary>
    Public Function ParseCommandLine(ByVal CommandLineText As String, _
                              ByRef UserAuthorization As UserAuthorizationTypes, _
                              ByRef AppLang As String, _
                              ByRef AppUserID As Long, _
                              ByRef AppUserName As String, _
                              ByRef ConfirmAuthorised As Byte, _
                              ByRef ConfirmAllAuthorised As Byte, _
                              ByRef InputActionAuth As Byte, _
                              ByRef OutputActionAuth As Byte, _
                              ByRef scrReader As Byte, _
                              ByRef scrInput As Byte, _
                              ByRef scrOutput As Byte, _
                              ByRef scrMap As Byte, _
                              ByRef scrNetwork As Byte, _
                              ByRef scrController As Byte, _
                              ByRef scrInputGroup As Byte, _
                              ByRef scrCamera As Byte _
                              ) As Boolean

        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            ' Read-only is set before any parsing, so input that fails or is too short leaves the
            ' user read-only.
            UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization

            'Defines the application behavior when the Application 
            'is called with an Argument e.g: SmartToolAuth,Lang,AFSUserID,AFSAUserName
            'f.e: 1111,el,123,UserName
            '
            'If no argument - quit the application
            '
            If CommandLineText = "" Then
                If Not objComOper Is Nothing Then objComOper.SendErrorToAm5("0", "No arguments accepted!", ddsErrContext)
                Return False
            End If

            'So we have the argument list. Parse the list now
            Dim sFirstArg As String = ""
            Dim sSecondArg As String = ""
            Dim sThirdArg As String = ""
            Dim sFourthArg As String = ""
            Dim iFirstCommaPos As Integer
            Dim iSecondCommaPos As Integer
            Dim iThirdCommaPos As Integer

            Dim sCmndLTextWrk As String = CommandLineText
            ' If a comma is missing, IndexOf gives -1 and the next Substring throws, which the
            ' Catch turns into False.
            iFirstCommaPos = sCmndLTextWrk.IndexOf(",")
            sFirstArg = sCmndLTextWrk.Substring(0, iFirstCommaPos).Trim
            iSecondCommaPos = sCmndLTextWrk.IndexOf(",", iFirstCommaPos + 1)
            ' The length is the distance between the two commas less one, so only the text between
            ' them is taken.
            sSecondArg = sCmndLTextWrk.Substring(iFirstCommaPos + 1, iSecondCommaPos - iFirstCommaPos - 1).Trim 'This is the Language
            iThirdCommaPos = sCmndLTextWrk.IndexOf(",", iSecondCommaPos + 1)
            sThirdArg = sCmndLTextWrk.Substring(iSecondCommaPos + 1, iThirdCommaPos - iSecondCommaPos - 1).Trim 'This is the AFSUserID
            ' The rest of the line goes to the last field, so a user name that contains commas
            ' stays whole.
            sFourthArg = sCmndLTextWrk.Substring(iThirdCommaPos + 1).Trim 'This is the AFSAUserName


            sCmndLTextWrk = Nothing
            'Analyse the first argument and get the authorization
            ' If 2 then RO, otherwise RW
            '
            If Len(sFirstArg) > 12 Then
                ' This runs only when the first argument has at least 13 characters, so "1111"
                ' skips it and keeps read-only with all flags unchanged; a first digit of 2 means
                ' read-only, any other digit means read-write, and a non-digit throws.
                Select Case CType(Mid(sFirstArg, 1, 1), Byte)

                    Case 2
                        UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
                    Case Else
                        UserAuthorization = UserAuthorizationTypes.ReadWriteAuthorization

                        ' Each flag is one character, for the confirmation rights, the input and
                        ' output actions, then the eight screens from character 6 to 13; for
                        ' example "1011111111111" gives ConfirmAuthorised 0 and every other flag
                        ' 1.
                        ConfirmAuthorised = CByte(Mid(sFirstArg, 2, 1))
                        ConfirmAllAuthorised = CByte(Mid(sFirstArg, 3, 1))
                        InputActionAuth = CByte(Mid(sFirstArg, 4, 1))
                        OutputActionAuth = CByte(Mid(sFirstArg, 5, 1))

                        scrReader = CByte(Mid(sFirstArg, 6, 1))
                        scrInput = CByte(Mid(sFirstArg, 7, 1))
                        scrOutput = CByte(Mid(sFirstArg, 8, 1))
                        scrMap = CByte(Mid(sFirstArg, 9, 1))
                        scrNetwork = CByte(Mid(sFirstArg, 10, 1))
                        scrController = CByte(Mid(sFirstArg, 11, 1))
                        scrInputGroup = CByte(Mid(sFirstArg, 12, 1))
                        scrCamera = CByte(Mid(sFirstArg, 13, 1))
                End Select

            End If

            AppLang = sSecondArg
            ' A user ID that is not numeric throws here, after AppLang has already been set.
            AppUserID = CLng(sThirdArg)
            AppUserName = sFourthArg


        Catch ex As Exception
            ' On any failure the authorization falls back to read-only. The other outputs may
            ' already have been written.
            UserAuthorization = UserAuthorizationTypes.ReadOnlyAuthorization
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Read-only mode answers False without touching the database; in any other mode the answer
    ''' comes from the database check for this screen.
    ''' </summary>
    Public Function IsExistReadWriteScreenModeInAuthLevel(ByVal ScreenID As Long, ByVal SOCMode As DDSMapDiagram.ModeTypes) As Boolean

        Try

            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name

            If SOCMode = DDSMapDiagram.ModeTypes.ReadOnlyMode Then
                Return False
            End If

            Dim objDDSDB As New DDSDB
            Return objDDSDB.IsExistReadWriteScreenModeInAuthLevel(ScreenID)


        Catch ex As Exception

            ' After an error the function falls through and returns the Boolean default, False.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)

        End Try

    End Function


End Class
