Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

' What the tests share: settings, a shown main window, the message pump, dialogs and the stand-ins.
Friend Module PrbAux
    Friend ReadOnly Property Cfg As Global.GnrIfo.My.MySettings
        Get
            Return Global.GnrIfo.My.MySettings.Default
        End Get
    End Property
    Friend ReadOnly DirExe As String = AppDomain.CurrentDomain.BaseDirectory

    ' A new base folder, Lat inside a folder of its own, so RcpBak stands beside it.
    Friend Function Fldr_Nvo() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "GnrIfoPrb", Guid.NewGuid.ToString("N"), "Lat")).FullName
    End Function

    ' Settings back to their defaults, Aju's changes, then the main window as the program shows it.
    Friend Function Frm_Crg(Optional ByVal Aju As Action = Nothing) As GE_GnrIfo
        For Each Nom As String In {"Svr", "BD", "Usr", "Psw", "SvrWeb", "Suc", "FldrBas"}
            Cfg(Nom) = ""
        Next
        Cfg.Hor = "0"
        Cfg.Min = "0"
        Cfg.EsWinAut = True
        Cfg.FchUltExe = Nothing
        If Aju IsNot Nothing Then Aju()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim Frm As New GE_GnrIfo
        Frm.Show()
        Application.DoEvents()
        Return Frm
    End Function

    ' The settings as a start of the program finds them: read anew from the saved file, or with no
    ' file at all on the first start.
    Friend Sub Cfg_Ini(ByVal EsPrm As Boolean)
        If EsPrm Then
            For Each Arch As FileInfo In Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)).GetFiles("user.config", SearchOption.AllDirectories)
                Arch.Delete()
            Next
        Else
            Cfg.Save()
        End If
        GetType(Global.GnrIfo.My.MySettings).GetField("defaultInstance", BindingFlags.NonPublic Or BindingFlags.Static).
            SetValue(Nothing, New Global.GnrIfo.My.MySettings)
    End Sub

    ' Pumps messages until Cnd holds.
    Friend Sub Esp(ByVal Cnd As Func(Of Boolean), Optional ByVal Seg As Integer = 60)
        Dim Fin As Date = Now.AddSeconds(Seg)
        While Not Cnd() AndAlso Now < Fin
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(Cnd(), "Tiempo agotado")
    End Sub

    Friend Function Log(ByVal Frm As GE_GnrIfo) As String
        Return String.Join(vbLf, Frm.lstLog.Items.Cast(Of String))
    End Function

    ' Runs Acc on the first open form that Bsc finds, once the modal loop shows it.
    Friend Sub Dlg_Ctl(ByVal Bsc As Func(Of Form), ByVal Acc As Action(Of Form))
        Dim Tmr As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler Tmr.Tick, Sub()
                                 Dim Dlg As Form = Bsc()
                                 If Dlg IsNot Nothing AndAlso Dlg.Visible Then
                                     Tmr.Dispose()
                                     Acc(Dlg)
                                 End If
                             End Sub
        Tmr.Start()
    End Sub

    ' Archivo > Configuración... filled in and accepted.
    Friend Sub Cnx_Cfg(ByVal Frm As GE_GnrIfo, ByVal Svr As String, ByVal Usr As String, ByVal Psw As String)
        Dlg_Ctl(Function() Application.OpenForms.OfType(Of GE_DlgCfg).FirstOrDefault,
                Sub(F)
                    Dim Dlg As GE_DlgCfg = CType(F, GE_DlgCfg)
                    Dlg.txtSvr.Text = Svr
                    Dlg.txtBD.Text = "Lat"
                    Dlg.chkEsWinAut.Checked = False
                    Dlg.txtUsr.Text = Usr
                    Dlg.txtPsw.Text = Psw
                    Dlg.OK_Button.PerformClick()
                End Sub)
        Frm.mnuCfg.PerformClick()
    End Sub

    Friend Function Prv(ByVal Obj As Object, ByVal Nom As String) As Object
        Dim T As Type = Obj.GetType
        Dim Cmp As FieldInfo = T.GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Instance)
        If Cmp IsNot Nothing Then Return Cmp.GetValue(Obj)
        Return T.GetMethod(Nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Obj, Nothing)
    End Function

    Friend Function Prt_Lbr() As Integer
        Dim Lsn As New TcpListener(IPAddress.Loopback, 0)
        Lsn.Start()
        Prt_Lbr = CType(Lsn.LocalEndpoint, IPEndPoint).Port
        Lsn.Stop()
    End Function

    ' A stand-in started with mono; it is ready once it prints its first line.
    Friend Function Prc_Ini(ByVal Exe As String, ByVal ParamArray Args() As String) As Process
        Dim Prc As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}""", Path.Combine(DirExe, Exe), String.Join(""" """, Args))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Prc.StandardOutput.ReadLine()
        Return Prc
    End Function

    ' The SQLite database of the SQL Server stand-in: the shipped schema and the test's rows.
    Friend Function BD_Crr(ByVal Fldr As String, ByVal Fls As String) As String
        Dim BD As String = Path.Combine(Fldr, "..", "Lat.db")
        Dim Prc As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & BD & """") With {.UseShellExecute = False, .RedirectStandardInput = True})
        Prc.StandardInput.Write(File.ReadAllText(Path.Combine(DirExe, "Lat.sql")) & Fls)
        Prc.StandardInput.Close()
        Prc.WaitForExit()
        Return BD
    End Function
End Module
