''' <summary>
''' Edits the server, database, Windows-authentication flag, user and password values kept in
''' My.Settings. On Load the stored values are copied into the controls, with the password
''' decrypted. OK encrypts the password, writes all the values back and saves. Cancel closes without
''' writing anything. A change to any field re-evaluates whether the user and password boxes are
''' editable.
''' </summary>
Public Class GE_DlgCfg

    Private Sub Prf_Grd()
        With My.Settings
            .Svr = txtSvr.Text
            .BD = txtBD.Text
            .EsWinAut = chkEsWinAut.Checked
            .Usr = txtUsr.Text
            ' Only the password is encrypted before storing. Save persists all assigned settings,
            ' so it must come after every assignment.
            Dim Scy As New MgrCryt.Simple3Des("<encryption-key>")
            .Psw = Scy.EncryptData(txtPsw.Text)
            .Save()
        End With
    End Sub

    Private Sub Prf_Crg()
        With My.Settings
            txtSvr.Text = .Svr
            txtBD.Text = .BD
            chkEsWinAut.Checked = .EsWinAut
            txtUsr.Text = .Usr
            ' This uses the same key string as Prf_Grd, so the stored password decrypts back to
            ' what was typed.
            Dim Scy As New MgrCryt.Simple3Des("<encryption-key>")
            txtPsw.Text = Scy.DecryptData(.Psw)
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The settings are saved before closing. Cancel skips this step, so My.Settings is left
        ' untouched.
        Prf_Grd()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub GE_DlgCfg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Prf_Crg()
    End Sub

    Private Sub Scr_Mdo()
        ' When Windows authentication is checked, the user and password boxes are disabled. Their
        ' values are still saved and loaded either way.
        txtUsr.Enabled = Not chkEsWinAut.Checked
        txtPsw.Enabled = Not chkEsWinAut.Checked
    End Sub

    ''' <summary>
    ''' Every field's change handler calls Scr_Mdo, though only the checkbox affects its result.
    ''' </summary>
    Private Sub txtSvr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSvr.TextChanged
        Scr_Mdo()
    End Sub

    Private Sub txtBD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBD.TextChanged
        Scr_Mdo()
    End Sub

    Private Sub chkEsWinAut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEsWinAut.CheckedChanged
        Scr_Mdo()
    End Sub

    Private Sub txtUsr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUsr.TextChanged
        Scr_Mdo()
    End Sub

    Private Sub txtPsw_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPsw.TextChanged
        Scr_Mdo()
    End Sub

End Class
