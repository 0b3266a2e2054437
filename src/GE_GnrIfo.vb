' Windows Forms window that exports one branch's table rows for a date range from SQL Server into
' XML data and schema files, packs them into a zip and uploads the zip to a web handler, either
' from a button or when TmrExe raises IniExe. A send run goes Env_Pro → GnrIfo (one query per name
' in _LTbls, run by DT_Obt and written as a file pair) → Archs_Zip (lists the folder's *.x* files
' into _ArrArch and zips them) → Arch_Env (asynchronous upload) → WebClt_UploadFileCompleted,
' which retries or cleans up. _ArrArch and _ArchZip carry a run's file list and package from the
' synchronous part to that handler, so a second run started before it fires replaces them.
' Settings come in through Prf_Crg, which New calls after InitializeComponent and before anything
' reads _FldrBas, _Suc, _BD or the date pickers, and go back out through Prf_Grd when the form
' closes.
Option Explicit On
Option Strict On

Imports System.Xml
Imports System.Xml.Serialization
Imports System.Security
Imports System.IO.StringReader
Imports System.IO.StringWriter
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Text
Imports MgrCryt
Imports Dalrenix
Imports System.Collections.Specialized
Imports System.ComponentModel

Public Class GE_GnrIfo
    ''' <summary>
    ''' Limit on upload retries for one package. The completion handler increments the counter
    ''' before comparing with &lt;=, so failures 1 to 20 each trigger a retry and the 21st failure
    ''' does not: 21 upload attempts in all.
    ''' </summary>
    Const MAXRETRY As Integer = 20

    ''' <summary>
    ''' Full paths of the files packed by the last Archs_Zip call. cmdGnr and the upload-completed
    ''' handler delete exactly these paths, so they must still describe the current package when
    ''' those run.
    ''' </summary>
    Dim _ArrArch() As String
    Dim _BD As String
    ''' <summary>
    ''' Table names from My.Settings.LTbls, loaded in New. GnrIfo processes them in this order, and
    ''' that order decides which files exist when one table fails.
    ''' </summary>
    Dim _LTbls As StringCollection
    ''' <summary>
    ''' Full path of the package being sent. It is set after zipping and read again by every retry
    ''' and by the final move to RcpBak.
    ''' </summary>
    Dim _ArchZip As String
    Dim _EsBatch As Boolean
    Dim _EsIniTmr As Boolean
    Dim _EsWinAut As Boolean
    ''' <summary>
    ''' True only after the exit menu is used; FormClosing turns a user close into a hide unless
    ''' this is set.
    ''' </summary>
    Dim _EsCrrByMnu As Boolean
    Dim _FchDes As Date
    Dim _Fchhas As Date
    Dim _FldrBas As String
    Dim _Hor As String
    Dim _Min As String
    ''' <summary>
    ''' Failure count for the current package, reset in Env_Pro before the first upload and raised
    ''' by the completion handler.
    ''' </summary>
    Dim _NumRetry As Integer
    ''' <summary>
    ''' Holds the decrypted SQL password; StrCnx_Obt reads it only when Windows authentication is
    ''' off.
    ''' </summary>
    Dim _Psw As String
    Dim _Suc As String
    ''' <summary>
    ''' Base web address that handler names are appended to, e.g. "RcpArch.ashx"; txtSvr validation
    ''' makes it end with "/" so the concatenation forms a valid path.
    ''' </summary>
    Dim _SvrWeb As String
    Dim _StopTime As DateTime
    Dim _StopTimeSpan As TimeSpan
    Dim _Usr As String

    ''' <summary>
    ''' Delegates that let SetLst and SetLstIdx re-invoke themselves on the UI thread when called
    ''' from another thread.
    ''' </summary>
    Delegate Sub SetLstCallBack(ByVal Txt As String)
    Delegate Sub SetLstIdxCallBack()

    ''' <summary>
    ''' Deletes each path in array order. The first failure is rethrown and stops the loop, so files
    ''' after the failing one stay on disk.
    ''' </summary>
    Private Sub Archs_Brr(ByVal NomArchs() As String)
        For A As Integer = 0 To NomArchs.Length - 1
            Try
                My.Computer.FileSystem.DeleteFile(NomArchs(A))
            Catch Ex As Exception
                Throw Ex
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Starts an asynchronous POST of the file to RcpArch.ashx under _SvrWeb and returns at once;
    ''' the result only arrives in WebClt_UploadFileCompleted. A new WebClient with its own handlers
    ''' is made on every call, including each retry.
    ''' </summary>
    Private Sub Arch_Env(ByVal NomArch As String)
        Dim WebClt As New System.Net.WebClient()
        Dim Adr As New Uri(_SvrWeb & "RcpArch.ashx")

        AddHandler WebClt.UploadProgressChanged, AddressOf WebClt_UploadProgressChanged
        AddHandler WebClt.UploadFileCompleted, AddressOf WebClt_UploadFileCompleted
        With WebClt
            ' The upload authenticates with the current Windows user's credentials.
            .UseDefaultCredentials = True
            .UploadFileAsync(Adr, "POST", NomArch)
        End With
    End Sub

    ''' <summary>
    ''' Moves a file into FldrDst under its own name. A missing source is ignored without error; any
    ''' move failure, such as a file of that name already at the destination, is rethrown.
    ''' </summary>
    Private Sub Arch_Mov(ByVal Arch As String, ByVal FldrDst As String)
        Dim NomArch As String = My.Computer.FileSystem.GetName(Arch)
        Dim ArchDst As String = My.Computer.FileSystem.CombinePath(FldrDst, NomArch)

        If IO.File.Exists(Arch) Then
            Try
                My.Computer.FileSystem.MoveFile(Arch, ArchDst)
            Catch Ex As Exception
                Throw Ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Bak folder is a sibling of the file's folder: a file in Base\Gnrd goes to Base\Bak,
    ''' created on demand.
    ''' </summary>
    Private Sub Arch_MovBak(ByVal Arch As String)
        Dim FldrBak As String
        Dim FldrBaks As String = My.Computer.FileSystem.GetParentPath(Arch)

        FldrBaks = My.Computer.FileSystem.GetParentPath(FldrBaks)
        FldrBak = My.Computer.FileSystem.CombinePath(FldrBaks, "Bak")
        If Not IO.Directory.Exists(FldrBak) Then
            IO.Directory.CreateDirectory(FldrBak)
        End If

        Dim NomArch As String = My.Computer.FileSystem.GetName(Arch)
        Dim ArchDst As String = My.Computer.FileSystem.CombinePath(FldrBak, NomArch)

        If IO.File.Exists(Arch) Then
            Try
                My.Computer.FileSystem.MoveFile(Arch, ArchDst)
            Catch ex As IO.IOException
                Thread.Sleep(5000)
                My.Computer.FileSystem.MoveFile(Arch, ArchDst, True)
            Catch Ex As Exception
                Throw Ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Zips every top-level file of FldrPro whose extension starts with "x" (the .xml and .xsc
    ''' pairs) into a new package in the same folder. NomArchXZip receives the package's full path;
    ''' EsOk is True only if at least one file was found and the zip call did not throw.
    ''' </summary>
    Private Sub Archs_Zip(ByVal FldrPro As String, ByRef NomArchXZip As String, ByRef EsOk As Boolean)
        Dim A As Integer
        Dim NomArchZip As String = ""
        Dim Zip As New Dalrenix.MgrZip

        EsOk = False
        ' Name pattern is <branch>_Env_yyyy-MM-dd_HHmmss.zip in local time; it uses _Suc, not the
        ' branch typed for cmdGnr. The .zip extension does not match "*.x*", so older packages in
        ' the folder are never packed again.
        NomArchZip = String.Format("{0}_Env_{1:yyyy-MM-dd_HHmmss}.zip", _Suc, Now)
        NomArchXZip = My.Computer.FileSystem.CombinePath(FldrPro, NomArchZip)
        ' Sizes the array to the number of matches; with no matches ReDim to -1 leaves an empty
        ' array and A stays 0.
        ReDim _ArrArch(My.Computer.FileSystem.GetFiles(FldrPro, FileIO.SearchOption.SearchTopLevelOnly, "*.x*").Count - 1)
        Msg_Set("Preparando archivos")
        For Each FullNameArch As String In My.Computer.FileSystem.GetFiles(FldrPro, FileIO.SearchOption.SearchTopLevelOnly, "*.x*")
            Msg_Set(String.Format("->{0}", FullNameArch))
            _ArrArch(A) = FullNameArch
            A += 1
        Next

        If A > 0 Then
            Try
                Msg_Set(String.Format("Comprimiendo archivos en {0}...", NomArchZip))
                Zip.Archs_Zip(_ArrArch, NomArchXZip, False)
                EsOk = True
            Catch Ex As Exception
                Msg_Set(String.Format("Error: {0}", Ex.Message))
                EsOk = False
            End Try
        Else
            EsOk = False
        End If
    End Sub

    ''' <summary>
    ''' Asks UnZip.ashx by GET to unpack a package, passing ID and ArchZip in the query string as
    ''' given. The reply is only logged, by WebClt_DownloadStringCompleted, which reads _ArchZip for
    ''' its message.
    ''' </summary>
    Private Sub Env_Msg_Unzip(ByVal IdRc As String, ByVal ArchZip As String)
        Dim WebClt As New System.Net.WebClient()
        Dim Parms As String = String.Format("?ID={0}&ArchZip={1}", IdRc, ArchZip)
        Dim Adr As String = String.Format("{0}UnZip.ashx{1}", _SvrWeb, Parms)

        AddHandler WebClt.DownloadStringCompleted, AddressOf WebClt_DownloadStringCompleted
        _ArchZip = ArchZip
        WebClt.UseDefaultCredentials = True
        WebClt.DownloadStringAsync(New Uri(Adr))
    End Sub

    ''' <summary>
    ''' Full send path: exports into &lt;base&gt;\Gnrd, zips and starts the upload. The dates are
    ''' read from the pickers first because GnrIfo moves the pickers past the exported range. Only
    ''' errors raised while starting the upload are caught here; upload failures are handled in
    ''' WebClt_UploadFileCompleted.
    ''' </summary>
    Private Sub Env_Pro()
        Dim FchDes As Date = dtpDes.Value
        Dim FchHas As Date = dtpHas.Value
        Dim EsOk As Boolean
        Dim ErrSis As Integer = 0
        Dim ExpMin As String = ""
        Dim FldrOrg As String
        Dim NomArchZip As String = ""

        spgPro.AutoIncrement = True
        FldrOrg = My.Computer.FileSystem.CombinePath(_FldrBas, "Gnrd")

        GnrIfo(FldrOrg, _Suc, FchDes, FchHas, _BD)

        ' NomArchZip comes back as the package's full path, which the upload and later the move to
        ' RcpBak both need.
        Archs_Zip(FldrOrg, NomArchZip, EsOk)
        _ArchZip = NomArchZip
        If Not EsOk Then
            Msg_Set("Nada que enviar")
            ' With nothing to send, the timer is started again only when it was already running,
            ' so a manual run with the timer stopped leaves it stopped.
            If TmrExe.EsIniTmr Then
                TmrExe.Ini_Tmr()
            End If
            spgPro.AutoIncrement = False
            spgPro.TransistionSegment = -1
        Else
            Try
                Msg_Set(String.Format("Enviando {0}", ExpMin))
                ' Each package gets its own MAXRETRY retries.
                _NumRetry = 0
                Arch_Env(NomArchZip)
                ' The last-run date is stored as soon as the upload starts, not when it ends, so
                ' Prf_Crg treats the range as done even if every retry fails.
                My.Settings.FchUltExe = Today
            Catch ex As Exception
                Msg_Set(String.Format("Error: {0}", ex.Message))
            Finally
                spgPro.TransistionSegment = -1
                spgPro.AutoIncrement = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the current fields and controls back to My.Settings. FchUltExe takes the "to" picker,
    ''' which after a successful GnrIfo is the day after the exported range, and becomes the next
    ''' start date in Prf_Crg.
    ''' </summary>
    Private Sub Prf_Grd()
        With My.Settings
            .BD = _BD
            .SvrWeb = _SvrWeb

            .Suc = _Suc
            .FldrBas = _FldrBas

            .FchUltExe = dtpHas.Value
            .Hor = upHor.Value.ToString
            .Min = upMin.Value.ToString
        End With
    End Sub

    ''' <summary>
    ''' Loads fields and controls from My.Settings; New calls it once and mnuCfg calls it again
    ''' after the dialog returns OK.
    ''' </summary>
    Private Sub Prf_Crg()
        With My.Settings
            txtSvr.Text = .SvrWeb
            _SvrWeb = .SvrWeb

            _BD = .BD
            _EsWinAut = .EsWinAut
            _Usr = .Usr
            Dim Crpt As New MgrCryt.Simple3Des("<encryption-key>")
            ' The stored password is kept encrypted and decrypted here with Simple3Des.
            _Psw = Crpt.DecryptData(.Psw)

            txtSuc.Text = .Suc
            _Suc = .Suc

            psPthSel.SelPth = .FldrBas
            _FldrBas = .FldrBas
            ' An empty base folder falls back to My Documents for processing, while the path
            ' picker still shows the empty setting.
            If _FldrBas = "" Then
                _FldrBas = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End If

            Dim FchUltExe As Date = Nothing
            Dim FchAyr As Date = DateAdd(DateInterval.Day, -1, Today)
            Dim FchUltExeEf As Date

            ' An unset Date equals Nothing, so with no recorded run both pickers start at
            ' yesterday.
            If .FchUltExe = Nothing Then
                FchUltExeEf = DateAdd(DateInterval.Day, -1, Today)
                dtpDes.Value = FchUltExeEf
                dtpHas.Value = FchAyr
            Else
                FchUltExe = .FchUltExe
                FchUltExeEf = CDate(IIf(DateTime.Compare(FchUltExe, FchAyr) > 0, FchAyr, FchUltExe))
                ' If the last run is yesterday or later the range is last run to yesterday; with a
                ' last run of today that puts "to" one day before "from". Otherwise it is one day
                ' wide: a last run five days ago gives from day -5 to day -4.
                If DateTime.Compare(FchUltExe, DateAdd(DateInterval.Day, -1, Today)) >= 0 Then
                    dtpDes.Value = FchUltExe
                    dtpHas.Value = DateAdd(DateInterval.Day, -1, Today)
                Else
                    dtpDes.Value = FchUltExe
                    dtpHas.Value = DateAdd(DateInterval.Day, 1, FchUltExe)
                End If
            End If

            _Hor = .Hor
            _Min = .Min
            ' The stored hour and minute are strings; CDec throws if they are not numeric.
            upHor.Value = CDec(_Hor)
            upMin.Value = CDec(_Min)
        End With
    End Sub

    ''' <summary>
    ''' Shows a message in the status label and appends it to the log, selecting it so the list
    ''' scrolls. DoEvents lets the window repaint during the long synchronous export, but also lets
    ''' other clicks run in the middle of a run.
    ''' </summary>
    Private Sub Msg_Set(Optional ByVal Msg As String = "")
        lblSt.Text = Msg
        SetLst(Msg)
        SetLstIdx()
        My.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The start button is enabled only while the timer is not started and the stop button only
    ''' while it is.
    ''' </summary>
    Private Sub Scr_Mdo()
        cmdIni.Enabled = Not TmrExe.EsIniTmr
        cmdDet.Enabled = TmrExe.EsIniTmr
    End Sub

    ''' <summary>
    ''' Run for the /I command-line switch: arms the timer with the hour and minute on screen, then
    ''' hides the window from the taskbar minimized.
    ''' </summary>
    Private Sub IniBatch()
        TmrExe.HorIniExe_Set(upHor.Value.ToString, upMin.Value.ToString)
        TmrExe.Ini_Tmr()
        Me.WindowState = FormWindowState.Minimized
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' Switching DateTime columns from the default UnspecifiedLocal to Unspecified is allowed on a
    ''' filled table; WriteXml then writes the values without a local time-zone offset.
    ''' </summary>
    Private Function TimeZone_Set(ByVal DT As DataTable) As DataTable
        For Each C As DataColumn In DT.Columns
            If C.DataType.ToString = "System.DateTime" Then
                C.DateTimeMode = System.Data.DataSetDateTime.Unspecified
            End If
        Next

        Return DT
    End Function

    ''' <summary>
    ''' Builds a bracketed column list, e.g. columns Suc and FchDoc give "[Suc], [FchDoc]".
    ''' </summary>
    Private Function LCam_Obt(ByVal DT As DataTable) As String
        Dim Lcam As New StringBuilder
        Dim Sep As String = ""

        For Each C As DataColumn In DT.Columns
            Lcam.Append(String.Format("{0}[{1}]", Sep, C.ColumnName))
            Sep = ", "
        Next

        Return Lcam.ToString
    End Function

    ''' <summary>
    ''' Builds a SQL value list for one row in column order. CultureInfo("") is the invariant
    ''' culture, so numbers use "." as decimal point. A Decimal of 5 gives 5.00 and 0.5 gives .50,
    ''' because "###" prints no leading zero. Dates become 'yyyyMMdd HH:mm' with seconds dropped;
    ''' types not listed, such as Int64 or Double, are quoted like strings.
    ''' </summary>
    Private Function LCam_VlrObt(ByVal DR As DataRow) As String
        Dim Lcam As New StringBuilder
        Dim Sep As String = ""
        Dim Cultura As New Globalization.CultureInfo("")

        For I As Integer = 0 To DR.Table.Columns.Count - 1
            Debug.WriteLine(DR.Table.Columns(I).DataType.ToString)
            Select Case DR.Table.Columns(I).DataType.ToString
                Case "System.DateTime"
                    Lcam.Append(String.Format("{0}'{1:yyyyMMdd HH:mm}'", Sep, DR(I)))
                Case "System.Boolean", "System.Int16", "System.Int32"
                    Lcam.Append(String.Format(Cultura, "{0}{1}", Sep, DR(I)))
                Case "System.Decimal"
                    Lcam.Append(String.Format(Cultura, "{0}{1:###.00}", Sep, DR(I)))
                Case "System.String"
                    Lcam.Append(String.Format("{0}'{1}'", Sep, DR(I)))
                Case Else
                    Lcam.Append(String.Format("{0}'{1}'", Sep, DR(I)))
            End Select
            Sep = ", "
        Next

        Return Lcam.ToString
    End Function

    ''' <summary>
    ''' Builds a T-SQL script block that deletes one branch's rows for one period, closed by a GO
    ''' batch separator. PerCtb is Key followed by "01", so a Key of "1234" matches PerCtb '123401'.
    ''' </summary>
    Private Function QryBrr_Obt(ByVal Tbl As String, ByVal Suc As String, ByVal Key As String) As String
        Dim Qry As String
        Dim PerCtb As String = Key & "01"
        Dim STbl As String = Trim(Tbl)
        Dim SSuc As String = Trim(Suc)

        Qry = "------------------- " & Tbl & " -----------------------" & vbNewLine
        Qry &= "PRINT '--- " & Tbl & " ---'" & vbNewLine
        Select Case STbl
            ' Link rows are deleted in two passes: first where the successor id belongs to a CDV,
            ' CDM, CNC or CND header of the branch and period, then after CFM and CFA ids are
            ' added, where the predecessor id is in the collected set. The table variable is not
            ' emptied between passes, so the second pass tests against ids from all six tables.
            Case "GE_AsoDoc"
                Qry = Qry & "DECLARE @IdDoc TABLE (" & vbNewLine
                Qry = Qry & "    IdDoc varchar(33) COLLATE SQL_Latin1_General_CP1_CI_AS" & vbNewLine
                Qry = Qry & ")" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCDV EncCDV" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCDM EncCDM" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCNC EncCNC" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCND EncCND" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "DELETE GE_AsoDoc" & vbNewLine
                Qry = Qry & "FROM  GE_AsoDoc AsoDoc"
                Qry = Qry & vbNewLine & "WHERE IdDocScsr IN (" & vbNewLine
                Qry = Qry & "    SELECT IdDoc FROM @IdDoc" & vbNewLine
                Qry = Qry & ")" & vbNewLine
                Qry = Qry & "---------------------------------------------------" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCFM EncCFM" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCFA EncCFA" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "DELETE GE_AsoDoc" & vbNewLine
                Qry = Qry & "FROM  GE_AsoDoc AsoDoc" & vbNewLine
                Qry = Qry & "WHERE IdDocAnsr IN (" & vbNewLine
                Qry = Qry & "    SELECT IdDoc FROM @IdDoc" & vbNewLine
                Qry = Qry & ")" & vbNewLine
            Case "GE_ImtXDoc"
                Qry = Qry & "DECLARE @IdDoc TABLE (" & vbNewLine
                Qry = Qry & "    IdDoc varchar(33) COLLATE SQL_Latin1_General_CP1_CI_AS" & vbNewLine
                Qry = Qry & ")" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCDV EncCDV" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCDM EncCDM" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCNC EncCNC" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCND EncCND" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "DELETE GE_ImtXDoc" & vbNewLine
                Qry = Qry & "FROM  GE_ImtXDoc AsoDoc"
                Qry = Qry & vbNewLine & "WHERE IdDoc IN (" & vbNewLine
                Qry = Qry & "    SELECT IdDoc FROM @IdDoc" & vbNewLine
                Qry = Qry & ")" & vbNewLine
                Qry = Qry & "---------------------------------------------------" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCFM EncCFM" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "INSERT INTO @IdDoc" & vbNewLine
                Qry = Qry & "SELECT IdDoc FROM  GE_EncCFA EncCFA" & vbNewLine
                Qry = Qry & "    WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "      AND PerCtb = '" & PerCtb & "'" & vbNewLine
                Qry = Qry & "DELETE GE_ImtXDoc" & vbNewLine
                Qry = Qry & "FROM  GE_ImtXDoc AsoDoc" & vbNewLine
                Qry = Qry & "WHERE IdDoc IN (" & vbNewLine
                Qry = Qry & "    SELECT IdDoc FROM @IdDoc" & vbNewLine
                Qry = Qry & ")" & vbNewLine
            ' Any other table is deleted directly by its Suc and PerCtb columns, so it must have
            ' both.
            Case Else
                Qry = Qry & "DELETE [" & STbl & "]" & vbNewLine
                Qry = Qry & "WHERE Suc = '" & SSuc & "'" & vbNewLine
                Qry = Qry & "  AND PerCtb = '" & PerCtb & "'"
        End Select

        ' GO is understood by script tools such as sqlcmd, not by SqlCommand, so this text is
        ' meant to be run as a script.
        Qry = Qry & vbNewLine & "GO" & vbNewLine & vbNewLine
        Return Qry
    End Function

    Private Sub QryAsoDoc_Obt(ByVal Suc As String, ByVal FchDes As String, ByVal FchHas As String, ByRef Qry As String)
        Qry = "SELECT * " & vbNewLine & _
        "FROM  GE_AsoDoc AsoDoc" & vbNewLine & _
        "WHERE Exists (" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCDV EncCDV" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCDV.IdDoc = AsoDoc.IdDocScsr" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCDM EncCDM" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCDM.IdDoc = AsoDoc.IdDocScsr" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCFA EncCFA" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCFA.IdDoc = AsoDoc.IdDocAnsr" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCFM EncCFM" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine

        Qry &= vbNewLine & _
        "        And EncCFM.IdDoc = AsoDoc.IdDocAnsr" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCNC EncCNC" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCNC.IdDoc = AsoDoc.IdDocScsr" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM  GE_EncCND EncCND" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCND.IdDoc = AsoDoc.IdDocScsr" & vbNewLine & _
        ")"
    End Sub

    ''' <summary>
    ''' Same shape as QryAsoDoc_Obt, but every one of the six header tables is matched on the row's
    ''' own IdDoc.
    ''' </summary>
    Private Sub QryImtXDoc_Obt(ByVal Suc As String, ByVal FchDes As String, ByVal FchHas As String, ByRef Qry As String)
        Qry = "SELECT * " & vbNewLine & _
        "FROM GE_ImtxDoc ImtxDoc" & vbNewLine & _
        "WHERE exists (" & vbNewLine
        Qry &= vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCDV EncCDV" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCDV.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCDM EncCDM" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCDM.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCFA EncCFA" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCFA.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCFM EncCFM" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine

        Qry &= vbNewLine & _
        "        And EncCFM.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCNC EncCNC" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCNC.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        "    UNION ALL" & vbNewLine & _
        "    SELECT IdDoc FROM GE_EncCND EncCND" & vbNewLine & _
        "    WHERE Suc = @Suc" & vbNewLine & _
        "      AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'" & vbNewLine & _
        "        And EncCND.IdDoc = ImtxDoc.IdDoc" & vbNewLine & _
        ")"
    End Sub

    Private Sub QryImprf_Obt(ByRef Qry As String)
        Qry = "SELECT * FROM GE_Imprf"
    End Sub

    ''' <summary>
    ''' Default query for a listed table; the table must have Suc and FchDoc columns or DT_Obt logs
    ''' the error and GnrIfo stops.
    ''' </summary>
    Private Sub QryTbl_Obt(ByVal Suc As String, ByVal FchDes As String, ByVal FchHas As String, ByVal Tbl As String, ByRef Qry As String)
        Qry = "SELECT * FROM [" & Tbl & "]" & vbNewLine & _
        "WHERE Suc = @Suc" & vbNewLine & _
        "  AND FchDoc BETWEEN '" & FchDes & "' AND '" & FchHas & "'"
    End Sub

    ''' <summary>
    ''' Copies the log to the clipboard, one item per line.
    ''' </summary>
    Private Sub cmdCopLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopLog.Click
        Dim Log As New Text.StringBuilder

        For Each I In lstLog.Items
            Log.AppendLine(CStr(I))
        Next

        Clipboard.SetText(Log.ToString)
    End Sub

    Private Sub cmdDet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDet.Click
        TmrExe.Stop_Tmr()
        Scr_Mdo()
    End Sub

    Private Sub cmdEnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnv.Click
        Env_Pro()
    End Sub

    Private Sub cmdElimLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdElimLog.Click
        lstLog.Items.Clear()
    End Sub

    ''' <summary>
    ''' Export-only path: writes into &lt;base&gt;\Prod for the branch typed in txtSuc, zips the
    ''' files and keeps only the package there. Nothing is uploaded and the timer is not touched.
    ''' </summary>
    Private Sub cmdGnr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGnr.Click
        Dim EsOk As Boolean
        Dim FchDes As Date = dtpDes.Value
        Dim FchHas As Date = dtpHas.Value
        Dim FldrProceso As String
        Dim NomArchZip As String
        Dim Suc As String

        FldrProceso = My.Computer.FileSystem.CombinePath(_FldrBas, "Prod")
        NomArchZip = ""
        Suc = txtSuc.Text.Trim
        GnrIfo(FldrProceso, Suc, FchDes, FchHas, _BD)
        Archs_Zip(FldrProceso, NomArchZip, EsOk)
        ' Once the package is written, removes the XML and XSC files just listed, leaving only the
        ' package in Prod.
        If EsOk Then Archs_Brr(_ArrArch)
        spgPro.AutoIncrement = False
        spgPro.TransistionSegment = -1
        If EsOk Then Msg_Set("--->Información generada<---")
    End Sub

    Private Sub cmdGnrEnv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGnrEnv.Click
        Env_Pro()
    End Sub

    ''' <summary>
    ''' Arms the timer with the hour and minute on screen, then refreshes the start and stop
    ''' buttons.
    ''' </summary>
    Private Sub cmdIni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIni.Click
        TmrExe.HorIniExe_Set(upHor.Value.ToString, upMin.Value.ToString)
        TmrExe.Ini_Tmr()
        Scr_Mdo()
    End Sub

    Private Sub mnuAbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbt.Click
        Dim DlgAbt As New GE_DlgAbt

        DlgAbt.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Fields are reloaded from My.Settings only when the dialog returns OK; the dialog is disposed
    ''' either way.
    ''' </summary>
    Private Sub mnuCfg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCfg.Click
        Dim DlgCfg As New GE_DlgCfg
        DlgCfg.ShowDialog(Me)
        If DlgCfg.DialogResult = DialogResult.OK Then
            Prf_Crg()
        End If
        DlgCfg.Dispose()
    End Sub

    ''' <summary>
    ''' Sets the flag first so FormClosing does not cancel this close.
    ''' </summary>
    Private Sub mnuSal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSal.Click, SalirToolStripMenuItem1.Click
        _EsCrrByMnu = True
        Close()
    End Sub

    ''' <summary>
    ''' Invoke blocks the calling thread until the item is added on the UI thread, keeping log
    ''' order.
    ''' </summary>
    Private Sub SetLst(ByVal Msg As String)
        If lstLog.InvokeRequired Then
            Dim d As New SetLstCallBack(AddressOf SetLst)
            Invoke(d, New Object() {Msg})
        Else
            lstLog.Items.Add(Msg)
        End If
    End Sub

    Private Sub SetLstIdx()
        If lstLog.InvokeRequired Then
            Dim d As New SetLstIdxCallBack(AddressOf SetLstIdx)
            Invoke(d, New Object() {})
        Else
            lstLog.SelectedIndex = lstLog.Items.Count - 1
        End If
    End Sub


    ''' <summary>
    ''' InitializeComponent must run before Prf_Crg, which writes into the controls, and Prf_Crg
    ''' before HorIniExe_Set, which needs _Hor and _Min. _LTbls must be loaded before any export
    ''' runs.
    ''' </summary>
    Public Sub New()
        _EsBatch = False
        _EsWinAut = True
        _EsCrrByMnu = False
        _NumRetry = 0

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
        Prf_Crg()
        TmrExe.HorIniExe_Set(_Hor, _Min)
        spgPro.TransistionSegment = -1
        _LTbls = My.Settings.LTbls
    End Sub

    ''' <summary>
    ''' Saves settings on every close and hides the tray icon so it does not stay behind after exit.
    ''' </summary>
    Private Sub GE_GnrIfo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Prf_Grd()
        ntfPro.Visible = False
    End Sub

    Private Sub GE_GnrIfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CmdLnArgs() As String

        CmdLnArgs = Environment.GetCommandLineArgs()
        For Each CmdLnArg As String In CmdLnArgs
            ' A case-insensitive substring test over every argument, including the executable path
            ' in element 0. Each match runs IniBatch once the window is up; Scr_Mdo runs after it.
            If CmdLnArg.ToUpper.Contains("/I") Then
                BeginInvoke(New MethodInvoker(AddressOf IniBatch))
            End If
        Next
        ' BeginInvoke queues the call until the window's handle exists and the load has finished,
        ' so the buttons reflect any timer started by IniBatch.
        BeginInvoke(New MethodInvoker(AddressOf Scr_Mdo))
    End Sub

    ''' <summary>
    ''' A user close (title-bar button, Alt+F4) hides the window to the tray instead; closes for
    ''' other reasons, such as Windows shutting down, go through.
    ''' </summary>
    Private Sub GE_GnrIfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not _EsCrrByMnu Then
            Select Case e.CloseReason
                Case CloseReason.UserClosing
                    e.Cancel = True
                    Me.WindowState = FormWindowState.Minimized
                    Me.ShowInTaskbar = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Branch changes take effect at once for later sends and are stored in settings immediately.
    ''' </summary>
    Private Sub txtSuc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuc.Validated
        _Suc = txtSuc.Text
        My.Settings.Suc = txtSuc.Text
    End Sub

    ''' <summary>
    ''' Makes sure a non-blank address ends with "/": "srv/app" becomes "srv/app/". Text is trimmed
    ''' only when the slash is added, so blank or already-slashed input is stored as typed.
    ''' </summary>
    Private Sub txtSvr_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSvr.Validating
        Dim Svr As String = txtSvr.Text

        If Svr.Trim <> "" AndAlso Not Svr.Trim.EndsWith("/") Then
            Svr = Svr.Trim & "/"
        End If
        _SvrWeb = Svr
        txtSvr.Text = _SvrWeb
        My.Settings.SvrWeb = Svr
    End Sub

    ''' <summary>
    ''' Result of the UnZip.ashx request; only logged.
    ''' </summary>
    Private Sub WebClt_DownloadStringCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Msg_Set(String.Format("Error: {0} /DownloadStringCompleted", e.Error.Message))
        Else
            Msg_Set(String.Format("Mensaje enviado descomprimir {0}", _ArchZip))
        End If

    End Sub

    ''' <summary>
    ''' Logs the result of a message request, with a different error tag from the UnZip handler.
    ''' </summary>
    Private Sub WebCltMsg_DownloadStringCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Msg_Set(String.Format("Error: {0} /Msg_DownloadStringCompleted", e.Error.Message))
        Else
            Msg_Set(String.Format("Mensaje enviado."))
        End If

    End Sub

    Private Sub WebClt_UploadProgressChanged(ByVal sender As Object, ByVal e As System.Net.UploadProgressChangedEventArgs)
        Msg_Set(String.Format("Completado {0}%", e.ProgressPercentage))
    End Sub

    ''' <summary>
    ''' Async Sub so the one-minute wait before a retry does not freeze the window. It runs on the
    ''' UI thread because the upload was started there.
    ''' </summary>
    Private Async Sub WebClt_UploadFileCompleted(ByVal sender As Object, ByVal e As System.Net.UploadFileCompletedEventArgs)
        If e.Cancelled Then
            Msg_Set("Cancelado")
        End If

        ' An error fails only the current attempt; after the wait a fresh upload of the same
        ' package starts while the counter allows it.
        If e.Error IsNot Nothing Then
            Msg_Set(String.Format("Error: {0}", e.Error.Message))
            ' The counter counts this package's failures. Once it passes MAXRETRY, no new upload
            ' starts and the package stays in the Gnrd folder. The window keeps working during the
            ' wait.
            _NumRetry = _NumRetry + 1
            Msg_Set("    Esperando 1 Min para reintentar...")
            Await System.Threading.Tasks.Task.Delay(60000)
            If _NumRetry <= MAXRETRY Then
                Msg_Set(String.Format("    Reintento {0} de {1}...", _NumRetry, MAXRETRY))
                Arch_Env(_ArchZip)
            End If
        Else
            ' On success the exported XML and schema files are deleted, and the package goes to
            ' RcpBak, a sibling of the base folder: a base of D:\Data\Exp gives D:\Data\RcpBak.
            Try
                Archs_Brr(_ArrArch)
                Dim Fs As Microsoft.VisualBasic.MyServices.FileSystemProxy = My.Computer.FileSystem
                Dim FldrBak As String = Fs.CombinePath(Fs.GetParentPath(_FldrBas), "RcpBak")

                If Not IO.Directory.Exists(FldrBak) Then
                    IO.Directory.CreateDirectory(FldrBak)
                End If
                Arch_Mov(_ArchZip, FldrBak)
                Fs = Nothing
            Catch ex As Exception
                Msg_Set(ex.Message)
            End Try
        End If
        ' Runs after every attempt, failed or not, and before a pending retry finishes, so "Fin"
        ' appears once per attempt.
        TmrExe.Ini_Tmr()
        Msg_Set("Fin")
    End Sub

    ''' <summary>
    ''' Server name comes from My.Settings.Svr and the database from _BD; with Windows
    ''' authentication off it uses a SQL login built from _Usr and _Psw.
    ''' </summary>
    Private Function StrCnx_Obt() As String
        Dim StrCnx As String

        If _EsWinAut Then
            StrCnx = String.Format("Server={0};Database={1};Trusted_Connection=True;", My.Settings.Svr, _BD)
        Else
            StrCnx = String.Format("Data Source={0};Initial Catalog={1};User Id={2};Password={3}", My.Settings.Svr, _BD, _Usr, _Psw)
        End If
        Return StrCnx
    End Function

    Private Function DT_Obt(ByVal NomTbl As String, ByVal Qry As String, ByVal Suc As String) As DataTable
        Dim DA As SqlDataAdapter
        Dim DS As DataSet
        Dim DT As DataTable = Nothing
        Dim StrCnx As String = StrCnx_Obt()

        Using Cnx As New SqlConnection(StrCnx)
            Try
                Msg_Set(String.Format("Conectando con {0}...", _BD))
                Cnx.Open()
                DA = New SqlDataAdapter
                With DA
                    .SelectCommand = New SqlCommand(Qry, Cnx)
                    .SelectCommand.CommandTimeout = 240
                    .SelectCommand.Parameters.AddWithValue("@Suc", Suc)
                    DS = New DataSet(NomTbl)
                    .Fill(DS)
                    DT = TimeZone_Set(DS.Tables(0))
                End With
            Catch Ex As Exception
                Msg_Set(Ex.Message)
            Finally
                If Cnx.State = ConnectionState.Open Then
                    Msg_Set("Cerrando conexión...")
                    Cnx.Close()
                End If
            End Try
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Exports every table in _LTbls into a file pair named
    ''' &lt;BRANCH&gt;_&lt;table&gt;_&lt;yyyyMM&gt;.xml/.xsc inside FldrBas. The month comes from
    ''' the start date, so a range that crosses months still yields one pair per table.
    ''' </summary>
    Private Sub GnrIfo(ByVal FldrBas As String, ByVal Suc As String, _
                             ByVal FchDes As Date, ByVal FchHas As Date, _
                             ByVal NomBDDst As String)
        If Not IO.Directory.Exists(FldrBas) Then
            IO.Directory.CreateDirectory(FldrBas)
        End If

        Dim Dta As DataTable
        Dim FchFlt As String
        Dim FchDesFlt As String
        Dim FchHasFlt As String
        Dim NomArchDat As String
        Dim NomArchEsq As String
        Dim Qry As String = ""
        Dim SufPM As String
        Dim NvaFchDes As Date
        Dim ArchsGnrd As New List(Of String)

        ' The branch is trimmed and upper-cased: " s01 " becomes "S01", used both in file names
        ' and as @Suc.
        SufPM = Suc.Trim.ToUpper
        FchDesFlt = FchDes.ToString("yyyyMMdd")
        FchHasFlt = FchHas.ToString("yyyyMMdd")
        FchFlt = FchDes.ToString("yyyyMM")

        Msg_Set("Borrando archivos anteriores...")
        spgPro.AutoIncrement = True
        ' Earlier files with the same names are removed first; a delete that fails, e.g. because
        ' the file does not exist, is ignored.
        For Each NomTbl As String In _LTbls
            NomArchDat = String.Format("{0}_{1}_{2}.xml", SufPM, NomTbl, FchFlt)
            NomArchDat = My.Computer.FileSystem.CombinePath(FldrBas, NomArchDat)
            Try
                My.Computer.FileSystem.DeleteFile(NomArchDat)
            Catch ex As Exception

            End Try
            NomArchEsq = String.Format("{0}_{1}_{2}.xsc", SufPM, NomTbl, FchFlt)
            NomArchEsq = My.Computer.FileSystem.CombinePath(FldrBas, NomArchEsq)
            Try
                My.Computer.FileSystem.DeleteFile(NomArchEsq)
            Catch ex As Exception

            End Try
        Next

        For Each NomTbl As String In _LTbls
            Msg_Set(String.Format("Procesando {0}", NomTbl))
            NomArchDat = String.Format("{0}_{1}_{2}.xml", SufPM, NomTbl, FchFlt)
            NomArchDat = My.Computer.FileSystem.CombinePath(FldrBas, NomArchDat)
            NomArchEsq = String.Format("{0}_{1}_{2}.xsc", SufPM, NomTbl, FchFlt)
            NomArchEsq = My.Computer.FileSystem.CombinePath(FldrBas, NomArchEsq)

            ' The query is chosen by table name; names without a special case use QryTbl_Obt.
            Select Case NomTbl
                Case "GE_AsoDoc"
                    QryAsoDoc_Obt(SufPM, FchDesFlt, FchHasFlt, Qry)
                Case "GE_ImtXDoc"
                    QryImtXDoc_Obt(SufPM, FchDesFlt, FchHasFlt, Qry)
                Case "GE_Imprf"
                    QryImprf_Obt(Qry)
                Case Else
                    QryTbl_Obt(SufPM, FchDesFlt, FchHasFlt, NomTbl, Qry)
            End Select

            Msg_Set(String.Format("Buscando {0}...", NomTbl))
            Dta = DT_Obt(NomTbl, Qry, SufPM)
            ' DT_Obt returns Nothing after logging any query or connection error. The files of the
            ' tables before it are then removed and the run stops there, so no package goes out
            ' without that table and the pickers keep the range.
            If Not Dta Is Nothing Then
                Msg_Set(String.Format("Generando {0} ({1})...", NomTbl, Dta.Rows.Count))
                If Not Dta Is Nothing Then
                    Dta.WriteXml(NomArchDat)
                    Dta.WriteXmlSchema(NomArchEsq)
                    ArchsGnrd.AddRange({NomArchDat, NomArchEsq})
                End If
            Else
                Archs_Brr(ArchsGnrd.ToArray)
                Return
            End If
        Next

        ' After all tables succeed both pickers jump to the day after the range: a "to" of day D
        ' gives from D+1 to D+1.
        NvaFchDes = FchHas.AddDays(1)
        dtpDes.Value = NvaFchDes
        dtpHas.Value = NvaFchDes
        spgPro.AutoIncrement = False
        spgPro.TransistionSegment = -1
        Msg_Set("Listo")
    End Sub

    ''' <summary>
    ''' Scheduled run raised by TmrExe: performs the full generate-and-send path.
    ''' </summary>
    Private Sub TmrExe_IniExe() Handles TmrExe.IniExe
        Env_Pro()
    End Sub

    Private Sub TmrExe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrExe.Load

    End Sub

    ''' <summary>
    ''' Shows the remaining time in the title and tray tooltip. Hours is the TimeSpan's hour part,
    ''' so 1 day 2 hours shows 02:00:00.
    ''' </summary>
    Private Sub TmrExe_Tick(ByRef Queda As System.TimeSpan) Handles TmrExe.Tick
        Dim Txt As String = String.Format("Generar Información Lattice - {0:00}:{1:00}:{2:00}", Queda.Hours, Queda.Minutes, Queda.Seconds)

        Me.Text = Txt
        ntfPro.Text = Txt
    End Sub

    ''' <summary>
    ''' A new base folder is saved to settings immediately, not only on close.
    ''' </summary>
    Private Sub psPthSel_FldrChg() Handles psPthSel.FldrChg
        _FldrBas = psPthSel.SelPth
        My.Settings.FldrBas = _FldrBas
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Restores the window from the tray menu; unlike the tray double-click it does not turn
    ''' ShowInTaskbar back on.
    ''' </summary>
    Private Sub RestaurarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestaurarToolStripMenuItem.Click
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        End If
        Me.Visible = True
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon restores the window and shows it in the taskbar again.
    ''' </summary>
    Private Sub ntfPro_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ntfPro.MouseDoubleClick
        If Me.WindowState = FormWindowState.Minimized Then
            Me.WindowState = FormWindowState.Normal
        End If
        Me.ShowInTaskbar = True
        Me.Activate()
    End Sub

    Private Sub lstLog_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstLog.SelectedIndexChanged

    End Sub
End Class
