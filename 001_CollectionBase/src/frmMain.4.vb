Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Diagnostics.Process
Imports Syncfusion.Grouping
Imports System.Threading


Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.GridGrouping
Imports Syncfusion.Windows.Forms.GridConverter
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Gauge
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Print
Imports Syncfusion.Windows.Forms.Grid.ChartGrid
Imports Syncfusion.Windows.Forms.Chart
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.NavigationProvider

Partial Public Class frmMain

    Inherits Form

#Region "Private members"
    ''' <summary>
    ''' This is a field, not a Const, so the key text can be reassigned at run time.
    ''' </summary>
    Private ACTIVE_ALARM_VALUE As String = "ActiveAlarmValue"
#End Region

#Region "SubMain"

    ''' <summary>
    ''' The constructor runs InitializeComponent first, which in the WinForms designer pattern
    ''' creates the form's controls, and only then styles gridAlarms, so the grid settings act on a
    ''' control that already exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            ' The flag is set to True just before the grid styling steps and is left unchanged
            ' afterwards.
            shouldSuspendPainting = True
            ' Cell borders are turned off in the table model, so the silver grid lines set next
            ' are what separate the cells.
            gridAlarms.TableModel.Options.DefaultGridBorderStyle = GridBorderStyle.None
            gridAlarms.TableModel.Properties.GridLineColor = Color.Silver
            ' This keeps the group drop area visible, so users can drag column headers there to
            ' regroup alarms while the grid runs.
            gridAlarms.ShowGroupDropArea = True
            ' The Office2007Blue visual style sets the look of headers and rows, and the explicit
            ' border, caption and font settings below are applied on top of it.
            gridAlarms.TableOptions.GridVisualStyles = GridVisualStyles.Office2007Blue
            gridAlarms.TableOptions.GridLineBorder = New GridBorder(GridBorderStyle.None, Color.FromArgb(208, 215, 229), GridBorderWeight.Medium)
            ' This top-level setting hides the add-new-record row shown ahead of the details, so
            ' the grid only lists existing alarm records.
            gridAlarms.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
            ' With the caption hidden, the top-level group starts directly with its column headers
            ' and records.
            gridAlarms.TopLevelGroupOptions.ShowCaption = False
            ' Font and colour are set on the TableStyle, the base style of the table, so cells
            ' that set no font or colour of their own show Verdana text in MidnightBlue.
            gridAlarms.TableModel.TableStyle.Font.Facename = "Verdana"
            gridAlarms.TableModel.TableStyle.TextColor = Color.MidnightBlue

            Dim ua As Color

        Catch ex As Exception
            ' Any exception, including one from InitializeComponent, ends up here and shows this
            ' fixed message. It is then passed on to the caller with its details, so no partly
            ' built form is returned.
            MsgBox("Sub Main Failed!")
            Throw

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The overview panel holds an OverviewControl. Declaring these controls WithEvents lets this
    ''' class handle their events through Handles clauses.
    ''' </summary>
    Private WithEvents gpnlOverview As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents overviewControl1 As Syncfusion.Windows.Forms.Diagram.Controls.OverviewControl

    ''' <summary>
    ''' This group and the three groups that follow each repeat the same set of controls: a gradient
    ''' panel, two labels, a text box, a combo box and a button.
    ''' </summary>
    Private WithEvents gradientPanel2 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents textBoxExt1 As Syncfusion.Windows.Forms.Tools.TextBoxExt
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents comboBoxAdv2 As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Private WithEvents searchButtonAdv As Syncfusion.Windows.Forms.ButtonAdv

    Private WithEvents GradientPanel3 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents TextBoxExt3 As Syncfusion.Windows.Forms.Tools.TextBoxExt
    Private WithEvents Label6 As System.Windows.Forms.Label
    Private WithEvents ComboBoxAdv1 As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Private WithEvents ButtonAdv2 As Syncfusion.Windows.Forms.ButtonAdv
    Private WithEvents GradientPanel4 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents Label7 As System.Windows.Forms.Label
    Private WithEvents TextBoxExt4 As Syncfusion.Windows.Forms.Tools.TextBoxExt
    Private WithEvents Label8 As System.Windows.Forms.Label
    Private WithEvents ComboBoxAdv3 As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Private WithEvents ButtonAdv3 As Syncfusion.Windows.Forms.ButtonAdv

    Private WithEvents GradientPanel5 As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents TextBoxExt5 As Syncfusion.Windows.Forms.Tools.TextBoxExt
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents ComboBoxAdv4 As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Private WithEvents ButtonAdv4 As Syncfusion.Windows.Forms.ButtonAdv

    ''' <summary>
    ''' The task bar box is a collapsible XP-style container that the search controls below can be
    ''' placed in.
    ''' </summary>
    Private WithEvents taskBarBoxSearch As Syncfusion.Windows.Forms.Tools.XPTaskBarBox

    ''' <summary>
    ''' The search panel takes a name and a type, and btnSearch starts the search.
    ''' </summary>
    Private WithEvents GradientPanelSearch As Syncfusion.Windows.Forms.Tools.GradientPanel
    Private WithEvents lblSearchName As System.Windows.Forms.Label
    Private WithEvents lblSearchType As System.Windows.Forms.Label
    Private WithEvents btnSearch As Syncfusion.Windows.Forms.ButtonAdv
    Private WithEvents cboSearchType As Syncfusion.Windows.Forms.Tools.ComboBoxAdv

    ''' <summary>
    ''' The name field is a ComboBoxAutoComplete, not a plain ComboBoxAdv like cboSearchType, so
    ''' typing in it offers completions.
    ''' </summary>
    Private WithEvents cboSearchName As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete

    ''' <summary>
    ''' The diagram control is kept as a field next to the OverviewControl declared above.
    ''' </summary>
    Private WithEvents diagram1 As Syncfusion.Windows.Forms.Diagram.Controls.Diagram

End Class
