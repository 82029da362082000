Partial Class frmAddWeather
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtCityName As System.Windows.Forms.TextBox
    Friend WithEvents btnLookup As System.Windows.Forms.Button
    Friend WithEvents lbCities As System.Windows.Forms.ListBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAddCity As System.Windows.Forms.Button
    Friend WithEvents rbCentigrade As System.Windows.Forms.RadioButton
    Friend WithEvents rbMillibars As System.Windows.Forms.RadioButton
    Friend WithEvents rbInches As System.Windows.Forms.RadioButton
    Friend WithEvents rbKilometres As System.Windows.Forms.RadioButton
    Friend WithEvents rbMiles As System.Windows.Forms.RadioButton
    Friend WithEvents nupdForecast As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbFahrenheit As System.Windows.Forms.RadioButton
    Friend WithEvents cbA0 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA4 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA5 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA6 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA7 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA8 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA9 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA10 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA11 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA12 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA23 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA22 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA21 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA20 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA19 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA18 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA17 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA16 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA15 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA14 As System.Windows.Forms.CheckBox
    Friend WithEvents cbA13 As System.Windows.Forms.CheckBox
    Friend WithEvents cbAlertChanges As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider As System.Windows.Forms.HelpProvider
    Friend WithEvents labEnterCity As System.Windows.Forms.Label
    Friend WithEvents grpTempUnits As System.Windows.Forms.GroupBox
    Friend WithEvents grpPressureUnits As System.Windows.Forms.GroupBox
    Friend WithEvents grpDistanceUnits As System.Windows.Forms.GroupBox
    Friend WithEvents grpAutoupdate As System.Windows.Forms.GroupBox
    Friend WithEvents labForecast As System.Windows.Forms.Label
    Friend WithEvents cbA1 As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddWeather))
        Me.labEnterCity = New System.Windows.Forms.Label
        Me.txtCityName = New System.Windows.Forms.TextBox
        Me.btnLookup = New System.Windows.Forms.Button
        Me.lbCities = New System.Windows.Forms.ListBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAddCity = New System.Windows.Forms.Button
        Me.grpTempUnits = New System.Windows.Forms.GroupBox
        Me.rbCentigrade = New System.Windows.Forms.RadioButton
        Me.rbFahrenheit = New System.Windows.Forms.RadioButton
        Me.grpPressureUnits = New System.Windows.Forms.GroupBox
        Me.rbMillibars = New System.Windows.Forms.RadioButton
        Me.rbInches = New System.Windows.Forms.RadioButton
        Me.grpDistanceUnits = New System.Windows.Forms.GroupBox
        Me.rbKilometres = New System.Windows.Forms.RadioButton
        Me.rbMiles = New System.Windows.Forms.RadioButton
        Me.nupdForecast = New System.Windows.Forms.NumericUpDown
        Me.labForecast = New System.Windows.Forms.Label
        Me.grpAutoupdate = New System.Windows.Forms.GroupBox
        Me.cbA23 = New System.Windows.Forms.CheckBox
        Me.cbA22 = New System.Windows.Forms.CheckBox
        Me.cbA21 = New System.Windows.Forms.CheckBox
        Me.cbA20 = New System.Windows.Forms.CheckBox
        Me.cbA19 = New System.Windows.Forms.CheckBox
        Me.cbA18 = New System.Windows.Forms.CheckBox
        Me.cbA17 = New System.Windows.Forms.CheckBox
        Me.cbA16 = New System.Windows.Forms.CheckBox
        Me.cbA15 = New System.Windows.Forms.CheckBox
        Me.cbA14 = New System.Windows.Forms.CheckBox
        Me.cbA13 = New System.Windows.Forms.CheckBox
        Me.cbA12 = New System.Windows.Forms.CheckBox
        Me.cbA11 = New System.Windows.Forms.CheckBox
        Me.cbA10 = New System.Windows.Forms.CheckBox
        Me.cbA9 = New System.Windows.Forms.CheckBox
        Me.cbA8 = New System.Windows.Forms.CheckBox
        Me.cbA7 = New System.Windows.Forms.CheckBox
        Me.cbA6 = New System.Windows.Forms.CheckBox
        Me.cbA5 = New System.Windows.Forms.CheckBox
        Me.cbA4 = New System.Windows.Forms.CheckBox
        Me.cbA3 = New System.Windows.Forms.CheckBox
        Me.cbA2 = New System.Windows.Forms.CheckBox
        Me.cbA1 = New System.Windows.Forms.CheckBox
        Me.cbA0 = New System.Windows.Forms.CheckBox
        Me.cbAlertChanges = New System.Windows.Forms.CheckBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.HelpProvider = New System.Windows.Forms.HelpProvider
        Me.grpTempUnits.SuspendLayout()
        Me.grpPressureUnits.SuspendLayout()
        Me.grpDistanceUnits.SuspendLayout()
        CType(Me.nupdForecast, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAutoupdate.SuspendLayout()
        Me.SuspendLayout()
        '
        'labEnterCity
        '
        Me.labEnterCity.Location = New System.Drawing.Point(8, 8)
        Me.labEnterCity.Name = "labEnterCity"
        Me.labEnterCity.Size = New System.Drawing.Size(232, 16)
        Me.labEnterCity.TabIndex = 0
        Me.labEnterCity.Text = "Enter a worldwide city name or US zip code:"
        '
        'txtCityName
        '
        Me.txtCityName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCityName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCityName.Location = New System.Drawing.Point(8, 32)
        Me.txtCityName.Name = "txtCityName"
        Me.txtCityName.Size = New System.Drawing.Size(456, 20)
        Me.txtCityName.TabIndex = 0
        Me.txtCityName.Text = ""
        '
        'btnLookup
        '
        Me.btnLookup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLookup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLookup.Location = New System.Drawing.Point(256, 56)
        Me.btnLookup.Name = "btnLookup"
        Me.btnLookup.Size = New System.Drawing.Size(208, 23)
        Me.btnLookup.TabIndex = 1
        Me.btnLookup.Text = "Look up on the Weather Channel"
        '
        'lbCities
        '
        Me.lbCities.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCities.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbCities.Enabled = False
        Me.lbCities.Location = New System.Drawing.Point(8, 96)
        Me.lbCities.Name = "lbCities"
        Me.lbCities.Size = New System.Drawing.Size(456, 132)
        Me.lbCities.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(88, 504)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel this addition"
        '
        'btnAddCity
        '
        Me.btnAddCity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddCity.Enabled = False
        Me.btnAddCity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddCity.Location = New System.Drawing.Point(224, 504)
        Me.btnAddCity.Name = "btnAddCity"
        Me.btnAddCity.Size = New System.Drawing.Size(128, 23)
        Me.btnAddCity.TabIndex = 10
        Me.btnAddCity.Text = "Add the selected city"
        '
        'grpTempUnits
        '
        Me.grpTempUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpTempUnits.Controls.Add(Me.rbCentigrade)
        Me.grpTempUnits.Controls.Add(Me.rbFahrenheit)
        Me.grpTempUnits.Location = New System.Drawing.Point(8, 240)
        Me.grpTempUnits.Name = "grpTempUnits"
        Me.grpTempUnits.Size = New System.Drawing.Size(264, 48)
        Me.grpTempUnits.TabIndex = 3
        Me.grpTempUnits.TabStop = False
        Me.grpTempUnits.Text = "Units for temperature"
        '
        'rbCentigrade
        '
        Me.rbCentigrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbCentigrade.Location = New System.Drawing.Point(144, 16)
        Me.rbCentigrade.Name = "rbCentigrade"
        Me.rbCentigrade.TabIndex = 1
        Me.rbCentigrade.Text = "Centigrade"
        '
        'rbFahrenheit
        '
        Me.rbFahrenheit.Checked = True
        Me.rbFahrenheit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbFahrenheit.Location = New System.Drawing.Point(8, 16)
        Me.rbFahrenheit.Name = "rbFahrenheit"
        Me.rbFahrenheit.TabIndex = 0
        Me.rbFahrenheit.TabStop = True
        Me.rbFahrenheit.Text = "Fahrenheit"
        '
        'grpPressureUnits
        '
        Me.grpPressureUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpPressureUnits.Controls.Add(Me.rbMillibars)
        Me.grpPressureUnits.Controls.Add(Me.rbInches)
        Me.grpPressureUnits.Location = New System.Drawing.Point(8, 296)
        Me.grpPressureUnits.Name = "grpPressureUnits"
        Me.grpPressureUnits.Size = New System.Drawing.Size(264, 48)
        Me.grpPressureUnits.TabIndex = 4
        Me.grpPressureUnits.TabStop = False
        Me.grpPressureUnits.Text = "Units for pressure"
        '
        'rbMillibars
        '
        Me.rbMillibars.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMillibars.Location = New System.Drawing.Point(144, 16)
        Me.rbMillibars.Name = "rbMillibars"
        Me.rbMillibars.TabIndex = 1
        Me.rbMillibars.Text = "Millibars"
        '
        'rbInches
        '
        Me.rbInches.Checked = True
        Me.rbInches.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbInches.Location = New System.Drawing.Point(8, 16)
        Me.rbInches.Name = "rbInches"
        Me.rbInches.TabIndex = 0
        Me.rbInches.TabStop = True
        Me.rbInches.Text = "Inches"
        '
        'grpDistanceUnits
        '
        Me.grpDistanceUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpDistanceUnits.Controls.Add(Me.rbKilometres)
        Me.grpDistanceUnits.Controls.Add(Me.rbMiles)
        Me.grpDistanceUnits.Location = New System.Drawing.Point(8, 352)
        Me.grpDistanceUnits.Name = "grpDistanceUnits"
        Me.grpDistanceUnits.Size = New System.Drawing.Size(264, 48)
        Me.grpDistanceUnits.TabIndex = 5
        Me.grpDistanceUnits.TabStop = False
        Me.grpDistanceUnits.Text = "Units for distance"
        '
        'rbKilometres
        '
        Me.rbKilometres.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbKilometres.Location = New System.Drawing.Point(144, 16)
        Me.rbKilometres.Name = "rbKilometres"
        Me.rbKilometres.TabIndex = 1
        Me.rbKilometres.Text = "Kilometres"
        '
        'rbMiles
        '
        Me.rbMiles.Checked = True
        Me.rbMiles.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbMiles.Location = New System.Drawing.Point(8, 16)
        Me.rbMiles.Name = "rbMiles"
        Me.rbMiles.TabIndex = 0
        Me.rbMiles.TabStop = True
        Me.rbMiles.Text = "Miles"
        '
        'nupdForecast
        '
        Me.nupdForecast.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nupdForecast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupdForecast.Location = New System.Drawing.Point(176, 416)
        Me.nupdForecast.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdForecast.Name = "nupdForecast"
        Me.nupdForecast.Size = New System.Drawing.Size(48, 20)
        Me.nupdForecast.TabIndex = 6
        Me.nupdForecast.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'labForecast
        '
        Me.labForecast.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labForecast.Location = New System.Drawing.Point(8, 416)
        Me.labForecast.Name = "labForecast"
        Me.labForecast.Size = New System.Drawing.Size(160, 16)
        Me.labForecast.TabIndex = 9
        Me.labForecast.Text = "Number of days to forecast:"
        '
        'grpAutoupdate
        '
        Me.grpAutoupdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpAutoupdate.Controls.Add(Me.cbA23)
        Me.grpAutoupdate.Controls.Add(Me.cbA22)
        Me.grpAutoupdate.Controls.Add(Me.cbA21)
        Me.grpAutoupdate.Controls.Add(Me.cbA20)
        Me.grpAutoupdate.Controls.Add(Me.cbA19)
        Me.grpAutoupdate.Controls.Add(Me.cbA18)
        Me.grpAutoupdate.Controls.Add(Me.cbA17)
        Me.grpAutoupdate.Controls.Add(Me.cbA16)
        Me.grpAutoupdate.Controls.Add(Me.cbA15)
        Me.grpAutoupdate.Controls.Add(Me.cbA14)
        Me.grpAutoupdate.Controls.Add(Me.cbA13)
        Me.grpAutoupdate.Controls.Add(Me.cbA12)
        Me.grpAutoupdate.Controls.Add(Me.cbA11)
        Me.grpAutoupdate.Controls.Add(Me.cbA10)
        Me.grpAutoupdate.Controls.Add(Me.cbA9)
        Me.grpAutoupdate.Controls.Add(Me.cbA8)
        Me.grpAutoupdate.Controls.Add(Me.cbA7)
        Me.grpAutoupdate.Controls.Add(Me.cbA6)
        Me.grpAutoupdate.Controls.Add(Me.cbA5)
        Me.grpAutoupdate.Controls.Add(Me.cbA4)
        Me.grpAutoupdate.Controls.Add(Me.cbA3)
        Me.grpAutoupdate.Controls.Add(Me.cbA2)
        Me.grpAutoupdate.Controls.Add(Me.cbA1)
        Me.grpAutoupdate.Controls.Add(Me.cbA0)
        Me.grpAutoupdate.Location = New System.Drawing.Point(288, 240)
        Me.grpAutoupdate.Name = "grpAutoupdate"
        Me.grpAutoupdate.Size = New System.Drawing.Size(176, 224)
        Me.grpAutoupdate.TabIndex = 7
        Me.grpAutoupdate.TabStop = False
        Me.grpAutoupdate.Text = "Autoupdate on or after..."
        '
        'cbA23
        '
        Me.cbA23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA23.Location = New System.Drawing.Point(96, 200)
        Me.cbA23.Name = "cbA23"
        Me.cbA23.Size = New System.Drawing.Size(72, 16)
        Me.cbA23.TabIndex = 23
        Me.cbA23.Text = "11 pm"
        '
        'cbA22
        '
        Me.cbA22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA22.Location = New System.Drawing.Point(96, 184)
        Me.cbA22.Name = "cbA22"
        Me.cbA22.Size = New System.Drawing.Size(72, 16)
        Me.cbA22.TabIndex = 22
        Me.cbA22.Text = "10 pm"
        '
        'cbA21
        '
        Me.cbA21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA21.Location = New System.Drawing.Point(96, 168)
        Me.cbA21.Name = "cbA21"
        Me.cbA21.Size = New System.Drawing.Size(72, 16)
        Me.cbA21.TabIndex = 21
        Me.cbA21.Text = "9 pm"
        '
        'cbA20
        '
        Me.cbA20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA20.Location = New System.Drawing.Point(96, 152)
        Me.cbA20.Name = "cbA20"
        Me.cbA20.Size = New System.Drawing.Size(72, 16)
        Me.cbA20.TabIndex = 20
        Me.cbA20.Text = "8 pm"
        '
        'cbA19
        '
        Me.cbA19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA19.Location = New System.Drawing.Point(96, 136)
        Me.cbA19.Name = "cbA19"
        Me.cbA19.Size = New System.Drawing.Size(72, 16)
        Me.cbA19.TabIndex = 19
        Me.cbA19.Text = "7 pm"
        '
        'cbA18
        '
        Me.cbA18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA18.Location = New System.Drawing.Point(96, 120)
        Me.cbA18.Name = "cbA18"
        Me.cbA18.Size = New System.Drawing.Size(72, 16)
        Me.cbA18.TabIndex = 18
        Me.cbA18.Text = "6 pm"
        '
        'cbA17
        '
        Me.cbA17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA17.Location = New System.Drawing.Point(96, 104)
        Me.cbA17.Name = "cbA17"
        Me.cbA17.Size = New System.Drawing.Size(72, 16)
        Me.cbA17.TabIndex = 17
        Me.cbA17.Text = "5 pm"
        '
        'cbA16
        '
        Me.cbA16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA16.Location = New System.Drawing.Point(96, 88)
        Me.cbA16.Name = "cbA16"
        Me.cbA16.Size = New System.Drawing.Size(72, 16)
        Me.cbA16.TabIndex = 16
        Me.cbA16.Text = "4 pm"
        '
        'cbA15
        '
        Me.cbA15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA15.Location = New System.Drawing.Point(96, 72)
        Me.cbA15.Name = "cbA15"
        Me.cbA15.Size = New System.Drawing.Size(72, 16)
        Me.cbA15.TabIndex = 15
        Me.cbA15.Text = "3 pm"
        '
        'cbA14
        '
        Me.cbA14.Checked = True
        Me.cbA14.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbA14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA14.Location = New System.Drawing.Point(96, 56)
        Me.cbA14.Name = "cbA14"
        Me.cbA14.Size = New System.Drawing.Size(72, 16)
        Me.cbA14.TabIndex = 14
        Me.cbA14.Text = "2 pm"
        '
        'cbA13
        '
        Me.cbA13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA13.Location = New System.Drawing.Point(96, 40)
        Me.cbA13.Name = "cbA13"
        Me.cbA13.Size = New System.Drawing.Size(72, 16)
        Me.cbA13.TabIndex = 13
        Me.cbA13.Text = "1 pm"
        '
        'cbA12
        '
        Me.cbA12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA12.Location = New System.Drawing.Point(96, 24)
        Me.cbA12.Name = "cbA12"
        Me.cbA12.Size = New System.Drawing.Size(72, 16)
        Me.cbA12.TabIndex = 12
        Me.cbA12.Text = "Midday"
        '
        'cbA11
        '
        Me.cbA11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA11.Location = New System.Drawing.Point(8, 200)
        Me.cbA11.Name = "cbA11"
        Me.cbA11.Size = New System.Drawing.Size(72, 16)
        Me.cbA11.TabIndex = 11
        Me.cbA11.Text = "11 am"
        '
        'cbA10
        '
        Me.cbA10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA10.Location = New System.Drawing.Point(8, 184)
        Me.cbA10.Name = "cbA10"
        Me.cbA10.Size = New System.Drawing.Size(72, 16)
        Me.cbA10.TabIndex = 10
        Me.cbA10.Text = "10 am"
        '
        'cbA9
        '
        Me.cbA9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA9.Location = New System.Drawing.Point(8, 168)
        Me.cbA9.Name = "cbA9"
        Me.cbA9.Size = New System.Drawing.Size(72, 16)
        Me.cbA9.TabIndex = 9
        Me.cbA9.Text = "9 am"
        '
        'cbA8
        '
        Me.cbA8.Checked = True
        Me.cbA8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbA8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA8.Location = New System.Drawing.Point(8, 152)
        Me.cbA8.Name = "cbA8"
        Me.cbA8.Size = New System.Drawing.Size(72, 16)
        Me.cbA8.TabIndex = 8
        Me.cbA8.Text = "8 am"
        '
        'cbA7
        '
        Me.cbA7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA7.Location = New System.Drawing.Point(8, 136)
        Me.cbA7.Name = "cbA7"
        Me.cbA7.Size = New System.Drawing.Size(72, 16)
        Me.cbA7.TabIndex = 7
        Me.cbA7.Text = "7 am"
        '
        'cbA6
        '
        Me.cbA6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA6.Location = New System.Drawing.Point(8, 120)
        Me.cbA6.Name = "cbA6"
        Me.cbA6.Size = New System.Drawing.Size(72, 16)
        Me.cbA6.TabIndex = 6
        Me.cbA6.Text = "6 am"
        '
        'cbA5
        '
        Me.cbA5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA5.Location = New System.Drawing.Point(8, 104)
        Me.cbA5.Name = "cbA5"
        Me.cbA5.Size = New System.Drawing.Size(72, 16)
        Me.cbA5.TabIndex = 5
        Me.cbA5.Text = "5 am"
        '
        'cbA4
        '
        Me.cbA4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA4.Location = New System.Drawing.Point(8, 88)
        Me.cbA4.Name = "cbA4"
        Me.cbA4.Size = New System.Drawing.Size(72, 16)
        Me.cbA4.TabIndex = 4
        Me.cbA4.Text = "4 am"
        '
        'cbA3
        '
        Me.cbA3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA3.Location = New System.Drawing.Point(8, 72)
        Me.cbA3.Name = "cbA3"
        Me.cbA3.Size = New System.Drawing.Size(72, 16)
        Me.cbA3.TabIndex = 3
        Me.cbA3.Text = "3 am"
        '
        'cbA2
        '
        Me.cbA2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA2.Location = New System.Drawing.Point(8, 56)
        Me.cbA2.Name = "cbA2"
        Me.cbA2.Size = New System.Drawing.Size(72, 16)
        Me.cbA2.TabIndex = 2
        Me.cbA2.Text = "2 am"
        '
        'cbA1
        '
        Me.cbA1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA1.Location = New System.Drawing.Point(8, 40)
        Me.cbA1.Name = "cbA1"
        Me.cbA1.Size = New System.Drawing.Size(72, 16)
        Me.cbA1.TabIndex = 1
        Me.cbA1.Text = "1 am"
        '
        'cbA0
        '
        Me.cbA0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbA0.Location = New System.Drawing.Point(8, 24)
        Me.cbA0.Name = "cbA0"
        Me.cbA0.Size = New System.Drawing.Size(72, 16)
        Me.cbA0.TabIndex = 0
        Me.cbA0.Text = "Midnight"
        '
        'cbAlertChanges
        '
        Me.cbAlertChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAlertChanges.Checked = True
        Me.cbAlertChanges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAlertChanges.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbAlertChanges.Location = New System.Drawing.Point(288, 472)
        Me.cbAlertChanges.Name = "cbAlertChanges"
        Me.cbAlertChanges.Size = New System.Drawing.Size(176, 16)
        Me.cbAlertChanges.TabIndex = 8
        Me.cbAlertChanges.Text = "Alert changes"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(368, 504)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(96, 24)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "Help"
        '
        'HelpProvider
        '
        Me.HelpProvider.HelpNamespace = "RSSAggregator.chm"
        '
        'frmAddWeather
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(472, 538)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.cbAlertChanges)
        Me.Controls.Add(Me.txtCityName)
        Me.Controls.Add(Me.grpAutoupdate)
        Me.Controls.Add(Me.labForecast)
        Me.Controls.Add(Me.nupdForecast)
        Me.Controls.Add(Me.grpDistanceUnits)
        Me.Controls.Add(Me.grpPressureUnits)
        Me.Controls.Add(Me.grpTempUnits)
        Me.Controls.Add(Me.btnAddCity)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lbCities)
        Me.Controls.Add(Me.btnLookup)
        Me.Controls.Add(Me.labEnterCity)
        Me.HelpProvider.SetHelpKeyword(Me, "AddWeather.htm")
        Me.HelpProvider.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(480, 568)
        Me.Name = "frmAddWeather"
        Me.HelpProvider.SetShowHelp(Me, True)
        Me.Text = "Add a weather location"
        Me.grpTempUnits.ResumeLayout(False)
        Me.grpPressureUnits.ResumeLayout(False)
        Me.grpDistanceUnits.ResumeLayout(False)
        CType(Me.nupdForecast, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAutoupdate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
