' Stand-in for the maker's Dalrenix.UC_PthSel (not available): a folder picker.
Namespace Dalrenix
    Public Class UC_PthSel
        Inherits UserControl

        Private txtPth As New TextBox With {.ReadOnly = True, .Dock = DockStyle.Fill}
        Private WithEvents cmdSel As New Button With {.Text = "...", .Width = 25, .Dock = DockStyle.Right}

        ''' <summary>Raised when the user picks a folder, not when code sets SelPth.</summary>
        Public Event FldrChg()

        Public Property SelPth As String
            Get
                Return txtPth.Text
            End Get
            Set(ByVal Vlr As String)
                txtPth.Text = Vlr
            End Set
        End Property

        Public Sub New()
            Controls.Add(txtPth)
            Controls.Add(cmdSel)
        End Sub

        Private Sub cmdSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSel.Click
            Using Dlg As New FolderBrowserDialog With {.SelectedPath = SelPth}
                If Dlg.ShowDialog(Me) = DialogResult.OK Then
                    SelPth = Dlg.SelectedPath
                    RaiseEvent FldrChg()
                End If
            End Using
        End Sub
    End Class
End Namespace
