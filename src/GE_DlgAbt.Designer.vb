<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GE_DlgAbt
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
        Me.lblTit = New System.Windows.Forms.Label
        Me.lblVer = New System.Windows.Forms.Label
        Me.lblCpr = New System.Windows.Forms.Label
        Me.lblDsc = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTit
        '
        Me.lblTit.AutoSize = True
        Me.lblTit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTit.Location = New System.Drawing.Point(12, 12)
        Me.lblTit.Name = "lblTit"
        Me.lblTit.Size = New System.Drawing.Size(0, 16)
        Me.lblTit.TabIndex = 0
        '
        'lblVer
        '
        Me.lblVer.AutoSize = True
        Me.lblVer.Location = New System.Drawing.Point(12, 38)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(0, 13)
        Me.lblVer.TabIndex = 1
        '
        'lblCpr
        '
        Me.lblCpr.AutoSize = True
        Me.lblCpr.Location = New System.Drawing.Point(12, 60)
        Me.lblCpr.Name = "lblCpr"
        Me.lblCpr.Size = New System.Drawing.Size(0, 13)
        Me.lblCpr.TabIndex = 2
        '
        'lblDsc
        '
        Me.lblDsc.Location = New System.Drawing.Point(12, 84)
        Me.lblDsc.Name = "lblDsc"
        Me.lblDsc.Size = New System.Drawing.Size(300, 45)
        Me.lblDsc.TabIndex = 3
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(245, 136)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        '
        'GE_DlgAbt
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(324, 171)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblDsc)
        Me.Controls.Add(Me.lblCpr)
        Me.Controls.Add(Me.lblVer)
        Me.Controls.Add(Me.lblTit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GE_DlgAbt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTit As System.Windows.Forms.Label
    Friend WithEvents lblVer As System.Windows.Forms.Label
    Friend WithEvents lblCpr As System.Windows.Forms.Label
    Friend WithEvents lblDsc As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button

End Class
