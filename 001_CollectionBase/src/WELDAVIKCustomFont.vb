Imports System.Data.SqlClient
Imports DotNetTools
Imports DotNetTools.Ini
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms


''' <summary>
'''  Custom Font class.
''' </summary>
''' <remarks></remarks>
Public Class WELDAVIKCustomFont

    'Declare Variables
    Dim objIni As DotNetTools.Ini
    Dim customFont As Font
    Dim weldavikErrContext As String
    Dim messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper

    ''' <summary>
    ''' Create an instance of  WELDAVIKCustomFont and Initialize variables. 
    ''' </summary>
    ''' <param name="objComOper"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objComOper As WELDAVIKComOper)
        ' Builds one 8.25-point regular font from the INI font name and character set. Every Set
        ' method below assigns this same instance. If any step throws, customFont stays Nothing.
        Try
            'set messageWELDAVIKErrContext
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString() + "_"
            'Add reference to DDSCOMOper
            Me.objComOper = objComOper
            'Create an instance of INI
            objIni = New DotNetTools.Ini
            'Create an instance of Custom Font
            customFont = New Font(objIni.FontName, 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(objIni.CharSet))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name()
            ' The error is reported only when a communicator was passed in. Otherwise a
            ' constructor failure is silent.
            If Not objComOper Is Nothing Then
                ' The error code is the exception's HRESULT as a decimal string. For example, an
                ' InvalidCastException gives "-2147467262".
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Custom Font Name.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CustomFontName() As String
        Get
            Try
                CustomFontName = objIni.FontName
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
                ' Callers get Nothing when the INI read fails, so they must handle a missing name.
                CustomFontName = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Custom Font Charset.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CustomCharset() As Byte
        Get
            Try
                CustomCharset = CByte(objIni.CharSet)

            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
                ' Leaving here returns the Byte default, so a failed read yields charset 0.
                Exit Property
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Set Custom Font for all Form Controls and Items.
    ''' </summary>
    ''' <param name="Control1"></param>
    ''' <remarks></remarks>
    Public Sub SetCustomFontForAllFormControls(ByRef Control1 As Control)
        Dim lstItm As ListViewItem
        Try
            'Set Custom Font for All Form Controls
            Control1.Font = customFont
            ' Recursion is depth-first, and each call has its own Try. A failure in one child is
            ' reported, and its siblings are still processed.
            If Control1.HasChildren Then
                For Each tempControl As Control In Control1.Controls
                    SetCustomFontForAllFormControls(tempControl)
                Next
            Else
                ' Items carry their own font, so they are set separately. This branch runs only
                ' for a ListView with no child controls. A ListView that has children goes through
                ' the recursive branch, and its items are left unchanged.
                If TypeOf Control1 Is ListView AndAlso DirectCast(Control1, ListView).Items.Count > 0 Then
                    'Set Custom Font for All Items in a ListView
                    For Each lstItm In DirectCast(Control1, ListView).Items
                        lstItm.Font = customFont
                    Next
                End If
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Set Custom Font To Syncfusion Popuup Menu and Sub Popup Menu.
    ''' </summary>
    ''' <param name="PopupMenu"></param>
    ''' <remarks></remarks>
    Public Sub SetCustomFontForSyncfusionPopuupMenu(ByRef PopupMenu As PopupMenu)
        ' Covers only two levels: the direct items and the items of a nested ParentBarItem. Deeper
        ' submenus keep their font.
        Try
            'Set custom font to PopupMenu
            DirectCast(PopupMenu.ParentBarItem, BarItem).CustomTextFont = customFont

            ' The Items collection must be an ArrayList at runtime. Otherwise the cast throws, the
            ' error is reported, and the remaining items are skipped.
            For Each barItemT As BarItem In DirectCast(PopupMenu.ParentBarItem.Items, Collections.ArrayList)
                If TypeOf barItemT Is ParentBarItem Then
                    For Each barItt As BarItem In DirectCast(DirectCast(barItemT, ParentBarItem).Items, Collections.ArrayList)
                        'Set custom font for Sub PopupMenu
                        barItt.CustomTextFont = customFont
                    Next
                End If
                'Set custom font to PopupMenu
                barItemT.CustomTextFont = customFont
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Set Custom Font To Syncfusion Context Menu.
    ''' </summary>
    ''' <param name="ContexMenu"></param>
    ''' <remarks></remarks>
    Public Sub SetCustomFontForSyncfusionContextMenu(ByRef ContexMenu As ContextMenuStripEx)
        Dim bolIsEnabled As Boolean
        Try
            'Set custom font to ContexMenu
            ContexMenu.Font = customFont
            For Each tsi As ToolStripItem In ContexMenu.Items
                ' Only menu items get the font. Separators and other strip items keep what they
                ' inherit from the menu.
                If TypeOf tsi Is ToolStripMenuItem Then
                    ' The enabled state is saved and restored, so the font change leaves it as it
                    ' was.
                    bolIsEnabled = tsi.Enabled
                    tsi.Enabled = True
                    'Set custom font to ContexMenu toolstrip item
                    tsi.Font = customFont
                    tsi.Enabled = bolIsEnabled
                End If

            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Set Custom Font To Syncfusion Main Frame Menu.
    ''' </summary>
    ''' <param name="MainBarManager"></param>
    ''' <remarks></remarks>
    Public Sub SetCustomFontToSyncfusionMainFrameBarManager(ByRef MainBarManager As MainFrameBarManager)
        Dim cmcustomMenu As CustomParentMenuItem
        Dim tempBar As Bar
        Try
            ' One CustomParentMenuItem instance is shared as the CustomizingItem for every bar's
            ' manager.
            cmcustomMenu = New CustomParentMenuItem
            'Set custom font to MainBarManager
            CType(MainBarManager, BarManager).MainFrameBarManager.Font = customFont
            For Each tempBar In MainBarManager.Bars
                'Set CustomizingItem
                tempBar.Manager.CustomizingItem = DirectCast(cmcustomMenu, BarItem)
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Set Custom Font To Syncfusion Child Frame Menu.
    ''' </summary>
    ''' <param name="ChildBarManager"></param>
    ''' <remarks></remarks>
    Public Sub SetCustomFontToSyncfusionChildFrameBarManager(ByRef ChildBarManager As ChildFrameBarManager)
        Dim cmcustomMenu As CustomParentMenuItem
        Dim tempBar As Bar
        Try
            cmcustomMenu = New CustomParentMenuItem
            'Set custom font to MainBarManager
            CType(ChildBarManager, BarManager).MainFrameBarManager.Font = customFont
            For Each tempBar In ChildBarManager.Bars
                'Set CustomizingItem
                tempBar.Manager.CustomizingItem = DirectCast(cmcustomMenu, BarItem)
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name()
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
