Namespace TabSheetsWithComboDropDown
Partial Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSymbolProperty))
        Me.grpSymbolType = New System.Windows.Forms.GroupBox()
        Me.txtSymbolName = New System.Windows.Forms.TextBox()
        Me.lblSymbolName = New System.Windows.Forms.Label()
        Me.cboAutoCompleteAnimation = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.cboAutoCompleteMapFree = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.cboAutoCompleteInputsGroup = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.lblAnimation = New System.Windows.Forms.Label()
        Me.optMapFree = New System.Windows.Forms.RadioButton()
        Me.optInputsGroup = New System.Windows.Forms.RadioButton()
        Me.optFreeSymbol = New System.Windows.Forms.RadioButton()
        Me.cboAutoCompleteComponents = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.lblComponentName = New System.Windows.Forms.Label()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.tabControlAdv1 = New Syncfusion.Windows.Forms.Tools.TabControlAdv()
        Me.tabPageAdvExecute = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        Me.grpExecute = New System.Windows.Forms.GroupBox()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.cboAutoCompleteCamera = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.optActivateCamera = New System.Windows.Forms.RadioButton()
        Me.cboAutoCompleteSelectMap = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.cboAutoCompleteProcess = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.optSelectMap = New System.Windows.Forms.RadioButton()
        Me.optActivateProcess = New System.Windows.Forms.RadioButton()
        Me.cboAutoCompleteAction = New Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete()
        Me.optActivateAction = New System.Windows.Forms.RadioButton()
        Me.optPropertiesScreen = New System.Windows.Forms.RadioButton()
        Me.tabPageAdvZoomLevel = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        Me.grpZoomLevel = New System.Windows.Forms.GroupBox()
        Me.optZoomLevel = New System.Windows.Forms.RadioButton()
        Me.lblZoomLevelTo = New System.Windows.Forms.Label()
        Me.optDisplayAlways = New System.Windows.Forms.RadioButton()
        Me.lblZoomLevelFrom = New System.Windows.Forms.Label()
        Me.cboAdvZoomLevelFrom = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.cboAdvZoomLevelTo = New Syncfusion.Windows.Forms.Tools.ComboBoxAdv()
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Dim tabPageAdv1 As Syncfusion.Windows.Forms.Tools.TabPageAdv = New Syncfusion.Windows.Forms.Tools.TabPageAdv()
        tabPageAdv1.SuspendLayout()
        Me.grpSymbolType.SuspendLayout()
        CType(Me.cboAutoCompleteAnimation.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteMapFree.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteInputsGroup.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteComponents.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabControlAdv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControlAdv1.SuspendLayout()
        Me.tabPageAdvExecute.SuspendLayout()
        Me.grpExecute.SuspendLayout()
        CType(Me.cboAutoCompleteCamera.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteSelectMap.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteProcess.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAutoCompleteAction.AutoCompleteControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageAdvZoomLevel.SuspendLayout()
        Me.grpZoomLevel.SuspendLayout()
        CType(Me.cboAdvZoomLevelFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboAdvZoomLevelTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabPageAdv1
        '
        tabPageAdv1.BackColor = System.Drawing.SystemColors.MenuBar
        tabPageAdv1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        tabPageAdv1.Controls.Add(Me.grpSymbolType)
        tabPageAdv1.Controls.Add(Me.cboAutoCompleteComponents)
        tabPageAdv1.Controls.Add(Me.lblComponentName)
        tabPageAdv1.ImageIndex = 0
        tabPageAdv1.Location = New System.Drawing.Point(0, 24)
        tabPageAdv1.Name = "tabPageAdvGeneral"
        tabPageAdv1.Size = New System.Drawing.Size(371, 232)
        tabPageAdv1.TabIndex = 1
        tabPageAdv1.Text = "General"
        tabPageAdv1.ThemesEnabled = False
        AddHandler tabPageAdv1.Enter, New System.EventHandler(AddressOf Me.tabPageAdvGeneral_Enter)
        '
        'grpSymbolType
        '
        Me.grpSymbolType.Controls.Add(Me.txtSymbolName)
        Me.grpSymbolType.Controls.Add(Me.lblSymbolName)
        Me.grpSymbolType.Controls.Add(Me.cboAutoCompleteAnimation)
        Me.grpSymbolType.Controls.Add(Me.cboAutoCompleteMapFree)
        Me.grpSymbolType.Controls.Add(Me.cboAutoCompleteInputsGroup)
        Me.grpSymbolType.Controls.Add(Me.lblAnimation)
        Me.grpSymbolType.Controls.Add(Me.optMapFree)
        Me.grpSymbolType.Controls.Add(Me.optInputsGroup)
        Me.grpSymbolType.Controls.Add(Me.optFreeSymbol)
        Me.grpSymbolType.Location = New System.Drawing.Point(10, 10)
        Me.grpSymbolType.Name = "grpSymbolType"
        Me.grpSymbolType.Size = New System.Drawing.Size(347, 107)
        Me.grpSymbolType.TabIndex = 7
        Me.grpSymbolType.TabStop = False
        Me.grpSymbolType.Text = "Symbol Type"
        Me.grpSymbolType.Visible = False
        '
        'txtSymbolName
        '
        Me.txtSymbolName.Enabled = False
        Me.txtSymbolName.Location = New System.Drawing.Point(247, -2)
        Me.txtSymbolName.Name = "txtSymbolName"
        Me.txtSymbolName.Size = New System.Drawing.Size(92, 20)
        Me.txtSymbolName.TabIndex = 10
        Me.txtSymbolName.Visible = False
        '
        'lblSymbolName
        '
        Me.lblSymbolName.AutoSize = True
        Me.lblSymbolName.Location = New System.Drawing.Point(161, 0)
        Me.lblSymbolName.Name = "lblSymbolName"
        Me.lblSymbolName.Size = New System.Drawing.Size(75, 13)
        Me.lblSymbolName.TabIndex = 9
        Me.lblSymbolName.Text = "Symbol Name:"
        Me.lblSymbolName.Visible = False
        '
        'cboAutoCompleteAnimation
        '
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteAnimation.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteAnimation.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteAnimation.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteAnimation.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteAnimation.AutoCompleteControl.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteAnimation.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteAnimation.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteAnimation.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteAnimation.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteAnimation.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteAnimation.DropDownWidth = 352
        Me.cboAutoCompleteAnimation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteAnimation.ItemHeight = 13
        Me.cboAutoCompleteAnimation.Location = New System.Drawing.Point(126, 108)
        Me.cboAutoCompleteAnimation.Name = "cboAutoCompleteAnimation"
        Me.cboAutoCompleteAnimation.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteAnimation.Size = New System.Drawing.Size(186, 21)
        Me.cboAutoCompleteAnimation.TabIndex = 7
        Me.cboAutoCompleteAnimation.UpdateComboSelectionProperties = True
        Me.cboAutoCompleteAnimation.Visible = False
        '
        'cboAutoCompleteMapFree
        '
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteMapFree.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteMapFree.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteMapFree.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteMapFree.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteMapFree.AutoCompleteControl.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteMapFree.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteMapFree.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteMapFree.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteMapFree.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteMapFree.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteMapFree.DropDownWidth = 352
        Me.cboAutoCompleteMapFree.Enabled = False
        Me.cboAutoCompleteMapFree.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteMapFree.ItemHeight = 13
        Me.cboAutoCompleteMapFree.Location = New System.Drawing.Point(126, 45)
        Me.cboAutoCompleteMapFree.Name = "cboAutoCompleteMapFree"
        Me.cboAutoCompleteMapFree.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteMapFree.Size = New System.Drawing.Size(186, 21)
        Me.cboAutoCompleteMapFree.TabIndex = 6
        Me.cboAutoCompleteMapFree.UpdateComboSelectionProperties = True
        '
        'cboAutoCompleteInputsGroup
        '
        Me.cboAutoCompleteInputsGroup.AllowNewText = False
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteInputsGroup.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteInputsGroup.DropDownWidth = 352
        Me.cboAutoCompleteInputsGroup.Enabled = False
        Me.cboAutoCompleteInputsGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteInputsGroup.ItemHeight = 13
        Me.cboAutoCompleteInputsGroup.Location = New System.Drawing.Point(126, 72)
        Me.cboAutoCompleteInputsGroup.Name = "cboAutoCompleteInputsGroup"
        Me.cboAutoCompleteInputsGroup.ParentForm = Me.grpSymbolType
        Me.cboAutoCompleteInputsGroup.Size = New System.Drawing.Size(186, 21)
        Me.cboAutoCompleteInputsGroup.TabIndex = 5
        Me.cboAutoCompleteInputsGroup.UpdateComboSelectionProperties = True
        '
        'lblAnimation
        '
        Me.lblAnimation.AutoSize = True
        Me.lblAnimation.Location = New System.Drawing.Point(36, 112)
        Me.lblAnimation.Name = "lblAnimation"
        Me.lblAnimation.Size = New System.Drawing.Size(56, 13)
        Me.lblAnimation.TabIndex = 8
        Me.lblAnimation.Text = "Animation:"
        Me.lblAnimation.Visible = False
        '
        'optMapFree
        '
        Me.optMapFree.AutoSize = True
        Me.optMapFree.Location = New System.Drawing.Point(31, 49)
        Me.optMapFree.Name = "optMapFree"
        Me.optMapFree.Size = New System.Drawing.Size(46, 17)
        Me.optMapFree.TabIndex = 2
        Me.optMapFree.Text = "Map"
        Me.optMapFree.UseVisualStyleBackColor = True
        '
        'optInputsGroup
        '
        Me.optInputsGroup.AutoSize = True
        Me.optInputsGroup.Location = New System.Drawing.Point(31, 76)
        Me.optInputsGroup.Name = "optInputsGroup"
        Me.optInputsGroup.Size = New System.Drawing.Size(86, 17)
        Me.optInputsGroup.TabIndex = 1
        Me.optInputsGroup.Text = "Inputs Group"
        Me.optInputsGroup.UseVisualStyleBackColor = True
        '
        'optFreeSymbol
        '
        Me.optFreeSymbol.AutoSize = True
        Me.optFreeSymbol.Location = New System.Drawing.Point(31, 25)
        Me.optFreeSymbol.Name = "optFreeSymbol"
        Me.optFreeSymbol.Size = New System.Drawing.Size(83, 17)
        Me.optFreeSymbol.TabIndex = 0
        Me.optFreeSymbol.Text = "Free Symbol"
        Me.optFreeSymbol.UseVisualStyleBackColor = True
        '
        'cboAutoCompleteComponents
        '
        Me.cboAutoCompleteComponents.AllowNewText = False
        Me.cboAutoCompleteComponents.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteComponents.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteComponents.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteComponents.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteComponents.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteComponents.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteComponents.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteComponents.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteComponents.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteComponents.AutoCompleteControl.ParentForm = tabPageAdv1
        Me.cboAutoCompleteComponents.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteComponents.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteComponents.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteComponents.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteComponents.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteComponents.BackColor = System.Drawing.SystemColors.Window
        Me.cboAutoCompleteComponents.DropDownWidth = 352
        Me.cboAutoCompleteComponents.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteComponents.ItemHeight = 13
        Me.cboAutoCompleteComponents.Location = New System.Drawing.Point(93, 15)
        Me.cboAutoCompleteComponents.Name = "cboAutoCompleteComponents"
        Me.cboAutoCompleteComponents.ParentForm = tabPageAdv1
        Me.cboAutoCompleteComponents.Size = New System.Drawing.Size(186, 21)
        Me.cboAutoCompleteComponents.TabIndex = 9
        Me.cboAutoCompleteComponents.UpdateComboSelectionProperties = False
        '
        'lblComponentName
        '
        Me.lblComponentName.AutoSize = True
        Me.lblComponentName.Location = New System.Drawing.Point(37, 19)
        Me.lblComponentName.Name = "lblComponentName"
        Me.lblComponentName.Size = New System.Drawing.Size(38, 13)
        Me.lblComponentName.TabIndex = 6
        Me.lblComponentName.Text = "Name:"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Network.jpg")
        Me.ImageList2.Images.SetKeyName(1, "controller3.jpg")
        Me.ImageList2.Images.SetKeyName(2, "reader1.jpg")
        '
        'tabControlAdv1
        '
        Me.tabControlAdv1.ActiveTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tabControlAdv1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tabControlAdv1.Controls.Add(tabPageAdv1)
        Me.tabControlAdv1.Controls.Add(Me.tabPageAdvExecute)
        Me.tabControlAdv1.Controls.Add(Me.tabPageAdvZoomLevel)
        Me.tabControlAdv1.FocusOnTabClick = False
        Me.tabControlAdv1.ImageList = Me.imageList1
        Me.tabControlAdv1.Location = New System.Drawing.Point(0, 0)
        Me.tabControlAdv1.Name = "tabControlAdv1"
        Me.tabControlAdv1.Size = New System.Drawing.Size(371, 256)
        Me.tabControlAdv1.TabGap = 10
        Me.tabControlAdv1.TabIndex = 2
        Me.tabControlAdv1.TabPanelBackColor = System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.tabControlAdv1.TabStyle = GetType(Syncfusion.Windows.Forms.Tools.TabRendererOffice2007)
        '
        'tabPageAdvExecute
        '
        Me.tabPageAdvExecute.BackColor = System.Drawing.SystemColors.MenuBar
        Me.tabPageAdvExecute.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabPageAdvExecute.Controls.Add(Me.grpExecute)
        Me.tabPageAdvExecute.ImageIndex = 6
        Me.tabPageAdvExecute.Location = New System.Drawing.Point(0, 24)
        Me.tabPageAdvExecute.Name = "tabPageAdvExecute"
        Me.tabPageAdvExecute.Size = New System.Drawing.Size(371, 232)
        Me.tabPageAdvExecute.TabIndex = 5
        Me.tabPageAdvExecute.Text = "Double Click Option"
        Me.tabPageAdvExecute.ThemesEnabled = False
        '
        'grpExecute
        '
        Me.grpExecute.Controls.Add(Me.optNone)
        Me.grpExecute.Controls.Add(Me.cboAutoCompleteCamera)
        Me.grpExecute.Controls.Add(Me.optActivateCamera)
        Me.grpExecute.Controls.Add(Me.cboAutoCompleteSelectMap)
        Me.grpExecute.Controls.Add(Me.cboAutoCompleteProcess)
        Me.grpExecute.Controls.Add(Me.optSelectMap)
        Me.grpExecute.Controls.Add(Me.optActivateProcess)
        Me.grpExecute.Controls.Add(Me.cboAutoCompleteAction)
        Me.grpExecute.Controls.Add(Me.optActivateAction)
        Me.grpExecute.Controls.Add(Me.optPropertiesScreen)
        Me.grpExecute.Location = New System.Drawing.Point(10, 3)
        Me.grpExecute.Name = "grpExecute"
        Me.grpExecute.Size = New System.Drawing.Size(347, 213)
        Me.grpExecute.TabIndex = 6
        Me.grpExecute.TabStop = False
        '
        'optNone
        '
        Me.optNone.AutoSize = True
        Me.optNone.Location = New System.Drawing.Point(25, 17)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(51, 17)
        Me.optNone.TabIndex = 11
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = True
        '
        'cboAutoCompleteCamera
        '
        Me.cboAutoCompleteCamera.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteCamera.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteCamera.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteCamera.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteCamera.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteCamera.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteCamera.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteCamera.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteCamera.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteCamera.AutoCompleteControl.ParentForm = Me.grpExecute
        Me.cboAutoCompleteCamera.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteCamera.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteCamera.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteCamera.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteCamera.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteCamera.DropDownWidth = 352
        Me.cboAutoCompleteCamera.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteCamera.ItemHeight = 13
        Me.cboAutoCompleteCamera.Location = New System.Drawing.Point(153, 147)
        Me.cboAutoCompleteCamera.Name = "cboAutoCompleteCamera"
        Me.cboAutoCompleteCamera.ParentForm = Me.grpExecute
        Me.cboAutoCompleteCamera.Size = New System.Drawing.Size(180, 21)
        Me.cboAutoCompleteCamera.TabIndex = 10
        Me.cboAutoCompleteCamera.UpdateComboSelectionProperties = True
        '
        'optActivateCamera
        '
        Me.optActivateCamera.AutoSize = True
        Me.optActivateCamera.Location = New System.Drawing.Point(25, 149)
        Me.optActivateCamera.Name = "optActivateCamera"
        Me.optActivateCamera.Size = New System.Drawing.Size(103, 17)
        Me.optActivateCamera.TabIndex = 9
        Me.optActivateCamera.Text = "Activate Camera"
        Me.optActivateCamera.UseVisualStyleBackColor = True
        '
        'cboAutoCompleteSelectMap
        '
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.ParentForm = Me.grpExecute
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteSelectMap.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteSelectMap.DropDownWidth = 352
        Me.cboAutoCompleteSelectMap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteSelectMap.ItemHeight = 13
        Me.cboAutoCompleteSelectMap.Location = New System.Drawing.Point(153, 180)
        Me.cboAutoCompleteSelectMap.Name = "cboAutoCompleteSelectMap"
        Me.cboAutoCompleteSelectMap.ParentForm = Me.grpExecute
        Me.cboAutoCompleteSelectMap.Size = New System.Drawing.Size(180, 21)
        Me.cboAutoCompleteSelectMap.TabIndex = 8
        Me.cboAutoCompleteSelectMap.UpdateComboSelectionProperties = True
        '
        'cboAutoCompleteProcess
        '
        Me.cboAutoCompleteProcess.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteProcess.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteProcess.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteProcess.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteProcess.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteProcess.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteProcess.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteProcess.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteProcess.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteProcess.AutoCompleteControl.ParentForm = Me.grpExecute
        Me.cboAutoCompleteProcess.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteProcess.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteProcess.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteProcess.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteProcess.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteProcess.DropDownWidth = 352
        Me.cboAutoCompleteProcess.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteProcess.ItemHeight = 13
        Me.cboAutoCompleteProcess.Location = New System.Drawing.Point(153, 113)
        Me.cboAutoCompleteProcess.Name = "cboAutoCompleteProcess"
        Me.cboAutoCompleteProcess.ParentForm = Me.grpExecute
        Me.cboAutoCompleteProcess.Size = New System.Drawing.Size(180, 21)
        Me.cboAutoCompleteProcess.TabIndex = 7
        Me.cboAutoCompleteProcess.UpdateComboSelectionProperties = True
        '
        'optSelectMap
        '
        Me.optSelectMap.AutoSize = True
        Me.optSelectMap.Location = New System.Drawing.Point(25, 182)
        Me.optSelectMap.Name = "optSelectMap"
        Me.optSelectMap.Size = New System.Drawing.Size(79, 17)
        Me.optSelectMap.TabIndex = 6
        Me.optSelectMap.Text = "Select Map"
        Me.optSelectMap.UseVisualStyleBackColor = True
        '
        'optActivateProcess
        '
        Me.optActivateProcess.AutoSize = True
        Me.optActivateProcess.Location = New System.Drawing.Point(25, 115)
        Me.optActivateProcess.Name = "optActivateProcess"
        Me.optActivateProcess.Size = New System.Drawing.Size(105, 17)
        Me.optActivateProcess.TabIndex = 5
        Me.optActivateProcess.Text = "Activate Process"
        Me.optActivateProcess.UseVisualStyleBackColor = True
        '
        'cboAutoCompleteAction
        '
        Me.cboAutoCompleteAction.AllowNewText = False
        Me.cboAutoCompleteAction.AutoCompleteControl.AccessibleDescription = Nothing
        Me.cboAutoCompleteAction.AutoCompleteControl.AccessibleName = Nothing
        Me.cboAutoCompleteAction.AutoCompleteControl.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.cboAutoCompleteAction.AutoCompleteControl.AdjustHeightToItemCount = True
        Me.cboAutoCompleteAction.AutoCompleteControl.AutoAddItem = False
        Me.cboAutoCompleteAction.AutoCompleteControl.AutoSerialize = True
        Me.cboAutoCompleteAction.AutoCompleteControl.CategoryName = ""
        Me.cboAutoCompleteAction.AutoCompleteControl.ChangeDataManagerPosition = True
        Me.cboAutoCompleteAction.AutoCompleteControl.OverrideCombo = True
        Me.cboAutoCompleteAction.AutoCompleteControl.ParentForm = Me.grpExecute
        Me.cboAutoCompleteAction.AutoCompleteControl.PreferredHeight = 200
        Me.cboAutoCompleteAction.AutoCompleteControl.SelectedIndex = -1
        Me.cboAutoCompleteAction.AutoCompleteControl.SelectedValue = ""
        Me.cboAutoCompleteAction.AutoCompleteControl.ShowCloseButton = True
        Me.cboAutoCompleteAction.AutoCompleteControl.ShowGripper = True
        Me.cboAutoCompleteAction.DropDownWidth = 352
        Me.cboAutoCompleteAction.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboAutoCompleteAction.ItemHeight = 13
        Me.cboAutoCompleteAction.Location = New System.Drawing.Point(153, 78)
        Me.cboAutoCompleteAction.Name = "cboAutoCompleteAction"
        Me.cboAutoCompleteAction.ParentForm = Me.grpExecute
        Me.cboAutoCompleteAction.Size = New System.Drawing.Size(180, 21)
        Me.cboAutoCompleteAction.TabIndex = 4
        Me.cboAutoCompleteAction.UpdateComboSelectionProperties = True
        '
        'optActivateAction
        '
        Me.optActivateAction.AutoSize = True
        Me.optActivateAction.Location = New System.Drawing.Point(25, 80)
        Me.optActivateAction.Name = "optActivateAction"
        Me.optActivateAction.Size = New System.Drawing.Size(97, 17)
        Me.optActivateAction.TabIndex = 1
        Me.optActivateAction.Text = "Activate Action"
        Me.optActivateAction.UseVisualStyleBackColor = True
        '
        'optPropertiesScreen
        '
        Me.optPropertiesScreen.AutoSize = True
        Me.optPropertiesScreen.Location = New System.Drawing.Point(25, 49)
        Me.optPropertiesScreen.Name = "optPropertiesScreen"
        Me.optPropertiesScreen.Size = New System.Drawing.Size(138, 17)
        Me.optPropertiesScreen.TabIndex = 0
        Me.optPropertiesScreen.Text = "Open Properties Screen"
        Me.optPropertiesScreen.UseVisualStyleBackColor = True
        '
        'tabPageAdvZoomLevel
        '
        Me.tabPageAdvZoomLevel.BackColor = System.Drawing.SystemColors.MenuBar
        Me.tabPageAdvZoomLevel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tabPageAdvZoomLevel.Controls.Add(Me.grpZoomLevel)
        Me.tabPageAdvZoomLevel.ImageIndex = 5
        Me.tabPageAdvZoomLevel.Location = New System.Drawing.Point(0, 24)
        Me.tabPageAdvZoomLevel.Name = "tabPageAdvZoomLevel"
        Me.tabPageAdvZoomLevel.Size = New System.Drawing.Size(371, 232)
        Me.tabPageAdvZoomLevel.TabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tabPageAdvZoomLevel.TabIndex = 4
        Me.tabPageAdvZoomLevel.Text = "Zoom Level"
        Me.tabPageAdvZoomLevel.ThemesEnabled = False
        '
        'grpZoomLevel
        '
        Me.grpZoomLevel.Controls.Add(Me.optZoomLevel)
        Me.grpZoomLevel.Controls.Add(Me.lblZoomLevelTo)
        Me.grpZoomLevel.Controls.Add(Me.optDisplayAlways)
        Me.grpZoomLevel.Controls.Add(Me.lblZoomLevelFrom)
        Me.grpZoomLevel.Controls.Add(Me.cboAdvZoomLevelFrom)
        Me.grpZoomLevel.Controls.Add(Me.cboAdvZoomLevelTo)
        Me.grpZoomLevel.Location = New System.Drawing.Point(10, 10)
        Me.grpZoomLevel.Name = "grpZoomLevel"
        Me.grpZoomLevel.Size = New System.Drawing.Size(347, 104)
        Me.grpZoomLevel.TabIndex = 14
        Me.grpZoomLevel.TabStop = False
        Me.grpZoomLevel.Text = "Zoom Level"
        '
        'optZoomLevel
        '
        Me.optZoomLevel.AutoSize = True
        Me.optZoomLevel.Location = New System.Drawing.Point(18, 61)
        Me.optZoomLevel.Name = "optZoomLevel"
        Me.optZoomLevel.Size = New System.Drawing.Size(14, 13)
        Me.optZoomLevel.TabIndex = 1
        Me.optZoomLevel.UseVisualStyleBackColor = True
        '
        'lblZoomLevelTo
        '
        Me.lblZoomLevelTo.AutoSize = True
        Me.lblZoomLevelTo.Location = New System.Drawing.Point(180, 61)
        Me.lblZoomLevelTo.Name = "lblZoomLevelTo"
        Me.lblZoomLevelTo.Size = New System.Drawing.Size(52, 13)
        Me.lblZoomLevelTo.TabIndex = 13
        Me.lblZoomLevelTo.Text = "To Level:"
        '
        'optDisplayAlways
        '
        Me.optDisplayAlways.AutoSize = True
        Me.optDisplayAlways.Checked = True
        Me.optDisplayAlways.Location = New System.Drawing.Point(18, 29)
        Me.optDisplayAlways.Name = "optDisplayAlways"
        Me.optDisplayAlways.Size = New System.Drawing.Size(95, 17)
        Me.optDisplayAlways.TabIndex = 0
        Me.optDisplayAlways.TabStop = True
        Me.optDisplayAlways.Text = "Display Always"
        Me.optDisplayAlways.UseVisualStyleBackColor = True
        '
        'lblZoomLevelFrom
        '
        Me.lblZoomLevelFrom.AutoSize = True
        Me.lblZoomLevelFrom.Location = New System.Drawing.Point(38, 61)
        Me.lblZoomLevelFrom.Name = "lblZoomLevelFrom"
        Me.lblZoomLevelFrom.Size = New System.Drawing.Size(62, 13)
        Me.lblZoomLevelFrom.TabIndex = 12
        Me.lblZoomLevelFrom.Text = "From Level:"
        '
        'cboAdvZoomLevelFrom
        '
        Me.cboAdvZoomLevelFrom.AllowNewText = False
        Me.cboAdvZoomLevelFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.cboAdvZoomLevelFrom.Enabled = False
        Me.cboAdvZoomLevelFrom.IgnoreThemeBackground = True
        Me.cboAdvZoomLevelFrom.Location = New System.Drawing.Point(102, 61)
        Me.cboAdvZoomLevelFrom.Name = "cboAdvZoomLevelFrom"
        Me.cboAdvZoomLevelFrom.Size = New System.Drawing.Size(61, 21)
        Me.cboAdvZoomLevelFrom.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.cboAdvZoomLevelFrom.TabIndex = 10
        '
        'cboAdvZoomLevelTo
        '
        Me.cboAdvZoomLevelTo.AllowNewText = False
        Me.cboAdvZoomLevelTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.cboAdvZoomLevelTo.Enabled = False
        Me.cboAdvZoomLevelTo.IgnoreThemeBackground = True
        Me.cboAdvZoomLevelTo.Location = New System.Drawing.Point(240, 61)
        Me.cboAdvZoomLevelTo.Name = "cboAdvZoomLevelTo"
        Me.cboAdvZoomLevelTo.Size = New System.Drawing.Size(63, 21)
        Me.cboAdvZoomLevelTo.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.cboAdvZoomLevelTo.TabIndex = 11
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "General.ico")
        Me.imageList1.Images.SetKeyName(1, "")
        Me.imageList1.Images.SetKeyName(2, "")
        Me.imageList1.Images.SetKeyName(3, "")
        Me.imageList1.Images.SetKeyName(4, "")
        Me.imageList1.Images.SetKeyName(5, "Zoom.ico")
        Me.imageList1.Images.SetKeyName(6, "double click.gif")
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(192, 262)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(56, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Enabled = False
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.Black
        Me.btnOK.Location = New System.Drawing.Point(122, 262)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'frmSymbolProperty
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.MenuBar
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(371, 292)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tabControlAdv1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmSymbolProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Door Symbol Property"
        tabPageAdv1.ResumeLayout(False)
        tabPageAdv1.PerformLayout()
        Me.grpSymbolType.ResumeLayout(False)
        Me.grpSymbolType.PerformLayout()
        CType(Me.cboAutoCompleteAnimation.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteMapFree.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteInputsGroup.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteComponents.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabControlAdv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControlAdv1.ResumeLayout(False)
        Me.tabPageAdvExecute.ResumeLayout(False)
        Me.grpExecute.ResumeLayout(False)
        Me.grpExecute.PerformLayout()
        CType(Me.cboAutoCompleteCamera.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteSelectMap.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteProcess.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAutoCompleteAction.AutoCompleteControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageAdvZoomLevel.ResumeLayout(False)
        Me.grpZoomLevel.ResumeLayout(False)
        Me.grpZoomLevel.PerformLayout()
        CType(Me.cboAdvZoomLevelFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboAdvZoomLevelTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
