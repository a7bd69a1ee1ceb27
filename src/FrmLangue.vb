' Lets the user choose a translation language and saves it to the configuration. Load centers the
' form, fills the combo box from TradLangDispo and only then sets Chargee. Activated selects the
' first entry, which fires the selection handler, so LangueTrad is set and OK is enabled. OK saves
' the choice through SaveConfig and closes the form.
Imports TouchCaller.ModTouchCaller
Imports TouchCaller.ModTrad
Imports TouchCaller.ModDataConfig
Public Class FrmLangue
    ''' <summary>
    ''' Stays False until ChargeLangue has filled the list, so selection changes before then neither
    ''' set LangueTrad nor enable OK.
    ''' </summary>
    Private Chargee As Boolean

    Private Sub ComboBoxLangue_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub FrmLangue_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' The first activation selects the first language; a later one keeps the choice. It
        ' throws if TradLangDispo returned no languages.
        If ComboBoxLangue.SelectedIndex < 0 Then ComboBoxLangue.SelectedIndex = 0
        DoEvents()

    End Sub

    Private Sub FrmLangue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = Version
        Label1.Text = Version
        ' Centers the form on the primary screen's working area: a 1040-pixel-high area and a
        ' 300-pixel form give Top = 520 - 150 = 370.
        Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height / 2) - (Height / 2)
        Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width / 2) - (Width / 2)



        ChargeLangue()

        Chargee = True

    End Sub
    Private Sub ChargeLangue()
        ComboBoxLangue.Items.Clear()
        Dim LesLangues() As String

        LesLangues = TradLangDispo()

        For Each Langue As String In LesLangues
            ComboBoxLangue.Items.Add(Langue)
        Next
        

    End Sub

    Private Sub ComboBoxLangue_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxLangue.SelectedIndexChanged
        If Chargee Then
            LangueTrad = ComboBoxLangue.Items(ComboBoxLangue.SelectedIndex)
            ButtonOk.Enabled = True
        End If

    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Curseur(True)
        ' Reads the selected item again so the saved value matches what the combo box shows.
        LangueTrad = ComboBoxLangue.Items(ComboBoxLangue.SelectedIndex)
        SaveConfig(LangueTrad, "LangueTrad")
        Me.Close()
    End Sub

End Class
