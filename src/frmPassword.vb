' A password dialog that works in one of two modes fixed at construction: setting up a new
' password with a confirmation box, or asking for a single password. Load rearranges the labels
' and text boxes for the chosen mode. OK, or Enter in the first box, closes the dialog with
' DialogResult.OK, but only setup mode checks the input first.
Imports System.Windows.Forms

Public Class frmPassword

    ''' <summary>
    ''' The mode is stored before Load runs, so the layout chosen in frmPassword_Load always matches
    ''' the mode passed here.
    ''' </summary>
    Public Sub New(ByVal _enterMode As Mode)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _Mode = _enterMode
    End Sub

    Public Enum Mode
        SetupPass
        CheckPass
    End Enum
    Private _Mode As Mode = Mode.SetupPass

    Private Sub btnOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnOK.Click
        Select Case _Mode
            Case Mode.SetupPass
                ' Both entries are trimmed before comparing, so "abc " and "abc" count as a match.
                ' On a mismatch the dialog stays open, and both boxes are cleared.
                If tbNew.Text.Trim() = tbConfirm.Text.Trim() Then
                    DialogResult = DialogResult.OK
                Else
                    tbNew.Clear()
                    tbConfirm.Clear()
                    MessageBox.Show("The password was not correctly confirmed." & vbCrLf & vbCrLf & _
                         "Please ensure that the password and confirmation match exactly.", _
                         "Password Protection", _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Error)
                    tbNew.Focus()
                End If
            ' In check mode the typed text is not compared to anything here before the dialog
            ' closes with OK.
            Case Else
                DialogResult = DialogResult.OK
        End Select
    End Sub

    Private Sub frmPassword_Load(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case _Mode
            Case Mode.SetupPass
                lblPass.Text = "New password:"
                lblConfirm.Text = "Confirm password:"
                ' Puts the confirm box 10 pixels to the right of its label, then aligns the
                ' new-password box to the same column.
                tbConfirm.Left = lblConfirm.Left + lblConfirm.Width + 10
                tbNew.Left = tbConfirm.Left
            Case Mode.CheckPass
                lblPass.Text = "Password:"
                lblConfirm.Visible = False
                tbConfirm.Visible = False
                lblMsg.Visible = True
                ' With the confirm row hidden, the password row moves just below the message. The
                ' box sits 3 pixels above the label to line up with it, and is widened by 30.
                lblPass.Top = lblMsg.Top + lblMsg.Height + 10
                tbNew.Top = lblPass.Top - 3
                tbNew.Left = lblPass.Left + lblPass.Width + 3
                tbNew.Width = tbNew.Width + 30
        End Select
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As _
                                         System.Windows.Forms. _
                                         PaintEventArgs)
        ' Do not paint background if the control minimized... 
        Dim dispRect As Rectangle = DisplayRectangle
        ' A gradient brush cannot be built on an empty rectangle, so painting is skipped when the
        ' form has no area, such as when minimized.
        If dispRect.Height > 0 AndAlso _
            dispRect.Width > 0 Then
            ' only paint when we have a decent size...
            Dim b As Drawing2D.LinearGradientBrush = New _
                Drawing2D.LinearGradientBrush _
                (DisplayRectangle, _
                System.Drawing.Color.FromArgb(255, 230, 227, 210), _
                System.Drawing.Color.FromArgb(255, 255, 253, 240), _
                System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            pevent.Graphics.FillRectangle(b, DisplayRectangle)
            b.Dispose()
        End If
    End Sub

    Private Sub tbNew_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbNew.KeyDown
        Select Case e.KeyCode
            ' Enter acts as OK. Passing Nothing is harmless because btnOK_Click never reads its
            ' arguments.
            Case Keys.Return
                btnOK_Click(Me, Nothing)
        End Select
    End Sub

End Class
