' Declares part of the main form's fields: a layer list view, two split containers, a diagram
' model and a grouping grid, all held WithEvents.
Imports System.Drawing.Drawing2D


Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms
Imports System.ComponentModel.Design

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "barItems definitions"
    Private WithEvents lstvLayers As System.Windows.Forms.ListView
    Private WithEvents splitContainerAdv2 As SplitContainerAdv
    Private WithEvents splitContainerAdv1 As SplitContainerAdv
    ''' <summary>
    ''' WithEvents lets methods in any part of this partial class handle the model's events with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents document As Model
    Private WithEvents gridAlarms As GridGroupingControl
#End Region

End Class
