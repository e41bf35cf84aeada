Partial Class TORRATIA2ArchiveForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TORRATIA2ArchiveForm))
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.DataGridView = New System.Windows.Forms.DataGridView()
        Me.RQDataColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArchiveIndexColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArchiveTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VFColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ArchiveUpTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DVFColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DVRColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DUpTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NoPowerColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RQData = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TSAddressLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSAddressComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSPortLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSPortComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.TSSpeedLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSSpeedComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ProtocolLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSProtocolComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ConnectionToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TSButtonModemConnect = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonModemDisconnect = New System.Windows.Forms.ToolStripButton()
        Me.TSTextBoxPhoneNumber = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSParityLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSParityComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.TSLabelWaitTimeout = New System.Windows.Forms.ToolStripLabel()
        Me.TSLabelReceiveTimeOut = New System.Windows.Forms.ToolStripLabel()
        Me.ArcToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TSStartButton = New System.Windows.Forms.ToolStripButton()
        Me.TSStopButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSModeLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSModeComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSStartLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSStartTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.TSStopLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSStopTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.TSStepLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSStepComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.TSTimeStepComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripCurrentValues = New System.Windows.Forms.ToolStrip()
        Me.TSButtonCurrentValues = New System.Windows.Forms.ToolStripButton()
        Me.TSButtonStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLSN = New System.Windows.Forms.ToolStripLabel()
        Me.TSLSNV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLDu = New System.Windows.Forms.ToolStripLabel()
        Me.TSLDuV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLQ = New System.Windows.Forms.ToolStripLabel()
        Me.TSLQV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLVf = New System.Windows.Forms.ToolStripLabel()
        Me.TSLVfV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLVr = New System.Windows.Forms.ToolStripLabel()
        Me.TSLVrV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLTn = New System.Windows.Forms.ToolStripLabel()
        Me.TSLTnV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLTp = New System.Windows.Forms.ToolStripLabel()
        Me.TSLTpD = New System.Windows.Forms.ToolStripLabel()
        Me.TSLTpT = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSLNa = New System.Windows.Forms.ToolStripLabel()
        Me.TSLNaV = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCopyButton = New System.Windows.Forms.ToolStripButton()
        Me.ValuesBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.TSDeviceLabel = New System.Windows.Forms.ToolStripLabel()
        Me.TSDeviceComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.TSAddDeviceButton = New System.Windows.Forms.ToolStripButton()
        Me.TSDeleteDeviceButton = New System.Windows.Forms.ToolStripButton()
        Me.TSLinkLogoLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSDeleteEmptyButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSCSVExportButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TSCfgButton = New System.Windows.Forms.ToolStripButton()
        Me.TSClearBeforeReadButton = New System.Windows.Forms.ToolStripButton()
        Me.TSBCVPanel = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConnectionToolStrip.SuspendLayout()
        Me.ArcToolStrip.SuspendLayout()
        Me.ToolStripCurrentValues.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerReportsProgress = True
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'DataGridView
        '
        Me.DataGridView.AllowUserToAddRows = False
        Me.DataGridView.AllowUserToDeleteRows = False
        Me.DataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RQDataColumn, Me.ArchiveIndexColumn, Me.ArchiveTimeColumn, Me.VFColumn, Me.VRColumn, Me.ArchiveUpTimeColumn, Me.DTimeColumn, Me.DVFColumn, Me.DVRColumn, Me.DUpTimeColumn, Me.NoPowerColumn, Me.RQData})
        Me.DataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView.Location = New System.Drawing.Point(0, 108)
        Me.DataGridView.Name = "DataGridView"
        Me.DataGridView.ReadOnly = True
        Me.DataGridView.RowHeadersWidth = 20
        Me.DataGridView.Size = New System.Drawing.Size(1106, 429)
        Me.DataGridView.TabIndex = 6
        '
        'RQDataColumn
        '
        DataGridViewCellStyle1.NullValue = Nothing
        Me.RQDataColumn.DefaultCellStyle = DataGridViewCellStyle1
        Me.RQDataColumn.HeaderText = "Запрошенное время"
        Me.RQDataColumn.MinimumWidth = 6
        Me.RQDataColumn.Name = "RQDataColumn"
        Me.RQDataColumn.ReadOnly = True
        '
        'ArchiveIndexColumn
        '
        DataGridViewCellStyle2.Format = "N0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.ArchiveIndexColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.ArchiveIndexColumn.HeaderText = "Индекс записи"
        Me.ArchiveIndexColumn.MinimumWidth = 6
        Me.ArchiveIndexColumn.Name = "ArchiveIndexColumn"
        Me.ArchiveIndexColumn.ReadOnly = True
        '
        'ArchiveTimeColumn
        '
        DataGridViewCellStyle3.Format = "G"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.ArchiveTimeColumn.DefaultCellStyle = DataGridViewCellStyle3
        Me.ArchiveTimeColumn.HeaderText = "Время записи"
        Me.ArchiveTimeColumn.MinimumWidth = 6
        Me.ArchiveTimeColumn.Name = "ArchiveTimeColumn"
        Me.ArchiveTimeColumn.ReadOnly = True
        '
        'VFColumn
        '
        DataGridViewCellStyle4.Format = "N6"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.VFColumn.DefaultCellStyle = DataGridViewCellStyle4
        Me.VFColumn.HeaderText = "Накопленный прямой объем, м³"
        Me.VFColumn.MinimumWidth = 6
        Me.VFColumn.Name = "VFColumn"
        Me.VFColumn.ReadOnly = True
        '
        'VRColumn
        '
        DataGridViewCellStyle5.Format = "N6"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.VRColumn.DefaultCellStyle = DataGridViewCellStyle5
        Me.VRColumn.HeaderText = "Накопленный обратный объем, м³"
        Me.VRColumn.MinimumWidth = 6
        Me.VRColumn.Name = "VRColumn"
        Me.VRColumn.ReadOnly = True
        '
        'ArchiveUpTimeColumn
        '
        Me.ArchiveUpTimeColumn.HeaderText = "Время наработки"
        Me.ArchiveUpTimeColumn.MinimumWidth = 6
        Me.ArchiveUpTimeColumn.Name = "ArchiveUpTimeColumn"
        Me.ArchiveUpTimeColumn.ReadOnly = True
        '
        'DTimeColumn
        '
        Me.DTimeColumn.HeaderText = "Приращение времени"
        Me.DTimeColumn.MinimumWidth = 6
        Me.DTimeColumn.Name = "DTimeColumn"
        Me.DTimeColumn.ReadOnly = True
        '
        'DVFColumn
        '
        DataGridViewCellStyle6.Format = "N6"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.DVFColumn.DefaultCellStyle = DataGridViewCellStyle6
        Me.DVFColumn.HeaderText = "Приращение накопленного прямого объема, м³"
        Me.DVFColumn.MinimumWidth = 6
        Me.DVFColumn.Name = "DVFColumn"
        Me.DVFColumn.ReadOnly = True
        '
        'DVRColumn
        '
        DataGridViewCellStyle7.Format = "N6"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.DVRColumn.DefaultCellStyle = DataGridViewCellStyle7
        Me.DVRColumn.HeaderText = "Приращение накопленного обратного объема, м³"
        Me.DVRColumn.MinimumWidth = 6
        Me.DVRColumn.Name = "DVRColumn"
        Me.DVRColumn.ReadOnly = True
        '
        'DUpTimeColumn
        '
        Me.DUpTimeColumn.HeaderText = "Приращение времени наработки"
        Me.DUpTimeColumn.MinimumWidth = 6
        Me.DUpTimeColumn.Name = "DUpTimeColumn"
        Me.DUpTimeColumn.ReadOnly = True
        '
        'NoPowerColumn
        '
        Me.NoPowerColumn.HeaderText = "Время отсутствия электроэнергии"
        Me.NoPowerColumn.MinimumWidth = 6
        Me.NoPowerColumn.Name = "NoPowerColumn"
        Me.NoPowerColumn.ReadOnly = True
        '
        'RQData
        '
        Me.RQData.HeaderText = "RQData"
        Me.RQData.MinimumWidth = 6
        Me.RQData.Name = "RQData"
        Me.RQData.ReadOnly = True
        Me.RQData.Visible = False
        '
        'TSAddressLabel
        '
        Me.TSAddressLabel.Name = "TSAddressLabel"
        Me.TSAddressLabel.Size = New System.Drawing.Size(40, 24)
        Me.TSAddressLabel.Text = "Адрес"
        '
        'TSAddressComboBox
        '
        Me.TSAddressComboBox.AutoSize = False
        Me.TSAddressComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSAddressComboBox.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30", "31"})
        Me.TSAddressComboBox.Name = "TSAddressComboBox"
        Me.TSAddressComboBox.Size = New System.Drawing.Size(38, 23)
        Me.TSAddressComboBox.ToolTipText = "Адрес прибора в сети"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 27)
        '
        'TSPortLabel
        '
        Me.TSPortLabel.Name = "TSPortLabel"
        Me.TSPortLabel.Size = New System.Drawing.Size(35, 24)
        Me.TSPortLabel.Text = "Порт"
        '
        'TSPortComboBox
        '
        Me.TSPortComboBox.AutoSize = False
        Me.TSPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSPortComboBox.Name = "TSPortComboBox"
        Me.TSPortComboBox.Size = New System.Drawing.Size(65, 23)
        '
        'TSSpeedLabel
        '
        Me.TSSpeedLabel.Name = "TSSpeedLabel"
        Me.TSSpeedLabel.Size = New System.Drawing.Size(59, 24)
        Me.TSSpeedLabel.Text = "Скорость"
        '
        'TSSpeedComboBox
        '
        Me.TSSpeedComboBox.AutoSize = False
        Me.TSSpeedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSSpeedComboBox.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.TSSpeedComboBox.Name = "TSSpeedComboBox"
        Me.TSSpeedComboBox.Size = New System.Drawing.Size(60, 23)
        '
        'ProtocolLabel
        '
        Me.ProtocolLabel.Name = "ProtocolLabel"
        Me.ProtocolLabel.Size = New System.Drawing.Size(62, 24)
        Me.ProtocolLabel.Text = "Протокол"
        '
        'TSProtocolComboBox
        '
        Me.TSProtocolComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSProtocolComboBox.Items.AddRange(New Object() {"DCON", "MODBUS"})
        Me.TSProtocolComboBox.Name = "TSProtocolComboBox"
        Me.TSProtocolComboBox.Size = New System.Drawing.Size(75, 27)
        '
        'ConnectionToolStrip
        '
        Me.ConnectionToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ConnectionToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSButtonModemConnect, Me.TSButtonModemDisconnect, Me.TSTextBoxPhoneNumber, Me.ToolStripSeparator17, Me.TSAddressLabel, Me.TSAddressComboBox, Me.ProtocolLabel, Me.TSProtocolComboBox, Me.ToolStripSeparator5, Me.TSPortLabel, Me.TSPortComboBox, Me.TSSpeedLabel, Me.TSSpeedComboBox, Me.TSParityLabel, Me.TSParityComboBox, Me.TSLabelWaitTimeout, Me.TSLabelReceiveTimeOut})
        Me.ConnectionToolStrip.Location = New System.Drawing.Point(0, 27)
        Me.ConnectionToolStrip.Name = "ConnectionToolStrip"
        Me.ConnectionToolStrip.Size = New System.Drawing.Size(1106, 27)
        Me.ConnectionToolStrip.TabIndex = 4
        Me.ConnectionToolStrip.Text = "ToolStrip1"
        '
        'TSButtonModemConnect
        '
        Me.TSButtonModemConnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonModemConnect.Image = CType(resources.GetObject("TSButtonModemConnect.Image"), System.Drawing.Image)
        Me.TSButtonModemConnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonModemConnect.Name = "TSButtonModemConnect"
        Me.TSButtonModemConnect.Size = New System.Drawing.Size(24, 24)
        Me.TSButtonModemConnect.Text = "Установить связь через модем"
        '
        'TSButtonModemDisconnect
        '
        Me.TSButtonModemDisconnect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSButtonModemDisconnect.Image = CType(resources.GetObject("TSButtonModemDisconnect.Image"), System.Drawing.Image)
        Me.TSButtonModemDisconnect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonModemDisconnect.Name = "TSButtonModemDisconnect"
        Me.TSButtonModemDisconnect.Size = New System.Drawing.Size(24, 24)
        Me.TSButtonModemDisconnect.Text = "Разорвать модемное соединение "
        '
        'TSTextBoxPhoneNumber
        '
        Me.TSTextBoxPhoneNumber.Name = "TSTextBoxPhoneNumber"
        Me.TSTextBoxPhoneNumber.Size = New System.Drawing.Size(101, 27)
        Me.TSTextBoxPhoneNumber.ToolTipText = "Телефонный номер модема"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 27)
        '
        'TSParityLabel
        '
        Me.TSParityLabel.Name = "TSParityLabel"
        Me.TSParityLabel.Size = New System.Drawing.Size(57, 24)
        Me.TSParityLabel.Text = "Четность"
        Me.TSParityLabel.ToolTipText = "Проверка четности"
        '
        'TSParityComboBox
        '
        Me.TSParityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSParityComboBox.DropDownWidth = 70
        Me.TSParityComboBox.Items.AddRange(New Object() {"Нет", "Нечетная", "Четная"})
        Me.TSParityComboBox.Name = "TSParityComboBox"
        Me.TSParityComboBox.Size = New System.Drawing.Size(75, 27)
        Me.TSParityComboBox.ToolTipText = "Проверка четности"
        '
        'TSLabelWaitTimeout
        '
        Me.TSLabelWaitTimeout.Name = "TSLabelWaitTimeout"
        Me.TSLabelWaitTimeout.Size = New System.Drawing.Size(104, 24)
        Me.TSLabelWaitTimeout.Text = "Таймут ожидания"
        '
        'TSLabelReceiveTimeOut
        '
        Me.TSLabelReceiveTimeOut.Name = "TSLabelReceiveTimeOut"
        Me.TSLabelReceiveTimeOut.Size = New System.Drawing.Size(97, 24)
        Me.TSLabelReceiveTimeOut.Text = "Таймаут приема"
        '
        'ArcToolStrip
        '
        Me.ArcToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ArcToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSStartButton, Me.TSStopButton, Me.ToolStripSeparator1, Me.TSModeLabel, Me.TSModeComboBox, Me.ToolStripSeparator2, Me.TSStartLabel, Me.TSStartTextBox, Me.TSStopLabel, Me.TSStopTextBox, Me.TSStepLabel, Me.TSStepComboBox, Me.TSTimeStepComboBox})
        Me.ArcToolStrip.Location = New System.Drawing.Point(0, 54)
        Me.ArcToolStrip.Name = "ArcToolStrip"
        Me.ArcToolStrip.Size = New System.Drawing.Size(1106, 27)
        Me.ArcToolStrip.TabIndex = 7
        Me.ArcToolStrip.Text = "ToolStrip1"
        '
        'TSStartButton
        '
        Me.TSStartButton.Image = CType(resources.GetObject("TSStartButton.Image"), System.Drawing.Image)
        Me.TSStartButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSStartButton.Name = "TSStartButton"
        Me.TSStartButton.Size = New System.Drawing.Size(65, 24)
        Me.TSStartButton.Text = "Архив"
        Me.TSStartButton.ToolTipText = "Считать данные из архива"
        '
        'TSStopButton
        '
        Me.TSStopButton.Image = CType(resources.GetObject("TSStopButton.Image"), System.Drawing.Image)
        Me.TSStopButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSStopButton.Name = "TSStopButton"
        Me.TSStopButton.Size = New System.Drawing.Size(83, 24)
        Me.TSStopButton.Text = "Прервать"
        Me.TSStopButton.ToolTipText = "Прервать считывание"
        Me.TSStopButton.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'TSModeLabel
        '
        Me.TSModeLabel.Name = "TSModeLabel"
        Me.TSModeLabel.Size = New System.Drawing.Size(114, 24)
        Me.TSModeLabel.Text = "Режим считывания"
        '
        'TSModeComboBox
        '
        Me.TSModeComboBox.AutoSize = False
        Me.TSModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSModeComboBox.Items.AddRange(New Object() {"По индексу", "По времени"})
        Me.TSModeComboBox.Name = "TSModeComboBox"
        Me.TSModeComboBox.Size = New System.Drawing.Size(95, 23)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        'TSStartLabel
        '
        Me.TSStartLabel.Name = "TSStartLabel"
        Me.TSStartLabel.Size = New System.Drawing.Size(112, 24)
        Me.TSStartLabel.Text = "Начальный индекс"
        '
        'TSStartTextBox
        '
        Me.TSStartTextBox.Name = "TSStartTextBox"
        Me.TSStartTextBox.Size = New System.Drawing.Size(50, 27)
        '
        'TSStopLabel
        '
        Me.TSStopLabel.Name = "TSStopLabel"
        Me.TSStopLabel.Size = New System.Drawing.Size(105, 24)
        Me.TSStopLabel.Text = "Конечный индекс"
        '
        'TSStopTextBox
        '
        Me.TSStopTextBox.Name = "TSStopTextBox"
        Me.TSStopTextBox.Size = New System.Drawing.Size(50, 27)
        '
        'TSStepLabel
        '
        Me.TSStepLabel.Name = "TSStepLabel"
        Me.TSStepLabel.Size = New System.Drawing.Size(29, 24)
        Me.TSStepLabel.Text = "Шаг"
        '
        'TSStepComboBox
        '
        Me.TSStepComboBox.AutoSize = False
        Me.TSStepComboBox.Items.AddRange(New Object() {"1", "2", "4", "8", "16", "32", "64", "128", "256", "512", "1024"})
        Me.TSStepComboBox.Name = "TSStepComboBox"
        Me.TSStepComboBox.Size = New System.Drawing.Size(50, 23)
        '
        'TSTimeStepComboBox
        '
        Me.TSTimeStepComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSTimeStepComboBox.Items.AddRange(New Object() {"чч:мм:сс", "дни", "месяцы"})
        Me.TSTimeStepComboBox.Name = "TSTimeStepComboBox"
        Me.TSTimeStepComboBox.Size = New System.Drawing.Size(75, 27)
        '
        'ToolStripCurrentValues
        '
        Me.ToolStripCurrentValues.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripCurrentValues.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSButtonCurrentValues, Me.TSButtonStop, Me.ToolStripSeparator6, Me.TSLSN, Me.TSLSNV, Me.ToolStripSeparator8, Me.TSLDu, Me.TSLDuV, Me.ToolStripSeparator10, Me.TSLQ, Me.TSLQV, Me.ToolStripSeparator12, Me.TSLVf, Me.TSLVfV, Me.ToolStripSeparator7, Me.TSLVr, Me.TSLVrV, Me.ToolStripSeparator9, Me.TSLTn, Me.TSLTnV, Me.ToolStripSeparator11, Me.TSLTp, Me.TSLTpD, Me.TSLTpT, Me.ToolStripSeparator13, Me.TSLNa, Me.TSLNaV, Me.ToolStripSeparator15, Me.TSCopyButton})
        Me.ToolStripCurrentValues.Location = New System.Drawing.Point(0, 81)
        Me.ToolStripCurrentValues.Name = "ToolStripCurrentValues"
        Me.ToolStripCurrentValues.Size = New System.Drawing.Size(1106, 27)
        Me.ToolStripCurrentValues.TabIndex = 8
        Me.ToolStripCurrentValues.Text = "ToolStrip1"
        '
        'TSButtonCurrentValues
        '
        Me.TSButtonCurrentValues.AutoSize = False
        Me.TSButtonCurrentValues.Image = CType(resources.GetObject("TSButtonCurrentValues.Image"), System.Drawing.Image)
        Me.TSButtonCurrentValues.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TSButtonCurrentValues.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonCurrentValues.Name = "TSButtonCurrentValues"
        Me.TSButtonCurrentValues.Size = New System.Drawing.Size(155, 24)
        Me.TSButtonCurrentValues.Text = "Текущие значения"
        Me.TSButtonCurrentValues.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TSButtonCurrentValues.ToolTipText = "Считать текущие значения прибора"
        '
        'TSButtonStop
        '
        Me.TSButtonStop.AutoSize = False
        Me.TSButtonStop.Image = CType(resources.GetObject("TSButtonStop.Image"), System.Drawing.Image)
        Me.TSButtonStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSButtonStop.Name = "TSButtonStop"
        Me.TSButtonStop.Size = New System.Drawing.Size(155, 24)
        Me.TSButtonStop.Text = "Прервать считывание"
        Me.TSButtonStop.ToolTipText = "Прервать считывание текущих значений"
        Me.TSButtonStop.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 27)
        '
        'TSLSN
        '
        Me.TSLSN.Name = "TSLSN"
        Me.TSLSN.Size = New System.Drawing.Size(22, 24)
        Me.TSLSN.Text = "SN"
        Me.TSLSN.ToolTipText = "Серийный номер прибора"
        '
        'TSLSNV
        '
        Me.TSLSNV.AutoSize = False
        Me.TSLSNV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLSNV.Name = "TSLSNV"
        Me.TSLSNV.Size = New System.Drawing.Size(50, 24)
        Me.TSLSNV.Text = "-"
        Me.TSLSNV.ToolTipText = "Серийный номер прибора"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 27)
        '
        'TSLDu
        '
        Me.TSLDu.Name = "TSLDu"
        Me.TSLDu.Size = New System.Drawing.Size(47, 24)
        Me.TSLDu.Text = "Dу(мм)"
        Me.TSLDu.ToolTipText = "Условный диаметр"
        '
        'TSLDuV
        '
        Me.TSLDuV.AutoSize = False
        Me.TSLDuV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLDuV.Name = "TSLDuV"
        Me.TSLDuV.Size = New System.Drawing.Size(50, 24)
        Me.TSLDuV.Text = "-"
        Me.TSLDuV.ToolTipText = "Условный диаметр"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 27)
        '
        'TSLQ
        '
        Me.TSLQ.Name = "TSLQ"
        Me.TSLQ.Size = New System.Drawing.Size(49, 24)
        Me.TSLQ.Text = "Q(м³/ч)"
        Me.TSLQ.ToolTipText = "Текщий расход"
        '
        'TSLQV
        '
        Me.TSLQV.AutoSize = False
        Me.TSLQV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLQV.Name = "TSLQV"
        Me.TSLQV.Size = New System.Drawing.Size(50, 24)
        Me.TSLQV.Text = "-"
        Me.TSLQV.ToolTipText = "Текщий расход"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(6, 27)
        '
        'TSLVf
        '
        Me.TSLVf.Name = "TSLVf"
        Me.TSLVf.Size = New System.Drawing.Size(42, 24)
        Me.TSLVf.Text = "Vп(м³)"
        Me.TSLVf.ToolTipText = "Накопленный прямой объем"
        '
        'TSLVfV
        '
        Me.TSLVfV.AutoSize = False
        Me.TSLVfV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLVfV.Name = "TSLVfV"
        Me.TSLVfV.Size = New System.Drawing.Size(50, 24)
        Me.TSLVfV.Text = "-"
        Me.TSLVfV.ToolTipText = "Накопленный прямой объем"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 27)
        '
        'TSLVr
        '
        Me.TSLVr.Name = "TSLVr"
        Me.TSLVr.Size = New System.Drawing.Size(42, 24)
        Me.TSLVr.Text = "Vр(м³)"
        Me.TSLVr.ToolTipText = "Накопленный обратный объем"
        '
        'TSLVrV
        '
        Me.TSLVrV.AutoSize = False
        Me.TSLVrV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLVrV.Name = "TSLVrV"
        Me.TSLVrV.Size = New System.Drawing.Size(50, 24)
        Me.TSLVrV.Text = "-"
        Me.TSLVrV.ToolTipText = "Накопленный обратный объем"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 27)
        '
        'TSLTn
        '
        Me.TSLTn.Name = "TSLTn"
        Me.TSLTn.Size = New System.Drawing.Size(35, 24)
        Me.TSLTn.Text = "Tн(ч)"
        Me.TSLTn.ToolTipText = "Время наработки прибора"
        '
        'TSLTnV
        '
        Me.TSLTnV.AutoSize = False
        Me.TSLTnV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLTnV.Name = "TSLTnV"
        Me.TSLTnV.Size = New System.Drawing.Size(50, 24)
        Me.TSLTnV.Text = "-"
        Me.TSLTnV.ToolTipText = "Время наработки прибора"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 27)
        '
        'TSLTp
        '
        Me.TSLTp.Name = "TSLTp"
        Me.TSLTp.Size = New System.Drawing.Size(20, 24)
        Me.TSLTp.Text = "Tп"
        Me.TSLTp.ToolTipText = "Текщее время прибора"
        '
        'TSLTpD
        '
        Me.TSLTpD.AutoSize = False
        Me.TSLTpD.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLTpD.Name = "TSLTpD"
        Me.TSLTpD.Size = New System.Drawing.Size(55, 24)
        Me.TSLTpD.Text = "-"
        Me.TSLTpD.ToolTipText = "Текущая дата прибора"
        '
        'TSLTpT
        '
        Me.TSLTpT.AutoSize = False
        Me.TSLTpT.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLTpT.Name = "TSLTpT"
        Me.TSLTpT.Size = New System.Drawing.Size(55, 24)
        Me.TSLTpT.Text = "-"
        Me.TSLTpT.ToolTipText = "Текущее время прибора"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 27)
        '
        'TSLNa
        '
        Me.TSLNa.Name = "TSLNa"
        Me.TSLNa.Size = New System.Drawing.Size(22, 24)
        Me.TSLNa.Text = "Nа"
        Me.TSLNa.ToolTipText = "Размер архива"
        '
        'TSLNaV
        '
        Me.TSLNaV.AutoSize = False
        Me.TSLNaV.ForeColor = System.Drawing.Color.RoyalBlue
        Me.TSLNaV.Name = "TSLNaV"
        Me.TSLNaV.Size = New System.Drawing.Size(50, 24)
        Me.TSLNaV.Text = "-"
        Me.TSLNaV.ToolTipText = "Размер архива"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(6, 27)
        '
        'TSCopyButton
        '
        Me.TSCopyButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCopyButton.Image = CType(resources.GetObject("TSCopyButton.Image"), System.Drawing.Image)
        Me.TSCopyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCopyButton.Name = "TSCopyButton"
        Me.TSCopyButton.Size = New System.Drawing.Size(24, 24)
        Me.TSCopyButton.ToolTipText = "Копировать текущие значения в буфер обмена"
        '
        'ValuesBackgroundWorker
        '
        Me.ValuesBackgroundWorker.WorkerReportsProgress = True
        Me.ValuesBackgroundWorker.WorkerSupportsCancellation = True
        '
        'TSDeviceLabel
        '
        Me.TSDeviceLabel.Name = "TSDeviceLabel"
        Me.TSDeviceLabel.Size = New System.Drawing.Size(51, 24)
        Me.TSDeviceLabel.Text = "Прибор"
        '
        'TSDeviceComboBox
        '
        Me.TSDeviceComboBox.Name = "TSDeviceComboBox"
        Me.TSDeviceComboBox.Size = New System.Drawing.Size(200, 27)
        Me.TSDeviceComboBox.ToolTipText = "Список приборов"
        '
        'TSAddDeviceButton
        '
        Me.TSAddDeviceButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSAddDeviceButton.Image = CType(resources.GetObject("TSAddDeviceButton.Image"), System.Drawing.Image)
        Me.TSAddDeviceButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSAddDeviceButton.Name = "TSAddDeviceButton"
        Me.TSAddDeviceButton.Size = New System.Drawing.Size(24, 24)
        Me.TSAddDeviceButton.ToolTipText = "Добавить прибор"
        '
        'TSDeleteDeviceButton
        '
        Me.TSDeleteDeviceButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDeleteDeviceButton.Image = CType(resources.GetObject("TSDeleteDeviceButton.Image"), System.Drawing.Image)
        Me.TSDeleteDeviceButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDeleteDeviceButton.Name = "TSDeleteDeviceButton"
        Me.TSDeleteDeviceButton.Size = New System.Drawing.Size(24, 24)
        Me.TSDeleteDeviceButton.ToolTipText = "Удалить прибор"
        '
        'TSLinkLogoLabel
        '
        Me.TSLinkLogoLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TSLinkLogoLabel.AutoSize = False
        Me.TSLinkLogoLabel.BackgroundImage = CType(resources.GetObject("TSLinkLogoLabel.BackgroundImage"), System.Drawing.Image)
        Me.TSLinkLogoLabel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.TSLinkLogoLabel.IsLink = True
        Me.TSLinkLogoLabel.Name = "TSLinkLogoLabel"
        Me.TSLinkLogoLabel.Size = New System.Drawing.Size(105, 22)
        Me.TSLinkLogoLabel.ToolTipText = "Образец-Приборы"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 27)
        '
        'TSDeleteEmptyButton
        '
        Me.TSDeleteEmptyButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSDeleteEmptyButton.Image = CType(resources.GetObject("TSDeleteEmptyButton.Image"), System.Drawing.Image)
        Me.TSDeleteEmptyButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDeleteEmptyButton.Name = "TSDeleteEmptyButton"
        Me.TSDeleteEmptyButton.Size = New System.Drawing.Size(24, 24)
        Me.TSDeleteEmptyButton.Text = "Удалить пустые записи"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 27)
        '
        'TSCSVExportButton
        '
        Me.TSCSVExportButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCSVExportButton.Image = CType(resources.GetObject("TSCSVExportButton.Image"), System.Drawing.Image)
        Me.TSCSVExportButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TSCSVExportButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCSVExportButton.Name = "TSCSVExportButton"
        Me.TSCSVExportButton.Size = New System.Drawing.Size(24, 24)
        Me.TSCSVExportButton.Text = "Экспорт в .csv"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(6, 27)
        '
        'MainToolStrip
        '
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSDeviceLabel, Me.TSDeviceComboBox, Me.TSAddDeviceButton, Me.TSDeleteDeviceButton, Me.TSLinkLogoLabel, Me.TSCfgButton, Me.ToolStripSeparator3, Me.TSClearBeforeReadButton, Me.TSDeleteEmptyButton, Me.TSCSVExportButton, Me.ToolStripSeparator16, Me.TSBCVPanel, Me.ToolStripSeparator4})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(1106, 27)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'TSCfgButton
        '
        Me.TSCfgButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSCfgButton.Image = CType(resources.GetObject("TSCfgButton.Image"), System.Drawing.Image)
        Me.TSCfgButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSCfgButton.Name = "TSCfgButton"
        Me.TSCfgButton.Size = New System.Drawing.Size(24, 24)
        Me.TSCfgButton.ToolTipText = "Изменить настройки приборов в редакторе"
        '
        'TSClearBeforeReadButton
        '
        Me.TSClearBeforeReadButton.CheckOnClick = True
        Me.TSClearBeforeReadButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSClearBeforeReadButton.Image = CType(resources.GetObject("TSClearBeforeReadButton.Image"), System.Drawing.Image)
        Me.TSClearBeforeReadButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSClearBeforeReadButton.Name = "TSClearBeforeReadButton"
        Me.TSClearBeforeReadButton.Size = New System.Drawing.Size(24, 24)
        Me.TSClearBeforeReadButton.ToolTipText = "Очищать таблицу перед чтением"
        '
        'TSBCVPanel
        '
        Me.TSBCVPanel.CheckOnClick = True
        Me.TSBCVPanel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCVPanel.Image = CType(resources.GetObject("TSBCVPanel.Image"), System.Drawing.Image)
        Me.TSBCVPanel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCVPanel.Name = "TSBCVPanel"
        Me.TSBCVPanel.Size = New System.Drawing.Size(24, 24)
        Me.TSBCVPanel.Text = "ТП"
        Me.TSBCVPanel.ToolTipText = "Отобразить панель текущих показаний прибора"
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar.Location = New System.Drawing.Point(0, 537)
        Me.ProgressBar.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(1106, 18)
        Me.ProgressBar.Step = 1
        Me.ProgressBar.TabIndex = 9
        Me.ProgressBar.Visible = False
        '
        'TORRATIA2ArchiveForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1106, 555)
        Me.Controls.Add(Me.DataGridView)
        Me.Controls.Add(Me.ToolStripCurrentValues)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.ArcToolStrip)
        Me.Controls.Add(Me.ConnectionToolStrip)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TORRATIA2ArchiveForm"
        Me.Text = "Программа считывания данных архива РСЦ-2. Версия 1.3.6"
        CType(Me.DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConnectionToolStrip.ResumeLayout(False)
        Me.ConnectionToolStrip.PerformLayout()
        Me.ArcToolStrip.ResumeLayout(False)
        Me.ArcToolStrip.PerformLayout()
        Me.ToolStripCurrentValues.ResumeLayout(False)
        Me.ToolStripCurrentValues.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
