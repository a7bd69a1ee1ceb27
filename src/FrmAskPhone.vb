' Asks the user whether to call the number shown in LabelNumber and hands the answer out through
' NumToCall. Yes stores the number text and No stores an empty string, and both then close the
' form. The form centers itself on the working area when it loads. It stays topmost until an
' answer is given, repainting its background and a frame the size of the form through a Graphics
' it owns.
Imports Microsoft.WindowsMobile
Imports Microsoft.WindowsMobile.PocketOutlook
Imports Microsoft.WindowsMobile.PocketOutlook.MessageInterception
Imports Microsoft.WindowsMobile.Telephony
Imports ClsTAdr = Microsoft.WindowsMobile.PocketOutlook.EmailAddress
Public Class FrmAskPhone

    ''' <summary>
    ''' Painting draws through this Graphics, made once with the form and released with it, not
    ''' the one in PaintEventArgs.
    ''' </summary>
    Private GFX As System.Drawing.Graphics = Me.CreateGraphics

    Private Sub FrmAskPhone_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        GFX.Dispose()
    End Sub

    Private Sub FrmAskPhone_Load(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = Trad("Appeller")
        NO.Text = Trad("Non")
        YES.Text = Trad("Oui")
        ' Centers the form vertically: with a 320-pixel working area and a 120-pixel form, Top =
        ' 160 - 60 = 100.
        Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - Height / 2
        Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - Width / 2
        TopMost = True
    End Sub

    Private Sub YES_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YES.Click
        NumToCall = LabelNumber.Text
        ' TopMost is cleared before closing so the form is no longer forced above other windows.
        TopMost = False
        Close()
    End Sub

    Private Sub NO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NO.Click
        NumToCall = ""
        TopMost = False
        Close()
    End Sub

    Private Sub FrmAskPhone_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' TopMost is set again on every repaint, so the form keeps its place above other windows
        ' while it waits for an answer.
        TopMost = True
        DoEvents()
        Dim LeImCarre As Image
        ' The frame is rebuilt at the current Width and Height and drawn after ImFond, so it lies
        ' over the background.
        LeImCarre = CreationCarre(Width, Height, 2, "")
        DrawImageT(GFX, ImFond, 0, 0, 1.0F)
        DrawImageT(GFX, LeImCarre, 0, 0, 1.0F)
    End Sub


End Class
