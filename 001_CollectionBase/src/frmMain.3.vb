Imports ChartPanel
Imports DotNetTools
Imports System.Security.Cryptography
Imports System.Media
Imports Syncfusion.Grid
Imports Syncfusion.Diagram
Imports Syncfusion.Diagram.Layout
Imports Syncfusion.Diagram.Design
Imports Syncfusion.Windows.Forms.Diagram.Controls

''' <summary>
''' Fenetre principale de l'application.
''' </summary>
''' <remarks></remarks>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Propriétés"

    'Menu contextuel du contrôleur
    ''' <summary>
    ''' Unlike the other fields, this one is Private, so only code inside this class, across all its
    ''' partial files, can reach it.
    ''' </summary>
    Private WithEvents ilAm5 As System.Windows.Forms.ImageList

    'Menu contextuel de l'onglet des portes

    'Menu contextuel de l'onglet des caméras

    'Menu contextuel de l'onglet des réseaux

    'Menu contextuel du GridPanel

    'Menu contextuel de la carte

    'Menu contextuel de l'onglet des inputs group

#End Region

End Class
