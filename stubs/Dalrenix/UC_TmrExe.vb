' Stand-in for the maker's Dalrenix.UC_TmrExe (not available): a daily timer that shows the time left.
Namespace Dalrenix
    Public Class UC_TmrExe
        Inherits UserControl

        Private WithEvents Tmr As New Timer With {.Interval = 1000}
        Private lblQda As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Private _Hor As Integer
        Private _Min As Integer
        Private _FchExe As Date
        Private _EsIniTmr As Boolean

        Public Event IniExe()
        Public Event Tick(ByRef Queda As TimeSpan)

        Public Property EsEnMin As Boolean

        Public ReadOnly Property EsIniTmr As Boolean
            Get
                Return _EsIniTmr
            End Get
        End Property

        Public Sub New()
            Controls.Add(lblQda)
        End Sub

        Public Sub HorIniExe_Set(ByVal Hor As String, ByVal Min As String)
            _Hor = CInt(Hor)
            _Min = CInt(Min)
        End Sub

        ' Arms the timer for the next Hor:Min, today if still ahead, else tomorrow.
        Public Sub Ini_Tmr()
            _FchExe = Today.AddHours(_Hor).AddMinutes(_Min)
            If _FchExe <= Now Then _FchExe = _FchExe.AddDays(1)
            _EsIniTmr = True
            Tmr.Start()
        End Sub

        Public Sub Stop_Tmr()
            Tmr.Stop()
            _EsIniTmr = False
            lblQda.Text = ""
        End Sub

        ' At zero the count stops and IniExe is raised once. EsIniTmr stays True until Stop_Tmr.
        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            Dim Queda As TimeSpan = _FchExe - Now

            If Queda <= TimeSpan.Zero Then
                Tmr.Stop()
                lblQda.Text = ""
                RaiseEvent IniExe()
            Else
                lblQda.Text = String.Format("{0:00}:{1:00}:{2:00}", Queda.Hours, Queda.Minutes, Queda.Seconds)
                RaiseEvent Tick(Queda)
            End If
        End Sub
    End Class
End Namespace
