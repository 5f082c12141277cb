' Builds one font from INI settings and applies it to standard WinForms controls and to Syncfusion
' popup menus, context menus and bar managers. Every Set method assigns the font created in the
' constructor, so the constructor has to run first. Errors go to SendErrorToAm5 on the
' WELDAVIKComOper passed in, with a context of assembly name, version and object text plus the
' failing method's name. Each method wraps its work in a Try, so a failure ends only that method's
' remaining work.
Imports System.Drawing
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms
Imports System.Runtime.InteropServices

Public Class WELDAVIKCustomFont
    Private objIni As DotNetTools.Ini
    Private customFont As System.Drawing.Font
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper

    Sub New(ByVal objComOper As WELDAVIKComOper)
        Try
            ' The prefix is built before anything that can fail, so the Catch below can use it.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            Me.objComOper = objComOper
            objIni = New DotNetTools.Ini
            'The 12 below is not a magic number could be replaced by (objIni.FontSize - 4). However the font was adjusted to be fit everywhere
            customFont = New Drawing.Font(objIni.FontName, 12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CByte(objIni.CharSet))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Depth-first: the control takes the font, then each child goes through its own call, whose
    ''' own Try means an error in one child's subtree is reported while its siblings are still
    ''' visited.
    ''' </summary>
    Public Sub SetCustomFontForAllFormControls(ByRef Control1 As Windows.Forms.Control)
        Try
            Control1.Font = customFont
            If Control1.HasChildren Then
                For Each ctrl As Control In Control1.Controls
                    SetCustomFontForAllFormControls(ctrl)
                Next
            Else
                ' Item fonts are set only on leaf controls, because a ListView item keeps its own
                ' font; a ListView that reports children is recursed into instead, and its items
                ' are not changed.
                If TypeOf (Control1) Is ListView Then
                    If DirectCast(Control1, ListView).Items.Count > 0 Then
                        For Each lstv As ListViewItem In DirectCast(Control1, ListView).Items
                            lstv.Font = customFont
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Covers the popup's own bar item, each of its items, and the items one level below any nested
    ''' ParentBarItem; deeper levels are not visited.
    ''' </summary>
    Public Sub SetCustomFontForSyncfusionPopuupMenu(ByRef PopupMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu)
        Try
            PopupMenu.ParentBarItem.CustomTextFont = customFont
            For Each menuItem As BarItem In DirectCast(PopupMenu.ParentBarItem, Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem).Items
                If TypeOf (menuItem) Is ParentBarItem Then
                    For Each ChildBarItem As BarItem In DirectCast(menuItem, ParentBarItem).Items
                        ChildBarItem.CustomTextFont = customFont
                    Next
                End If
                menuItem.CustomTextFont = customFont
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    'Forma may if toolStroptItems wasn't enabled and ther is code like Ctirem.Enabled = False before showing the context menu
    'as is made for instance in frmSnapShot the popup menu is enabled in code and the toolstripitems are disabled 
    'Doing  For Each x As ToolStripItem In ContextMenu.Items in that case will not change the font of disabled toolstripitems
    'so we need to first set the ToolStripItems to enabled =true then setting the font and then return the old state

    Public Sub SetCustomFontForSyncfusionContextMenu(ByRef ContexMenu As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx)
        Dim wasEnabled As Boolean
        Try
            ContexMenu.Font = customFont
            For Each t As ToolStripItem In ContexMenu.Items
                ' Only ToolStripMenuItem entries are changed: separators and other item kinds keep
                ' their font, and DropDownItems under a menu item are not visited.
                If TypeOf (t) Is ToolStripMenuItem Then
                    wasEnabled = t.Enabled
                    t.Enabled = True
                    t.Font = customFont
                    t.Enabled = wasEnabled
                End If
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub SetCustomFontToSyncfusionMainFrameBarManager(ByRef MainBarManager As MainFrameBarManager)
        Try
            ' One CustomParentMenuItem is created per call, and that same object is set as
            ' CustomizingItem on the manager of every bar.
            Dim xbm As New CustomParentMenuItem
            MainBarManager.MainFrameBarManager.Font = customFont
            For Each menuBar As Bar In MainBarManager.Bars
                menuBar.Manager.CustomizingItem = xbm
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Sub SetCustomFontToSyncfusionChildFrameBarManager(ByRef ChildBarManager As ChildFrameBarManager)
        Try
            Dim xbm As New CustomParentMenuItem
            ' The font goes to the manager returned by ChildBarManager.MainFrameBarManager, not to
            ' ChildBarManager itself, while the customizing item goes to the manager of each of
            ' ChildBarManager's own bars.
            ChildBarManager.MainFrameBarManager.Font = customFont
            For Each menuBar As Bar In ChildBarManager.Bars
                menuBar.Manager.CustomizingItem = xbm
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
