' Stand-in for the maker's Dalrenix.UC_SpinningProgress (not available): a ring of segments, one lit.
Namespace Dalrenix
    Public Class UC_SpinningProgress
        Inherits Control

        Const NUMSEG As Integer = 12
        Private WithEvents Tmr As New Timer With {.Interval = 100}
        Private _TransistionSegment As Integer

        Public Property ActiveSegmentColour As Color = Color.DarkBlue
        Public Property TransistionSegmentColour As Color = Color.CornflowerBlue

        ' -1 lights no segment.
        Public Property TransistionSegment As Integer
            Get
                Return _TransistionSegment
            End Get
            Set(ByVal Vlr As Integer)
                _TransistionSegment = Vlr
                Invalidate()
            End Set
        End Property

        ' True moves the lit segment round with the timer.
        Public Property AutoIncrement As Boolean
            Get
                Return Tmr.Enabled
            End Get
            Set(ByVal Vlr As Boolean)
                Tmr.Enabled = Vlr
            End Set
        End Property

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            TransistionSegment = (TransistionSegment + 1) Mod NUMSEG
        End Sub

        ' The lit segment in the active colour, the one behind it in the transition colour.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim Rdo As Single = Math.Min(Width, Height) / 2.0F
            Dim Clr As Color

            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For S As Integer = 0 To NUMSEG - 1
                Clr = Color.LightGray
                If S = _TransistionSegment Then
                    Clr = ActiveSegmentColour
                ElseIf _TransistionSegment >= 0 AndAlso S = (_TransistionSegment + NUMSEG - 1) Mod NUMSEG Then
                    Clr = TransistionSegmentColour
                End If
                Dim Ang As Double = 2 * Math.PI * S / NUMSEG
                Using P As New Pen(Clr, 2)
                    e.Graphics.DrawLine(P, CSng(Rdo + Rdo * 0.4 * Math.Cos(Ang)), CSng(Rdo + Rdo * 0.4 * Math.Sin(Ang)),
                                        CSng(Rdo + Rdo * 0.9 * Math.Cos(Ang)), CSng(Rdo + Rdo * 0.9 * Math.Sin(Ang)))
                End Using
            Next
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace
