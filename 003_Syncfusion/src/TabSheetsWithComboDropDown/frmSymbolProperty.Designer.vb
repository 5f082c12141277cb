Namespace TabSheetsWithComboDropDown
Partial Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

    Private WithEvents cboAutoCompleteCamera As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Friend WithEvents optActivateCamera As System.Windows.Forms.RadioButton
    Friend WithEvents grpSymbolType As System.Windows.Forms.GroupBox
    Friend WithEvents optMapFree As System.Windows.Forms.RadioButton
    Friend WithEvents optInputsGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optFreeSymbol As System.Windows.Forms.RadioButton
    Friend WithEvents lblAnimation As System.Windows.Forms.Label
End Class
End Namespace
