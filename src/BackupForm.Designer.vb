<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BackupForm
    Inherits DevExpress.XtraEditors.XtraForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
            If alertForm IsNot Nothing Then
                alertForm.Dispose()
                alertForm = Nothing
            End If

            If startTimer IsNot Nothing Then
                startTimer.Dispose()
                startTimer = Nothing
            End If

        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupForm))
        Me.Session = New DevExpress.Xpo.Session(Me.components)
        Me.LayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.TokenEdit = New DevExpress.XtraEditors.ButtonEdit()
        Me.BackupButton = New DevExpress.XtraEditors.SimpleButton()
        Me.TestButton = New DevExpress.XtraEditors.SimpleButton()
        Me.AutoStartToggle = New DevExpress.XtraEditors.ToggleSwitch()
        Me.CloseButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SettingsButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ClockLabel = New DevExpress.XtraEditors.LabelControl()
        Me.EndTimeEdit = New DevExpress.XtraEditors.TimeEdit()
        Me.StartTimeEdit = New DevExpress.XtraEditors.TimeEdit()
        Me.LogGrid = New DevExpress.XtraGrid.GridControl()
        Me.LogCollection = New DevExpress.Xpo.XPCollection(Me.components)
        Me.LogView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FirstColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SecondColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ThirdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FourthColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FifthColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusLabel = New DevExpress.XtraEditors.LabelControl()
        Me.CancelButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ProgressBar = New DevExpress.XtraEditors.ProgressBarControl()
        Me.SyncButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RootGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SyncItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CancelItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProgressGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.StatusItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProgressItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TabbedGroup = New DevExpress.XtraLayout.TabbedControlGroup()
        Me.SettingsGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SettingsButtonItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TopSpacer = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.CloseItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LeftLabelItem = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.RightLabelItem = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.TestItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SideLabelItem = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.TokenItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GridTab = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.GridItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TasksTab = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.SpacerItem = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.StartTimeGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.StartTimeItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EndTimeGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EndTimeItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.AboutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ToggleItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BottomSpacer = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.BackupItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RightSpacer = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.ClockItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.AlertControl = New DevExpress.XtraBars.Alerter.AlertControl(Me.components)
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Taskbar = New DevExpress.Utils.Taskbar.TaskbarAssistant()
        Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.Session, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl.SuspendLayout()
        CType(Me.TokenEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AutoStartToggle.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndTimeEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StartTimeEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SyncItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CancelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabbedGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingsGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SettingsButtonItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TopSpacer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CloseItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LeftLabelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightLabelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TestItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SideLabelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TokenItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TasksTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpacerItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StartTimeGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StartTimeItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndTimeGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EndTimeItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AboutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToggleItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BottomSpacer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackupItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RightSpacer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClockItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Session
        '
        Me.Session.AutoCreateOption = DevExpress.Xpo.DB.AutoCreateOption.None
        '
        'LayoutControl
        '
        Me.LayoutControl.AllowCustomization = False
        Me.LayoutControl.Controls.Add(Me.TokenEdit)
        Me.LayoutControl.Controls.Add(Me.BackupButton)
        Me.LayoutControl.Controls.Add(Me.TestButton)
        Me.LayoutControl.Controls.Add(Me.AutoStartToggle)
        Me.LayoutControl.Controls.Add(Me.CloseButton)
        Me.LayoutControl.Controls.Add(Me.SettingsButton)
        Me.LayoutControl.Controls.Add(Me.ClockLabel)
        Me.LayoutControl.Controls.Add(Me.EndTimeEdit)
        Me.LayoutControl.Controls.Add(Me.StartTimeEdit)
        Me.LayoutControl.Controls.Add(Me.LogGrid)
        Me.LayoutControl.Controls.Add(Me.StatusLabel)
        Me.LayoutControl.Controls.Add(Me.CancelButton)
        Me.LayoutControl.Controls.Add(Me.ProgressBar)
        Me.LayoutControl.Controls.Add(Me.SyncButton)
        Me.LayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl.Name = StringResources.GetString(-393305902)
        Me.LayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(1057, 180, 650, 400)
        Me.LayoutControl.OptionsView.HighlightFocusedItem = True
        Me.LayoutControl.Root = Me.RootGroup
        Me.LayoutControl.Size = New System.Drawing.Size(743, 441)
        Me.LayoutControl.TabIndex = 0
        Me.LayoutControl.Text = StringResources.GetString(-393305902)
        '
        'TokenEdit
        '
        Me.TokenEdit.Location = New System.Drawing.Point(24, 151)
        Me.TokenEdit.Name = StringResources.GetString(-393301641)
        Me.TokenEdit.Properties.Appearance.FontSizeDelta = 2
        Me.TokenEdit.Properties.Appearance.FontStyleDelta = System.Drawing.FontStyle.Bold
        Me.TokenEdit.Properties.Appearance.Options.UseFont = True
        EditorButtonImageOptions1.SvgImage = ImageResources.qg()
        EditorButtonImageOptions1.SvgImageSize = New System.Drawing.Size(16, 16)
        Me.TokenEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, False, EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, "", Nothing, Nothing, DevExpress.Utils.ToolTipAnchor.[Default])})
        Me.TokenEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.TokenEdit.Size = New System.Drawing.Size(695, 24)
        Me.TokenEdit.StyleController = Me.LayoutControl
        Me.TokenEdit.TabIndex = 17
        '
        'BackupButton
        '
        Me.BackupButton.ImageOptions.Image = ImageResources.qi()
        Me.BackupButton.Location = New System.Drawing.Point(24, 165)
        Me.BackupButton.Name = StringResources.GetString(-393301664)
        Me.BackupButton.Size = New System.Drawing.Size(345, 36)
        Me.BackupButton.StyleController = Me.LayoutControl
        Me.BackupButton.TabIndex = 16
        Me.BackupButton.Text = StringResources.GetString(-393301667)
        '
        'TestButton
        '
        Me.TestButton.ImageOptions.Image = ImageResources.qm()
        Me.TestButton.Location = New System.Drawing.Point(374, 227)
        Me.TestButton.Name = StringResources.GetString(-393301682)
        Me.TestButton.Size = New System.Drawing.Size(345, 36)
        Me.TestButton.StyleController = Me.LayoutControl
        Me.TestButton.TabIndex = 15
        Me.TestButton.Text = StringResources.GetString(-393301721)
        '
        'AutoStartToggle
        '
        Me.AutoStartToggle.Location = New System.Drawing.Point(24, 143)
        Me.AutoStartToggle.Name = StringResources.GetString(-393301733)
        Me.AutoStartToggle.Properties.OffText = StringResources.GetString(-393301769)
        Me.AutoStartToggle.Properties.OnText = StringResources.GetString(-393301793)
        Me.AutoStartToggle.Size = New System.Drawing.Size(695, 18)
        Me.AutoStartToggle.StyleController = Me.LayoutControl
        Me.AutoStartToggle.TabIndex = 14
        '
        'CloseButton
        '
        Me.CloseButton.ImageOptions.Image = ImageResources.qn()
        Me.CloseButton.Location = New System.Drawing.Point(374, 341)
        Me.CloseButton.Name = StringResources.GetString(-393301848)
        Me.CloseButton.Size = New System.Drawing.Size(345, 36)
        Me.CloseButton.StyleController = Me.LayoutControl
        Me.CloseButton.TabIndex = 13
        Me.CloseButton.Text = StringResources.GetString(-393301886)
        '
        'SettingsButton
        '
        Me.SettingsButton.ImageOptions.Image = ImageResources.qk()
        Me.SettingsButton.Location = New System.Drawing.Point(374, 187)
        Me.SettingsButton.Name = StringResources.GetString(-393301915)
        Me.SettingsButton.Size = New System.Drawing.Size(345, 36)
        Me.SettingsButton.StyleController = Me.LayoutControl
        Me.SettingsButton.TabIndex = 12
        Me.SettingsButton.Text = StringResources.GetString(-393301924)
        '
        'ClockLabel
        '
        Me.ClockLabel.Location = New System.Drawing.Point(12, 12)
        Me.ClockLabel.Name = StringResources.GetString(-393301960)
        Me.ClockLabel.Size = New System.Drawing.Size(66, 13)
        Me.ClockLabel.StyleController = Me.LayoutControl
        Me.ClockLabel.TabIndex = 11
        Me.ClockLabel.Text = StringResources.GetString(-393305170)
        '
        'EndTimeEdit
        '
        Me.EndTimeEdit.EditValue = New Date(2017, 8, 9, 0, 0, 0, 0)
        Me.EndTimeEdit.Location = New System.Drawing.Point(274, 249)
        Me.EndTimeEdit.Name = StringResources.GetString(-393301975)
        Me.EndTimeEdit.Properties.Appearance.FontSizeDelta = 2
        Me.EndTimeEdit.Properties.Appearance.Options.UseFont = True
        Me.EndTimeEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.EndTimeEdit.Properties.TimeEditStyle = DevExpress.XtraEditors.Repository.TimeEditStyle.TouchUI
        Me.EndTimeEdit.Properties.ValidateOnEnterKey = True
        Me.EndTimeEdit.Size = New System.Drawing.Size(433, 24)
        Me.EndTimeEdit.StyleController = Me.LayoutControl
        Me.EndTimeEdit.TabIndex = 10
        '
        'StartTimeEdit
        '
        Me.StartTimeEdit.EditValue = New Date(2017, 8, 9, 0, 0, 0, 0)
        Me.StartTimeEdit.Location = New System.Drawing.Point(274, 176)
        Me.StartTimeEdit.Name = StringResources.GetString(-393301987)
        Me.StartTimeEdit.Properties.Appearance.FontSizeDelta = 2
        Me.StartTimeEdit.Properties.Appearance.Options.UseFont = True
        Me.StartTimeEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.StartTimeEdit.Properties.TimeEditStyle = DevExpress.XtraEditors.Repository.TimeEditStyle.TouchUI
        Me.StartTimeEdit.Properties.ValidateOnEnterKey = True
        Me.StartTimeEdit.Size = New System.Drawing.Size(433, 24)
        Me.StartTimeEdit.StyleController = Me.LayoutControl
        Me.StartTimeEdit.TabIndex = 9
        '
        'LogGrid
        '
        Me.LogGrid.Cursor = System.Windows.Forms.Cursors.[Default]
        Me.LogGrid.DataSource = Me.LogCollection
        Me.LogGrid.Location = New System.Drawing.Point(24, 159)
        Me.LogGrid.MainView = Me.LogView
        Me.LogGrid.Name = StringResources.GetString(-393302015)
        Me.LogGrid.Size = New System.Drawing.Size(695, 218)
        Me.LogGrid.TabIndex = 8
        Me.LogGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LogView})
        '
        'LogCollection
        '
        Me.LogCollection.ObjectType = GetType(synoTro.nfbka_db.log)
        Me.LogCollection.Session = Me.Session
        Me.LogCollection.Sorting.AddRange(New DevExpress.Xpo.SortProperty() {New DevExpress.Xpo.SortProperty(StringResources.GetString(-393300996), DevExpress.Xpo.DB.SortingDirection.Descending)})
        Me.LogCollection.TopReturnedObjects = 10
        '
        'LogView
        '
        Me.LogView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.FirstColumn, Me.SecondColumn, Me.ThirdColumn, Me.FourthColumn, Me.FifthColumn})
        Me.LogView.GridControl = Me.LogGrid
        Me.LogView.Name = StringResources.GetString(-393301014)
        Me.LogView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.LogView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.LogView.OptionsBehavior.[ReadOnly] = True
        Me.LogView.OptionsView.ShowGroupPanel = False
        '
        'FirstColumn
        '
        Me.FirstColumn.FieldName = StringResources.GetString(-393301030)
        Me.FirstColumn.Name = StringResources.GetString(-393301068)
        Me.FirstColumn.Visible = True
        Me.FirstColumn.VisibleIndex = 1
        Me.FirstColumn.Width = 113
        '
        'SecondColumn
        '
        Me.SecondColumn.Caption = StringResources.GetString(-393301087)
        Me.SecondColumn.FieldName = StringResources.GetString(-393301101)
        Me.SecondColumn.Name = StringResources.GetString(-393301108)
        Me.SecondColumn.Visible = True
        Me.SecondColumn.VisibleIndex = 2
        Me.SecondColumn.Width = 214
        '
        'ThirdColumn
        '
        Me.ThirdColumn.Caption = StringResources.GetString(-393301128)
        Me.ThirdColumn.FieldName = StringResources.GetString(-393301140)
        Me.ThirdColumn.Name = StringResources.GetString(-393301168)
        Me.ThirdColumn.Visible = True
        Me.ThirdColumn.VisibleIndex = 0
        Me.ThirdColumn.Width = 86
        '
        'FourthColumn
        '
        Me.FourthColumn.Caption = StringResources.GetString(-393301177)
        Me.FourthColumn.DisplayFormat.FormatString = StringResources.GetString(-393301199)
        Me.FourthColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.FourthColumn.FieldName = StringResources.GetString(-393301191)
        Me.FourthColumn.Name = StringResources.GetString(-393301206)
        Me.FourthColumn.Visible = True
        Me.FourthColumn.VisibleIndex = 3
        Me.FourthColumn.Width = 129
        '
        'FifthColumn
        '
        Me.FifthColumn.Caption = StringResources.GetString(-393301242)
        Me.FifthColumn.DisplayFormat.FormatString = StringResources.GetString(-393301199)
        Me.FifthColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.FifthColumn.FieldName = StringResources.GetString(-393301258)
        Me.FifthColumn.Name = StringResources.GetString(-393301275)
        Me.FifthColumn.Visible = True
        Me.FifthColumn.VisibleIndex = 4
        Me.FifthColumn.Width = 135
        '
        'StatusLabel
        '
        Me.StatusLabel.Location = New System.Drawing.Point(12, 69)
        Me.StatusLabel.Name = StringResources.GetString(-393301289)
        Me.StatusLabel.Size = New System.Drawing.Size(61, 13)
        Me.StatusLabel.StyleController = Me.LayoutControl
        Me.StatusLabel.TabIndex = 7
        Me.StatusLabel.Text = StringResources.GetString(-393301298)
        '
        'CancelButton
        '
        Me.CancelButton.ImageOptions.Image = ImageResources.qe()
        Me.CancelButton.Location = New System.Drawing.Point(12, 393)
        Me.CancelButton.Name = StringResources.GetString(-393301319)
        Me.CancelButton.Size = New System.Drawing.Size(719, 36)
        Me.CancelButton.StyleController = Me.LayoutControl
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = StringResources.GetString(-393301329)
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 86)
        Me.ProgressBar.Name = StringResources.GetString(-393301373)
        Me.ProgressBar.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
        Me.ProgressBar.Properties.ShowTitle = True
        Me.ProgressBar.ShowProgressInTaskBar = True
        Me.ProgressBar.Size = New System.Drawing.Size(719, 18)
        Me.ProgressBar.StyleController = Me.LayoutControl
        Me.ProgressBar.TabIndex = 5
        '
        'SyncButton
        '
        Me.SyncButton.ImageOptions.Image = ImageResources.qf()
        Me.SyncButton.Location = New System.Drawing.Point(12, 29)
        Me.SyncButton.Name = StringResources.GetString(-393301403)
        Me.SyncButton.Size = New System.Drawing.Size(719, 36)
        Me.SyncButton.StyleController = Me.LayoutControl
        Me.SyncButton.TabIndex = 4
        Me.SyncButton.Text = StringResources.GetString(-393301412)
        '
        'RootGroup
        '
        Me.RootGroup.CustomizationFormText = StringResources.GetString(-393299544)
        Me.RootGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootGroup.GroupBordersVisible = False
        Me.RootGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SyncItem, Me.CancelItem, Me.ProgressGroup, Me.TabbedGroup, Me.ClockItem})
        Me.RootGroup.Name = StringResources.GetString(-393305359)
        Me.RootGroup.Size = New System.Drawing.Size(743, 441)
        Me.RootGroup.TextVisible = False
        '
        'SyncItem
        '
        Me.SyncItem.Control = Me.SyncButton
        Me.SyncItem.CustomizationFormText = StringResources.GetString(-393305372)
        Me.SyncItem.Location = New System.Drawing.Point(0, 17)
        Me.SyncItem.Name = StringResources.GetString(-393305372)
        Me.SyncItem.Size = New System.Drawing.Size(723, 40)
        Me.SyncItem.TextSize = New System.Drawing.Size(0, 0)
        Me.SyncItem.TextVisible = False
        '
        'CancelItem
        '
        Me.CancelItem.Control = Me.CancelButton
        Me.CancelItem.CustomizationFormText = StringResources.GetString(-393305379)
        Me.CancelItem.Location = New System.Drawing.Point(0, 381)
        Me.CancelItem.Name = StringResources.GetString(-393305379)
        Me.CancelItem.Size = New System.Drawing.Size(723, 40)
        Me.CancelItem.TextSize = New System.Drawing.Size(0, 0)
        Me.CancelItem.TextVisible = False
        '
        'ProgressGroup
        '
        Me.ProgressGroup.CustomizationFormText = StringResources.GetString(-393301431)
        Me.ProgressGroup.GroupBordersVisible = False
        Me.ProgressGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.StatusItem, Me.ProgressItem})
        Me.ProgressGroup.Location = New System.Drawing.Point(0, 57)
        Me.ProgressGroup.Name = StringResources.GetString(-393301431)
        Me.ProgressGroup.Size = New System.Drawing.Size(723, 39)
        '
        'StatusItem
        '
        Me.StatusItem.Control = Me.StatusLabel
        Me.StatusItem.CustomizationFormText = StringResources.GetString(-393305418)
        Me.StatusItem.Location = New System.Drawing.Point(0, 0)
        Me.StatusItem.Name = StringResources.GetString(-393305418)
        Me.StatusItem.Size = New System.Drawing.Size(723, 17)
        Me.StatusItem.TextSize = New System.Drawing.Size(0, 0)
        Me.StatusItem.TextVisible = False
        '
        'ProgressItem
        '
        Me.ProgressItem.Control = Me.ProgressBar
        Me.ProgressItem.CustomizationFormText = StringResources.GetString(-393301468)
        Me.ProgressItem.Location = New System.Drawing.Point(0, 17)
        Me.ProgressItem.Name = StringResources.GetString(-393301468)
        Me.ProgressItem.Size = New System.Drawing.Size(723, 22)
        Me.ProgressItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ProgressItem.TextVisible = False
        '
        'TabbedGroup
        '
        Me.TabbedGroup.CustomizationFormText = StringResources.GetString(-393301487)
        Me.TabbedGroup.Location = New System.Drawing.Point(0, 96)
        Me.TabbedGroup.Name = StringResources.GetString(-393301487)
        Me.TabbedGroup.SelectedTabPage = Me.SettingsGroup
        Me.TabbedGroup.Size = New System.Drawing.Size(723, 285)
        Me.TabbedGroup.TabPages.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.GridTab, Me.TasksTab, Me.SettingsGroup, Me.AboutGroup})
        '
        'SettingsGroup
        '
        Me.SettingsGroup.CustomizationFormText = StringResources.GetString(-393301493)
        Me.SettingsGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SettingsButtonItem, Me.TopSpacer, Me.CloseItem, Me.LeftLabelItem, Me.RightLabelItem, Me.TestItem, Me.SideLabelItem, Me.TokenItem})
        Me.SettingsGroup.Location = New System.Drawing.Point(0, 0)
        Me.SettingsGroup.Name = StringResources.GetString(-393300487)
        Me.SettingsGroup.Size = New System.Drawing.Size(699, 238)
        Me.SettingsGroup.Text = StringResources.GetString(-393301493)
        '
        'SettingsButtonItem
        '
        Me.SettingsButtonItem.Control = Me.SettingsButton
        Me.SettingsButtonItem.CustomizationFormText = StringResources.GetString(-393300502)
        Me.SettingsButtonItem.Location = New System.Drawing.Point(350, 44)
        Me.SettingsButtonItem.Name = StringResources.GetString(-393300502)
        Me.SettingsButtonItem.Size = New System.Drawing.Size(349, 40)
        Me.SettingsButtonItem.TextSize = New System.Drawing.Size(0, 0)
        Me.SettingsButtonItem.TextVisible = False
        '
        'TopSpacer
        '
        Me.TopSpacer.AllowHotTrack = False
        Me.TopSpacer.CustomizationFormText = StringResources.GetString(-393305564)
        Me.TopSpacer.Location = New System.Drawing.Point(0, 124)
        Me.TopSpacer.Name = StringResources.GetString(-393305564)
        Me.TopSpacer.Size = New System.Drawing.Size(699, 74)
        Me.TopSpacer.TextSize = New System.Drawing.Size(0, 0)
        '
        'CloseItem
        '
        Me.CloseItem.Control = Me.CloseButton
        Me.CloseItem.CustomizationFormText = StringResources.GetString(-393300541)
        Me.CloseItem.Location = New System.Drawing.Point(350, 198)
        Me.CloseItem.Name = StringResources.GetString(-393300541)
        Me.CloseItem.Size = New System.Drawing.Size(349, 40)
        Me.CloseItem.TextSize = New System.Drawing.Size(0, 0)
        Me.CloseItem.TextVisible = False
        '
        'LeftLabelItem
        '
        Me.LeftLabelItem.AllowHotTrack = False
        Me.LeftLabelItem.CustomizationFormText = StringResources.GetString(-393300572)
        Me.LeftLabelItem.Location = New System.Drawing.Point(0, 44)
        Me.LeftLabelItem.Name = StringResources.GetString(-393300611)
        Me.LeftLabelItem.Size = New System.Drawing.Size(350, 40)
        Me.LeftLabelItem.Text = StringResources.GetString(-393300572)
        Me.LeftLabelItem.TextSize = New System.Drawing.Size(226, 13)
        '
        'RightLabelItem
        '
        Me.RightLabelItem.AllowHotTrack = False
        Me.RightLabelItem.AllowHtmlStringInCaption = True
        Me.RightLabelItem.AppearanceItemCaption.Options.UseTextOptions = True
        Me.RightLabelItem.AppearanceItemCaption.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.RightLabelItem.CustomizationFormText = StringResources.GetString(-393300652)
        Me.RightLabelItem.Location = New System.Drawing.Point(0, 198)
        Me.RightLabelItem.Name = StringResources.GetString(-393300709)
        Me.RightLabelItem.Size = New System.Drawing.Size(350, 40)
        Me.RightLabelItem.Text = StringResources.GetString(-393300652)
        Me.RightLabelItem.TextSize = New System.Drawing.Size(226, 26)
        '
        'TestItem
        '
        Me.TestItem.Control = Me.TestButton
        Me.TestItem.CustomizationFormText = StringResources.GetString(-393300750)
        Me.TestItem.Location = New System.Drawing.Point(350, 84)
        Me.TestItem.Name = StringResources.GetString(-393300750)
        Me.TestItem.Size = New System.Drawing.Size(349, 40)
        Me.TestItem.TextSize = New System.Drawing.Size(0, 0)
        Me.TestItem.TextVisible = False
        '
        'SideLabelItem
        '
        Me.SideLabelItem.AllowHotTrack = False
        Me.SideLabelItem.CustomizationFormText = StringResources.GetString(-393300780)
        Me.SideLabelItem.Location = New System.Drawing.Point(0, 84)
        Me.SideLabelItem.Name = StringResources.GetString(-393300816)
        Me.SideLabelItem.Size = New System.Drawing.Size(350, 40)
        Me.SideLabelItem.Text = StringResources.GetString(-393300780)
        Me.SideLabelItem.TextSize = New System.Drawing.Size(226, 13)
        '
        'TokenItem
        '
        Me.TokenItem.Control = Me.TokenEdit
        Me.TokenItem.Location = New System.Drawing.Point(0, 0)
        Me.TokenItem.Name = StringResources.GetString(-393300817)
        Me.TokenItem.Padding = New DevExpress.XtraLayout.Utils.Padding(2, 2, 10, 10)
        Me.TokenItem.Size = New System.Drawing.Size(699, 44)
        Me.TokenItem.TextSize = New System.Drawing.Size(0, 0)
        Me.TokenItem.TextVisible = False
        '
        'GridTab
        '
        Me.GridTab.CustomizationFormText = StringResources.GetString(-393300863)
        Me.GridTab.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.GridItem})
        Me.GridTab.Location = New System.Drawing.Point(0, 0)
        Me.GridTab.Name = StringResources.GetString(-393300863)
        Me.GridTab.Size = New System.Drawing.Size(699, 238)
        Me.GridTab.Text = StringResources.GetString(-393300874)
        '
        'GridItem
        '
        Me.GridItem.Control = Me.LogGrid
        Me.GridItem.CustomizationFormText = StringResources.GetString(-393300872)
        Me.GridItem.Location = New System.Drawing.Point(0, 0)
        Me.GridItem.Name = StringResources.GetString(-393305445)
        Me.GridItem.Size = New System.Drawing.Size(699, 238)
        Me.GridItem.Text = StringResources.GetString(-393300872)
        Me.GridItem.TextLocation = DevExpress.Utils.Locations.Left
        Me.GridItem.TextSize = New System.Drawing.Size(226, 13)
        '
        'TasksTab
        '
        Me.TasksTab.CustomizationFormText = StringResources.GetString(-393300899)
        Me.TasksTab.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SpacerItem, Me.StartTimeGroup, Me.EndTimeGroup})
        Me.TasksTab.Location = New System.Drawing.Point(0, 0)
        Me.TasksTab.Name = StringResources.GetString(-393300899)
        Me.TasksTab.Size = New System.Drawing.Size(699, 238)
        Me.TasksTab.Text = StringResources.GetString(-393300920)
        '
        'SpacerItem
        '
        Me.SpacerItem.AllowHotTrack = False
        Me.SpacerItem.CustomizationFormText = StringResources.GetString(-393305522)
        Me.SpacerItem.Location = New System.Drawing.Point(0, 146)
        Me.SpacerItem.Name = StringResources.GetString(-393305522)
        Me.SpacerItem.Size = New System.Drawing.Size(699, 92)
        Me.SpacerItem.TextSize = New System.Drawing.Size(0, 0)
        '
        'StartTimeGroup
        '
        Me.StartTimeGroup.CustomizationFormText = StringResources.GetString(-393300947)
        Me.StartTimeGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.StartTimeItem})
        Me.StartTimeGroup.Location = New System.Drawing.Point(0, 0)
        Me.StartTimeGroup.Name = StringResources.GetString(-393300989)
        Me.StartTimeGroup.Size = New System.Drawing.Size(699, 73)
        Me.StartTimeGroup.Text = StringResources.GetString(-393300947)
        '
        'StartTimeItem
        '
        Me.StartTimeItem.Control = Me.StartTimeEdit
        Me.StartTimeItem.CustomizationFormText = StringResources.GetString(-393305476)
        Me.StartTimeItem.Location = New System.Drawing.Point(0, 0)
        Me.StartTimeItem.Name = StringResources.GetString(-393305476)
        Me.StartTimeItem.Size = New System.Drawing.Size(675, 28)
        Me.StartTimeItem.Text = StringResources.GetString(-393299995)
        Me.StartTimeItem.TextSize = New System.Drawing.Size(226, 13)
        '
        'EndTimeGroup
        '
        Me.EndTimeGroup.CustomizationFormText = StringResources.GetString(-393299985)
        Me.EndTimeGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EndTimeItem})
        Me.EndTimeGroup.Location = New System.Drawing.Point(0, 73)
        Me.EndTimeGroup.Name = StringResources.GetString(-393300019)
        Me.EndTimeGroup.Size = New System.Drawing.Size(699, 73)
        Me.EndTimeGroup.Text = StringResources.GetString(-393299985)
        '
        'EndTimeItem
        '
        Me.EndTimeItem.Control = Me.EndTimeEdit
        Me.EndTimeItem.CustomizationFormText = StringResources.GetString(-393299995)
        Me.EndTimeItem.Location = New System.Drawing.Point(0, 0)
        Me.EndTimeItem.Name = StringResources.GetString(-393305515)
        Me.EndTimeItem.Size = New System.Drawing.Size(675, 28)
        Me.EndTimeItem.Text = StringResources.GetString(-393299995)
        Me.EndTimeItem.TextSize = New System.Drawing.Size(226, 13)
        '
        'AboutGroup
        '
        Me.AboutGroup.CustomizationFormText = StringResources.GetString(-393300057)
        Me.AboutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ToggleItem, Me.BottomSpacer, Me.BackupItem, Me.RightSpacer})
        Me.AboutGroup.Location = New System.Drawing.Point(0, 0)
        Me.AboutGroup.Name = StringResources.GetString(-393300078)
        Me.AboutGroup.Size = New System.Drawing.Size(699, 238)
        Me.AboutGroup.Text = StringResources.GetString(-393300057)
        '
        'ToggleItem
        '
        Me.ToggleItem.Control = Me.AutoStartToggle
        Me.ToggleItem.CustomizationFormText = StringResources.GetString(-393300108)
        Me.ToggleItem.Location = New System.Drawing.Point(0, 0)
        Me.ToggleItem.Name = StringResources.GetString(-393300108)
        Me.ToggleItem.Size = New System.Drawing.Size(699, 22)
        Me.ToggleItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ToggleItem.TextVisible = False
        '
        'BottomSpacer
        '
        Me.BottomSpacer.AllowHotTrack = False
        Me.BottomSpacer.CustomizationFormText = StringResources.GetString(-393300114)
        Me.BottomSpacer.Location = New System.Drawing.Point(0, 62)
        Me.BottomSpacer.Name = StringResources.GetString(-393300114)
        Me.BottomSpacer.Size = New System.Drawing.Size(699, 176)
        Me.BottomSpacer.TextSize = New System.Drawing.Size(0, 0)
        '
        'BackupItem
        '
        Me.BackupItem.Control = Me.BackupButton
        Me.BackupItem.Location = New System.Drawing.Point(0, 22)
        Me.BackupItem.Name = StringResources.GetString(-393300156)
        Me.BackupItem.Size = New System.Drawing.Size(349, 40)
        Me.BackupItem.TextSize = New System.Drawing.Size(0, 0)
        Me.BackupItem.TextVisible = False
        '
        'RightSpacer
        '
        Me.RightSpacer.AllowHotTrack = False
        Me.RightSpacer.Location = New System.Drawing.Point(349, 22)
        Me.RightSpacer.Name = StringResources.GetString(-393300162)
        Me.RightSpacer.Size = New System.Drawing.Size(350, 40)
        Me.RightSpacer.TextSize = New System.Drawing.Size(0, 0)
        '
        'ClockItem
        '
        Me.ClockItem.Control = Me.ClockLabel
        Me.ClockItem.CustomizationFormText = StringResources.GetString(-393300204)
        Me.ClockItem.Location = New System.Drawing.Point(0, 0)
        Me.ClockItem.Name = StringResources.GetString(-393300204)
        Me.ClockItem.Size = New System.Drawing.Size(723, 17)
        Me.ClockItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ClockItem.TextVisible = False
        '
        'TrayIcon
        '
        Me.TrayIcon.Icon = CType(resources.GetObject(StringResources.GetString(-393300211)), System.Drawing.Icon)
        Me.TrayIcon.Text = StringResources.GetString(-393311536)
        Me.TrayIcon.Visible = True
        '
        'Taskbar
        '
        Me.Taskbar.ParentControl = Me
        '
        'ExitTimer
        '
        Me.ExitTimer.Interval = 1000
        '
        'BackupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 441)
        Me.Controls.Add(Me.LayoutControl)
        Me.IconOptions.Icon = CType(resources.GetObject(StringResources.GetString(-393300252)), System.Drawing.Icon)
        Me.Name = StringResources.GetString(-393300261)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringResources.GetString(-393300279)
        CType(Me.Session, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl.ResumeLayout(False)
        CType(Me.TokenEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AutoStartToggle.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndTimeEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StartTimeEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SyncItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CancelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabbedGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingsGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SettingsButtonItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TopSpacer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CloseItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LeftLabelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightLabelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TestItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SideLabelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TokenItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TasksTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpacerItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StartTimeGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StartTimeItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndTimeGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EndTimeItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AboutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToggleItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BottomSpacer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackupItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RightSpacer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClockItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Session As DevExpress.Xpo.Session
    Friend WithEvents LayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents RootGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SyncButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SyncItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProgressBar As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents ProgressItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CancelButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents CancelItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents StatusLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProgressGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents StatusItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents AlertControl As DevExpress.XtraBars.Alerter.AlertControl
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents Taskbar As DevExpress.Utils.Taskbar.TaskbarAssistant
    Friend WithEvents LogGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents LogView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LogCollection As DevExpress.Xpo.XPCollection
    Friend WithEvents FirstColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SecondColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ThirdColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FourthColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents FifthColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TabbedGroup As DevExpress.XtraLayout.TabbedControlGroup
    Friend WithEvents TasksTab As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GridTab As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GridItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents StartTimeEdit As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents StartTimeItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SpacerItem As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents StartTimeGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EndTimeEdit As DevExpress.XtraEditors.TimeEdit
    Friend WithEvents EndTimeGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EndTimeItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
    Friend WithEvents ClockLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ClockItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CloseButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SettingsButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SettingsGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents SettingsButtonItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TopSpacer As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents CloseItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LeftLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents RightLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents AboutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents AutoStartToggle As DevExpress.XtraEditors.ToggleSwitch
    Friend WithEvents ToggleItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BottomSpacer As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents TestButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TestItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SideLabelItem As DevExpress.XtraLayout.SimpleLabelItem
    Friend WithEvents BackupButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents BackupItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents RightSpacer As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents TokenEdit As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents TokenItem As DevExpress.XtraLayout.LayoutControlItem

End Class
