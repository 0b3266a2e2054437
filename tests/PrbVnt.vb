Imports System.Text.RegularExpressions

' The main window's own jobs: start, log, fields, About, schedule, batch start and tray.
Public Class PrbVnt

    <Fact>
    Public Sub Inicio_Carga_Preferencias()
        Dim Fldr As String = Fldr_Nvo()
        Dim Frm As GE_GnrIfo = Frm_Crg(Sub()
                                          Cfg.SvrWeb = "http://127.0.0.1:8088/"
                                          Cfg.Suc = "S01"
                                          Cfg.FldrBas = Fldr
                                          Cfg.Hor = "7"
                                          Cfg.Min = "45"
                                      End Sub)
        Assert.Equal("http://127.0.0.1:8088/", Frm.txtSvr.Text)
        Assert.Equal("S01", Frm.txtSuc.Text)
        Assert.Equal(Fldr, Frm.psPthSel.SelPth)
        Assert.Equal(7D, Frm.upHor.Value)
        Assert.Equal(45D, Frm.upMin.Value)
        ' FchUltExe unset: yesterday to yesterday.
        Assert.Equal(Today.AddDays(-1), Frm.dtpDes.Value.Date)
        Assert.Equal(Today.AddDays(-1), Frm.dtpHas.Value.Date)
        Frm.Dispose()

        ' FchUltExe older than yesterday: that day and the next. An empty base works in My Documents.
        Frm = Frm_Crg(Sub() Cfg.FchUltExe = Today.AddDays(-10))
        Assert.Equal(Today.AddDays(-10), Frm.dtpDes.Value.Date)
        Assert.Equal(Today.AddDays(-9), Frm.dtpHas.Value.Date)
        Assert.Equal("", Frm.psPthSel.SelPth)
        Assert.Equal(My.Computer.FileSystem.SpecialDirectories.MyDocuments, Prv(Frm, "_FldrBas"))
        Frm.Dispose()

        ' FchUltExe today: from that day to yesterday. Saved on the first start, the values left at
        ' their defaults come back on the next one.
        Frm = Frm_Crg(Sub()
                          Cfg_Ini(True)
                          Cfg.FchUltExe = Today
                          Cfg_Ini(False)
                      End Sub)
        Assert.Equal(Today, Frm.dtpDes.Value.Date)
        Assert.Equal(Today.AddDays(-1), Frm.dtpHas.Value.Date)
        Assert.Equal(0D, Frm.upHor.Value)
        Assert.Equal(9, CType(Prv(Frm, "_LTbls"), Specialized.StringCollection).Count)
        Frm.Dispose()
    End Sub

    <Fact>
    Public Sub Log_Copia_Y_Limpia()
        Dim Frm As GE_GnrIfo = Frm_Crg()
        Frm.lstLog.Items.AddRange({"Procesando GE_EncCDV", "Listo"})
        Frm.cmdCopLog.PerformClick()
        Assert.Equal("Procesando GE_EncCDV" & Environment.NewLine & "Listo" & Environment.NewLine, Clipboard.GetText)
        Frm.cmdElimLog.PerformClick()
        Assert.Empty(Frm.lstLog.Items)
        Frm.Dispose()
    End Sub

    <Fact>
    Public Sub Campos_Guardan_Url_Sucursal_Y_Carpeta()
        Dim Fldr As String = Fldr_Nvo()
        Dim Frm As GE_GnrIfo = Frm_Crg()

        For Each Cas As String() In {New String() {"http://127.0.0.1:8088/app", "http://127.0.0.1:8088/app/"}, New String() {"", ""}}
            Frm.ActiveControl = Frm.txtSvr
            Frm.txtSvr.Text = Cas(0)
            Frm.ActiveControl = Frm.txtSuc
            Assert.Equal(Cas(1), Frm.txtSvr.Text)
            Assert.Equal(Cas(1), Cfg.SvrWeb)
        Next
        Frm.txtSuc.Text = "S07"
        Frm.ActiveControl = Frm.txtSvr
        Assert.Equal("S07", Cfg.Suc)

        ' The folder picked in the dialog is the base folder from then on.
        Frm.psPthSel.SelPth = Fldr
        Assert.Equal("", Cfg.FldrBas)
        Dlg_Ctl(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F IsNot Frm),
                Sub(Dlg) Dlg.AcceptButton.PerformClick())
        Frm.psPthSel.Controls.OfType(Of Button).Single.PerformClick()
        Assert.Equal(Fldr, Cfg.FldrBas)
        Assert.Equal(Fldr, Prv(Frm, "_FldrBas"))
        Frm.Dispose()
    End Sub

    <Fact>
    Public Sub Acerca_De()
        Dim Frm As GE_GnrIfo = Frm_Crg()
        Dim Txt As String = ""
        Dlg_Ctl(Function() Application.OpenForms.OfType(Of GE_DlgAbt).FirstOrDefault,
                Sub(F)
                    Dim Dlg As GE_DlgAbt = CType(F, GE_DlgAbt)
                    Txt = String.Join("|", Dlg.lblTit.Text, Dlg.lblVer.Text, Dlg.lblCpr.Text)
                    Dlg.OK_Button.PerformClick()
                End Sub)
        Frm.mnuAbt.PerformClick()
        Assert.Equal("Generar Información Lattice|Versión 1.0.0.0|Copyright © 2026", Txt)
        Assert.Empty(Application.OpenForms.OfType(Of GE_DlgAbt))
        Frm.Dispose()
    End Sub

    <Fact>
    Public Sub Programacion_Diaria()
        Dim Fldr As String = Fldr_Nvo()
        ' No server answers, so there is nothing to send.
        Dim Frm As GE_GnrIfo = Frm_Crg(Sub()
                                          Cfg.FldrBas = Fldr
                                          Cfg.Svr = "127.0.0.1," & Prt_Lbr()
                                      End Sub)
        Dim Hra As Date = Now.AddMinutes(1)
        Frm.upHor.Value = Hra.Hour
        Frm.upMin.Value = Hra.Minute
        Frm.cmdIni.PerformClick()
        Assert.False(Frm.cmdIni.Enabled)
        Assert.True(Frm.cmdDet.Enabled)
        Esp(Function() Regex.IsMatch(Frm.Text, "^Generar Información Lattice - 00:00:\d\d$"), 5)
        Assert.Equal(Frm.Text, Frm.ntfPro.Text)

        ' At the time the send runs and, with nothing to send, the same time tomorrow is armed.
        Esp(Function() Log(Frm).Contains("Nada que enviar"), 90)
        Assert.Contains("Procesando GE_EncCDV", Log(Frm))
        Esp(Function() Frm.Text.StartsWith("Generar Información Lattice - 23:59:"), 5)
        Assert.True(Frm.TmrExe.EsIniTmr)

        Frm.cmdDet.PerformClick()
        Assert.False(Frm.TmrExe.EsIniTmr)
        Assert.True(Frm.cmdIni.Enabled)
        Assert.False(Frm.cmdDet.Enabled)
        Frm.Dispose()
    End Sub

    ' The program itself, started with /I: its window starts minimized and out of the taskbar, and
    ' its title, as X shows it, counts down to the send. Brought back, a click on Det stops it.
    <Fact>
    Public Sub Inicio_Batch()
        Dim Frm As GE_GnrIfo = Frm_Crg()
        Dim Det As Drawing.Point = Frm.PointToClient(Frm.cmdDet.PointToScreen(New Drawing.Point(Frm.cmdDet.Width \ 2, Frm.cmdDet.Height \ 2)))
        Frm.Dispose()
        Dim Ini As New ProcessStartInfo("mono", """" & Path.Combine(DirExe, "GnrIfo.exe") & """ /I") With {.UseShellExecute = False}
        Ini.EnvironmentVariables("HOME") = Path.GetDirectoryName(Fldr_Nvo())
        Dim Prc As Process = Process.Start(Ini)
        Dim Vnt As String = Nothing
        Try
            Esp(Function()
                    Vnt = Cmd_Sal("xdotool", "search --name Lattice").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
                        FirstOrDefault(Function(W) Regex.IsMatch(Est_X(W), "Iconic(.|\n)*SKIP_TASKBAR(.|\n)*""Generar Informaci\S+ Lattice - \d\d:\d\d:\d\d"""))
                    Return Vnt IsNot Nothing
                End Function, 30)
            Cmd_Sal("xdotool", "windowmap " & Vnt & " windowactivate " & Vnt)
            ' Clicked at Det's place until the title stands still; a click before the window shows is lost.
            Esp(Function()
                    Cmd_Sal("xdotool", String.Format("mousemove --window {0} {1} {2} click 1", Vnt, Det.X, Det.Y))
                    Dim Tit As String = Est_X(Vnt)
                    Threading.Thread.Sleep(1500)
                    Return Est_X(Vnt) = Tit
                End Function, 15)
        Finally
            Prc.Kill()
        End Try
    End Sub

    Private Function Cmd_Sal(ByVal Cmd As String, ByVal Args As String) As String
        Dim Prc As Process = Process.Start(New ProcessStartInfo(Cmd, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return Prc.StandardOutput.ReadToEnd
    End Function

    ' The window's state and title as the window manager holds them.
    Private Function Est_X(ByVal Vnt As String) As String
        Return Cmd_Sal("xprop", "-id " & Vnt & " WM_STATE _NET_WM_STATE _NET_WM_NAME")
    End Function

    ' The X window that Mono draws the form in.
    Private Function Vnt_X(ByVal Frm As Form) As String
        Dim T As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd")
        Return CType(T.GetProperty("WholeWindow").GetValue(T.GetMethod("ObjectFromHandle").Invoke(Nothing, {Frm.Handle})), IntPtr).ToString
    End Function

    <Fact>
    Public Sub Bandeja()
        Dim Frm As GE_GnrIfo = Frm_Crg()

        ' Closing as the user hides it to the tray.
        Frm.Close()
        Assert.False(Frm.IsDisposed)
        Esp(Function() Est_X(Vnt_X(Frm)).Contains("window state: Iconic"), 5)
        Assert.False(Frm.ShowInTaskbar)
        Frm.RestaurarToolStripMenuItem.PerformClick()
        Esp(Function() Est_X(Vnt_X(Frm)).Contains("window state: Normal"), 5)
        Frm.Close()
        Esp(Function() Est_X(Vnt_X(Frm)).Contains("window state: Iconic"), 5)
        Frm.ntfPro.GetType.GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(Frm.ntfPro, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
        Esp(Function() Est_X(Vnt_X(Frm)).Contains("window state: Normal"), 5)
        Assert.True(Frm.ShowInTaskbar)

        ' Salir from the tray ends it and keeps the "to" date, hour and minute.
        Frm.dtpHas.Value = #12/3/2026#
        Frm.upHor.Value = 5
        Frm.upMin.Value = 30
        Frm.SalirToolStripMenuItem1.PerformClick()
        Assert.True(Frm.IsDisposed)
        Assert.Equal(#12/3/2026#, Cfg.FchUltExe.Date)
        Assert.Equal("5", Cfg.Hor)
        Assert.Equal("30", Cfg.Min)

        Frm = Frm_Crg()
        Frm.mnuSal.PerformClick()
        Assert.True(Frm.IsDisposed)
    End Sub
End Class
