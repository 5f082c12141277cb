' Loads application settings once per instance: the constructor runs ReadOptions, which resets
' most options to defaults, finds the settings file in the application folder, parses its
' key=value lines into the public fields and then derives folders, database connection strings and
' the spread server name from them. Callers read the public fields directly after construction.
' Any failure stops processing silently, leaving fields at whatever defaults or values were
' already set.
Option Explicit On
Option Strict On
Imports System.IO
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb.OleDbCommand
Imports System.Data.OleDb.OleDbDataAdapter
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Public Class Ini
    Public AlarmZones As Short
    Public Com_Dp4Zones As Short
    Public ConfirmNotOnAlarm As Short

    Public appName As String
    Public localFolder As String
    Public DbsFolder As String
    Public reportFolder As String
    ''' <summary>
    ''' 1 selects Jet database files in DbsFolder, and 2 uses SQL_Connect for both main and journal
    ''' connections; any other value leaves both connection strings empty.
    ''' </summary>
    Public DBType As Short
    Public SQL_Connect As String
    Public SQL_Connect_Backup As String
    Public AutoFailover As Boolean
    Public SQLServerDateFormatNet As String

    Public isWS As Boolean
    Public myServerName As String
    Public ServerRedundancyName As String
    Public NoIO As Boolean
    Public MultiPolling As Boolean
    Public MultiSite As Boolean
    ''' <summary>
    ''' These three spread settings are not reset by ReadOptions, so they stay Nothing when the file
    ''' omits them.
    ''' </summary>
    Public SpreadDeamon As String
    Public SpreadTestEvery As String
    Public SpreadTestTimeout As String

    Public Language As String
    Public FontName As String
    Public CharSet As Short

    Public ConnectionString As String
    Public JournalConnectionString As String
    Public ParamConnectionString As String

    Public SpreadServerName As String

    Private Const passwordString As String = "YOUR_DB_PASSWORD"
    Private Const OP1 As String = "op1"

    Private Sub ReadOptions()
        AlarmZones = 0
        Com_Dp4Zones = 0
        ConfirmNotOnAlarm = 0

        Dim IniStream As StreamReader = Nothing
        DbsFolder = ""
        reportFolder = ""
        DBType = 1
        appName = ""
        localFolder = ""
        SQL_Connect = ""
        SQL_Connect_Backup = ""
        AutoFailover = False
        ' Custom .NET format with escaped '-' and ':' so they are emitted literally regardless of
        ' culture: year-month-day, then 24-hour time.
        SQLServerDateFormatNet = "yyyy\-MM\-dd HH\:mm\:ss"
        isWS = False
        myServerName = ""
        ServerRedundancyName = ""
        NoIO = False
        MultiPolling = False
        MultiSite = False

        Language = "EN"
        FontName = "Tahoma"
        CharSet = 0

        ConnectionString = ""
        JournalConnectionString = ""
        ParamConnectionString = ""
        SpreadServerName = ""

        Dim File As New DotNetTools.File
        Try
            ' One computer, identified by its name, uses a fixed folder instead of the
            ' executable's directory.
            If My.Computer.Name = "DRAVILIN" Then
                localFolder = "D:\PROJECTS\AMADEUS5"
            Else
                localFolder = File.GetAppPath
            End If

            Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(localFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.nam")
            Dim iniFileName As String
            ' Exactly one *.nam file must exist; with none or several the method leaves early and
            ' every connection string stays empty. Its name minus the four-character extension
            ' becomes appName, e.g. "Site.nam" gives appName "Site" and settings file "Site.ini".
            If files.Count = 1 Then
                Dim fi As New System.IO.FileInfo(files(0))
                Dim filename As String = fi.Name
                appName = filename.Substring(0, filename.Length - 4)
                iniFileName = String.Concat(appName, ".ini")
            Else
                Exit Sub
            End If


            IniStream = New StreamReader(localFolder + "\" + iniFileName)
            Dim line As String

            line = IniStream.ReadLine
            Do While (Not line Is Nothing)
                line = Trim(line)
                ' Trimmed lines starting with ';' are comments, and lines without '=' are skipped.
                ' The key is the trimmed, lower-cased text before the first '=', and the value is
                ' everything after it, so connection strings may themselves contain '='. A
                ' repeated key overwrites the earlier value, and unknown keys are ignored.
                If Not (Mid(line, 1, 1) = ";") Then
                    Dim i As Integer

                    i = InStr(line, "=")
                    If i > 0 Then
                        Dim fld As String
                        fld = LCase(Trim(Left(line, i - 1)))
                        Select Case fld
                            Case "daily program 4 zones"
                                ' Val reads only the leading number, so "4 zones" gives 4 and an
                                ' empty value gives 0; a value above 32767 makes CShort throw,
                                ' which ends parsing through the Catch.
                                Com_Dp4Zones = CShort(Val(Mid(line, i + 1)))
                            Case "alarmzones"
                                AlarmZones = CShort(Val(Mid(line, i + 1)))
                            Case "confirmonlynotonalarm"
                                ConfirmNotOnAlarm = CShort(Val(Mid(line, i + 1)))
                            Case "dbsfolder"
                                DbsFolder = Trim(Mid(line, i + 1))
                            Case "reportfolder"
                                reportFolder = Trim(Mid(line, i + 1))
                            Case "dbtype"
                                DBType = CShort(Val(Mid(line, i + 1)))
                            Case "sql_connect"
                                SQL_Connect = Trim(Mid(line, i + 1))
                            Case "sql_connect_backup"
                                SQL_Connect_Backup = Trim(Mid(line, i + 1))
                            Case "sqlserverdateformatnet"
                                SQLServerDateFormatNet = Trim(Mid(line, i + 1))
                            Case "autofailover"
                                ' Flags become True only when the value is exactly "1"; "true" or
                                ' "yes" give False.
                                AutoFailover = CBool(IIf((Trim(Mid(line, i + 1)) = "1"), True, False))
                            Case "isws"
                                isWS = CBool(IIf((Trim(Mid(line, i + 1)) = "1"), True, False))
                            Case "myservername"
                                myServerName = Trim(Mid(line, i + 1))
                            Case "serverredundancyname"
                                ServerRedundancyName = Trim(Mid(line, i + 1))
                            Case "noio"
                                NoIO = CBool(IIf(Trim(Mid(line, i + 1)) = "1", True, False))
                            Case "language"
                                Language = Trim(Mid(line, i + 1))
                            Case "fontname"
                                FontName = Trim(Mid(line, i + 1))
                            Case "charset"
                                ' Unlike the other numeric keys this converts the raw text, so a
                                ' non-numeric value throws instead of becoming 0.
                                CharSet = CShort(Trim(Mid(line, i + 1)))
                            Case "multipolling"
                                MultiPolling = CBool(IIf(Trim(Mid(line, i + 1)) = "1", True, False))
                            Case "multisite"
                                MultiSite = CBool(IIf(Trim(Mid(line, i + 1)) = "1", True, False))
                            Case "spreaddeamon"
                                SpreadDeamon = Trim(Mid(line, i + 1))
                            Case "spreadtestevery"
                                SpreadTestEvery = Trim(Mid(line, i + 1))
                            Case "spreadtesttimeout"
                                SpreadTestTimeout = Trim(Mid(line, i + 1))
                            Case Else
                        End Select

                    End If
                End If
                line = IniStream.ReadLine()
            Loop
            ' Without a dbsfolder entry the databases are expected in localFolder; one trailing
            ' backslash is then removed, e.g. "C:\Data\" becomes "C:\Data", because the paths
            ' below append their own "\".
            If DbsFolder = "" Then
                DbsFolder = localFolder
            End If

            If Microsoft.VisualBasic.Right(DbsFolder, 1) = "\" Then
                DbsFolder = Mid(DbsFolder, 1, Len(DbsFolder) - 1)
            End If

            ' On that named computer the Reports and Param.mdb paths below are rooted in the
            ' database folder instead.
            If My.Computer.Name = "DRAVILIN" Then
                If DbsFolder <> "" Then
                    localFolder = DbsFolder
                End If
            End If
            If reportFolder = "" Then
                reportFolder = localFolder + "\Reports"
            End If
            ' The main Jet database is named after appName, e.g. appName "Site" opens
            ' DbsFolder\Site.mdb with the embedded password; the journal file is opened without
            ' one.
            If DBType = 1 Then
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=ReadWrite;Persist Security Info=False;Jet OLEDB:Database Password=" + passwordString + " ;Data Source=" + DbsFolder + "\" + appName + ".mdb"
                JournalConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=ReadWrite;Persist Security Info=False;Data Source=" + DbsFolder + "\Journal.mdb"
            ElseIf DBType = 2 Then
                ConnectionString = SQL_Connect
                JournalConnectionString = SQL_Connect
            End If
            ' Param.mdb always comes from localFolder through Jet, whatever DBType says.
            ParamConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Mode=ReadWrite;Persist Security Info=False;Data Source=" + localFolder + "\Param.mdb"

            ' In multi-polling or multi-site mode a workstation names its configured server and
            ' any other machine names itself; otherwise the fixed OP1 name is used.
            If MultiPolling Or MultiSite Then
                If isWS Then
                    SpreadServerName = myServerName
                Else
                    SpreadServerName = My.Computer.Name
                End If
            Else
                SpreadServerName = OP1
            End If

        Catch ex As Exception
            ' The message carries no exception details and nothing is rethrown, so callers cannot
            ' tell a failed read from a successful one.
            Dim Dbgstr As String
            Dbgstr = "Ini:ReadOptions ERROR  ***************************************" + vbCrLf + vbCrLf
            OutputDebugString(Dbgstr)
        Finally
            ' IniStream is still Nothing after the early exit or a failure before the file was
            ' opened.
            If IniStream IsNot Nothing Then
                IniStream.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each new instance re-reads the settings file; nothing is cached between instances.
    ''' </summary>
    Public Sub New()
        ReadOptions()
    End Sub
    Public Declare Ansi Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpBuffer As String)
End Class
