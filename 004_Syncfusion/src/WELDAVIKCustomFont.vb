' Applies one font, built from the Ini settings, to WinForms control trees and to Syncfusion
' menus, context menus and bar managers. Every setter assigns the same customFont instance, so the
' constructor must succeed first; if font creation throws, the field stays Nothing and the setters
' assign Nothing. Each method walks only the levels its code names. Each catches its own
' exceptions and reports them through the WELDAVIKComOper passed to the constructor.
Imports DotNetTools

Public Class WELDAVIKCustomFont

    Private objIni As DotNetTools.Ini
    Private customFont As Font
    Private weldavikErrContext As String
    Dim messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper

#Region " Constructor"

    Sub New(ByVal objComOper As WELDAVIKComOper)

        Try

            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + _
                       "_Version_" + My.Application.Info.Version.ToString() + _
                       "_" & Me.ToString & "_"

            Me.objComOper = objComOper
            objIni = New DotNetTools.Ini

            ' Size 12 is in pixels rather than points, the style is always Regular, and the
            ' character set comes from the Ini file.
            customFont = New Font(objIni.FontName, 12, Drawing.FontStyle.Regular, _
                Drawing.GraphicsUnit.Pixel, objIni.CharSet)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            ' objComOper here is the parameter, which shadows the field of the same name.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try


    End Sub

#End Region

#Region " Methods"

    ''' <summary>
    ''' Depth first: each control gets the font, then its children are visited recursively. Only a
    ''' ListView with no child controls has its items updated, since the item loop sits in the Else
    ''' branch; for example, a ListView hosting an embedded control keeps its item fonts.
    ''' </summary>
    Public Sub SetCustomFontForAllFormControls(ByRef Control1 As Control)

        Try

            Control1.Font = customFont
            If Control1.HasChildren Then
                Dim ctrl As Windows.Forms.Control
                For Each ctrl In Control1.Controls
                    SetCustomFontForAllFormControls(ctrl)
                Next
            Else
                If TypeOf (Control1) Is System.Windows.Forms.ListView Then
                    If CType(Control1, ListView).Items.Count > 0 Then
                        Dim Item As ListViewItem
                        For Each Item In CType(Control1, ListView).Items
                            Item.Font = customFont
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Reaches two levels: the top items and the direct items of any ParentBarItem among them;
    ''' deeper submenus keep their font. Items is cast to ArrayList, so another collection type
    ''' throws and is reported.
    ''' </summary>
    Public Sub SetCustomFontForSyncfusionPopuupMenu(ByRef PopupMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu)
        Try
            PopupMenu.ParentBarItem.CustomTextFont = customFont
            Dim BarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            For Each BarItem In CType(PopupMenu.ParentBarItem.Items, System.Collections.ArrayList)
                If TypeOf (BarItem) Is Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem Then
                    Dim innerBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                    For Each innerBarItem In CType(CType(BarItem, Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem).Items, System.Collections.ArrayList)
                        innerBarItem.CustomTextFont = customFont
                    Next
                End If
                BarItem.CustomTextFont = customFont
            Next


        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    Public Sub SetCustomFontForSyncfusionContextMenu(ByRef ContexMenu As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx)
        Try
            ContexMenu.Font = customFont
            Dim Item As System.Windows.Forms.ToolStripItem
            Dim enabled As Boolean
            ' Only top-level ToolStripMenuItem entries change; separators, other item types and
            ' the items of dropdowns are skipped.
            For Each Item In ContexMenu.Items
                If TypeOf (Item) Is Windows.Forms.ToolStripMenuItem Then
                    ' Enabled is saved, forced True while the font is set, then restored, so the
                    ' item's enabled state is the same afterwards.
                    enabled = Item.Enabled
                    Item.Enabled = True
                    Item.Font = customFont
                    Item.Enabled = enabled
                End If
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    Public Sub SetCustomFontToSyncfusionMainFrameBarManager(ByRef MainBarManager As Syncfusion.Windows.Forms.Tools.XPMenus.MainFrameBarManager)
        Try

            ' One CustomParentMenuItem is created per call, and the same instance is given to the
            ' manager of every bar.
            Dim obj As New Syncfusion.Windows.Forms.Tools.XPMenus.CustomParentMenuItem
            MainBarManager.MainFrameBarManager.Font = customFont
            Dim bar As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
            For Each bar In CType(MainBarManager.Bars, System.Collections.ArrayList)
                bar.Manager.CustomizingItem = obj
            Next

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub
    Public Sub SetCustomFontToSyncfusionChildFrameBarManager(ByRef ChildBarManager As Syncfusion.Windows.Forms.Tools.XPMenus.ChildFrameBarManager)
        Try

            Dim obj As New Syncfusion.Windows.Forms.Tools.XPMenus.CustomParentMenuItem
            ' The font goes on the MainFrameBarManager reached through the child manager, not on
            ' the child manager itself.
            ChildBarManager.MainFrameBarManager.Font = customFont
            Dim bar As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
            For Each bar In CType(ChildBarManager.Bars, System.Collections.ArrayList)
                bar.Manager.CustomizingItem = obj
            Next

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally

        End Try
    End Sub
#End Region

End Class
