Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents capDownloadDir As System.Windows.Forms.Label
    Friend WithEvents capBitTorrent As System.Windows.Forms.Label
    Friend WithEvents btnBitTorrent As System.Windows.Forms.Button
    Friend WithEvents dlgDownloadDir As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cbDisableCompression As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents nupdInactivityInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtRequestedIntervalMinutes As System.Windows.Forms.TextBox
    Friend WithEvents capRequesterMinimum As System.Windows.Forms.Label
    Friend WithEvents cbMinimise As System.Windows.Forms.CheckBox
    Friend WithEvents dupdUnits As System.Windows.Forms.DomainUpDown
    Friend WithEvents cbAlertDisable As System.Windows.Forms.CheckBox
    Friend WithEvents gbDownloadSettings As System.Windows.Forms.GroupBox
    Friend WithEvents gbAlertSound As System.Windows.Forms.GroupBox
    Friend WithEvents gbShowAt As System.Windows.Forms.GroupBox
    Friend WithEvents gbNewsflashSettings As System.Windows.Forms.GroupBox
    Friend WithEvents gbAlertBox As System.Windows.Forms.GroupBox
    Friend WithEvents tabChannelSettings As System.Windows.Forms.TabControl
    Friend WithEvents tpNewsflash As System.Windows.Forms.TabPage
    Friend WithEvents tpAdRemove As System.Windows.Forms.TabPage
    Friend WithEvents txtFlash As System.Windows.Forms.TextBox
    Friend WithEvents capFlash As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtAdvert As System.Windows.Forms.TextBox
    Friend WithEvents cbAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents cbDisableNormalAlerts As System.Windows.Forms.CheckBox
    Friend WithEvents cbDisableScriptCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cbDisableDoubleRunningCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cbNewsflashOnly As System.Windows.Forms.CheckBox
    Friend WithEvents txtChannelDirectory As System.Windows.Forms.TextBox
    Friend WithEvents btnChannelDirBrowse As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cbDecodeURLs As System.Windows.Forms.CheckBox
    Friend WithEvents cbSuppressDownloadAlerts As System.Windows.Forms.CheckBox
    Friend WithEvents capTimeLimit1 As System.Windows.Forms.Label
    Friend WithEvents cbVistaEffect As System.Windows.Forms.CheckBox
    Friend WithEvents capMargin2 As System.Windows.Forms.Label
    Friend WithEvents nupdAlertMargin As System.Windows.Forms.NumericUpDown
    Friend WithEvents capMargin1 As System.Windows.Forms.Label
    Friend WithEvents cbTimeLimit2 As System.Windows.Forms.ComboBox
    Friend WithEvents capTimeLimit2 As System.Windows.Forms.Label
    Friend WithEvents cbTimeLimit1 As System.Windows.Forms.ComboBox
End Class
