<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GE_GnrIfo
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GE_GnrIfo))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSvr = New System.Windows.Forms.TextBox()
        Me.txtSuc = New System.Windows.Forms.TextBox()
        Me.lblSuc = New System.Windows.Forms.Label()
        Me.lblSvr = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblFldr = New System.Windows.Forms.Label()
        Me.cmdEnv = New System.Windows.Forms.Button()
        Me.sb = New System.Windows.Forms.StatusStrip()
        Me.lblSt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblHor = New System.Windows.Forms.Label()
        Me.upHor = New System.Windows.Forms.NumericUpDown()
        Me.cmdDet = New System.Windows.Forms.Button()
        Me.cmdIni = New System.Windows.Forms.Button()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.upMin = New System.Windows.Forms.NumericUpDown()
        Me.cmdGnr = New System.Windows.Forms.Button()
        Me.dtpDes = New System.Windows.Forms.DateTimePicker()
        Me.lblFchDes = New System.Windows.Forms.Label()
        Me.lblHas = New System.Windows.Forms.Label()
        Me.dtpHas = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdGnrEnv = New System.Windows.Forms.Button()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuArch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCfg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbt = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ntfPro = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ctxNft = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RestaurarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.hpPro = New System.Windows.Forms.HelpProvider()
        Me.cmdElimLog = New System.Windows.Forms.Button()
        Me.cmdCopLog = New System.Windows.Forms.Button()
        Me.spgPro = New Dalrenix.UC_SpinningProgress()
        Me.TmrExe = New Dalrenix.UC_TmrExe()
        Me.psPthSel = New Dalrenix.UC_PthSel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.sb.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.upHor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.upMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.ctxNft.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSvr)
        Me.GroupBox1.Controls.Add(Me.txtSuc)
        Me.GroupBox1.Controls.Add(Me.lblSuc)
        Me.GroupBox1.Controls.Add(Me.lblSvr)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 72)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Servidor Web"
        '
        'txtSvr
        '
        Me.txtSvr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSvr.Location = New System.Drawing.Point(43, 20)
        Me.txtSvr.Name = "txtSvr"
        Me.txtSvr.Size = New System.Drawing.Size(211, 21)
        Me.txtSvr.TabIndex = 1
        '
        'txtSuc
        '
        Me.txtSuc.Location = New System.Drawing.Point(43, 46)
        Me.txtSuc.Name = "txtSuc"
        Me.txtSuc.Size = New System.Drawing.Size(70, 21)
        Me.txtSuc.TabIndex = 3
        '
        'lblSuc
        '
        Me.lblSuc.AutoSize = True
        Me.lblSuc.Location = New System.Drawing.Point(7, 49)
        Me.lblSuc.Name = "lblSuc"
        Me.lblSuc.Size = New System.Drawing.Size(28, 13)
        Me.lblSuc.TabIndex = 2
        Me.lblSuc.Text = "Suc:"
        '
        'lblSvr
        '
        Me.lblSvr.AutoSize = True
        Me.lblSvr.Location = New System.Drawing.Point(7, 23)
        Me.lblSvr.Name = "lblSvr"
        Me.lblSvr.Size = New System.Drawing.Size(30, 13)
        Me.lblSvr.TabIndex = 0
        Me.lblSvr.Text = "URL:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.lblFldr)
        Me.GroupBox2.Controls.Add(Me.psPthSel)
        Me.GroupBox2.Location = New System.Drawing.Point(267, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(279, 72)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Carpeta base"
        '
        'lblFldr
        '
        Me.lblFldr.AutoSize = True
        Me.lblFldr.Location = New System.Drawing.Point(7, 23)
        Me.lblFldr.Name = "lblFldr"
        Me.lblFldr.Size = New System.Drawing.Size(50, 13)
        Me.lblFldr.TabIndex = 0
        Me.lblFldr.Text = "Carpeta:"
        '
        'cmdEnv
        '
        Me.cmdEnv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEnv.Location = New System.Drawing.Point(197, 20)
        Me.cmdEnv.Name = "cmdEnv"
        Me.cmdEnv.Size = New System.Drawing.Size(76, 59)
        Me.cmdEnv.TabIndex = 7
        Me.cmdEnv.Text = "Enviar archivos"
        Me.cmdEnv.UseVisualStyleBackColor = True
        '
        'sb
        '
        Me.sb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblSt})
        Me.sb.Location = New System.Drawing.Point(0, 338)
        Me.sb.Name = "sb"
        Me.sb.Size = New System.Drawing.Size(552, 22)
        Me.sb.TabIndex = 6
        Me.sb.Text = "StatusStrip1"
        '
        'lblSt
        '
        Me.lblSt.Name = "lblSt"
        Me.lblSt.Size = New System.Drawing.Size(537, 17)
        Me.lblSt.Spring = True
        Me.lblSt.Text = "Listo"
        '
        'lstLog
        '
        Me.lstLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(2, 200)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(410, 108)
        Me.lstLog.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblHor)
        Me.GroupBox3.Controls.Add(Me.upHor)
        Me.GroupBox3.Controls.Add(Me.TmrExe)
        Me.GroupBox3.Controls.Add(Me.cmdDet)
        Me.GroupBox3.Controls.Add(Me.cmdIni)
        Me.GroupBox3.Controls.Add(Me.lblMin)
        Me.GroupBox3.Controls.Add(Me.upMin)
        Me.GroupBox3.Controls.Add(Me.cmdEnv)
        Me.GroupBox3.Location = New System.Drawing.Point(267, 103)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(279, 91)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Envio"
        '
        'lblHor
        '
        Me.lblHor.AutoSize = True
        Me.lblHor.Location = New System.Drawing.Point(7, 26)
        Me.lblHor.Name = "lblHor"
        Me.lblHor.Size = New System.Drawing.Size(23, 13)
        Me.lblHor.TabIndex = 0
        Me.lblHor.Text = "Hrs"
        '
        'upHor
        '
        Me.upHor.Location = New System.Drawing.Point(32, 23)
        Me.upHor.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.upHor.Name = "upHor"
        Me.upHor.Size = New System.Drawing.Size(43, 21)
        Me.upHor.TabIndex = 1
        Me.upHor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdDet
        '
        Me.cmdDet.Location = New System.Drawing.Point(128, 52)
        Me.cmdDet.Name = "cmdDet"
        Me.cmdDet.Size = New System.Drawing.Size(35, 25)
        Me.cmdDet.TabIndex = 6
        Me.cmdDet.Text = "Det"
        Me.cmdDet.UseVisualStyleBackColor = True
        '
        'cmdIni
        '
        Me.cmdIni.Location = New System.Drawing.Point(90, 52)
        Me.cmdIni.Name = "cmdIni"
        Me.cmdIni.Size = New System.Drawing.Size(34, 25)
        Me.cmdIni.TabIndex = 5
        Me.cmdIni.Text = "&Ini"
        Me.cmdIni.UseVisualStyleBackColor = True
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(88, 26)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(23, 13)
        Me.lblMin.TabIndex = 2
        Me.lblMin.Text = "Min"
        '
        'upMin
        '
        Me.upMin.Location = New System.Drawing.Point(115, 22)
        Me.upMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.upMin.Name = "upMin"
        Me.upMin.Size = New System.Drawing.Size(43, 21)
        Me.upMin.TabIndex = 3
        Me.upMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdGnr
        '
        Me.cmdGnr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGnr.Location = New System.Drawing.Point(164, 17)
        Me.cmdGnr.Name = "cmdGnr"
        Me.cmdGnr.Size = New System.Drawing.Size(77, 59)
        Me.cmdGnr.TabIndex = 4
        Me.cmdGnr.Text = "Generar archivos"
        Me.cmdGnr.UseVisualStyleBackColor = True
        '
        'dtpDes
        '
        Me.dtpDes.CustomFormat = "dd/MM/yyyy"
        Me.dtpDes.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDes.Location = New System.Drawing.Point(53, 17)
        Me.dtpDes.Name = "dtpDes"
        Me.dtpDes.Size = New System.Drawing.Size(87, 21)
        Me.dtpDes.TabIndex = 1
        '
        'lblFchDes
        '
        Me.lblFchDes.AutoSize = True
        Me.lblFchDes.Location = New System.Drawing.Point(3, 21)
        Me.lblFchDes.Name = "lblFchDes"
        Me.lblFchDes.Size = New System.Drawing.Size(41, 13)
        Me.lblFchDes.TabIndex = 0
        Me.lblFchDes.Text = "Desde:"
        '
        'lblHas
        '
        Me.lblHas.AutoSize = True
        Me.lblHas.Location = New System.Drawing.Point(3, 48)
        Me.lblHas.Name = "lblHas"
        Me.lblHas.Size = New System.Drawing.Size(35, 13)
        Me.lblHas.TabIndex = 2
        Me.lblHas.Text = "Hasta"
        '
        'dtpHas
        '
        Me.dtpHas.CustomFormat = "dd/MM/yyyy"
        Me.dtpHas.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpHas.Location = New System.Drawing.Point(53, 44)
        Me.dtpHas.Name = "dtpHas"
        Me.dtpHas.Size = New System.Drawing.Size(87, 21)
        Me.dtpHas.TabIndex = 3
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblFchDes)
        Me.GroupBox4.Controls.Add(Me.cmdGnr)
        Me.GroupBox4.Controls.Add(Me.dtpHas)
        Me.GroupBox4.Controls.Add(Me.lblHas)
        Me.GroupBox4.Controls.Add(Me.dtpDes)
        Me.GroupBox4.Location = New System.Drawing.Point(2, 102)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(259, 92)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Generación"
        '
        'cmdGnrEnv
        '
        Me.cmdGnrEnv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGnrEnv.Location = New System.Drawing.Point(417, 200)
        Me.cmdGnrEnv.Name = "cmdGnrEnv"
        Me.cmdGnrEnv.Size = New System.Drawing.Size(129, 91)
        Me.cmdGnrEnv.TabIndex = 7
        Me.cmdGnrEnv.Text = "Generar y enviar"
        Me.cmdGnrEnv.UseVisualStyleBackColor = True
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuArch})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(552, 24)
        Me.mnuMain.TabIndex = 0
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuArch
        '
        Me.mnuArch.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCfg, Me.mnuAbt, Me.ToolStripSeparator1, Me.mnuSal})
        Me.mnuArch.Name = "mnuArch"
        Me.mnuArch.Size = New System.Drawing.Size(55, 20)
        Me.mnuArch.Text = "&Archivo"
        '
        'mnuCfg
        '
        Me.mnuCfg.Name = "mnuCfg"
        Me.mnuCfg.Size = New System.Drawing.Size(163, 22)
        Me.mnuCfg.Text = "&Configuración..."
        '
        'mnuAbt
        '
        Me.mnuAbt.Name = "mnuAbt"
        Me.mnuAbt.Size = New System.Drawing.Size(163, 22)
        Me.mnuAbt.Text = "Acerca de..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(160, 6)
        '
        'mnuSal
        '
        Me.mnuSal.Name = "mnuSal"
        Me.mnuSal.Size = New System.Drawing.Size(163, 22)
        Me.mnuSal.Text = "&Salir"
        '
        'ntfPro
        '
        Me.ntfPro.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ntfPro.ContextMenuStrip = Me.ctxNft
        Me.ntfPro.Icon = CType(resources.GetObject("ntfPro.Icon"), System.Drawing.Icon)
        Me.ntfPro.Text = "Generar información Lattice"
        Me.ntfPro.Visible = True
        '
        'ctxNft
        '
        Me.ctxNft.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestaurarToolStripMenuItem, Me.ToolStripSeparator2, Me.SalirToolStripMenuItem1})
        Me.ctxNft.Name = "ctxNft"
        Me.ctxNft.Size = New System.Drawing.Size(134, 54)
        '
        'RestaurarToolStripMenuItem
        '
        Me.RestaurarToolStripMenuItem.Name = "RestaurarToolStripMenuItem"
        Me.RestaurarToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.RestaurarToolStripMenuItem.Text = "&Restaurar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(130, 6)
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        Me.SalirToolStripMenuItem1.Size = New System.Drawing.Size(133, 22)
        Me.SalirToolStripMenuItem1.Text = "&Salir"
        '
        'hpPro
        '
        Me.hpPro.HelpNamespace = "GnrIfoLat.chm"
        '
        'cmdElimLog
        '
        Me.cmdElimLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdElimLog.Image = My.Resources.Resources.Elim
        Me.cmdElimLog.Location = New System.Drawing.Point(383, 313)
        Me.cmdElimLog.Name = "cmdElimLog"
        Me.cmdElimLog.Size = New System.Drawing.Size(29, 23)
        Me.cmdElimLog.TabIndex = 12
        Me.cmdElimLog.UseVisualStyleBackColor = True
        '
        'cmdCopLog
        '
        Me.cmdCopLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCopLog.Image = My.Resources.Resources.Copy
        Me.cmdCopLog.Location = New System.Drawing.Point(352, 313)
        Me.cmdCopLog.Name = "cmdCopLog"
        Me.cmdCopLog.Size = New System.Drawing.Size(28, 23)
        Me.cmdCopLog.TabIndex = 11
        Me.cmdCopLog.UseVisualStyleBackColor = True
        '
        'spgPro
        '
        Me.spgPro.ActiveSegmentColour = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.spgPro.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spgPro.AutoIncrement = False
        Me.spgPro.BackColor = System.Drawing.Color.Transparent
        Me.spgPro.Location = New System.Drawing.Point(2, 311)
        Me.spgPro.Name = "spgPro"
        Me.spgPro.Size = New System.Drawing.Size(24, 25)
        Me.spgPro.TabIndex = 13
        Me.spgPro.TransistionSegment = 0
        Me.spgPro.TransistionSegmentColour = System.Drawing.Color.CornflowerBlue
        '
        'TmrExe
        '
        Me.TmrExe.EsEnMin = False
        Me.TmrExe.Location = New System.Drawing.Point(8, 53)
        Me.TmrExe.Name = "TmrExe"
        Me.TmrExe.Size = New System.Drawing.Size(75, 23)
        Me.TmrExe.TabIndex = 4
        '
        'psPthSel
        '
        Me.psPthSel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.psPthSel.Location = New System.Drawing.Point(8, 44)
        Me.psPthSel.Name = "psPthSel"
        Me.psPthSel.SelPth = Nothing
        Me.psPthSel.Size = New System.Drawing.Size(263, 23)
        Me.psPthSel.TabIndex = 1
        '
        'GE_GnrIfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(552, 360)
        Me.Controls.Add(Me.cmdElimLog)
        Me.Controls.Add(Me.cmdCopLog)
        Me.Controls.Add(Me.spgPro)
        Me.Controls.Add(Me.cmdGnrEnv)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.sb)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.hpPro.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "GE_GnrIfo"
        Me.hpPro.SetShowHelp(Me, True)
        Me.Text = "Generar Información Lattice"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.sb.ResumeLayout(False)
        Me.sb.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.upHor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.upMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ctxNft.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSvr As System.Windows.Forms.TextBox
    Friend WithEvents lblSvr As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdEnv As System.Windows.Forms.Button
    Friend WithEvents sb As System.Windows.Forms.StatusStrip
    Friend WithEvents lblSt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents lblSuc As System.Windows.Forms.Label
    Friend WithEvents txtSuc As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdIni As System.Windows.Forms.Button
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents upMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdDet As System.Windows.Forms.Button
    Friend WithEvents cmdGnr As System.Windows.Forms.Button
    Friend WithEvents dtpDes As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblFchDes As System.Windows.Forms.Label
    Friend WithEvents lblHas As System.Windows.Forms.Label
    Friend WithEvents dtpHas As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdGnrEnv As System.Windows.Forms.Button
    Friend WithEvents psPthSel As Dalrenix.UC_PthSel
    Friend WithEvents TmrExe As Dalrenix.UC_TmrExe
    Friend WithEvents lblHor As System.Windows.Forms.Label
    Friend WithEvents upHor As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFldr As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuArch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCfg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ntfPro As System.Windows.Forms.NotifyIcon
    Friend WithEvents ctxNft As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RestaurarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdElimLog As System.Windows.Forms.Button
    Friend WithEvents cmdCopLog As System.Windows.Forms.Button
    Friend WithEvents hpPro As System.Windows.Forms.HelpProvider
    Friend WithEvents mnuAbt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents spgPro As Dalrenix.UC_SpinningProgress

End Class
