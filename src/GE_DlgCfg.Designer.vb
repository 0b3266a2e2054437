<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GE_DlgCfg
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.lblSvr = New System.Windows.Forms.Label
        Me.txtSvr = New System.Windows.Forms.TextBox
        Me.lblBD = New System.Windows.Forms.Label
        Me.txtBD = New System.Windows.Forms.TextBox
        Me.txtPsw = New System.Windows.Forms.TextBox
        Me.lblPsw = New System.Windows.Forms.Label
        Me.txtUsr = New System.Windows.Forms.TextBox
        Me.lblUsr = New System.Windows.Forms.Label
        Me.chkEsWinAut = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(83, 167)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'lblSvr
        '
        Me.lblSvr.AutoSize = True
        Me.lblSvr.Location = New System.Drawing.Point(13, 13)
        Me.lblSvr.Name = "lblSvr"
        Me.lblSvr.Size = New System.Drawing.Size(47, 13)
        Me.lblSvr.TabIndex = 1
        Me.lblSvr.Text = "Servidor"
        '
        'txtSvr
        '
        Me.txtSvr.Location = New System.Drawing.Point(95, 10)
        Me.txtSvr.Name = "txtSvr"
        Me.txtSvr.Size = New System.Drawing.Size(118, 21)
        Me.txtSvr.TabIndex = 2
        '
        'lblBD
        '
        Me.lblBD.AutoSize = True
        Me.lblBD.Location = New System.Drawing.Point(13, 43)
        Me.lblBD.Name = "lblBD"
        Me.lblBD.Size = New System.Drawing.Size(76, 13)
        Me.lblBD.TabIndex = 3
        Me.lblBD.Text = "Base de Datos"
        '
        'txtBD
        '
        Me.txtBD.Location = New System.Drawing.Point(95, 40)
        Me.txtBD.Name = "txtBD"
        Me.txtBD.Size = New System.Drawing.Size(118, 21)
        Me.txtBD.TabIndex = 4
        '
        'txtPsw
        '
        Me.txtPsw.Location = New System.Drawing.Point(95, 134)
        Me.txtPsw.Name = "txtPsw"
        Me.txtPsw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPsw.Size = New System.Drawing.Size(118, 21)
        Me.txtPsw.TabIndex = 14
        '
        'lblPsw
        '
        Me.lblPsw.AutoSize = True
        Me.lblPsw.Location = New System.Drawing.Point(13, 137)
        Me.lblPsw.Name = "lblPsw"
        Me.lblPsw.Size = New System.Drawing.Size(53, 13)
        Me.lblPsw.TabIndex = 13
        Me.lblPsw.Text = "Password"
        '
        'txtUsr
        '
        Me.txtUsr.Location = New System.Drawing.Point(95, 104)
        Me.txtUsr.Name = "txtUsr"
        Me.txtUsr.Size = New System.Drawing.Size(118, 21)
        Me.txtUsr.TabIndex = 12
        '
        'lblUsr
        '
        Me.lblUsr.AutoSize = True
        Me.lblUsr.Location = New System.Drawing.Point(13, 107)
        Me.lblUsr.Name = "lblUsr"
        Me.lblUsr.Size = New System.Drawing.Size(43, 13)
        Me.lblUsr.TabIndex = 11
        Me.lblUsr.Text = "Usuario"
        '
        'chkEsWinAut
        '
        Me.chkEsWinAut.AutoSize = True
        Me.chkEsWinAut.Location = New System.Drawing.Point(16, 81)
        Me.chkEsWinAut.Name = "chkEsWinAut"
        Me.chkEsWinAut.Size = New System.Drawing.Size(152, 17)
        Me.chkEsWinAut.TabIndex = 10
        Me.chkEsWinAut.Text = "Autenticación de Windows"
        Me.chkEsWinAut.UseVisualStyleBackColor = True
        '
        'GE_DlgCfg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(241, 208)
        Me.Controls.Add(Me.txtPsw)
        Me.Controls.Add(Me.lblPsw)
        Me.Controls.Add(Me.txtUsr)
        Me.Controls.Add(Me.lblUsr)
        Me.Controls.Add(Me.chkEsWinAut)
        Me.Controls.Add(Me.txtBD)
        Me.Controls.Add(Me.lblBD)
        Me.Controls.Add(Me.txtSvr)
        Me.Controls.Add(Me.lblSvr)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GE_DlgCfg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblSvr As System.Windows.Forms.Label
    Friend WithEvents txtSvr As System.Windows.Forms.TextBox
    Friend WithEvents lblBD As System.Windows.Forms.Label
    Friend WithEvents txtBD As System.Windows.Forms.TextBox
    Friend WithEvents txtPsw As System.Windows.Forms.TextBox
    Friend WithEvents lblPsw As System.Windows.Forms.Label
    Friend WithEvents txtUsr As System.Windows.Forms.TextBox
    Friend WithEvents lblUsr As System.Windows.Forms.Label
    Friend WithEvents chkEsWinAut As System.Windows.Forms.CheckBox

End Class
