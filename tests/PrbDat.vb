Imports System.IO.Compression
Imports System.Threading

' The jobs that reach the servers: connection settings, generate and send, through the stand-ins.
Public Class PrbDat
    Const USR As String = "gnrifo"
    Const PSW As String = "Clave#1"
    ' Two branches, documents inside and outside 1-10 Dec 2026, links through the header documents.
    Const FLS As String = "
INSERT INTO GE_EncCDV VALUES ('CDV-1','S01',20261205,'202612',1234.50), ('CDV-2','S02',20261205,'202612',10), ('CDV-3','S01',20261120,'202611',20);
INSERT INTO GE_EncCFA VALUES ('CFA-1','S01',20261210,'202612',-7.25);
INSERT INTO GE_AsoDoc VALUES ('CDV-1','X-1'), ('CDV-3','X-3'), ('Y-1','CFA-1');
INSERT INTO GE_ImtXDoc VALUES ('CDV-1','IVA',197.52), ('CDV-2','IVA',1.6);
INSERT INTO GE_Imprf VALUES ('IVA','Impuesto al valor agregado',16,1,1), ('ISR','Retención',10,2,0);"

    ' The SQL Server stand-in with the rows above, at the server name it returns.
    Private Function Sql_Ini(ByVal Fldr As String, ByRef Sql As Process) As String
        Dim Prt As Integer = Prt_Lbr()
        Sql = Prc_Ini("SqlSvr.exe", Prt.ToString, BD_Crr(Fldr, FLS), USR, PSW)
        Return "127.0.0.1," & Prt
    End Function

    ' The main window set to reach the stand-in, on the range 1-10 Dec 2026.
    Private Function Frm_Sql(ByVal Fldr As String, ByRef Sql As Process, Optional ByVal PswCfg As String = PSW, Optional ByVal Url As String = "") As GE_GnrIfo
        Dim Svr As String = Sql_Ini(Fldr, Sql)
        Dim Frm As GE_GnrIfo = Frm_Crg(Sub()
                                          Cfg.FldrBas = Fldr
                                          ' Lower case and a trailing space: the zip name keeps
                                          ' them, while entry names and chosen rows use S01, so
                                          ' both forms are checked.
                                          Cfg.Suc = "s01 "
                                          Cfg.SvrWeb = Url
                                      End Sub)
        ' The dialog is modal, so Cnx_Cfg arms a timer that fills and accepts it before the menu
        ' click opens it.
        Cnx_Cfg(Frm, Svr, USR, PswCfg)
        Frm.dtpDes.Value = #12/1/2026#
        ' CFA-1, dated 10 Dec, lies on the last day, so it is in the package only if the end date
        ' counts; CDV-3, dated 20 Nov, stays out.
        Frm.dtpHas.Value = #12/10/2026#
        Return Frm
    End Function

    <Fact>
    Public Sub Configuracion_Conexion()
        Dim Frm As GE_GnrIfo = Frm_Crg()
        Cnx_Cfg(Frm, "127.0.0.1,14330", USR, PSW)
        Assert.Equal("127.0.0.1,14330|Lat|False|gnrifo", String.Join("|", Cfg.Svr, Cfg.BD, Cfg.EsWinAut, Cfg.Usr))
        ' The setting holds the password in another form than typed, yet the connection string
        ' below and the dialog show it in clear.
        Assert.NotEqual(PSW, Cfg.Psw)
        ' Prv reads a private field of that name or, when there is none, calls the private method
        ' of that name without arguments.
        Assert.Equal("Data Source=127.0.0.1,14330;Initial Catalog=Lat;User Id=gnrifo;Password=Clave#1", Prv(Frm, "StrCnx_Obt"))

        ' Windows authentication disables user and password and connects as trusted.
        Dlg_Ctl(Function() Application.OpenForms.OfType(Of GE_DlgCfg).FirstOrDefault,
                Sub(F)
                    Dim Dlg As GE_DlgCfg = CType(F, GE_DlgCfg)
                    Assert.Equal(PSW, Dlg.txtPsw.Text)
                    Dlg.chkEsWinAut.Checked = True
                    Assert.False(Dlg.txtUsr.Enabled OrElse Dlg.txtPsw.Enabled)
                    Dlg.OK_Button.PerformClick()
                End Sub)
        Frm.mnuCfg.PerformClick()
        Assert.Equal("Server=127.0.0.1,14330;Database=Lat;Trusted_Connection=True;", Prv(Frm, "StrCnx_Obt"))

        ' Cancel leaves the settings as they were.
        Dlg_Ctl(Function() Application.OpenForms.OfType(Of GE_DlgCfg).FirstOrDefault,
                Sub(F)
                    Dim Dlg As GE_DlgCfg = CType(F, GE_DlgCfg)
                    Dlg.txtSvr.Text = "otro"
                    Dlg.chkEsWinAut.Checked = False
                    Dlg.Cancel_Button.PerformClick()
                End Sub)
        Frm.mnuCfg.PerformClick()
        ' Svr and EsWinAut keep what the previous accepted dialog saved, not the typed "otro" and
        ' the unchecked box.
        Assert.Equal("127.0.0.1,14330|True", Cfg.Svr & "|" & Cfg.EsWinAut)
        Frm.Dispose()
    End Sub

    <Fact>
    Public Sub Generar_Archivos()
        Dim Fldr As String = Fldr_Nvo()
        Dim Sql As Process = Nothing
        Dim Frm As GE_GnrIfo = Frm_Sql(Fldr, Sql)
        Try
            ' No wait follows, so the package must be in Prod once the click returns.
            Frm.cmdGnr.PerformClick()
            Dim Prod As String = Path.Combine(Fldr, "Prod")
            Dim Zip As String = Directory.GetFiles(Prod).Single
            Assert.Matches("s01 _Env_\d{4}-\d\d-\d\d_\d{6}\.zip$", Zip)
            Using Arch As ZipArchive = ZipFile.OpenRead(Zip)
                Assert.Equal(18, Arch.Entries.Count)
                Dim Txt As Func(Of String, String) = Function(Nom) New StreamReader(Arch.GetEntry(Nom).Open).ReadToEnd
                Dim CDV As String = Txt("S01_GE_EncCDV_202612.xml")
                Assert.Contains("<IdDoc>CDV-1</IdDoc>", CDV)
                Assert.Contains("<FchDoc>2026-12-05T00:00:00</FchDoc>", CDV)
                Assert.Contains("<Tot>1234.50</Tot>", CDV)
                Assert.DoesNotContain("CDV-2", CDV)
                Assert.DoesNotContain("CDV-3", CDV)
                Assert.Contains("name=""FchDoc"" msdata:DateTimeMode=""Unspecified"" type=""xs:dateTime""", Txt("S01_GE_EncCDV_202612.xsc"))
                Assert.Contains("<Tot>-7.25</Tot>", Txt("S01_GE_EncCFA_202612.xml"))
                Dim Aso As String = Txt("S01_GE_AsoDoc_202612.xml")
                ' X-1 is linked through CDV-1 in the first column and Y-1 through CFA-1 in the
                ' second; X-3 hangs on CDV-3, which is out of range.
                Assert.True(Aso.Contains("X-1") AndAlso Aso.Contains("Y-1") AndAlso Not Aso.Contains("X-3"), Aso)
                Dim Imt As String = Txt("S01_GE_ImtXDoc_202612.xml")
                ' 197.52 belongs to CDV-1; 1.6 belongs to CDV-2 of branch S02.
                Assert.True(Imt.Contains("197.52") AndAlso Not Imt.Contains("1.6"), Imt)
                Assert.Contains("Retención", Txt("S01_GE_Imprf_202612.xml"))
                ' EncCDM has no rows, yet its entry must exist, since Txt would fail on a missing
                ' one.
                Assert.DoesNotContain("<Table>", Txt("S01_GE_EncCDM_202612.xml"))
            End Using
            ' After a package is made, both pickers move to the day after the old end date, so 10
            ' Dec gives 11 Dec.
            Assert.Equal(#12/11/2026#, Frm.dtpDes.Value.Date)
            Assert.Equal(#12/11/2026#, Frm.dtpHas.Value.Date)
            Frm.Dispose()

            ' A wrong password: the login error is logged and no file is written.
            Sql.Kill()
            Fldr = Fldr_Nvo()
            Frm = Frm_Sql(Fldr, Sql, "otra")
            Frm.cmdGnr.PerformClick()
            Assert.Contains("Login failed for user 'gnrifo'.", Log(Frm))
            Assert.DoesNotContain("Información generada", Log(Frm))
            Assert.Empty(Directory.GetFiles(Path.Combine(Fldr, "Prod")))
            Frm.Dispose()

            ' One table that cannot be read: no package without it, and the pickers keep the range.
            Sql.Kill()
            Fldr = Fldr_Nvo()
            Frm = Frm_Sql(Fldr, Sql)
            Process.Start("sqlite3", """" & Path.Combine(Fldr, "..", "Lat.db") & """ ""DROP TABLE GE_Imprf""").WaitForExit()
            Frm.cmdGnr.PerformClick()
            Assert.Contains("no such table: GE_Imprf", Log(Frm))
            Assert.Empty(Directory.GetFiles(Path.Combine(Fldr, "Prod")))
            ' A failed run leaves the end date at 10 Dec instead of moving it.
            Assert.Equal(#12/10/2026#, Frm.dtpHas.Value.Date)
        Finally
            Frm.Dispose()
            Sql.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Enviar_Archivos()
        Dim Fldr As String = Fldr_Nvo()
        Dim Rcp As String = Path.Combine(Fldr, "..", "Rcp")
        Dim Bak As String = Path.Combine(Fldr, "..", "RcpBak")
        Dim Prt As Integer = Prt_Lbr()
        Dim Web As Process = Prc_Ini("WebRcp.exe", Prt.ToString, Rcp)
        Dim Sql As Process = Nothing
        Dim Frm As GE_GnrIfo = Frm_Sql(Fldr, Sql, Url:=String.Format("http://127.0.0.1:{0}/", Prt))
        Try
            Frm.cmdEnv.PerformClick()
            ' The send runs in the background, so Esp pumps messages until the log's last line is
            ' Fin.
            Esp(Function() Log(Frm).EndsWith("Fin"))
            Dim Zip As String = Directory.GetFiles(Bak).Single
            ' The copy kept in RcpBak must match, byte for byte, what WebRcp wrote under the same
            ' name.
            Assert.Equal(File.ReadAllBytes(Zip), File.ReadAllBytes(Path.Combine(Rcp, Path.GetFileName(Zip))))
            Assert.Empty(Directory.GetFiles(Path.Combine(Fldr, "Gnrd")))
            Assert.Equal(Today, Cfg.FchUltExe)

            ' Generar y enviar takes the same path. Packages are named to the second.
            Thread.Sleep(1100)
            Frm.cmdGnrEnv.PerformClick()
            Esp(Function() Directory.GetFiles(Bak).Length = 2)

            ' No table answers: nothing to send and nothing uploaded.
            Cnx_Cfg(Frm, "127.0.0.1," & Prt_Lbr(), USR, PSW)
            Frm.cmdEnv.PerformClick()
            Assert.EndsWith("Nada que enviar", Log(Frm))
            Assert.Equal(2, Directory.GetFiles(Rcp).Length)
        Finally
            Frm.Dispose()
            Sql.Kill()
            Web.Kill()
        End Try
    End Sub

    ' The receiver is down at the first try and comes up during the minute's wait.
    <Fact>
    Public Sub Enviar_Reintento()
        Dim Fldr As String = Fldr_Nvo()
        Dim Rcp As String = Path.Combine(Fldr, "..", "Rcp")
        Dim Prt As Integer = Prt_Lbr()
        Dim Web As Process = Nothing
        Dim Sql As Process = Nothing
        Dim Frm As GE_GnrIfo = Frm_Sql(Fldr, Sql, Url:=String.Format("http://127.0.0.1:{0}/", Prt))
        Dim Hilo As New Thread(Sub()
                                   Thread.Sleep(10000)
                                   ' This runs ten seconds in, well inside the minute's wait; the
                                   ' thread sets Web, which Finally kills.
                                   Web = Prc_Ini("WebRcp.exe", Prt.ToString, Rcp)
                               End Sub)
        Try
            ' Twenty failures of earlier packages leave this one its own retries.
            Frm.GetType.GetField("_NumRetry", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Frm, 20)
            Hilo.Start()
            Frm.cmdEnv.PerformClick()
            ' The window keeps working during the minute's wait.
            Esp(Function() Log(Frm).Contains("Esperando 1 Min para reintentar..."), 10)
            ' The first retry comes only after the minute, not as soon as the wait begins.
            Assert.DoesNotContain("Reintento", Log(Frm))
            ' Up to 120 s covers the minute's wait and the upload; RcpBak appears only once a
            ' package has been sent.
            Esp(Function() Directory.Exists(Path.Combine(Fldr, "..", "RcpBak")), 120)
            Assert.Contains("Reintento 1 de 20...", Log(Frm))
            Assert.Single(Directory.GetFiles(Rcp))
        Finally
            ' A receiver started after a quick failure would outlive the run.
            Hilo.Join()
            Frm.Dispose()
            Sql.Kill()
            Web.Kill()
        End Try
    End Sub
End Class
